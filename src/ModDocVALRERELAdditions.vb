' Fills slots 31 to 75 of four parallel field arrays (name, short name, width, type letter) with
' extra bond columns. It then appends one digit per slot, from 31 up to imMaxFields, onto
' ModsFieldType. There are two layouts. The general one makes slots 55 and 70 depend on
' bmVALREREL574. The RETRO one agrees with it on slots 31 to 54 and 56 to 69 but redefines 55 and
' 70 to 75. Both write the same array entries and the same code string, so whichever runs last
' decides the slot values, and running one after the other appends a second run of digits.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module ModDocVALREREL
	
	
	''' <summary>
	''' Builds the general extra-field layout. Each slot is filled in the same order: name, short
	''' name, width, then type letter. The short name is copied from the name, so any change to the
	''' name has to come before that copy. The type letters set here decide the digits the closing
	''' loop appends.
	''' </summary>
	Friend Sub modsubInitializeExtraBondFields()

        'Write out the fields:

        Dim e As Integer
        ' Slots are numbered by explicit assignment to e rather than by a loop, so a new field
        ' needs an unused slot number; the closing loop picks up any slot up to imMaxFields.
        e = 31
        saFName(e) = "EarlyMatDate"
        ' Slot 31 is the only slot whose short name differs from its full name; every other slot
        ' copies the name.
        saShortFName(e) = "EMD"
        ' Widths follow a pattern in both layouts: 10 for dates and rates, 16 for money amounts,
        ' 40 for the longer text fields, with a few narrow fields such as slot 57 (2), slot 63 (1)
        ' and, in the RETRO layout, slot 72 (3).
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 32
        saFName(e) = "RowHeader"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 40
        saFType(e) = "A"
        e = 33
        saFName(e) = "OriginalCarryBal"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        ' Type M and type R both become code 3 in the closing loop, so the code string alone
        ' cannot tell a rate from an amount; only saFType keeps that difference.
        saFType(e) = "M"
        e = 34
        saFName(e) = "OriginalEIR"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "R"
        e = 35
        saFName(e) = "Open"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"

        e = 36
        saFName(e) = "GainOnSale"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 37
        saFName(e) = "New Rate Date"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 38
        saFName(e) = "New Rate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "R"
        e = 39
        saFName(e) = "Constant Rate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "R"
        e = 40
        saFName(e) = "Original Rate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "R"
        e = 41
        saFName(e) = "Group"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 40
        saFType(e) = "A"
        e = 42
        saFName(e) = "CurrentPar"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 43
        saFName(e) = "Call Date"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 44
        saFName(e) = "Call Price"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 45
        saFName(e) = "PurchasedInterest"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 46
        saFName(e) = "SaleProceeds"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 47
        saFName(e) = "CashInterestYTD"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 48
        saFName(e) = "IndexName"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 40
        saFType(e) = "A"


        e = 49
        ' The comma belongs to the field name itself, and the short name copies it unchanged.
        saFName(e) = "BaseRate,ColE"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "R"
        e = 50
        saFName(e) = "Method"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 40
        saFType(e) = "A"
        e = 51
        saFName(e) = "MerchantRenewalMostDistantMatDate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 52
        saFName(e) = "OriginalMatDate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 53
        saFName(e) = "OID-IssueDate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"

        e = 54
        saFName(e) = "OID-IssuePrice"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"

        e = 55
        saFName(e) = "OID-ThisPeriod"
        ' Only the name changes under bmVALREREL574. The length of 5 and type "A" stay the same for
        ' both names.
        If bmVALREREL574 Then saFName(e) = "SL-Straight Line"
        ' Copying after the conditional assignment makes the short name follow whichever name slot
        ' 55 ended with.
        saShortFName(e) = saFName(e)
        iaFLen(e) = 5
        saFType(e) = "A"

        e = 56 'IMPORT COUPONS SECTION's due date:
        ' The letter-and-parenthesis prefix on slots 56 and 57 is part of the stored name and
        ' carries into the short name as well.
        saFName(e) = "R) Imported Coupon Due Date"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 57
        saFName(e) = "S) CouponPayFrequency"
        saShortFName(e) = saFName(e)
        ' The pay-frequency field is stored as text type A with width 2, so it maps to code 1
        ' rather than a numeric code.
        iaFLen(e) = 2
        saFType(e) = "A"
        e = 58
        saFName(e) = "Purchased Interest Remaining"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"


        e = 59
        saFName(e) = "Finalized Date"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 60
        saFName(e) = "Finalized Reason"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        e = 61
        saFName(e) = "Next Coupon Due Date"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 62
        saFName(e) = "Accrual Thru Last Month"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 63
        saFName(e) = "Skip first Due date"
        saShortFName(e) = saFName(e)
        ' Single-character text field of width 1, giving code 1.
        iaFLen(e) = 1
        saFType(e) = "A"
        e = 64
        saFName(e) = "Market Quote, col V"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        e = 65
        saFName(e) = "Market Result, col W"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        e = 66
        saFName(e) = "Market Sort/ST col X"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        e = 67
        saFName(e) = "OIDfirstMonthReduction"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 16
        saFType(e) = "M"
        e = 68
        ' VB string literals have no escape sequences, so the backslashes are stored as ordinary
        ' characters in the name.
        saFName(e) = "Partial call interest accrual reversals with 0.00\0.00\0.00 ....."
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        e = 69
        saFName(e) = "T if ever had interest accrual reversal"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        e = 70
        saFName(e) = "Import Row #"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "A"
        ' The field type is set last here, so under bmVALREREL574 the loop below appends code 5 for
        ' this slot instead of 1.
        If bmVALREREL574 Then saFType(e) = "N"
        e = 71
        saFName(e) = "Original Convertible Date"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 72
        saFName(e) = "Original Convertible Rate"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "R"

        e = 73
        saFName(e) = "Import Begin Date C or D"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"
        e = 74
        saFName(e) = "Import Begin Date for D"
        saShortFName(e) = saFName(e)
        iaFLen(e) = 10
        saFType(e) = "D"

        e = 75
        saFName(e) = "SUBGROUP subtotal description"
        saShortFName(e) = saFName(e)
        ' Slot 75 is the last slot set here; any slot the loop visits above 75 keeps whatever
        ' values the arrays already held.
        iaFLen(e) = 40
        saFType(e) = "A"

        ' Appends one digit per slot, in slot order from 31 up to imMaxFields, onto whatever
        ' ModsFieldType already holds; the string is not cleared here. Example: slots 31 to 35 are
        ' D, A, M, R, A, giving 2, 1, 3, 3, 1 and appending 21331. Slots 70 to 75 give 123221, or
        ' 523221 when bmVALREREL574 has changed slot 70 to N.
        For e = 31 To imMaxFields
            Select Case saFType(e)
                Case "D"
                    ModsFieldType = ModsFieldType & "2"
                Case "M"
                    ModsFieldType = ModsFieldType & "3"
                Case "N"
                    ModsFieldType = ModsFieldType & "5" 'Number is handled SQLite\INTEGER
                Case "R"
                    ModsFieldType = ModsFieldType & "3"
                ' Any letter not listed, such as A, falls through to code 1.
                Case Else
                    ModsFieldType = ModsFieldType & "1"
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Builds the RETRO part 2 layout over the same slots 31 to 75. Slot 55 here is a 16-wide money
    ''' field whose name does not depend on bmVALREREL574. Slots 70 to 75 carry yield, fee, term and
    ''' payment-schedule fields in place of the convertible and import-date fields. Because it
    ''' overwrites the same array entries, calling it after the general layout replaces those slots.
    ''' </summary>
    Friend Sub modsubUSCFASBaddRETROFieldnames()

        'RETRO part 2:  these are only exported during export to Bonds file when part 2 is switched on

        'For the retro part 2, we need early mat date, Realized gain/loss on CALLS
        'We need a note that declares the bond as ROW or GROUP 
        'original amt purchased/issued - carrying value
        'Original EIR is acutally ColN not the original EIR in Schedule 1 step 3
        'Add open position when everything is reversed -

        igo = 31
        ' igo is not a local of this sub, so its value persists outside it; after the closing loop
        ' it holds imMaxFields + 1 when imMaxFields is at least 31.
        saFName(igo) = "EarlyMatDate"
        ' As in the general layout, slot 31 alone gets the short name EMD.
        saShortFName(igo) = "EMD"
        iaFLen(igo) = 10
        saFType(igo) = "D"

        igo = 32
        saFName(igo) = "RowHeader"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 40
        saFType(igo) = "A"

        igo = 33
        saFName(igo) = "OriginalCarryBal"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 34
        saFName(igo) = "OriginalEIR"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"
        igo = 35
        saFName(igo) = "Open"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"

        igo = 36
        saFName(igo) = "GainOnSale"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 37
        saFName(igo) = "New Rate Date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 38
        saFName(igo) = "New Rate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"
        igo = 39
        saFName(igo) = "Constant Rate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"
        igo = 40
        saFName(igo) = "Original Rate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"
        igo = 41
        saFName(igo) = "Group"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 40
        saFType(igo) = "A"
        igo = 42
        saFName(igo) = "CurrentPar"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 43
        saFName(igo) = "Call Date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 44
        saFName(igo) = "Call Price"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 45
        saFName(igo) = "PurchasedInterest"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 46
        saFName(igo) = "SaleProceeds"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 47
        saFName(igo) = "CashInterestYTD"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 48
        saFName(igo) = "IndexName"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 40
        saFType(igo) = "A"
        igo = 49
        saFName(igo) = "BaseRate,ColE"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"

        igo = 50
        saFName(igo) = "Method"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 40
        saFType(igo) = "A"
        igo = 51
        saFName(igo) = "MerchantRenewalMostDistantMatDate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 52
        saFName(igo) = "OriginalMatDate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 53
        saFName(igo) = "OID-IssueDate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"

        igo = 54
        saFName(igo) = "OID-IssuePrice"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"

        igo = 55
        ' Unlike the general layout, slot 55 keeps one name whatever bmVALREREL574 is, and as a
        ' 16-wide money field it yields code 3 instead of 1.
        saFName(igo) = "OID-ThisPeriod"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"

        igo = 56 'IMPORT COUPONS SECTION's due date:
        saFName(igo) = "R) Imported Coupon Due Date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 57
        saFName(igo) = "S) CouponPayFrequency"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 2
        saFType(igo) = "A"
        igo = 58
        saFName(igo) = "Purchased Interest Remaining"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"


        igo = 59
        saFName(igo) = "Finalized Date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 60
        saFName(igo) = "Finalized Reason"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"
        igo = 61
        saFName(igo) = "Next Coupon Due Date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "D"
        igo = 62
        saFName(igo) = "Accrual Thru Last Month"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 63
        saFName(igo) = "Skip first Due date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 1
        saFType(igo) = "A"
        igo = 64
        saFName(igo) = "Market Quote, col V"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"
        igo = 65
        saFName(igo) = "Market Result, col W"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"
        igo = 66
        saFName(igo) = "Market Sort/ST col X"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"
        igo = 67
        saFName(igo) = "OIDfirstMonthReduction"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"
        igo = 68
        saFName(igo) = "Partial call interest accrual reversals with 0.00\0.00\0.00 ....."
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"
        igo = 69
        saFName(igo) = "T if ever had interest accrual reversal"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"

        igo = 70
        ' Slots 70 and 71 hold rates here, so both yield code 3, where the general layout yields 1
        ' (or 5) and 2.
        saFName(igo) = "Annual Yield" 'IN CORP, WAS = "Original Convertible Date"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"
        igo = 71
        saFName(igo) = "Fee %" 'IN CORP, WAS = "Original Convertible Rate"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "R"

        igo = 72
        ' Term is the only slot in this layout typed N, giving code 5. Its short name is set as a
        ' literal that equals the name.
        saFName(igo) = "Term"
        saShortFName(igo) = "Term"
        iaFLen(igo) = 3
        saFType(igo) = "N"

        igo = 73
        ' Slots 73 and 74 are text type A with width 10, so each yields code 1 even though the
        ' names describe dot-separated lists.
        saFName(igo) = "Scheduled Payments separated by dots"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"


        igo = 74
        saFName(igo) = "Actual payments separated by dots"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 10
        saFType(igo) = "A"

        igo = 75
        ' Slot 75 here is money (code 3), where the general layout has a 40-wide text field (code
        ' 1).
        saFName(igo) = "Schedule Adjustment Amount"
        saShortFName(igo) = saFName(igo)
        iaFLen(igo) = 16
        saFType(igo) = "M"

        ' Uses the same mapping as the general layout's loop and likewise appends without
        ' clearing. Slots 70 to 75 here are R, R, N, A, A, M, appending 335113. Slots 31 to 69
        ' give the same digits as the general layout, except slot 55, which gives 3 instead of 1.
        For igo = 31 To imMaxFields
            Select Case saFType(igo)
                Case "D"
                    ModsFieldType = ModsFieldType & "2"
                Case "M"
                    ModsFieldType = ModsFieldType & "3"
                Case "N"
                    ModsFieldType = ModsFieldType & "5" 'Number is handled SQLite\INTEGER
                Case "R"
                    ModsFieldType = ModsFieldType & "3"
                Case Else
                    ModsFieldType = ModsFieldType & "1"
            End Select


        Next

    End Sub
    
End Module
