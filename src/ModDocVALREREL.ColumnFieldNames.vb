Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.FileIO.FileSystem

Partial Module ModDocVALREREL
	
	
	
	
	''' <summary>
	''' Sets the long name, short name, width and type of each column index, then rebuilds
	''' ModsFieldType from the types. Index 0 is never set, so columns start at 1. The four arrays
	''' are parallel, so a column that is added or moved needs all four set at the same index.
	''' Moving a column also moves its character in ModsFieldType.
	''' </summary>
	Friend Sub modsubUSCFASBsetFieldnames(ByVal bLoans As Boolean)
		' lField serves twice: first as the index being filled in whichever layout runs, then as
		' the counter of the closing loop that turns saFType into ModsFieldType, so its value when
		' the branches end does not matter.
		Dim lField As Integer
		moddata.ModsFieldType = "9"
		lField = 0
		' Loans fill indexes 1 to 71. Securities fill 1 to 30, or 1 to 57 when smUSCchoice is "40"
		' or "59". The arrays are not cleared first, so entries above the last index set keep
		' whatever an earlier call put there. The type code built at the end still reads them, up
		' to imMaxFields.
		If bLoans Then
			
			' Across both layouts, money (M) columns take width 16 and dates (D) and rates (R)
			' take 10. Text (A) widths run from 0 to 40.
			lField = 1
			' Index 1 in the loans layout is a rate with width 10 and type R. With the next six
			' entries, typed R M D M M A N, ModsFieldType starts "93323315". The securities layout
			' gives the same first eight characters for its indexes 1 to 7.
			moddata.saFName(lField) = "Rate"
			ModCustomer.saShortFName(lField) = "Rate"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 2
			moddata.saFName(lField) = "Payment"
			ModCustomer.saShortFName(lField) = "P&I"
			' Payment is money, so type M appends 3. Index 69 later reuses the long name "Payment"
			' but copies it as its short name, while this column's short name is "P&I".
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 3
			moddata.saFName(lField) = "1stPayDate"
			ModCustomer.saShortFName(lField) = "Date"
			moddata.iaFLen(lField) = 10
			' Type D makes character 4 of ModsFieldType a 2, since the leading 9 takes position 1
			' and index n lands at position n + 1.
			moddata.saFType(lField) = "D"
			
			lField = 4
			moddata.saFName(lField) = "Fee Income"
			ModCustomer.saShortFName(lField) = "Income"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 5
			moddata.saFName(lField) = "Loan Expense"
			ModCustomer.saShortFName(lField) = "Expense"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 6
			moddata.saFName(lField) = "E or I Code"
			ModCustomer.saShortFName(lField) = "EI"
			' The E or I Code holds at most 2 characters. Type A has no case of its own in the
			' closing Select, so it falls to the default code 1.
			moddata.iaFLen(lField) = 2
			moddata.saFType(lField) = "A"
			
			lField = 7
			moddata.saFName(lField) = "Term"
			ModCustomer.saShortFName(lField) = "Term"
			moddata.iaFLen(lField) = 3
			' Term is numeric (N) with width 3, so values of up to three digits fit. N is the only
			' type that appends 5.
			moddata.saFType(lField) = "N"
			
			lField = 8
			moddata.saFName(lField) = "Deferral"
			ModCustomer.saShortFName(lField) = "Deferral"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 9
			moddata.saFName(lField) = "GL Debit"
			ModCustomer.saShortFName(lField) = "GL Debit"
			' Indexes 9 and 10 take the widest text width, 40. The securities layout puts its own
			' 40-wide text columns, Prem/DiscP&LGL and Prem/DiscP&LOffset, at the same two
			' indexes, so these positions are type A and code 1 in either layout.
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 10
			moddata.saFName(lField) = "GL Credit"
			ModCustomer.saShortFName(lField) = "GL Credit"
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 11
			moddata.saFName(lField) = "GL Control"
			ModCustomer.saShortFName(lField) = "GL Control"
			' Indexes 11, 13, 14, 15, 20, 24, 25 and 30 have the same long name, width and type in
			' both layouts. Index 12 matches too, except when the securities choice is "40" or
			' "59". Changing one of these here without the matching securities entry makes the two
			' layouts disagree at that index.
			moddata.iaFLen(lField) = 20
			moddata.saFType(lField) = "A"
			
			lField = 12
			' A width of 0 keeps this index as a slot with no data width. Its type A still adds a
			' 1 to ModsFieldType, so the code stays aligned with the index. Indexes 22 and 23
			' below work the same way.
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = "Open"
			moddata.iaFLen(lField) = 0
			moddata.saFType(lField) = "A"
			
			lField = 13
			moddata.saFName(lField) = "GL Code"
			ModCustomer.saShortFName(lField) = "GLCode"
			moddata.iaFLen(lField) = 20
			moddata.saFType(lField) = "A"
			
			lField = 14
			moddata.saFName(lField) = "Method"
			' The short name is copied from the long name, so this line must follow the saFName
			' assignment for the same index.
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 1
			moddata.saFType(lField) = "A"
			
			lField = 15
			moddata.saFName(lField) = "OverrideEIR"
			ModCustomer.saShortFName(lField) = "OverrideEIR"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 16
			moddata.saFName(lField) = "EIR Rate"
			ModCustomer.saShortFName(lField) = "EIR"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 17
			moddata.saFName(lField) = "BalloonTerm"
			ModCustomer.saShortFName(lField) = "BalloonTerm"
			moddata.iaFLen(lField) = 10
			' BalloonTerm is the widest numeric column at width 10, while the other loan N columns
			' take 3 or 4. In the securities layout index 17 is a 40-wide Open text slot, so
			' character 18 of ModsFieldType is 5 for loans and 1 for securities.
			moddata.saFType(lField) = "N"
			
			lField = 18
			moddata.saFName(lField) = "CalcNotes"
			ModCustomer.saShortFName(lField) = "Notes"
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 19
			moddata.saFName(lField) = "Principal"
			ModCustomer.saShortFName(lField) = "Principal"
			moddata.iaFLen(lField) = 16
			' Principal is money (code 3) at index 19, where the securities layout keeps 40-wide
			' text (ClientMisc). Character 20 of ModsFieldType is therefore 3 for loans and 1 for
			' securities.
			moddata.saFType(lField) = "M"
			
			lField = 20
			moddata.saFName(lField) = "PaymentsPerYear"
			ModCustomer.saShortFName(lField) = "PPY"
			' PaymentsPerYear has width 4, type N and short name PPY in both layouts. Index 44
			' later adds OriginalPaymentsPerYear with the same width and type.
			moddata.iaFLen(lField) = 4
			moddata.saFType(lField) = "N"
			
			lField = 21
			moddata.saFName(lField) = "DaysinYear"
			ModCustomer.saShortFName(lField) = "DaysInYear"
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 22
			' Index 22 is a 0-width Open slot in the loans layout but a date (Matures, type D) in
			' securities, so character 23 of ModsFieldType is 1 here and 2 there.
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = "Open"
			moddata.iaFLen(lField) = 0
			moddata.saFType(lField) = "A"
			
			lField = 23
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = "Open"
			moddata.iaFLen(lField) = 0
			moddata.saFType(lField) = "A"
			
			
			lField = 24
			' Every column from 24 to 27 is money with width 16 in both layouts, so characters 25
			' to 28 of ModsFieldType are all 3 either way.
			moddata.saFName(lField) = "ThisPeriod"
			ModCustomer.saShortFName(lField) = "ThisPeriod"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 25
			moddata.saFName(lField) = "Accumulated"
			ModCustomer.saShortFName(lField) = "Accumulated"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 26
			moddata.saFName(lField) = "DeferralBalance"
			ModCustomer.saShortFName(lField) = "Balance"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 27
			moddata.saFName(lField) = "Carrying Balance"
			ModCustomer.saShortFName(lField) = "CarryBalance"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 28
			moddata.saFName(lField) = "ToGo"
			ModCustomer.saShortFName(lField) = "ToGo"
			' ToGo is a 3-wide number (code 5). Securities puts Purchase% (type R, code 3) at
			' index 28, the last index below 30 where the two layouts give different type codes.
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 29
			moddata.saFName(lField) = "Balloon"
			ModCustomer.saShortFName(lField) = "Balloon"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 30
			moddata.saFName(lField) = "LoanNumber"
			ModCustomer.saShortFName(lField) = "Loan#"
			' Width 30 matches the securities ID column at the same index.
			moddata.iaFLen(lField) = 30
			' The type letter comes from ModFASB.sFASBIDsort rather than a literal, so this
			' column's character in ModsFieldType follows that value. A letter other than D, M, N
			' or R gives 1.
			moddata.saFType(lField) = ModFASB.sFASBIDsort
			
			' Indexes 31 and up belong only to loans in the default securities layout. The
			' securities branch sets them only when smUSCchoice is "40" or "59", and there index
			' 31 becomes Start Par instead.
			lField = 31
			moddata.saFName(lField) = "PaymentAdjust#"
			ModCustomer.saShortFName(lField) = "Adjust#"
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 32
			moddata.saFName(lField) = "RateAdjustment"
			' The short name repeats the one on index 31, so a short-name lookup cannot pick this
			' column out.
			ModCustomer.saShortFName(lField) = "Adjust#"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			
			lField = 33
			moddata.saFName(lField) = "EIRCalc2"
			ModCustomer.saShortFName(lField) = "EIR2"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 34
			moddata.saFName(lField) = "Payment2"
			ModCustomer.saShortFName(lField) = "P&I2"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 35
			moddata.saFName(lField) = "NewNoteRate"
			ModCustomer.saShortFName(lField) = "NewRate"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 36
			moddata.saFName(lField) = "PayoffDate"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 37
			moddata.saFName(lField) = "Paydown"
			ModCustomer.saShortFName(lField) = "Paydown"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 38
			moddata.saFName(lField) = "Paydown Recognition"
			ModCustomer.saShortFName(lField) = "Paydown Recognition"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			
			lField = 39
			moddata.saFName(lField) = "RateChanges"
			ModCustomer.saShortFName(lField) = "RateChanges"
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 40
			moddata.saFName(lField) = "FirstPaydownDate"
			ModCustomer.saShortFName(lField) = "FirstPaydown"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 41
			moddata.saFName(lField) = "FirstRateChangeDate"
			ModCustomer.saShortFName(lField) = "FirstRateChange"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			'for scheduleaccounting - excel - proofing 6.3
			
			lField = 42
			' From index 42 to 71 every short name except 44 copies saFName, so renaming one of
			' these long names renames its short name too. Index 44 keeps the literal OriginalPPY.
			moddata.saFName(lField) = "SheetName"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			
			lField = 43
			moddata.saFName(lField) = "GroupName"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 44
			moddata.saFName(lField) = "OriginalPaymentsPerYear"
			ModCustomer.saShortFName(lField) = "OriginalPPY"
			moddata.iaFLen(lField) = 4
			moddata.saFType(lField) = "N"
			
			lField = 45
			moddata.saFName(lField) = "Additional Fee columns"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			
			' NOTES to 310
			
			lField = 46
			' Indexes 46 and 47 pair a money value with a date (M then D, codes 3 and 2). Indexes
			' 48 and 49 pair a rate with a date in the same way, and 62 and 63 repeat the pattern
			' for the payment.
			moddata.saFName(lField) = "VALREREL310 current balance"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 47
			moddata.saFName(lField) = "VALREREL310 current balance date"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 48
			moddata.saFName(lField) = "VALREREL310 current rate"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 49
			moddata.saFName(lField) = "VALREREL310 current rate date"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 50
			moddata.saFName(lField) = "T if this is interest only loan"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			' Width 1 leaves room for a single character only. Indexes 56, 61 and 70 are also
			' one-character text columns.
			moddata.iaFLen(lField) = 1
			moddata.saFType(lField) = "A"
			
			lField = 51
			moddata.saFName(lField) = "Method"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			' This second Method column is 3 wide, unlike the 1-wide Method at index 14. Index 53
			' (Alternate Method) uses the same width of 3.
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "A"
			
			lField = 52
			moddata.saFName(lField) = "Constant principal"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 53
			moddata.saFName(lField) = "Alternate Method"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "A"
			
			lField = 54
			moddata.saFName(lField) = "Row"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			' Row is numeric with width 3 here. The securities "40"/"59" layout also names index
			' 12 Row but gives it width 6.
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 55
			moddata.saFName(lField) = "PSA for CPR loans"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 56
			moddata.saFName(lField) = "Retro Loan?"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 1
			moddata.saFType(lField) = "A"
			
			lField = 57
			moddata.saFName(lField) = "Par/Principal paydowns separated by dots"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			' Indexes 57 to 59 are typed A with width 10, even though their values are lists or
			' rates, so each adds 1 rather than 3 to ModsFieldType.
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "A"
			
			lField = 58
			moddata.saFName(lField) = "Par/Principal balances separated by dots"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "A"
			
			lField = 59
			moddata.saFName(lField) = "New Rates"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "A"
			
			lField = 60
			moddata.saFName(lField) = "Accrued Interest Days"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 61
			moddata.saFName(lField) = "Y/N to Recalculate P&I"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 1
			moddata.saFType(lField) = "A"
			
			lField = 62
			moddata.saFName(lField) = "VALREREL310 current payment"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 63
			moddata.saFName(lField) = "VALREREL310 payment change date"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 64
			moddata.saFName(lField) = "PaymentChanges"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			
			lField = 65
			moddata.saFName(lField) = "VALREREL584 Maturity date"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 66
			moddata.saFName(lField) = "VALREREL584 Freeze Schedule Date"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 67
			moddata.saFName(lField) = "Current Rate"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 68
			' This index has the same long and short name as 67, and 51 repeats the "Method" of
			' 14. These columns can only be told apart by index, not by name.
			moddata.saFName(lField) = "Current Rate"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			
			lField = 69
			moddata.saFName(lField) = "Payment"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 70
			moddata.saFName(lField) = "Pay Frequency"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			' Pay Frequency is one character of text, not a number like PaymentsPerYear at index
			' 20, so it adds 1 to ModsFieldType.
			moddata.iaFLen(lField) = 1
			moddata.saFType(lField) = "A"
			
			lField = 71
			moddata.saFName(lField) = "Written Off/Settlement Date"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
		Else
			
			' In the securities layout most short names copy the long name, so a change to saFName
			' there also changes the short name. The exceptions are indexes 6, 11, 12, 13, 15, 20,
			' 23 and 29, which set their short name literally.
			lField = 1
			' Securities index 1 has the same width and type as the loans Rate column, and only
			' its name differs. Under the "40"/"59" choice it is renamed to match the loans name.
			moddata.saFName(lField) = "Rate%"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 2
			moddata.saFName(lField) = "Par"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 3
			moddata.saFName(lField) = "Purchased"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			lField = 4
			moddata.saFName(lField) = "Discount"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 5
			moddata.saFName(lField) = "Premium"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 6
			moddata.saFName(lField) = "PD"
			ModCustomer.saShortFName(lField) = "PD"
			moddata.iaFLen(lField) = 2
			moddata.saFType(lField) = "A"
			
			lField = 7
			moddata.saFName(lField) = "Term"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 8
			' Prem/Disc at index 8 is money with width 16, the same slot, width and type the loans
			' layout uses for Deferral.
			moddata.saFName(lField) = "Prem/Disc"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 9
			moddata.saFName(lField) = "Prem/DiscP&LGL"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 10
			moddata.saFName(lField) = "Prem/DiscP&LOffset"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			
			lField = 11
			moddata.saFName(lField) = "GL Control"
			ModCustomer.saShortFName(lField) = "GL Control"
			moddata.iaFLen(lField) = 20
			moddata.saFType(lField) = "A"
			
			lField = 12
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = "Open"
			moddata.iaFLen(lField) = 0
			moddata.saFType(lField) = "A"
			
			lField = 13
			moddata.saFName(lField) = "GL Code"
			ModCustomer.saShortFName(lField) = "GLCode"
			moddata.iaFLen(lField) = 20
			moddata.saFType(lField) = "A"
			
			
			lField = 14
			moddata.saFName(lField) = "Method"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 1
			moddata.saFType(lField) = "A"
			
			lField = 15
			moddata.saFName(lField) = "OverrideEIR"
			ModCustomer.saShortFName(lField) = "OverrideEIR"
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 16
			moddata.saFName(lField) = "EIR%"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 17
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			' Indexes 17 and 18 are named Open, like the 0-width slots at 12 and 23, but they are
			' 40 wide. A column named Open does not always have zero width.
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 18
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			lField = 19
			moddata.saFName(lField) = "ClientMisc"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 40
			moddata.saFType(lField) = "A"
			
			
			lField = 20
			moddata.saFName(lField) = "PaymentsPerYear"
			ModCustomer.saShortFName(lField) = "PPY"
			moddata.iaFLen(lField) = 4
			moddata.saFType(lField) = "N"
			
			lField = 21
			' YearDays sits at the same index, width and type as DaysinYear in the loans layout,
			' and only the name differs. The "40"/"59" choice renames it Year Days.
			moddata.saFName(lField) = "YearDays"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 3
			moddata.saFType(lField) = "N"
			
			lField = 22
			moddata.saFName(lField) = "Matures"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "D"
			
			
			lField = 23
			moddata.saFName(lField) = "Open"
			ModCustomer.saShortFName(lField) = "Open"
			moddata.iaFLen(lField) = 0
			moddata.saFType(lField) = "A"
			
			'NOW STORED BUT NOT PRINTED (CAN COVERT TO ACCRUALS)
			
			
			lField = 24
			moddata.saFName(lField) = "ThisPeriod"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 25
			moddata.saFName(lField) = "Accumulated"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 26
			' Index 26 is P/D Balance here where the loans layout has DeferralBalance. The width
			' of 16 and type M are the same in both.
			moddata.saFName(lField) = "P/D Balance"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 27
			moddata.saFName(lField) = "Purchase Price"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 28
			moddata.saFName(lField) = "Purchase%"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 10
			moddata.saFType(lField) = "R"
			
			lField = 29
			moddata.saFName(lField) = "Book Value"
			ModCustomer.saShortFName(lField) = "BookValue"
			moddata.iaFLen(lField) = 16
			moddata.saFType(lField) = "M"
			
			lField = 30
			moddata.saFName(lField) = "ID"
			ModCustomer.saShortFName(lField) = moddata.saFName(lField)
			moddata.iaFLen(lField) = 30
			' As in the loans layout, index 30 takes its type letter from ModFASB.sFASBIDsort, so
			' both layouts produce the same character 31 of ModsFieldType.
			moddata.saFType(lField) = ModFASB.sFASBIDsort
			
			'************************************************
			If smUSCchoice = "40" Or smUSCchoice = "59" Then ' 0 Pre-fill when starting new 559
				' Index 1 is renamed in place; its width 10 and type R stay as set at the top of
				' the securities branch.
				moddata.saFName(1) = "Rate"
				' saFName(1) is assigned before it is copied, so the short name picks up the new
				' long name. Every entry in this block keeps that order.
				ModCustomer.saShortFName(1) = moddata.saFName(1)
				
				' Indexes 4 and 5 only get new names. Their width of 16 and type M from above
				' stay, so their characters in ModsFieldType are still 3.
				lField = 4
				moddata.saFName(lField) = "Discounts"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 5
				moddata.saFName(lField) = "Premiums"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 9
				' Indexes 9 and 10 are likewise only renamed and stay 40-wide text.
				moddata.saFName(lField) = "P&LGL Account"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 10
				moddata.saFName(lField) = "OffsetGL Account"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 12
				' Row turns slot 12 from a 0-width text slot into a 6-wide number, so under this
				' choice character 13 of ModsFieldType changes from 1 to 5.
				moddata.saFName(lField) = "Row"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 6
				moddata.saFType(lField) = "N"
				
				lField = 16
				' Only the name of index 16 changes, while width 10 and type R stay. The new name
				' equals the short name EIR used at this index in the loans layout.
				moddata.saFName(lField) = "EIR"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				' The index 18 is written as a literal, while lField still holds 16 from the entry
				' above.
				moddata.saFName(18) = "Calc'dOrPasted"
				ModCustomer.saShortFName(18) = moddata.saFName(18)
				moddata.saFType(18) = "A"
				' Index 18 shrinks from width 40 to 10 but stays text, so its character in
				' ModsFieldType stays 1.
				moddata.iaFLen(18) = 10
				
				lField = 19
				' Original P/D renames index 19 but keeps the 40-wide text width and type set
				' above.
				moddata.saFName(lField) = "Original P/D"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				
				
				lField = 21
				moddata.saFName(lField) = "Year Days"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 22
				moddata.saFName(lField) = "Maturity"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 23
				moddata.saFName(lField) = "ParPaydown\ThisPeriod"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				' Index 23 widens from 0 to 20 but stays type A, so it now holds data while its
				' code stays 1.
				moddata.iaFLen(lField) = 20
				moddata.saFType(lField) = "A"
				
				lField = 26
				moddata.saFName(lField) = "P/D Balance"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				
				lField = 29
				moddata.saFName(lField) = "Book Value"
				ModCustomer.saShortFName(lField) = "BookValue"
				
				lField = 31
				' Indexes 31 to 57 are written only under this choice, replacing whatever the
				' loans layout or an earlier call left there. For 31 to 34 the types are M, D, R,
				' M, so characters 32 to 35 of ModsFieldType become 3, 2, 3, 3.
				moddata.saFName(lField) = "Start Par"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 32
				moddata.saFName(lField) = "Start Maturity"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "D"
				
				lField = 33
				moddata.saFName(lField) = "Start Coupon%"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "R"
				
				lField = 34
				moddata.saFName(lField) = "Start CarryBalance"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 35
				' Indexes 35, 36, 39 and 40 are text (A) with width 10 or 20, so each adds 1 to
				' ModsFieldType.
				moddata.saFName(lField) = "WorkingField"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "A"
				
				lField = 36
				moddata.saFName(lField) = "NextToLastPaymentGroup"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "A"
				
				lField = 37
				moddata.saFName(lField) = "PaydownsPriorToStart"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 38
				moddata.saFName(lField) = "RecognitionPriorToStart"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 39
				moddata.saFName(lField) = "1stNextMonth"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "A"
				
				
				lField = 40
				moddata.saFName(lField) = "MessagesforSchedule"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 20
				moddata.saFType(lField) = "A"
				
				
				lField = 41
				' Start EIR% is a 10-wide rate like Start Coupon% at 33, and indexes 45 and 46
				' follow the same pattern. Each of them adds 3.
				moddata.saFName(lField) = "Start EIR%"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "R"
				
				lField = 42
				moddata.saFName(lField) = "OriginalPar"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 43
				moddata.saFName(lField) = "OriginalBeginDate"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "D"
				
				lField = 44
				moddata.saFName(lField) = "OriginalMatDate"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "D"
				
				lField = 45
				moddata.saFName(lField) = "OrigCouponRate"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "R"
				
				lField = 46
				moddata.saFName(lField) = "OrigEIR"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 10
				moddata.saFType(lField) = "R"
				
				lField = 47
				' Indexes 47 to 56 are all money with width 16, so characters 48 to 57 of
				' ModsFieldType are all 3. Indexes 43 and 44 before them are dates and add 2.
				moddata.saFName(lField) = "OriginalPurchPrice"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 48
				moddata.saFName(lField) = "OriginalDeferral"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 49
				moddata.saFName(lField) = "OriginalCarryBal"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				
				
				lField = 50
				moddata.saFName(lField) = "Start Coupon Interest"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 51
				moddata.saFName(lField) = "Start EIR Income"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				
				lField = 52
				moddata.saFName(lField) = "LTD Coupon Interest"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 53
				moddata.saFName(lField) = "LTD EIR Interest"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				
				lField = 54
				moddata.saFName(lField) = "Start New Fees(Expense)"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 55
				moddata.saFName(lField) = "LTD New Fees(Expense)"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 56
				moddata.saFName(lField) = "YTD Recognition"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 16
				moddata.saFType(lField) = "M"
				
				lField = 57
				' AuditorMonthlyDetail at 57 is the last index this choice fills, and as 40-wide
				' text it adds 1.
				moddata.saFName(lField) = "AuditorMonthlyDetail"
				ModCustomer.saShortFName(lField) = moddata.saFName(lField)
				moddata.iaFLen(lField) = 40
				moddata.saFType(lField) = "A"
				
				
				
			End If
			
			
		End If
		
		' Starts the code again at "9" just before appending, so each call builds it from scratch
		' instead of extending an earlier code.
		moddata.ModsFieldType = "9"
		' The type code has a leading "9" and then one character for each field from 1 to
		' imMaxFields. D gives 2, M and R both give 3, N gives 5, and any other letter, including
		' A or an unset entry, gives 1. For example, fields typed R, M, D, N, A give "933251". The
		' result is always imMaxFields + 1 characters long, so character n + 1 describes field n.
		For lField = 1 To moddata.imMaxFields
			' If imMaxFields is below 1 the loop body never runs and ModsFieldType stays "9". If
			' it is smaller than a layout's last index, the columns above it get no character.
			' Select Case compares the whole string, so a type entry longer than one letter also
			' goes to Case Else.
			Select Case moddata.saFType(lField)
				Case "D"
					' D is the only type mapped to 2.
					moddata.ModsFieldType = moddata.ModsFieldType & "2"
				Case "M"
					moddata.ModsFieldType = moddata.ModsFieldType & "3"
				Case "N"
					' N columns, such as Term, ToGo and Row, are the only ones mapped to 5.
					moddata.ModsFieldType = moddata.ModsFieldType & "5"
				Case "R"
					' Rates share code 3 with money, so ModsFieldType alone cannot tell a rate
					' column from a money column; saFType still can.
					moddata.ModsFieldType = moddata.ModsFieldType & "3"
				Case Else
					' Case Else catches A and every letter not listed above. A new type letter
					' added to saFType without its own Case here is coded as 1.
					moddata.ModsFieldType = moddata.ModsFieldType & "1"
			End Select
			
		Next lField
	End Sub
End Module
