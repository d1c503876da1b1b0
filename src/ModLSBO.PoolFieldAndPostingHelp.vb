' Builds the help text shown for each numbered field of a pool record and for the inputs of the
' monthly posting screen. Each function takes a field number, runs one Select Case branch, and
' joins message lines with smFeed into a single String that it returns. Several texts insert the
' current field captions from saFName, so the wording follows whatever those entries hold. Six
' field numbers take their text from PfunModLSQDocF instead of inline strings. Neither function
' keeps state between calls, so they can be called in any order.
Option Strict Off
Option Explicit On

Partial Module ModLSBO
	
	''' <summary>
	''' Returns help for pool field ifield, which is handled from 1 through 66. Any other number
	''' drops into Case Else, so the result is smFeed alone; for example, ifield = 0 or 67 gives
	''' just that separator.
	''' </summary>
	Function pfunModLSBOFieldHelp(ByVal ifield As Integer) As String
		
		Dim sMessage As String
		
		' Starting from an empty string lets every branch, including the empty Case Else, build
		' its text purely by appending.
		sMessage = ""
		
		' Exactly one branch runs per call. VB Case blocks do not fall through, so each field's
		' text stays independent of its neighbours.
		Select Case ifield
			Case 1
				sMessage = sMessage & "The name of the servicer.  Names must be consistent in order for the Trial Balance report to sort and group multiple pools within the same servicer." & smFeed
				sMessage = sMessage & smFeed
				' The text promises that servicer grouping ignores case but not punctuation.
				' "SMITH" and "Smith" group together, while "Smith." stands apart. The wording
				' should match how the Trial Balance report compares names.
				sMessage = sMessage & "Grouping ignores upper and lower case.  Servicer names ""SMITH"" and ""Smith"" are considered to be the same servicer.  ""SMITH"" and ""Smith."" are not the same because of the ""."" in the latter." & smFeed
				
				'2
			Case 2
				sMessage = sMessage & "Miscellaneous servicer information such as the name and phone number of a contact person." & smFeed
				
				'3
			Case 3
				sMessage = sMessage & "Servicer mailing address street or PO Box number." & smFeed
				
				'4
			Case 4
				sMessage = sMessage & "Servicer city/state." & smFeed
				
				'5
			Case 5
				sMessage = sMessage & "Servicer zip code." & smFeed
				
				'6
			Case 6
				sMessage = sMessage & "A package or pool number to identify a group of loans." & smFeed
				
				'7
			Case 7
				sMessage = sMessage & "A description of the loans comprising this pool." & smFeed
				
				'8
			Case 8
				' Describes a two-character flag. The first character covers the rate (field 21)
				' and the second covers the loan count (field 35). "NN" means neither was updated
				' by import, and "YN" would mean only the rate was.
				sMessage = sMessage & "Indicates whether or not the Loan Count and Pool Rate were updated by Detail Loan records comprising this Pool." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The field consists of two positions:" & smFeed
				sMessage = sMessage & "     If the record was not updated, values will be ""NN""." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "First position:" & smFeed
				' saFName(21) and saFName(35) insert the current captions of those fields, so the
				' message follows any renaming but needs both array entries to be present.
				sMessage = sMessage & "Y=Field 21, " & saFName(21) & ", was updated with Detail loan dollar weighted average rates from the Excel file during the import process." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Second position:" & smFeed
				sMessage = sMessage & "Y=Field 35, " & saFName(35) & ", was updated with Detail loan count during the import process." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is locked out from data entry because it is updated by the system when Detail Loans are imported." & smFeed
				
				'9
			Case 9
				sMessage = sMessage & "The asset account number which was capitalized when this Pool was purchased." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This account number will be credited with remittance principal." & smFeed
				
				'10
			Case 10
				sMessage = sMessage & "The income account number for interest." & smFeed
				sMessage = sMessage & smFeed & "This account number will be credited with:" & smFeed
				sMessage = sMessage & "     Remittance interest." & smFeed
				sMessage = sMessage & "     Monthly accrued interest." & smFeed
				
				'11
			Case 11
				sMessage = sMessage & "The monthly accrual account number." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This account is typically an asset receivable and will be debited for accrued interest amount." & smFeed
				
				'12
			Case 12
				' Field 12 takes its text from PfunModLSQDocF with the key "F33" rather than from
				' inline strings. Fields 21, 27, 32, 35 and 65 do the same with their own keys.
				sMessage = sMessage & PfunModLSQDocF("F33")
				
				'13
			Case 13
				sMessage = sMessage & "A user defined Type code." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Type codes and their descriptions can be maintained in a Description file." & smFeed
				
				'14
			Case 14
				sMessage = sMessage & "A user defined SubType code." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "SubType codes and their descriptions can be maintained in a Description file." & smFeed
				
				'15
			Case 15
				sMessage = sMessage & "The MR report Box number." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Schedule MR codes and descriptions can be maintained in a Description file." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "To exclude a record from appearing on the report, enter ""999"" as the Box number." & smFeed
				
				'16
			Case 16
				sMessage = sMessage & "A two digit State code indicating where loans are located." & smFeed
				sMessage = sMessage & "Ohio = OH" & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & ""
				'17
			Case 17
				sMessage = sMessage & "Schedule MR report Index code." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Index codes and their descriptions can be maintained in a Description file." & smFeed
				
				'18
			Case 18
				sMessage = sMessage & "Section CMR (originally HAL) report Box number, no longer used." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "To exclude a record from appearing on the report, enter ""999"" as the Box number." & smFeed
				
				'19
			Case 19
				sMessage = sMessage & "The date this pool was purchased." & smFeed
				sMessage = sMessage & "For statistical purposes only." & smFeed
				
				'20
			Case 20
				sMessage = sMessage & "Your original Principal Balance portion of this pool which is the funding amount (less any points, fees or interest)." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "If this is a Participation, enter the dollar amount you purchased, NOT the total of loan principal balances." & smFeed
				
				'21
			Case 21
				' Field 21 uses the "F37" text. Fields 8, 22 and 66 also refer to this field, the
				' first two by inserting saFName(21).
				sMessage = sMessage & PfunModLSQDocF("F37")
				
				'22
			Case 22
				' The help states that the accrual rate in Field 66 equals pool rate minus
				' servicing fee. For example, a pool rate of 7.5 and a fee of .25 gives 7.25.
				sMessage = sMessage & "The servicing fee as a percent.  The system will subtract servicing fee from Pool rate to determine and place an Accrual rate in Field 66." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Sample entries:" & smFeed
				sMessage = sMessage & "     1/4%, enter .25" & smFeed
				sMessage = sMessage & "     3/8%, enter .375" & smFeed
				sMessage = sMessage & "     Quarter percent loss, -.25" & smFeed
				sMessage = sMessage & smFeed
				' The cap named here is saFName(21), the pool rate field, so a fee of .25 may not
				' exceed that field's rate.
				sMessage = sMessage & "Servicing fee can not exceed " & saFName(21) & ".  Values will be extended to five decimal places." & smFeed
				
				'23
			Case 23
				sMessage = sMessage & "The percent of the pool you purchased." & smFeed
				sMessage = sMessage & smFeed
				' Entering 100 is shown as being stored to five decimals, 100.00000, matching the
				' five-decimal rule stated for field 22.
				sMessage = sMessage & "For entire ownership, enter 100 which the system will set to 100.00000." & smFeed
				
				'24
			Case 24
				sMessage = sMessage & "The date TO which interest has been paid and reported." & smFeed
				sMessage = sMessage & smFeed
				' Explains the paid-to date as an accrue-from date. The day stays fixed while the
				' month advances with each remittance, so the 1st stays the 1st from month to
				' month.
				sMessage = sMessage & "This field can also be considered an Accrue From date.  It is the actual or average date TO which all mortgagors have made payments.  The dd (day) portion will remain constant whereas the mm (month) will be increased with each Remittance." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "In its simplest form:" & smFeed
				sMessage = sMessage & "A servicer cutoff/remittance date for a record is June 20th." & smFeed
				sMessage = sMessage & "Loans have made their June 1st payment." & smFeed
				sMessage = sMessage & "June 1st payments cover May's interest." & smFeed
				sMessage = sMessage & "The Paid To Date should be June 1st." & smFeed
				sMessage = sMessage & "At the end of June:" & smFeed
				sMessage = sMessage & "Accrued interest will be calculated from June 1st." & smFeed
				sMessage = sMessage & "When spanning more than one month, the Accrual report amortizes a pool over each month using the Pool rate and P&I." & smFeed
				
				'25
			Case 25
				sMessage = sMessage & "The current principal balance of the pool, the dollar amount on your books." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Except when initially setting up a record, this field should not be changed because it is updated during Remittance posting." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Current balance is YOUR balance and the sum of all Current balances should equal the corresponding general ledger asset account balance." & smFeed
				
				'26
			Case 26
				sMessage = sMessage & "Enter ""Y"" to have the system calculate a P&I during the Remittance posting program." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Otherwise, enter ""N"" and also enter a P&I amount in Field 27." & smFeed
				
				'27
			Case 27
				sMessage = sMessage & PfunModLSQDocF("F31")
				
				'28
			Case 28
				sMessage = sMessage & "Enter ""Y"" if the servicer reports Prepaid and Unpaid interest at the Pool Rate level.  If ""Y"", the system will adjust them by the Servicing fee." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Enter ""N"" if Prepaid and Unpaid interest has already been adjusted by the Servicing fee (the amount reported is your portion)." & smFeed
				sMessage = sMessage & smFeed
				' The default rule given is that a blank entry, or a zero in field 22, becomes
				' "N", since with no fee there is nothing to adjust.
				sMessage = sMessage & "If the entered value is blank or Field 22, " & saFName(22) & ", is zero, the system will set this field to ""N""." & smFeed
				
				'29
			Case 29
				sMessage = sMessage & "Enter ""Y"" if the servicer reports Prepaid and Unpaid interest at the Pool Rate level.  If ""Y"", the system will adjust them by Percent% owned." & smFeed
				sMessage = sMessage & "The system will also adjust:" & smFeed
				sMessage = sMessage & "90Day Delinquent Interest" & smFeed
				sMessage = sMessage & "Prepaid and Unpaid Principal" & smFeed
				sMessage = sMessage & "Delinquent 30 Day through 150+ Day Balances" & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Enter ""N"" if Prepaid and Unpaid interest has already been adjusted by Percent% owned (the amount reported is your portion) or Percent% owned is 100." & smFeed
				sMessage = sMessage & smFeed
				' The same rule as field 28, keyed on ownership instead. A blank entry, or 100 in
				' field 23, becomes "N", because full ownership needs no scaling.
				sMessage = sMessage & "If the entered value is blank or Field 23, " & saFName(23) & ", is 100, the system will set this field to ""N""." & smFeed
				
				'30
			Case 30
				sMessage = sMessage & "An IDentification number assigned by the system." & smFeed
				
				'31
			Case 31
				sMessage = sMessage & "Enter ""Y"" to have the Monthly Posting report calculate an accrual from the Paid to date through the end of the selected accrual month." & smFeed
				
				'32
			Case 32
				' Field 32 uses the "F35" text, which field 65 also appends after its own two
				' lines.
				sMessage = sMessage & PfunModLSQDocF("F35")
				
				'33
			Case 33
				' Fields 33 and 12 pair like 26 and 27: "N" requires a maturity date to be entered
				' by hand in field 12.
				sMessage = sMessage & "Enter ""Y"" to have the system calculate a Maturity date during the Remittance posting program." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "If ""N"", a Maturity date must be entered in Field 12." & smFeed
				
				'34
			Case 34
				sMessage = sMessage & "A system generated date which logs when a dollar Remittance was last posted." & smFeed
				
				'35
			Case 35
				' Field 35 uses the "F39" text. Field 8's second flag position names this field as
				' the loan count updated on import.
				sMessage = sMessage & PfunModLSQDocF("F39")
				
				'36
			Case 36
				' Lists the five accepted day-count pairs. A blank entry defaults to 360/360,
				' which treats every month as 30 days.
				sMessage = sMessage & "The numerator and denominator to be used when calculating accruals." & smFeed
				sMessage = sMessage & "Valid entries:" & smFeed
				sMessage = sMessage & "360/360 (if blank, system sets to this value)" & smFeed
				sMessage = sMessage & "365/365 (no leap year day)" & smFeed
				sMessage = sMessage & "366/366 (honors the extra day in a leap year)" & smFeed
				sMessage = sMessage & "360/365" & smFeed
				sMessage = sMessage & "365/360" & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "If no value is in this field, the system will set to 360/360, financial day months of 30 days each." & smFeed
				
				'37
			Case 37
				sMessage = sMessage & "If this pool reprices, enter the first repricing date." & smFeed
				sMessage = sMessage & "Otherwise, leave this field blank." & smFeed
				sMessage = sMessage & smFeed
				' Describes the roll-forward. If the repricing date is 3 months before the posting
				' date and field 38 holds 12, one step moves it to 9 months after the posting
				' date, and that date is saved.
				sMessage = sMessage & "During Monthly Posting, the system verifies the date in this field is greater than the Monthly Posting date.  If less than or equal to the Monthly Posting date, the system ""rolls"" this date forward by adding Field 38, " & saFName(38) & ", until that condition is met and saves the new date in the LSBO Master File and History File." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				sMessage = sMessage & smFeed
				' Fields 37 and 38 require each other, and each text inserts the other's caption
				' through saFName, so both entries must exist.
				sMessage = sMessage & "A date in this field requires a value in Field 38, " & saFName(38) & "." & smFeed
				
				'38
			Case 38
				sMessage = sMessage & "If this pool reprices, enter the frequency in months.  Otherwise, leave this field as zero." & smFeed
				sMessage = sMessage & smFeed
				' The frequency is in months: 12 means annual repricing and 36 means every three
				' years, the step used when rolling field 37 forward.
				sMessage = sMessage & "Annual repricing would be 12.  Every three years, 36." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "During Monthly Posting, the system verifies the date in Field 37, " & saFName(37) & ", is greater than the Monthly Posting date.  If less than or equal to the Monthly Posting date, the system ""rolls"" the date forward by adding the value in this field until that condition is met and saves the new date in the LSBO Master File and History File." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "A value in this field requires a date in Field 37, " & saFName(37) & "." & smFeed
				
				'39
			Case 39
				sMessage = sMessage & "If this pool reprices, enter the dollar weighted average lifetime cap.  Otherwise, leave this field as zero." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls on various regulatory reports." & smFeed
				
				'40
			Case 40
				sMessage = sMessage & "If this pool reprices, enter the margin.  Otherwise, leave this field as zero." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				
				'41
			Case 41
				sMessage = sMessage & "If this pool reprices, enter the periodic rate cap.  Otherwise, leave this field as zero." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				
				'42
			Case 42
				sMessage = sMessage & "If this pool reprices, enter the periodic rate floor.  Otherwise, leave this field as zero." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				
				'43
			Case 43
				sMessage = sMessage & "If this pool reprices, enter the lifetime rate floor.  Otherwise, leave this field as zero." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				
				'44
			Case 44
				sMessage = sMessage & "Enter ""Y"" if this is an ARM or MBS pool.  Otherwise, enter ""N""." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				
				'45
			Case 45
				sMessage = sMessage & "If this pool is insured by FHA/VA, enter the percentage amount of coverage.  Otherwise, leave this field zero." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The value in this field determines which category the record falls within on various regulatory reports." & smFeed
				
				'46
			Case 46
				sMessage = sMessage & "The total count of all delinquent loans in this pool." & smFeed
				sMessage = sMessage & smFeed
				' Field 46 is described as the sum of the count fields 48, 50, 52, 54 and 56. For
				' example, counts of 2, 1, 0, 0 and 1 give 5.
				sMessage = sMessage & "This field value is generated by the system as the sum of delinquent counts entered into fields 48, 50, 52, 54, and 56." & smFeed
				' This extra separator, together with the one added after the Select, leaves texts
				' 46 and 47 ending in three smFeeds, where most texts end in two.
				sMessage = sMessage & smFeed
				
				'47
			Case 47
				sMessage = sMessage & "The total principal dollar amount of all delinquent loans in this pool." & smFeed
				sMessage = sMessage & smFeed
				' Field 47 is described as the sum of the dollar fields 49, 51, 53, 55 and 57, the
				' odd-numbered partners of the counts above.
				sMessage = sMessage & "This field value is generated by the system as the sum of delinquent amounts entered into fields 49, 51, 53, 55, and 57." & smFeed
				sMessage = sMessage & smFeed
				
				'48
			Case 48
				sMessage = sMessage & "The count of 30 day delinquent loans in this pool." & smFeed
				
				'49
			Case 49
				sMessage = sMessage & "The principal dollar amount of 30 day delinquent loans in this pool." & smFeed
				
				'50
			Case 50
				sMessage = sMessage & "The count of 60 day delinquent loans in this pool." & smFeed
				
				'51
			Case 51
				sMessage = sMessage & "The principal dollar amount of 60 day delinquent loans in this pool." & smFeed
				
				'52
			Case 52
				sMessage = sMessage & "The count of 90 day delinquent loans in this pool." & smFeed
				
				'53
			Case 53
				sMessage = sMessage & "The principal dollar amount of 90 day delinquent loans in this pool." & smFeed
				
				'54
			Case 54
				sMessage = sMessage & "The count of 120 day delinquent loans in this pool." & smFeed
				
				'55
			Case 55
				sMessage = sMessage & "The principal dollar amount of 120 day delinquent loans in this pool." & smFeed
				
				'56
			Case 56
				sMessage = sMessage & "The count of 150 or more day delinquent loans in this pool." & smFeed
				
				'57
			Case 57
				sMessage = sMessage & "The principal dollar amount of 150 or more day delinquent loans in this pool." & smFeed
				
				'58
			Case 58
				' The edit-log date covers the whole delinquency block, fields 48 through 57, but
				' not the totals in 46 and 47.
				sMessage = sMessage & "A system generated date logging when a Delinquent field 48 through 57 was edited." & smFeed
				
				'59
			Case 59
				sMessage = sMessage & "Any unpaid interest on the last servicer report.  This represents interest which is still owed to you with respect to the Paid to Date for the entire Pool." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is normally updated by the system during Remittance posting." & smFeed
				
				'60
			Case 60
				sMessage = sMessage & "Any prepaid interest on the last servicer report.  This represents interest which has been paid in advance of the Paid to Date for the entire Pool." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Prepaid interest is unearned interest and the Accrual will be reduced accordingly." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is normally updated by the system during Remittance posting." & smFeed
				
				'61
			Case 61
				sMessage = sMessage & "Any disputed interest based on servicer reports.  A disputed amount may cover one servicing report or several reports." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "The Remittance posting program calculates how much interest is due to you.  It is likely the calculated amount will differ from the reporting amount.  If only pennies, the Disputed amount can be zeroed." & smFeed
				sMessage = sMessage & smFeed
				' The sign is kept. For example, a disputed amount of -12.50 lowers the monthly
				' accrual by 12.50, and +12.50 raises it.
				sMessage = sMessage & "A positive or negative amount in this field is mathematically added to the monthly accrual." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is normally updated by the system during Remittance posting." & smFeed
				
				'62
			Case 62
				sMessage = sMessage & "Delinquent interest amount of 90 days or more on the last servicer report." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "Some regulatory authorities require delinquent interest of 90 days or more to be reported as same AND excluded from earnings.  A value in this field will reduce Net Accrual." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is normally updated by the system during Remittance posting." & smFeed
				
				'63
			Case 63
				sMessage = sMessage & "Unpaid principal amount on the last servicer report.  This represents principal which is still owed to you with respect to the Paid to Date for the entire Pool." & smFeed
				sMessage = sMessage & smFeed
				' Shows how the interest base is reduced. A current balance of 100,000 with unpaid
				' principal of 2,000 at 50 percent owned gives a base of 99,000.
				sMessage = sMessage & "When the Remittance posting program calculates interest due, the system reduces Current Balance by Unpaid Principal (adjusted by %Owned, if applicable) because the borrower's unpaid principal portion of a payment is typically excluded from subsequent interest calculations in order to adhere to the amortization schedule." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is normally updated by the system during Remittance posting." & smFeed
				
				'64
			Case 64
				sMessage = sMessage & "Any prepaid principal on the last servicer report.  This represents principal which has been paid in advance with respect to the Paid to Date for the entire Pool." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "When the Remittance posting program calculates interest due, the system increases Current Balance by Unpaid Principal (adjusted by %Owned, if applicable)." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "This field is normally updated by the system during Remittance posting." & smFeed
				
				'65
			Case 65
				sMessage = sMessage & "The net accrual being booked to income." & smFeed
				sMessage = sMessage & "     This amount will be reversed if the Reverse Accrual report is run." & smFeed
				sMessage = sMessage & smFeed
				' Field 65 appends its own two lines first and then the same "F35" text shown for
				' field 32.
				sMessage = sMessage & PfunModLSQDocF("F35")
				
				'66
			Case 66
				' Field 66 restates the rule from field 22's help: rate in field 21 minus fee in
				' field 22.
				sMessage = sMessage & "The rate at which interest accruals will be calculated.  This field is set by the system and is Field 21, Package rate, minus Field 22, Service fee." & smFeed
				
			' An empty branch adds nothing, so unknown field numbers return only the trailing
			' separator.
			Case Else
				
		End Select
		
		' Every result gets this closing separator, whether a branch matched or not, so each
		' message ends with an empty line after its last sentence.
		sMessage = sMessage & smFeed
		
		' The value is returned by assigning to the function name, the classic VB form, instead of
		' using Return.
		pfunModLSBOFieldHelp = sMessage
		
	End Function
	
	''' <summary>
	''' Returns help for the monthly posting inputs, handled only for ifield 2, 3 and 4. Any other
	''' number, including 1, returns the "Can't find" text.
	''' </summary>
	Function pfunModLSBOPostingHelp(ByVal ifield As Integer) As String
		
		'monthly posting
		Dim sMessage As String
		' Every result begins with cmBold, cmFont12 and cmGreen ahead of its title line. This
		' includes the "Can't find" result, which field help does not have.
		sMessage = cmBold & cmFont12 & cmGreen
		
		Select Case ifield
			Case 2
				' Each posting branch writes a title line first and then one or more description
				' lines.
				sMessage = sMessage & "Interest Received" & smFeed
				sMessage = sMessage & "The total amount of interest received." & smFeed
				
			Case 3
				sMessage = sMessage & "TOTAL Principal Received" & smFeed
				sMessage = sMessage & "All principal, including payments, paydowns and payoffs." & smFeed
				
			Case 4
				sMessage = sMessage & "Payoff/Paydown Principal" & smFeed
				' Payoff principal is a part of total principal, so it should not be larger than
				' the amount entered in case 3.
				sMessage = sMessage & "Any portion of TOTAL Principal Received that was over and above normal payments." & smFeed
				sMessage = sMessage & smFeed
				sMessage = sMessage & "If Field 26, " & saFName(26) & " = ""Y""" & smFeed
				sMessage = sMessage & "and/or " & saFName(33) & " = ""Y""," & smFeed
				sMessage = sMessage & "the system calculates the P&I and the Maturity Date using the principal portion of normal payments, which is TOTAL Principal Received minus Payoff/Paydown Principal." & smFeed
				
			Case Else
				' The fallback still carries the formatting prefix and ends with one smFeed.
				sMessage = sMessage & "Can't find" & smFeed
				
		End Select
		
		' Unlike field help, no closing separator is added here, so each result ends with the last
		' smFeed of its branch.
		pfunModLSBOPostingHelp = sMessage
		
	End Function
End Module
