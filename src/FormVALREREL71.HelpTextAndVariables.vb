' Builds the help text shown on the form and copies validated text box input into the shared
' calculation variables. pfunRTB1Text assembles one long string from sections, each a cmBold
' heading followed by body lines ending in smFeed. Which sections appear, and their wording,
' depends on smUSCchoice, the cost basis flags, the demo flag and the cross-app import flags.
' Headings are read from live control captions, and the function also renames Label2, so the
' caption it reads depends on whether it has run. pfunMoveTextToVariables calls pfuntesttextboxes
' first and changes nothing unless that returns an empty string.
Partial Public Class FormVALREREL71
    Inherits MasterForm



    ''' <summary>
    ''' Returns the complete help string. An extra smFeed after a section's last body line leaves a
    ''' blank line before the next heading.
    ''' </summary>
    Private Function pfunRTB1Text() As String

        ' The first line always names the current smUSCchoice, via modfunUSCname, in bold green.
        Dim sa As String =
                cmBold & cmGreen & modfunUSCname(smUSCchoice) & smFeed

        ' The cash basis banner appears only when bmCostBasisAccounting is True, and in the same
        ' bold green as the title.
        If bmCostBasisAccounting = True Then
            sa = sa & cmBold & cmGreen &
                "Cash Basis reporting" &
                smFeed
        End If

        sa = sa & cmItalic & cmFont08 &
            "     EIR and Effective Rate = Constant Yield Effective Interest Rate" &
            smFeed

        sa = sa & smFeed

        ' The bond settings text from modfunPrintPrefsBondSettings is inserted unchanged, before
        ' any field help.
        sa = sa & modfunPrintPrefsBondSettings()


        ' The demo note appears only when bShortFile is True.
        If bShortFile = True Then
            sa = sa & "Note:  The demo allows all input values to be changed except par." &
                smFeed
            sa = sa & smFeed
        End If

        ' For a cross-app record, samRecord(30) starts a phrase that the labels below and the
        ' "being viewed" line finish; otherwise the user is simply told to enter data.
        If bmUSCcrossapp = True Then
            sa = sa & smFeed
            sa = sa & samRecord(30) & smFeed
            If bImportRecordisOID = True Then
                sa = sa & "Original Issue Discount" & smFeed
            End If
            ' Either flag adds the Issue Cost line, and with OID also set both labels appear. Or
            ' evaluates both operands, which is harmless here.
            If bImportRecordisIssueCosts = True Or
                bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then
                sa = sa & "Issue Cost" & smFeed
            End If
            ' Under cash basis accounting the imported record gets no "modify" instruction, so the
            ' phrase ends after the labels.
            If bmCostBasisAccounting = False Then
                sa = sa & "being viewed on data input screen." &
                    smFeed
                sa = sa & smFeed
                sa = sa & "Modify data under the Input column as positive values." &
                    smFeed
            End If
        Else
            sa = sa & "Enter data under the Input column as positive values." &
                smFeed
        End If
        sa = sa & smFeed


        ' The heading is the button's own caption, trimmed, so the help matches whatever the
        ' button currently shows.
        sa = sa & cmBold &
            Trim(BtnDisplay.Text) &
            smFeed

        sa = sa & "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere, such as to Excel." &
            smFeed
        If bmCostBasisAccounting = True Then
            sa = sa & "     Recognition is on a monthly basis, which ties to the period by which coupon interest is Earned." &
                smFeed
        End If

        sa = sa & smFeed


        ' This changes the caption on the form itself, not just the help text. No branch restores
        ' it, so it stays after the flag turns False.
        If bmVALREREL72DoingStraightLine = True Then
            Label2.Text = "Effective rate (calculated)"
        End If

        ' The heading reads Label2 after the change above, so in straight-line mode it shows
        ' "Effective rate (calculated)".
        sa = sa & cmBold &
            Label2.Text &
            smFeed
        sa = sa & "Calculated by the software using Input column values." &
            smFeed

        sa = sa & "     Scroll down for more information on how the Effective Rate is calculated." &
            smFeed
        sa = sa & smFeed


        ' The override section is left out in straight-line mode, where there is no override field
        ' to describe.
        If bmVALREREL72DoingStraightLine = False Then
            sa = sa & cmBold &
                Label4.Text &
                smFeed

            sa = sa & "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & smFeed
            sa = sa & smFeed
        End If

        sa = sa & cmBold &
            "Input values" &
            smFeed

        sa = sa & cmBold &
            "Par, Face value" &
            smFeed
        sa = sa & "Face value of instrument in dollars and cents." &
            smFeed
        sa = sa & smFeed

        sa = sa & cmBold &
            "Coupon rate" &
            smFeed

        sa = sa & "The interest rate as of the Begin Date." &
            smFeed
        sa = sa & "Example: Enter six and three eighths percent as 6.375" &
            smFeed

        sa = sa & "     Coupon rate can be zero." &
            smFeed

        sa = sa & smFeed


        ' The match is on the string value: "171" gives Issue costs, "271" gives Acquisition
        ' costs, and every other choice, including an empty one, gives Price.
        Select Case smUSCchoice
            Case "171"
                sa = sa & cmBold &
                    "Issue costs" &
                    smFeed
                sa = sa & "A positive amount, the normal entry, will be amortized as a discount" &
                    " because it is a reduction to Par.  A negative" &
                    " amount will be amortized as a premium." &
                    smFeed

            Case "271"
                sa = sa & cmBold &
                    "Acquisition costs" &
                    smFeed
                sa = sa & "A positive amount, the normal entry, will be amortized as a premium" &
                    " inasmuch as the instrument cost more than Par." &
                    "  A negative amount will be amortized as a discount." &
                    smFeed
            Case Else
                sa = sa & cmBold &
                    "Price" &
                    smFeed

                sa = sa & "Can be entered as a percent of Par, such as 98.34 or 102.36." &
                "  Or enter as actual $Dollar amount paid," &
                " such as 98,340.00 (any value less than 200 is considered to be a percent)." &
                smFeed
        End Select

        sa = sa & smFeed

        ' Only "171" calls the start date Issue Date. Each branch appends the same pfunModDocUSCYY
        ' text as the other date sections.
        Select Case smUSCchoice
            Case "171"
                sa = sa & cmBold &
                    "Issue Date" &
                    smFeed

                sa = sa & "The date amortization is to commence.  Amortization includes this day." &
                    smFeed

                sa = sa & pfunModDocUSCYY()

            Case Else
                sa = sa & cmBold &
                "Begin Date" &
                smFeed

                sa = sa & "The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date." &
                    smFeed

                sa = sa & pfunModDocUSCYY()

        End Select

        sa = sa & smFeed


        sa = sa & cmBold &
            "Maturity Date" &
            smFeed

        sa = sa & "Interest and Effective Rate are calculated TO, not through, this date." &
            smFeed

        sa = sa & "     A Maturity Date of the 1st causes deferral recognition to finish as of (through) the previous month." &
                smFeed

        sa = sa & "A Sale/Early Redemption Date or Call Date will override Maturity Date." &
            smFeed

        sa = sa & "     Any remaining premium or discount balance as of the Sale/Early Redemption Date will be recognized in full." &
            smFeed

        sa = sa & pfunModDocUSCYY()
        sa = sa & smFeed

        sa = sa & cmBold &
            "Call Date" &
            smFeed
        sa = sa & "If a Call Date exists and you want the premium or discount to be recognized to the Call Date instead of Maturity Date, enter the Call Date." &
            smFeed

        sa = sa & cmItalic & cmFont08 &
            "     Click ""File, Print Preferences"" to keep a bond going after the call date if the bond was not called." &
            smFeed

        sa = sa & smFeed

        ' This tests bmUseCostBasis, a different flag from bmCostBasisAccounting, so both sections
        ' can show or hide independently.
        If bmUseCostBasis = True Then
            sa = sa & cmBold &
                "Call Price if not Par" &
                smFeed
            sa = sa & "If a Call Date has been entered, a Call Price other than Par may also be entered." &
                smFeed

            sa = sa & "If a Call Price exists, the system will determine the difference between Call Price and Par." &
                "  The difference will be retained (not amortized or accreted) in the Cost Basis." &
                smFeed

            sa = sa & "     Can be entered as a percent of Par, such as 98.34 or 102.36.  Or enter as actual $Dollar amount paid," &
            " such as 98,340.00 (any value less than 200 is considered to be a percent)." &
            smFeed

            sa = sa & "     Call Price of 100 means Call is at Par.  Call Price of 0 means Call is at zero" &
                " and Cost Basis will become zero (no value)." &
                smFeed

            sa = sa & smFeed

        End If

        sa = sa & cmBold &
            "Convertible or other new rate date" &
            smFeed

        sa = sa & "Normally contains a blank value." & smFeed

        sa = sa & "If a Convertible or other new rate exists, the schedule will switch from the Coupon Rate to the new rate as of this date." & smFeed

        sa = sa & pfunModDocUSCYY()
        sa = sa & smFeed

        sa = sa & cmBold &
            "Convertible or other new rate" &
            smFeed

        sa = sa & "Normally contains a blank value." & smFeed

        sa = sa & "A Convertible or other new rate requires a Convertible date." & smFeed

        sa = sa & "If a Convertible or other new rate, the schedule will switch from the Coupon Rate to the new rate as of the Convertible date." &
            smFeed

        ' saFName(39) supplies the column F rate name. The same entry is used in the column F
        ' section below, so both read alike.
        sa = sa & "     Note:  When using a Convertible or other new rate, see ""Effective Rate"" (below) in order" &
            " to understand how the system determines Column F, " & saFName(39) & "." &
            smFeed

        sa = sa & smFeed

        ' "171" calls the early end date Early Call Date; all other choices call it Sale/Early
        ' Redemption Date. The body text is the same for both.
        Select Case smUSCchoice
            Case "171"
                sa = sa & cmBold &
                    "Early Call Date" &
                    smFeed

            Case Else
                sa = sa & cmBold &
                    "Sale/Early Redemption Date" &
                    smFeed
        End Select

        sa = sa & "Normally contains a blank value." & smFeed

        sa = sa & "Otherwise, enter a date to cease calculations and recognize the deferred premium or discount balance in full prior to the Maturity (or Call) date." &
            smFeed

        sa = sa & "     Typically used to evidence the bond was called early, sold or otherwise disposed and remaining balance needs to be recognized that month." &
            smFeed

        sa = sa & cmItalic & cmFont08 &
            "     Click ""File, Print Preferences"" to retain premium or discount balance in Cost Basis Book Value." &
            smFeed

        sa = sa & pfunModDocUSCYY()
        sa = sa & smFeed


        sa = sa & cmBold &
            "Basis" &
            smFeed
        sa = sa & "     360 = every month has 30 days." &
            smFeed

        sa = sa & "          Maturity of the 30th = 29 days." &
            smFeed

        sa = sa & "          Maturity on the 31st = 29 days." &
            smFeed


        ' Choice "4" gets a single Actual basis line. Every other choice gets separate 365 and 366
        ' lines plus the leap year note.
        Select Case smUSCchoice
            Case "4"
                sa = sa & "     Actual = 365 or 366 actual year days." & smFeed

            Case Else
                sa = sa & "     365 = all years have 365 days, no leap day." &
                smFeed


                sa = sa & "     366 = actual days.  366 in a leap year, otherwise 365." &
                    smFeed

                sa = sa & "     Note:  Annual results for 365 and 366 will typically agree." &
                    "  However, if a rate change occurs during a leap year," &
                    " the two will produce different results for the balance" &
                    " of the year due to the denominator remaining at 365 or 366" &
                    " (even though February 29th has passed, the balance of a" &
                    " leap year is still calculated on a 366 day basis)." & smFeed
        End Select

        sa = sa & smFeed


        ' The headings here come from the CB1, LabelFiscal and CBTotalsOnly captions, so renaming
        ' those controls renames the help sections.
        sa = sa & cmBold &
            CB1.Text &
            smFeed

        sa = sa & "If checked, schedule provides Quarterly and Annual totals." &
            smFeed

        sa = sa & smFeed


        sa = sa & cmBold &
            Trim(LabelFiscal.Text) &
            smFeed

        sa = sa & "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." &
            smFeed
        sa = sa & "     For calendar year results, set to ""12""" &
            smFeed

        sa = sa & smFeed


        sa = sa & cmBold &
            CBTotalsOnly.Text &
            smFeed

        sa = sa & "If checked, monthly rows will not be displayed." &
            smFeed

        sa = sa & "     Creates a much shorter listing." &
            smFeed

        sa = sa & smFeed


        sa = sa & cmBold &
            "Column F:  Interest at " & saFName(39) & smFeed

        sa = sa & "If there is no Convertible or other new rate, then " & saFName(39) & " is the Coupon rate." & smFeed

        sa = sa & "     When a Convertible or other new rate is present, the system calculates a " & saFName(39) & "." & "  For more about how this rate is calculated, see the next section on Effective Rate." & smFeed

        sa = sa & smFeed

        sa = sa & cmBold &
            "Effective Rate" &
            smFeed
        ' The effective rate explanation is not written here; it comes from PfunModVALRERELDocF
        ' with the key "F02".
        sa = sa & PfunModVALRERELDocF("F02")


        sa = sa & smFeed


        sa = sa & cmBold &
            "Notes:" &
            smFeed

        sa = sa & "Schedule column D" & smFeed

        sa = sa & "Column D, final month recognition as of Maturity or Call Date, is the remaining premium or discount balance, which is not necessarily the difference between columns C and E or, for convertible bonds, columns E and F." & smFeed
        sa = sa & "     Monthly amounts are rounded to the nearest penny.  Column Totals are the sum of monthly rounding.  Because amounts had to be rounded each month, column E Totals may be off by pennies." & smFeed
        sa = sa & "     In such circumstances, the system attempts to increase or decrease column D final month amount in order for columns to foot." & smFeed
        sa = sa & smFeed

        ' The red column D explanation is shown only when not using cash basis accounting.
        If bmCostBasisAccounting = False Then
            sa = sa & cmBold & cmRed &
                "Schedule column D   - Red" &
                smFeed
            sa = sa & "Column D will be red when monthly recognition is the opposite of that which is typically expected from a premium or discount due to having a call price in the opposite direction." & smFeed
            sa = sa & "     Example:  A bond has a Price of 101, a Premium.  And a Call Price of 104." & smFeed
            sa = sa & "     The Cost basis, instead of decreasing as it normally would for a Premium, will be increasing so as to reach the Call Price." & smFeed
            sa = sa & "     The amount being amortized in this example represents the difference between Call Price and Premium." & smFeed
            sa = sa & "            For an investor, if premium amortization is negative (red), income is being earned due to Call Price amortization/recognition being greater than Premium expense." & smFeed
        End If

        sa = sa & smFeed

        Return sa

    End Function

    ''' <summary>
    ''' Returns the validation message from pfuntesttextboxes. An empty result means the variables
    ''' below were updated; any other result leaves them as they were.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        Dim sa As String
        Dim saerror As String

        sa = ""
        saerror = ""
        saerror = pfuntesttextboxes()
        If saerror = "" Then

            ' bFASBZERORATEOKAY is cleared on each successful validation, before the rates are
            ' parsed.
            bFASBZERORATEOKAY = False

            ' If TboxEIRC does not convert with CDbl, for example when blank, the exception is
            ' swallowed and dEIR falls back to dnoterate. CDbl follows the current culture's
            ' number format.
            Try
                dEIR = CDbl(TboxEIRC.Text)
            Catch ex As Exception
                dEIR = dnoterate
            End Try
            ' Days in year is stored as a whole-number string: 365 becomes "365", and a fractional
            ' value is rounded by Format.
            samRecord(21) = Format(ddaysinyear, "##0")


            ' A blank or unconvertible override both give 0. Later code therefore cannot tell them
            ' apart from a typed 0.
            If Trim(TBoxOverride.Text) <> "" Then
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch ex As Exception
                    dEIRoverride = 0
                End Try
            Else
                dEIRoverride = 0
            End If


            ' samRecord(3) and samRecord(22) go through ShowAnyDate and then CDate. If either
            ' conversion fails, the matching picker silently keeps its previous value.
            sa = ShowAnyDate(samRecord(3))
            Try
                DP1.Value = CDate(sa)
            Catch ex As Exception
            End Try

            sa = ShowAnyDate(samRecord(22))
            Try
                DP2.Value = CDate(sa)
            Catch ex As Exception
            End Try


        End If

        ' The same string pfuntesttextboxes produced is returned, so callers can show it directly.
        Return saerror
    End Function

End Class
