' Builds the form's help text and copies the rate and date inputs into the fields the schedule
' code reads. pfunRTB1Text joins formatting markers (cmBold, cmGreen, cmItalic, cmFont08, cmRed)
' with explanatory lines, each ended by smFeed. Which sections appear, and their headings, depends
' on smUSCchoice and on flags such as bmCostBasisAccounting, bmUSCcrossapp and bmUseCostBasis.
' pfunMoveTextToVariables runs pfuntesttextboxes first and changes state only when that check
' returns an empty string. It then sets dEIR, dEIRoverride, samRecord(21) and both date pickers,
' and returns the check string so the caller can tell whether the move happened.
Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


Partial Public Class FormVALREREL70
    Inherits MasterForm

    ''' <summary>
    ''' Read by pfunMoveTextToVariables into dEIR; when its text does not convert to a number,
    ''' dnoterate is used instead.
    ''' </summary>
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Its trimmed caption is used as a help heading, so renaming the button also renames that help
    ''' section.
    ''' </summary>
    Friend WithEvents BtnDisplay As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' A blank entry and an entry that does not convert both leave dEIRoverride at 0.
    ''' </summary>
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' Loaded from samRecord(3) through ShowAnyDate; DP2 is loaded the same way from samRecord(22).
    ''' </summary>
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker

    ''' <summary>
    ''' Fallback value for dEIR when the text in TboxEIRC cannot be converted with CDbl.
    ''' </summary>
    Private dnoterate As Double
    Private dEIR As Double
    ''' <summary>
    ''' Written to samRecord(21) with format "##0", which drops the fraction after rounding, e.g.
    ''' 365.0 becomes "365".
    ''' </summary>
    Private ddaysinyear As Double
    ''' <summary>
    ''' A value of 0 stands for both an empty and an unparsable override box, so the two cases
    ''' cannot be told apart afterwards.
    ''' </summary>
    Private dEIRoverride As Double

    ''' <summary>
    ''' Returns the whole help document as one string, built by appending in display order; each
    ''' section is a bold heading, explanatory lines and a blank smFeed line between sections.
    ''' </summary>
    Private Function pfunRTB1Text() As String

        Dim strb As String

        ' The first line is the title returned by modfunUSCname for the current smUSCchoice, in
        ' bold green.
        strb = cmBold & cmGreen & modfunUSCname(smUSCchoice) & smFeed
        strb = strb & cmItalic & cmFont08 & "     EIR and Effective Rate = Constant Yield Effective Interest Rate" & smFeed
        strb = strb & cmItalic & cmFont08 & "     S/L = Straight Line" & smFeed
        strb = strb & cmItalic & cmFont08 & "     Value = Cost Basis Book Value" & smFeed
        strb = strb & smFeed

        ' The "Cash Basis reporting" banner appears only under cost basis accounting; the same
        ' flag later adds the monthly recognition note and hides the red column D section.
        If bmCostBasisAccounting = True Then
            strb = strb & cmBold & cmGreen & "Cash Basis reporting" & smFeed
        End If
        If bShortFile = True Then
            strb = strb & "Note:  The demo allows all input values to be changed except par." & smFeed
            strb = strb & smFeed
        End If
        ' When bmUSCcrossapp is set, the record ID from samRecord(30) is shown and the wording
        ' says "Modify" rather than "Enter". The input-screen lines are added only when not under
        ' cost basis accounting.
        If bmUSCcrossapp = True Then
            strb = strb & smFeed
            strb = strb & "ID " & samRecord(30) & smFeed
            If bmCostBasisAccounting = False Then
                strb = strb & "being viewed on data input screen." & smFeed
                strb = strb & smFeed
                strb = strb & "Modify data under the Input column as positive values." & smFeed
            End If
        Else
            strb = strb & "Enter data under the Input column as positive values." & smFeed
        End If
        strb = strb & smFeed
        ' Headings here and for Label2, Label4, CB1 and LabelFiscal come from the controls' own
        ' text, so the help always matches the captions on screen.
        strb = strb & cmBold & Trim(BtnDisplay.Text) & smFeed
        strb = strb & "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed
        If bmCostBasisAccounting = True Then
            strb = strb & "     Recognition is on a monthly basis, which ties to the period by which coupon interest is Earned." & smFeed
        End If
        strb = strb & smFeed
        strb = strb & cmBold & Label2.Text & smFeed
        strb = strb & "Calculated by the software using Input column values." & smFeed
        strb = strb & "     Scroll down for more information on how the Effective Rate and Constant Rate are calculated." & smFeed
        strb = strb & smFeed
        strb = strb & cmBold & Label4.Text & smFeed
        strb = strb & "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & smFeed
        strb = strb & smFeed
        strb = strb & cmBold & "Input values" & smFeed
        strb = strb & cmBold & "Par,Face value" & smFeed
        strb = strb & "Face value of instrument in dollars and cents." & smFeed
        strb = strb & smFeed
        strb = strb & cmBold & "Coupon rate" & smFeed
        strb = strb & "The interest rate as of the Begin Date." & smFeed
        strb = strb & "Example: Enter six and three eighths percent as 6.375" & smFeed
        strb = strb & "     Coupon rate can be zero." & smFeed
        strb = strb & smFeed

        ' Chooses the cost line by smUSCchoice. "170" shows issue costs (a positive amount
        ' amortizes as a discount), "270" shows acquisition costs (a positive amount amortizes as
        ' a premium), and every other choice shows Price, where values under 200 are read as a
        ' percent.
        Select Case smUSCchoice

            Case "170"
                strb = strb & cmBold & "Issue costs" & smFeed
                strb = strb & "A positive amount, the normal entry, will be amortized as a discount because it is a reduction to Par.  A negative amount will be amortized as a premium." & smFeed

            Case "270"
                strb = strb & cmBold & "Acquisition costs" & smFeed
                strb = strb & "A positive amount, the normal entry, will be amortized as a premium inasmuch as the instrument cost more than Par.  A negative amount will be amortized as a discount." & smFeed

            Case Else
                strb = strb & cmBold & "Price" & smFeed
                strb = strb & "Can be entered as a percent of Par, such as 98.34 or 102.36.  Or enter as actual $Dollar amount paid, such as 98,340.00 (any value less than 200 is considered to be a percent)." & smFeed

        End Select
        strb = strb & smFeed

        ' "170" titles the start date "Issue Date" and every other choice titles it "Begin Date".
        ' Both branches then append the same pfunModDocUSCYY text, as the other date entries below
        ' do.
        Select Case smUSCchoice

            Case "170"
                'Issue Date
                strb = strb & cmBold & "Issue Date" & smFeed
                strb = strb & "The date amortization is to commence.  Amortization includes this day." & smFeed
                strb = strb & pfunModDocUSCYY()


            Case Else
                'begin date
                strb = strb & cmBold & "Begin Date" & smFeed
                strb = strb & "The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date." & smFeed
                strb = strb & pfunModDocUSCYY()

        End Select
        strb = strb & smFeed


        strb = strb & cmBold & "Maturity Date" & smFeed
        strb = strb & "Interest and Effective Rate are calculated TO, not through, this date." & smFeed
        strb = strb & "     A Maturity Date of the 1st causes deferral recognition to finish as of (through) the previous month." & smFeed


        strb = strb & "A Sale/Early Redemption Date or Call Date will override Maturity Date." & smFeed
        strb = strb & "     Any remaining balance as of the Sale/Early Redemption Date will be recognized in full." & smFeed
        strb = strb & pfunModDocUSCYY()
        strb = strb & smFeed

        strb = strb & cmBold & "Call Date" & smFeed
        strb = strb & "If a Call Date exists and you want the premium or discount to be recognized to the Call Date instead of Maturity Date, enter the Call Date." & smFeed
        strb = strb & smFeed

        ' The Call Price section is included only when bmUseCostBasis is set.
        If bmUseCostBasis = True Then
            strb = strb & cmBold & "Call Price if not Par" & smFeed
            strb = strb & "If a Call Date has been entered, a Call Price other than Par may also be entered." & smFeed
            strb = strb & "If a Call Price exists, the system will determine the difference between Call Price and Par.  The difference will be retained (not amortized or accreted) in the Cost Basis." & smFeed
            strb = strb & "     Can be entered as a percent of Par, such as 98.34 or 102.36.  Or enter as actual $Dollar amount paid, such as 98,340.00 (any value less than 200 is considered to be a percent)." & smFeed
            strb = strb & "     Call Price of 100 means Call is at Par.  Call Price of 0 means Call is at zero and Cost Basis will become zero (no value)." & smFeed
            strb = strb & smFeed
        End If

        strb = strb & cmBold & "Convertible or other new rate date" & smFeed
        strb = strb & "Normally contains a blank value." & smFeed
        strb = strb & "If a Convertible or other new rate exists, the schedule will switch from the Coupon Rate to the new rate as of this date." & smFeed
        strb = strb & pfunModDocUSCYY()
        strb = strb & smFeed

        strb = strb & cmBold & "Convertible or other new rate" & smFeed
        strb = strb & "Normally contains a blank value." & smFeed
        strb = strb & "A Convertible or other new rate requires a Convertible date." & smFeed

        strb = strb & "If a Convertible or other new rate, the schedule will switch from the Coupon Rate to the new rate as of the Convertible date." & smFeed
        ' saFName(39) supplies the column F rate name. The same entry is used in the Column F
        ' section, so both sections stay consistent.
        strb = strb & "     Note:  When using a Convertible or other new rate, see ""Effective Rate"" (below) in order to understand how the system determines Column F, " & saFName(39) & "." & smFeed
        strb = strb & smFeed

        Select Case smUSCchoice

            Case "170"
                strb = strb & cmBold & "Early Call Date" & smFeed

            Case Else
                strb = strb & cmBold & "Sale/Early Redemption Date" & smFeed

        End Select
        strb = strb & "Normally contains a blank value." & smFeed

        strb = strb & "Otherwise, enter a date to cease calculations and recognize the deferred premium or discount balance in full prior to the Maturity (or Call) date." & smFeed
        strb = strb & "     Typically used to evidence the bond was called early, sold or otherwise disposed and remaining balance needs to be recognized that month." & smFeed
        strb = strb & pfunModDocUSCYY()
        strb = strb & smFeed

        strb = strb & cmBold & "Basis" & smFeed
        strb = strb & "     360 = every month has 30 days." & smFeed
        strb = strb & "          Maturity of the 30th = 29 days." & smFeed
        strb = strb & "          Maturity on the 31st = 29 days." & smFeed

        ' Choice "4" gets a single Actual-days line. Every other choice gets separate 365 and 366
        ' lines plus the leap-year rate-change note.
        Select Case smUSCchoice

            Case "4"
                strb = strb & "     Actual = 365 or 366 actual year days." & smFeed

            Case Else
                strb = strb & "     365 = all years have 365 days, no leap day." & smFeed
                strb = strb & "     366 = actual days.  366 in a leap year, otherwise 365." & smFeed
                strb = strb & "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & smFeed

        End Select
        strb = strb & smFeed

        strb = strb & cmBold & CB1.Text & smFeed
        strb = strb & "If checked, schedule provides Quarterly and Annual totals." & smFeed
        strb = strb & smFeed

        strb = strb & cmBold & Trim(LabelFiscal.Text) & smFeed
        strb = strb & "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & smFeed
        strb = strb & "     For calendar year results, set to ""12""" & smFeed
        strb = strb & smFeed

        strb = strb & cmBold & "Column F:  Interest at " & saFName(39) & smFeed
        strb = strb & "If there is no Convertible or other new rate, then " & saFName(39) & " is the Coupon rate." & smFeed
        strb = strb & "     When a Convertible or other new rate is present, the system calculates a " & saFName(39) & ".  For more about how this rate is calculated, see the next section on Effective Rate." & smFeed
        strb = strb & smFeed

        strb = strb & cmBold & "Effective Rate" & smFeed
        ' The Effective Rate explanation is not written here; it is taken from PfunModVALRERELDocF
        ' with key "F02".
        strb = strb & PfunModVALRERELDocF("F02")
        strb = strb & smFeed
        If bmCostBasisRateChangeOkay = True Then
            If bIWasCalledByReports = True Or bmUSCcrossapp = True Then
            End If
        End If

        strb = strb & cmBold & "Notes:" & smFeed

        strb = strb & "Schedule column D" & smFeed
        strb = strb & "Column D, final month recognition as of Maturity or Call Date, is the remaining premium or discount balance, which is not necessarily the difference between columns C and E or, for convertible bonds, columns E and F." & smFeed
        strb = strb & "     Monthly amounts are rounded to the nearest penny.  Column Totals are the sum of monthly rounding.  Because amounts had to be rounded each month, column E Totals may be off by pennies." & smFeed

        strb = strb & "     In such circumstances, the system attempts to increase or decrease column D final month amount in order for columns to foot." & smFeed
        strb = strb & smFeed
        ' The red column D example is added only when not under cost basis accounting. It walks
        ' through a Price of 101 with a Call Price of 104, where the cost basis rises toward the
        ' call price.
        If bmCostBasisAccounting = False Then
            strb = strb & cmBold & cmRed & "Schedule column D   - Red" & smFeed
            strb = strb & "Column D will be red when monthly recognition is the opposite of that which is typically expected from a premium or discount due to having a call price in the opposite direction." & smFeed
            strb = strb & "     Example:  A bond has a Price of 101, a Premium.  And a Call Price of 104." & smFeed
            strb = strb & "     The Cost basis, instead of decreasing as it normally would for a Premium, will be increasing so as to reach the Call Price." & smFeed
            strb = strb & "     The amount being amortized in this example represents the difference between Call Price and Premium." & smFeed
            strb = strb & "            For an investor, if premium amortization is negative (red), income is being earned due to Call Price amortization/recognition being greater than Premium expense." & smFeed

        End If
        strb = strb & smFeed

        Return strb

    End Function

    ''' <summary>
    ''' Returns the validation message from pfuntesttextboxes. An empty result means the textbox
    ''' values were moved into dEIR and dEIRoverride and the pickers were reloaded; a non-empty
    ''' result means nothing was changed.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String

        Dim sCheck As String = ""

        ' Validation must run before any conversion, because the assignments below run only when
        ' no problem is reported.
        sCheck = pfuntesttextboxes()

        If sCheck = "" Then

            'initialize
            bFASBZERORATEOKAY = False

            Try
                ' CDbl raises an error on blank or non-numeric text; the Catch keeps the schedule
                ' usable by falling back to dnoterate.
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                dEIR = dnoterate
            End Try

            ' Stored as text in the record so the day basis travels with the other samRecord
            ' fields.
            samRecord(21) = Format(ddaysinyear, "##0")

            ' Trim makes a box holding only spaces count as blank, which gives dEIRoverride = 0.
            If Trim(TBoxOverride.Text) <> "" Then
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    dEIRoverride = 0
                End Try
                If dEIRoverride < 0 Then
                End If
            Else                'textbox blank
                dEIRoverride = 0
            End If

            Dim s1 As String

            'get value for datepicker from data
            s1 = ShowAnyDate(samRecord(3))

            ' CDate errors are swallowed, so an unreadable stored date leaves DP1 at whatever
            ' value it already held.
            Try
                DP1.Value = CDate(s1)
            Catch
            End Try

            ' Same handling for the second picker: a bad samRecord(22) date keeps DP2's previous
            ' value.
            s1 = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = CDate(s1)
            Catch
            End Try

        End If

        ' The caller needs this string to decide whether to build the schedule or report the
        ' validation problem.
        Return sCheck

    End Function

End Class
