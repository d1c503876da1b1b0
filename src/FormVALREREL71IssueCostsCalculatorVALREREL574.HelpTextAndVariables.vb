' Builds the formatted help text for the calculator screen and copies checked screen input into
' the form's working variables. pfunRTB1Text joins format codes such as cmBold and cmItalic with
' smFeed separators and picks its sections from the record type in samRecord(64) ("D", "C" or
' "N"), the cross-application and report flags, and which controls are visible.
' pfunMoveTextToVariables calls pfuntesttextboxes first and changes state only when that returns
' an empty string. It then parses the EIR and override boxes, stores the day basis in
' samRecord(21) and sets both date pickers from the record. The three Double fields are shared
' between these steps, with dnoterate serving as the fallback for dEIR.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
    Inherits MasterForm

    '   VALREREL-71 EIR amortization process
    Dim dnoterate As Double
    ''' <summary>
    ''' Set from TboxEIRC in pfunMoveTextToVariables; takes the value of dnoterate when that box
    ''' does not parse as a number.
    ''' </summary>
    Dim dEIR As Double
    ''' <summary>
    ''' Zero here stands both for a blank override box and for text that does not parse as a number.
    ''' </summary>
    Dim dEIRoverride As Double

    ''' <summary>
    ''' Its trimmed caption is used as a help heading when the screen is not in cross-application
    ''' mode.
    ''' </summary>
    Friend WithEvents BtnDisplay As Button


    ''' <summary>
    ''' Returns one string in which format codes and smFeed mark styling and line breaks. Sections
    ''' are chosen by record type, mode flags and control visibility, and some headings are read
    ''' from live control captions.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        ' This default heading is replaced outright for "D" records, so anything built before that
        ' point is discarded.
        Dim smy As String = cmBold & cmGreen & ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed

        If samRecord(64) = "D" Then
            smy = cmBold & cmGreen & "Interest calculation and payment schedules for " & ModDocVALREREL.sDebt & " issuers" & smFeed
        End If
        smy = smy & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed


        ' bmUSCisHotKeyStart is forced to True only while the start-up text is fetched and is
        ' restored afterwards. Its earlier value is therefore unchanged when this function
        ' returns.
        If bmMarketing = False And qfunTrialDemo() = False Then
            Dim mbStart As Boolean = bmUSCisHotKeyStart
            bmUSCisHotKeyStart = True
            smy = smy & qfunUSCRTB2StartUpText()
            smy = smy & smFeed
            bmUSCisHotKeyStart = mbStart
        End If

        ' The demo note is added only for short files whose record type is not "D".
        If bShortFile AndAlso samRecord(64) <> "D" Then
            smy = smy & "Note:  The demo allows all input values to be changed except " & ModDocVALREREL.sDebt & "." & smFeed
            smy = smy & smFeed
        End If


        ' Adds record details when the screen serves another application or was opened from
        ' reports. The Excel row comes from samRecord(52).
        If ModDocVALREREL.bmUSCcrossapp = True Or bIWasCalledByReports = True Then

            smy = smy & smFeed
            smy = smy & "Excel row number " & samRecord(52) & smFeed
            If samRecord(64) = "D" Then
                smy = smy & cmBold & samRecord(30) & smFeed
                smy = smy & ModDocVALREREL.sDebt & " reductions and interest calculations." & smFeed
                If TboxPayment.Visible = True Then
                    ' These lines appear only while the payment box is visible.
                    smy = smy & cmItalic & "     The second " & ModDocVALREREL.sDebt & " amount can not be changed and will automatically become the first " & ModDocVALREREL.sDebt & " amount inasmuch as this screen displays Interest calculations." & smFeed
                    smy = smy & cmItalic & "     To use this Calculator and change all values:  On the Import screen click ""File, Calculator""." & smFeed
                End If

                If samRecord(31) <> "" Then
                    smy = smy & "Early Payoff Date: " & ShowAnyDate(samRecord(31)) & smFeed
                End If
            Else
                smy = smy & cmBold & samRecord(30) & " for" & smFeed
                smy = smy & cmBold & samRecord(65) & smFeed
                ' Reached only for records that are not "D". A "C" record also gets an Action
                ' Date, and a blank samRecord(51) is shown as "Same".
                Select Case samRecord(64)
                    Case "D", "N"
                        smy = smy & "Begin Date: " & ShowAnyDate(samRecord(73)) & smFeed 'start date as of date
                    Case "C"
                        smy = smy & "Setup Date: " & ShowAnyDate(samRecord(73)) & smFeed 'start date as of date
                        If samRecord(51) = "" Then
                            smy = smy & "Action Date: Same" & smFeed
                        Else
                            smy = smy & "Action Date: " & ShowAnyDate(samRecord(51)) & smFeed
                        End If
                End Select
                ' When an early payoff date exists, samRecord(60) is appended with no feed after
                ' it. Otherwise a non-empty value gets the Column J suffix and a feed.
                If samRecord(31) <> "" Then
                    smy = smy & samRecord(60)
                Else
                    If samRecord(60) <> "" Then
                        smy = smy & samRecord(60) & " in Excel file Column J" & smFeed
                    End If
                End If
            End If
        End If

        ' For straight-line records the reason is picked in this order: the global straight-line
        ' flag, then the small-amount flag (only when samRecord(53) is empty), then the record
        ' code. For example, record type "C" prints Code "CS".
        If samRecord(64) <> "D" Then
            If samRecord(55) = "SL" Then
                If bmUseStraightLineForAll = True Then
                    smy = smy & "Note:  Amoritzation is Straight Line because File ""Y-UseStraightLine.txt"" contains a ""T"", instructing the system to use Straight Line for ALL C" &
                        " and N records." & smFeed
                Else
                    If bmStraightLineDueToSmallAmount = True And samRecord(53) = "" Then
                        smy = smy & "Note:  Amortization is Straight Line Method because amount is too small to use GAAP." & smFeed
                    Else
                        smy = smy & "Note:  Excel Row " & samRecord(52) & ", Column A Code """ & samRecord(64) & "S"", instructs the system to use Straight Line Amortization." & smFeed
                    End If
                End If
            End If
        End If
        smy = smy & smFeed

        ' Cross-application mode shows only the Excel instruction. Otherwise the button caption
        ' and the F7 hint are shown.
        If ModDocVALREREL.bmUSCcrossapp = True Then
            smy = smy & "Click ""Populate Excel"" icon to send schedule to Excel." & smFeed
            smy = smy & smFeed
        Else
            smy = smy & cmBold & Trim(BtnDisplay.Text) & smFeed
            smy = smy & "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere.  Populate Excel." & smFeed
            smy = smy & smFeed
        End If

        smy = smy & smFeed

        smy = smy & cmBold & ModDocVALREREL.sDebt & smFeed
        smy = smy & "Total to be repaid." & smFeed
        smy = smy & smFeed

        smy = smy & cmBold & "Interest rate" & smFeed
        smy = smy & "The interest rate as of the Begin Date." & smFeed
        smy = smy & "Example: Enter six and three eighths percent as 6.375" & smFeed
        smy = smy & "     Interest rate can be zero." & smFeed
        smy = smy & smFeed

        ' Record types other than "D", "C" and "N" add only the trailing blank line here.
        If TboxPayment.Visible = True Then
            'Payment remaining
            Select Case samRecord(64)
                Case "D"
                    smy = smy & cmBold & LabelPayment.Text & smFeed
                    smy = smy & "for the " & ModDocVALREREL.sDebt & " record, this amount will always equal (be changed to) " & ModDocVALREREL.sDebt & " amount." & smFeed
                    smy = smy & "     Can only be changed on this screen when viewing a Cost, Premium or Discount." & smFeed
                Case "C"
                    smy = smy & cmBold & LabelPayment.Text & smFeed
                    smy = smy & ModDocVALREREL.sDebt & " amount plus Costs." & smFeed
                    smy = smy & cmItalic & "for a premium or discount, enter Cash Proceeds)" & smFeed
                Case "N"
                    smy = smy & cmBold & LabelPayment.Text & smFeed
                    smy = smy & ModDocVALREREL.sDebt & " plus a premium or minus a discount." & smFeed
            End Select
            smy = smy & smFeed
        End If

        smy = smy & cmBold & "Begin Date" & smFeed
        smy = smy & "The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date." & smFeed
        ' The same year-entry text from pfunModDocUSCYY follows both the Begin and the Maturity
        ' date sections.
        smy = smy & ModDocVALREREL.pfunModDocUSCYY()
        smy = smy & smFeed

        smy = smy & cmBold & "Maturity Date" & smFeed
        smy = smy & "Interest and Effective Rates are calculated TO, not through, this date." & smFeed
        smy = smy & "     A Maturity Date of the 1st causes deferral recognition to finish as of (through) the previous month." & smFeed
        smy = smy & "An Early Payoff Date will override Maturity Date." & smFeed
        smy = smy & "     Any remaining premium or discount balance as of the Early Redemption Date will be recognized in full." & smFeed
        smy = smy & ModDocVALREREL.pfunModDocUSCYY()
        smy = smy & smFeed


        smy = smy & cmBold & TBoxCallDate.Text & smFeed
        smy = smy & "If " & ModDocVALREREL.sDebt & " balance drops to zero prior to Maturity Date, enter an Early Payoff date." & smFeed
        smy = smy & smFeed

        ' The interest due date and payments-per-year sections apply only to "D" records.
        If samRecord(64) = "D" Then
            smy = smy & cmBold & "Any interest payment due date" & smFeed
            smy = smy & "Can be blank." & smFeed
            smy = smy & "Otherwise, this is any interest payment date whether it be the first payment, most recent or next due (the system will move this date forward and backward accordingly)." & smFeed
            smy = smy & "     Can also be an ""Accrue from"" date if payments per year are zero." & smFeed
            smy = smy & "If a interest due date and interest payments per year exist," & smFeed
            smy = smy & "     the system will calculate estimated interest payment amounts and display them on the schedule." & smFeed
            smy = smy & "If the first due date payment is to be skipped, enter the due date followed by S" & smFeed
            smy = smy & "     Example:  6/1/yyyyS instructs the system to Skip the first June payment and accrue and include all interest from the Begin Date until the next payment due date." & smFeed
            smy = smy & cmRed & cmBold & "NOTE:" & smFeed
            smy = smy & "Interest payment amounts calculated by the software will likely vary to some degree from actual payments, often due to the software rounding interest on a monthly basis." & smFeed
            smy = smy & "     This schedule should not be used for tax, income or other purposes when actual cash receipts need be reported.  For cash reporting purposes, refer to statements provided by the entity responsible for cash activity." & smFeed
            smy = smy & smFeed

            smy = smy & cmBold & "Interest payments per year" & smFeed
            smy = smy & "If a due date exists, this is the number of payments paid each year.  Monthly payments would be 12.  Every 6 months would be 2." & smFeed
            smy = smy & "Requires ""Any interest payment date""):" & smFeed
            smy = smy & "     1 = Annual payments" & smFeed
            smy = smy & "     2 = Every 6 months" & smFeed
            smy = smy & "     3 = Every 4 months" & smFeed
            smy = smy & "     4 = Quarterly" & smFeed
            smy = smy & "     6 = Every 2 months" & smFeed
            smy = smy & "     12 = Monthly" & smFeed
            smy = smy & "     0 payments per year" & smFeed
            smy = smy & "     interest payment date can also act as an ""Accrue from"" date, in which case payments per year should be 0.  The system will calculate how much interest has Accrued from the Due date.  Typically used when payment frequencies are of an unusual nature." & smFeed
            smy = smy & smFeed
        End If


        smy = smy & cmBold & "Basis" & smFeed
        smy = smy & "     360 = every month has 30 days." & smFeed
        smy = smy & "          Maturity of the 30th = 29 days." & smFeed
        smy = smy & "          Maturity on the 31st = 29 days." & smFeed
        ' A choice of "4" shows only the Actual basis line. Every other choice shows the 365 and
        ' 366 lines and the leap-year note.
        Select Case ModDocVALREREL.smUSCchoice
            Case "4"
                smy = smy & "     Actual = 365 or 366 actual year days." & smFeed
            Case Else
                smy = smy & "     365 = all years have 365 days, no leap day." & smFeed
                smy = smy & "     366 = actual days.  366 in a leap year, otherwise 365." & smFeed
                smy = smy & "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & smFeed
        End Select
        smy = smy & smFeed

        smy = smy & cmBold & CB1.Text & smFeed
        smy = smy & "If checked, schedule provides Quarterly and Annual totals." & smFeed
        smy = smy & smFeed

        smy = smy & cmBold & Trim(LabelFiscal.Text) & smFeed
        smy = smy & "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & smFeed
        smy = smy & "     For calendar year results, set to ""12""" & smFeed
        smy = smy & smFeed

        smy = smy & cmBold & CBTotalsOnly.Text & smFeed
        smy = smy & "If checked, monthly rows will not be displayed." & smFeed
        smy = smy & "     Creates a much shorter listing." & smFeed
        smy = smy & smFeed

        ' For records that are not "D", the EIR and Constant Rate texts are fetched by section key
        ' from PfunModVALRERELDocF.
        If samRecord(64) <> "D" Then

            smy = smy & cmBold & "EIR, Effective Interest Rate" & smFeed
            smy = smy & ModDocVALREREL.PfunModVALRERELDocF("F02")

            smy = smy & cmBold & "Constant Rate" & smFeed
            smy = smy & ModDocVALREREL.PfunModVALRERELDocF("F03")
        End If


        pfunRTB1Text = smy

    End Function


    ''' <summary>
    ''' Returns the text from pfuntesttextboxes. When that text is not empty, no variable, record
    ''' field or picker is changed.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        Dim sy As String = ""

        '    text screen to variable, then variable to screen
        sy = pfuntesttextboxes()
        If sy = "" Then
            ' Cleared on every successful move, before any rate is parsed.
            ModFASB.bFASBZERORATEOKAY = False

            Try
                ' CDbl throws on empty or non-numeric text under the current culture. In that case
                ' dEIR takes dnoterate, so "abc" yields the note rate.
                dEIR = CDbl(TboxEIRC.Text)
            Catch
                dEIR = dnoterate
            End Try

            ' The "##0" format rounds to a whole number, so 365 is stored as "365" and 360.4 as
            ' "360".
            samRecord(21) = Format(ddaysinyear, "##0")

            ' Blank or whitespace-only text skips parsing and leaves the override at 0.0.
            If Trim(TBoxOverride.Text) <> "" Then

                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch
                    dEIRoverride = 0.0

                End Try

                If dEIRoverride < 0.0 Then


                End If

            Else
                dEIRoverride = 0.0
            End If

            ' If the record text does not convert to a date, or the date lies outside the picker's
            ' allowed range, the exception is swallowed. DP1 then keeps its previous value.
            Dim smx As String = ShowAnyDate(samRecord(3))
            Try
                DP1.Value = CDate(smx)
            Catch
            End Try
            ' DP2 is set from samRecord(22) the same way, and a failed conversion also leaves it
            ' unchanged.
            smx = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = CDate(smx)
            Catch
            End Try


        End If
        ' An empty return means the move was made.
        pfunMoveTextToVariables = sy
    End Function

End Class
