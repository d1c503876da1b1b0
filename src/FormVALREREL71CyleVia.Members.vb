' Holds the help text, input checking, printing, copying, saving and graph actions for the bond
' amortization schedule screen. pfuntesttextboxes reads each input box into module-level numbers
' and the shared samRecord slots, gathering every problem into one message.
' pfunMoveTextToVariables runs that check and then settles the effective and override rates.
' psubQuarterlyTotals is called per schedule month to append quarter and annual total rows, and it
' resets the totals-only balance accumulators it reports. Printing and copying both build lines in
' the shared salPage list through the ModListView RF and RD arrays.
Partial Class FormVALREREL71CyleVia

    ''' <summary>
    ''' Builds the help text shown in RTB1 and the F1 quick-help view. cm-prefixed tokens switch
    ''' bold, colour, italic and font size, and smFeed ends each line. The wording varies with the
    ''' USC choice ("171", "271", "4" or any other), cost-basis accounting, the short-file mode, an
    ''' import hand-over and straight-line mode.
    ''' </summary>
    Private Function pfunRTB1Text() As String

        Dim sa As String =
                cmBold & cmGreen & modfunUSCname(smUSCchoice) & smFeed

        If bmCostBasisAccounting = True Then
            sa = sa & cmBold & cmGreen &
                "Cash Basis reporting" &
                smFeed
        End If

        sa = sa & cmItalic & cmFont08 &
            "     EIR and Effective Rate = Constant Yield Effective Interest Rate" &
            smFeed

        sa = sa & smFeed

        sa = sa & modfunPrintPrefsBondSettings()


        If bShortFile = True Then
            sa = sa & "Note:  The demo allows all input values to be changed except par." &
                smFeed
            sa = sa & smFeed
        End If

        ' For an imported record the heading shows slot 30 followed by OID or issue-cost tags;
        ' otherwise only the plain entry instruction is given.
        If bmUSCcrossapp = True Then
            sa = sa & smFeed
            sa = sa & samRecord(30) & smFeed
            If bImportRecordisOID = True Then
                sa = sa & "Original Issue Discount" & smFeed
            End If
            If bImportRecordisIssueCosts = True Or
                bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = True Then
                sa = sa & "Issue Cost" & smFeed
            End If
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


        ' This is a side effect: building the help also relabels Label2 under straight-line, and
        ' the next section reads that label back.
        If bmVALREREL72DoingStraightLine = True Then
            Label2.Text = "Effective rate (calculated)"
        End If

        sa = sa & cmBold &
            Label2.Text &
            smFeed
        sa = sa & "Calculated by the software using Input column values." &
            smFeed

        sa = sa & "     Scroll down for more information on how the Effective Rate is calculated." &
            smFeed
        sa = sa & smFeed


        ' The Override section is left out under straight-line, matching Load hiding and clearing
        ' the override box in that mode.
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


        ' The third input is described as issue costs for "171" and acquisition costs for "271",
        ' matching how pfuntesttextboxes turns it into a price. Every other choice describes a
        ' price, with any value under 200 read as a percent of par.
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

        ' The Call Price section appears only when cost basis is in use.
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

        sa = sa & "     Note:  When using a Convertible or other new rate, see ""Effective Rate"" (below) in order" &
            " to understand how the system determines Column F, " & saFName(39) & "." &
            smFeed

        sa = sa & smFeed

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


        ' Only USC choice "4" gets the single actual-days basis line; all others describe both the
        ' 365 and 366 bases.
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
        ' The Effective Rate text comes from the shared documentation entry "F02".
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

        ' The red column D note is shown only outside cost-basis accounting. It matches the red
        ' background psubQuarterlyTotals puts on negative column D totals.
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
    ''' Hides the desired-price panel, resets its discount caption and empties the desired-price
    ''' boxes. It also clears the call date and price and the convertible date and rate, so none of
    ''' them carries into the next calculation.
    ''' </summary>
    Private Sub psubSetDesiredBlank()
        PanelDesired.Visible = False
        LabelDDiscount.Text = "Discount"
        TBoxDesiredPriceDollars.Text = ""
        TBoxDesiredPricePercent.Text = ""
        TBoxDesiredDiscount.Text = ""
        TboxNewCallDate.Text = ""
        TboxNewCallPrice.Text = ""
        TBoxConvertibleDate.Text = ""
        TBoxConvertibleRate.Text = ""
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)

        psubEscape()

    End Sub

    Private Sub btnf1_Click(sender As Object, e As EventArgs)
        psubF1()
    End Sub

    '====================================================================================================
    Private Function psubQuarterlyTotals(bQuarterlyIsActive As Boolean, MyLV As ListView, bIsLVdone As Boolean,
                         iFiscalMonth As Integer, sThisMonth As String,
                         DQ1 As Decimal, DQ2 As Decimal, DQ3 As Decimal, DQ4 As Decimal, DQ5 As Decimal,
                         DA1 As Decimal, DA2 As Decimal, DA3 As Decimal, DA4 As Decimal, DA5 As Decimal) As Boolean

        ' No rows are written when no totals are wanted, when the fiscal month is outside 1 to 12,
        ' or when the first three quarter amounts are all zero.
        If bQuarterlyIsActive = False And bShowAnnualTotals = False Then Return False
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False
        If DQ1 = 0 And DQ2 = 0 And DQ3 = 0 Then Return False

        Dim bAfiscalMonthEnds As Boolean
        Dim iThisMonth As Integer
        ' The month is read from the first two characters of sThisMonth and the year from
        ' characters 7 to 10.
        iThisMonth = CInt(sThisMonth.Substring(0, 2))
        bAfiscalMonthEnds = False
        Dim sLVdate As String = ""
        If iFiscalMonth = 12 Then
            sLVdate = sThisMonth.Substring(6, 4) & " "
        End If
        sLVdate = sLVdate & "Annual Total"
        Dim iFiscalQuarterToday As Integer
        ' A positive result from modfunGetaFiscalQuarter means a fiscal quarter ends this month
        ' and gives its number. When none ends, the last month of the list still closes a "Final"
        ' quarter.
        iFiscalQuarterToday = modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        If iFiscalQuarterToday > 0 Then
            bAfiscalMonthEnds = True
        End If
        Dim sQuarterIn As String
        sQuarterIn = ""
        If bAfiscalMonthEnds = False Then
            If bIsLVdone = True Then
                bAfiscalMonthEnds = True
                sQuarterIn = "Final"
            End If
        Else
            sQuarterIn = "1st"
            Select Case iFiscalQuarterToday
                Case 2 : sQuarterIn = "2nd"
                Case 3 : sQuarterIn = "3rd"
                Case 4 : sQuarterIn = "4th"
                Case Else
            End Select
        End If
        If bAfiscalMonthEnds = False Then Return False
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        Dim item1 As New ListViewItem("")
        ' The quarter row depends on bShowQuarterlyTotals, not on the bQuarterlyIsActive argument.
        ' Its label is, for example, "3rd Quarter total".
        If bShowQuarterlyTotals = True Then
            sQuarterIn = sQuarterIn & " Quarter total"
            item1 = New ListViewItem(sQuarterIn)
            item1.UseItemStyleForSubItems = False
            With item1
                .SubItems.Add(Format(DQ1, "#,##0.00"))
                .SubItems.Add(Format(DQ2, "#,##0.00"))
                .SubItems.Add(Format(DQ3, "#,##0.00"))
                .SubItems.Add(Format(DQ4, "#,##0.00"))
                If bDoingAConvertibleBond = True Then
                    .SubItems.Add(Format(DQ5, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                ' Under straight-line columns 4 and 5 are blanked after being filled.
                If bmVALREREL72DoingStraightLine = True Then
                    item1.SubItems(4).Text = ""
                    item1.SubItems(5).Text = ""
                End If
                ' In totals-only mode the row also carries the quarter's deferral balance and book
                ' value. Those shared accumulators are then zeroed, so the caller must rebuild
                ' them for the next quarter.
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    .SubItems.Add(Format(dQuarterlyDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dQuarterlyBookValue, "#,##0.00"))
                    dQuarterlyDeferralBalance = 0
                    dQuarterlyBookValue = 0
                End If
            End With
            item1.SubItems(0).BackColor = ModColorST1
            item1.SubItems(1).BackColor = ModColorST1
            item1.SubItems(2).BackColor = ModColorST1
            item1.SubItems(3).BackColor = ModColorST1
            item1.SubItems(4).BackColor = ModColorST1
            item1.SubItems(5).BackColor = ModColorST1
            If bTotalsOnly = True Then
                item1.SubItems(6).BackColor = ModColorST1
                item1.SubItems(7).BackColor = ModColorST1
            End If
            Try
                ' A negative column D total is painted with the error background.
                If DQ3 < 0 Then
                    item1.UseItemStyleForSubItems = False

                    item1.SubItems(3).BackColor = FColors.LblError.BackColor
                End If
            Catch
            End Try
            modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
        End If
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
        If iThisMonth = iFiscalMonth Or bIsLVdone = True Then
            Dim sLVAdate As String
            sLVAdate = ""
            If iFiscalMonth = 12 Then
                sLVAdate = sThisMonth.Substring(6, 4) & " Annual Total"
            Else
                sLVAdate = modFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " Annual Total"
            End If
            item1 = New ListViewItem(sLVAdate)
            item1.UseItemStyleForSubItems = False
            With item1
                .SubItems.Add(Format(DA1, "#,##0.00"))
                .SubItems.Add(Format(DA2, "#,##0.00"))
                .SubItems.Add(Format(DA3, "#,##0.00"))
                .SubItems.Add(Format(DA4, "#,##0.00"))
                If bDoingAConvertibleBond = True Then
                    .SubItems.Add(Format(DA5, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                If bmVALREREL72DoingStraightLine = True Then
                    item1.SubItems(4).Text = ""
                    item1.SubItems(5).Text = ""
                End If
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    ' As with the quarter row, the annual balance accumulators are reported and
                    ' then reset to zero.
                    .SubItems.Add(Format(dAnnualDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dAnnualBookValue, "#,##0.00"))
                    dAnnualDeferralBalance = 0
                    dAnnualBookValue = 0
                End If
            End With
            item1.SubItems(0).BackColor = ModColorST2
            item1.SubItems(1).BackColor = ModColorST2
            item1.SubItems(2).BackColor = ModColorST2
            item1.SubItems(3).BackColor = ModColorST2
            item1.SubItems(4).BackColor = ModColorST2
            item1.SubItems(5).BackColor = ModColorST2
            item1.SubItems(6).BackColor = ModColorST2
            item1.SubItems(7).BackColor = ModColorST2

            Try
                If DA3 < 0 Then
                    item1.SubItems(3).BackColor = FColors.LblError.BackColor
                End If
            Catch
            End Try
            modInvokeDelegates.ModInvokeListViewAddItem(MyLV, item1)
        End If
        Return True
        '-------------------------------------------------------------------------------------------------------------
        '-------------------------------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Shows the given error text, or a general message when it is empty.
    ''' </summary>
    Private Sub psubdisplayerror(ByVal serror As String)
        'Included for F3 access to the error message
        If serror = "" Then
            serror = "A result could not be obtained based on the Input data."
        End If
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub

    ''' <summary>
    ''' Builds a printable page in salPage: a page-numbered title, the date range and three lines of
    ''' label-and-value input pairs. These are followed by the column headings and one line per list
    ''' row, and the page is then handed to qsubPrintDocument.
    ''' </summary>
    Private Sub psubPrintListView()
        Cursor = Cursors.WaitCursor
        qsubDoing(True, "Preparing")
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            RF = New String(7) {}
            RD = New String(7) {}
            RF(0) = "L25" : RF(1) = "L25" : RF(2) = "L25" : RF(3) = "L25"
            RF(4) = "L5" : RF(5) = "L5" : RF(6) = "L5" : ModListView.RF(7) = "L15"
            ' The underline after the title rows goes after list row 1, or after row 2 when the
            ' screen was opened from reports.
            Dim iAnnualNumber As Integer = 1
            If bIWasCalledByReports = True Then
                iAnnualNumber += 1
            End If
            For J As Integer = 0 To 7
                RD(J) = ""
            Next
            ' RD keeps its values between passes. Pass 2 sets RD(3) and pass 3 must blank it
            ' again, while pass 1 relies on the earlier clearing loop.
            For J As Integer = 1 To 3
                Select Case J
                    Case 1
                        RD(0) = LabelPrincipal.Text & ":  " & TboxPrincipal.Text
                        RD(1) = LabelRate.Text & ":  " & TboxRate.Text
                        RD(2) = LabelPayment.Text & ":  " & TboxPayment.Text
                    Case 2
                        RD(0) = LabelTerm.Text & ":  " & TboxTerm.Text
                        RD(1) = LabelIncome.Text & ":  " & TboxIncome.Text
                        RD(2) = LblNewCallDate.Text & ":  " & TboxNewCallDate.Text
                        RD(3) = LblNewCallPrice.Text & ":  " & TboxNewCallPrice.Text
                    Case 3
                        RD(0) = LabelConvertibleDate.Text & ":  " & TBoxConvertibleDate.Text
                        RD(1) = LabelConvertibleRate.Text & ":  " & TBoxConvertibleRate.Text
                        RD(2) = LabelCallDate.Text & ":  " & TBoxCallDate.Text
                        RD(3) = ""
                End Select
                salPage.Add(modfunListViewJoin("N"))
            Next
            ' The format codes are switched from the four 25-wide left-aligned input columns to
            ' the schedule layout: a 14-wide left date column followed by right-aligned numbers.
            ModListView.RF(0) = "L14" : ModListView.RF(1) = "R17" : ModListView.RF(2) = "R17" : ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17" : ModListView.RF(5) = "R17" : ModListView.RF(6) = "R16" : ModListView.RF(7) = "R18"
            For J As Integer = 0 To 7
                RD(J) = Trim(ListView1.Columns(J).Text)
            Next
            salPage.Add(modfunListViewJoin("N"))
            'now for each line of data
            For K As Integer = 0 To ListView1.Items.Count - 1
                'build the data for a line
                For J As Integer = 0 To 7
                    ModListView.RD(J) = Trim(ListView1.Items(K).SubItems(J).Text)
                Next
                Try
                    ' A row whose columns 1 and 2 are both empty is printed as its first cell
                    ' alone. Any other row is joined in full, and a box is inserted around it when
                    ' its background is not white.
                    If Trim(ModListView.RD(1)) = "" And Trim(ModListView.RD(2)) = "" Then
                        salPage.Add(RD(0))
                    Else
                        salPage.Add(modfunListViewJoin("N"))
                        Try
                            If ListView1.Items(K).BackColor <> Color.White Then
                                salPage = moddatasubInsertBox(salPage, 1, 0)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try
                Try
                    If ModListView.RD(0) <> "" Then
                        ' When the first cell contains "#" or "+" and column 1 is empty, the line
                        ' just added is replaced by one built with fixed spacing from the first
                        ' six cells.
                        If InStr(ModListView.RD(0), "#") > 0 Or InStr(ModListView.RD(0), "+") > 0 Then
                            If Trim(ModListView.RD(1)) = "" Then
                                salPage.RemoveAt(salPage.Count - 1)
                                salPage.Add(ModListView.RD(0) & "              " &
                                        ModListView.RD(1) & "    " & ModListView.RD(2) & "   " & ModListView.RD(3) & "   " & ModListView.RD(4) & "   " & ModListView.RD(5))
                            End If
                        End If
                    End If

                Catch
                End Try
                If K = iAnnualNumber Then
                    salPage.Add("<Underline>")
                    ' imTitleLines records how many page lines lie above and including the
                    ' underline marker; it is passed to qsubPrintDocument as the title line count.
                    imTitleLines = salPage.Count + 1
                End If
                ' A blank line follows each annual total row.
                If InStr(ModListView.RD(0), "Annual") > 0 Then
                    salPage.Add("")
                End If
            Next
            ' bmReportPrinter is forced off for this print and restored afterwards. When bDoingPDF
            ' is set, nothing is printed and salPage is left filled instead of being reset.
            Dim bTemp As Boolean = bmReportPrinter
            bmReportPrinter = False
            If bDoingPDF = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            End If

            bmReportPrinter = bTemp
        Catch ex As Exception
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        If bDoingPDF = False Then
            salPage = New ArrayList
        End If
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs the input check and, only when it passes, sets the working rates and date pickers. It
    ''' returns the error text, which is empty on success.
    ''' </summary>
    Private Function pfunMoveTextToVariables() As String
        Dim sa As String
        Dim saerror As String

        sa = ""
        saerror = ""
        saerror = pfuntesttextboxes()
        If saerror = "" Then

            bFASBZERORATEOKAY = False

            Try
                ' An EIR box that does not parse falls back to the coupon rate read during the
                ' check.
                dEIR = CDbl(TboxEIRC.Text)
            Catch ex As Exception
                dEIR = dnoterate
            End Try
            samRecord(21) = Format(ddaysinyear, "##0")


            ' A blank or unparsable override becomes 0.
            If Trim(TBoxOverride.Text) <> "" Then
                Try
                    dEIRoverride = CDbl(TBoxOverride.Text)
                Catch ex As Exception
                    dEIRoverride = 0
                End Try
            Else
                dEIRoverride = 0
            End If


            ' The pickers take the begin date (slot 3) and maturity date (slot 22) that the check
            ' stored. A date that fails conversion leaves its picker unchanged.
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

        Return saerror
    End Function

    ''' <summary>
    ''' Saves the packed input record to the presets file. It then writes three lines to
    ''' sQuarterFile in a fixed order, which whatever reads that file must expect. The lines are the
    ''' totals choice ("T" for quarterly and annual, "A" for annual only, "F" for none), the fiscal
    ''' year-end month and "T" or "F" for totals only.
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()
        Dim alData As New ArrayList
        alData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alData, True)
        alData = New ArrayList
        If CB1.Checked = True Then
            alData.Add("T")
        Else
            If CB2.Checked = True Then
                alData.Add("A")
            Else
                alData.Add("F")
            End If
        End If
        alData.Add(CStr(iEndingFiscalMonth))
        If CBTotalsOnly.Checked = True Then
            alData.Add("T")
        Else
            alData.Add("F")
        End If
        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", alData, True)
        ' After a save the F5 label and menu item are turned off and Refresh is turned on.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the graph-input dialog. The graph list and highlighted line are saved first and
    ''' restored in Finally, so changes made inside the dialog are not kept here.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = False Then Exit Sub

        '----------------------------------------------------------------------------------------------------------------------
        smCalculateGraphDate = ""
        bmGraphRecordsHaveNotBeenCalculated = False
        bmGraphDidNegativeAmountsExist = False
        imGraphMultipleMonths = 0
        Dim alHold As New ArrayList
        alHold.AddRange(alGraph)
        Dim curLine As Integer = imGraphInputLV2Highlight
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
        psubInitializealProgressBar()
        Dim GI As New FormGraphInput
        Try
            GI.ShowDialog(Me)
        Catch ex As Exception
            Dim Dimension As Integer
            Dimension = alGraph.Count
            qsubOK(ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            ' If the dialog fails, the graph label is hidden, which makes later calls return at
            ' once.
            LabelF6.Visible = False
        Finally
            GI.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            Try
                alGraph = New System.Collections.ArrayList
                alGraph.AddRange(alHold)
                imGraphInputLV2Highlight = curLine
            Catch
                LabelF6.Visible = False
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        '--------------------------------------------------------------------------
        imRVWidthReportNumber = 1
        ' The font list is rebuilt with ListView1 alone, so the font refresh only touches the
        ' schedule after the graph dialog.
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Copies the schedule after asking how: Yes keeps the list's layout, No swaps columns and
    ''' rows, and Cancel does nothing. Ten input label-and-value lines joined by cmChar always come
    ''' before the schedule rows.
    ''' </summary>
    Private Sub psubCopyListView()
        '===================================================================================================================
        Cursor = Cursors.WaitCursor
        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed

        Dim sAnswer As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Refresh()

        If sAnswer <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            ModListView.RF = New String(7) {}
            ModListView.RD = New String(7) {}

            ModListView.RF(0) = "L14"
            ModListView.RF(1) = "R17"
            ModListView.RF(2) = "R17"
            ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17"
            ModListView.RF(5) = "R17"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R18"


            For J As Integer = 0 To 7
                ModListView.RD(J) = ""
            Next


            For J As Integer = 1 To 10
                Select Case J
                    Case 1
                        ModListView.RD(0) = LabelPrincipal.Text
                        ModListView.RD(1) = TboxPrincipal.Text
                    Case 2
                        ModListView.RD(0) = LabelRate.Text
                        ModListView.RD(1) = TboxRate.Text
                    Case 3
                        ModListView.RD(0) = LabelPayment.Text
                        ModListView.RD(1) = TboxPayment.Text
                    Case 4
                        ModListView.RD(0) = LabelTerm.Text
                        ModListView.RD(1) = TboxTerm.Text
                    Case 5
                        ModListView.RD(0) = LabelIncome.Text
                        ModListView.RD(1) = TboxIncome.Text
                    Case 6
                        ModListView.RD(0) = LblNewCallDate.Text
                        ModListView.RD(1) = TboxNewCallDate.Text
                    Case 7
                        ModListView.RD(0) = LblNewCallPrice.Text
                        ModListView.RD(1) = TboxNewCallPrice.Text
                    Case 8
                        ModListView.RD(0) = LabelConvertibleDate.Text
                        ModListView.RD(1) = TBoxConvertibleDate.Text
                    Case 9
                        ModListView.RD(0) = LabelConvertibleRate.Text
                        ModListView.RD(1) = TBoxConvertibleRate.Text
                    Case 10
                        ModListView.RD(0) = LabelCallDate.Text
                        ModListView.RD(1) = TBoxCallDate.Text
                End Select
                salPage.Add(ModListView.RD(0) & cmChar & ModListView.RD(1))
            Next
            If sAnswer = "Y" Then
                salPage.AddRange(modfunListViewCopyRegular(ListView1, False))
            Else
                salPage.AddRange(modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' bLVwasCopied is set only when the list has more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' Outside the web mode, the lines are saved to the copy file first and the
                ' clipboard is then filled from that file.
                If bmWeb = False Then
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                    qsubSetDataObjectFromAFile(smUSCcopyfile)
                End If
                ' The reported row count includes the ten input lines.
                Dim iRows As Integer = salPage.Count
                sMsg = iRows & modfunPlural(iRows, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' salPage is emptied whether or not the copy ran.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub


    Private Sub psubEscape()
        psubclose()
    End Sub

    ''' <summary>
    ''' Builds the help text fresh on each F1, so it reflects the current mode and labels.
    ''' </summary>
    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Checks every input box and stores the parsed values in module variables and samRecord slots.
    ''' Each problem adds a line to the returned text. Most later checks run only while no error has
    ''' been found, so an empty result means everything parsed and the derived slots are filled.
    ''' </summary>
    Private Function pfuntesttextboxes() As String
        Dim serror As String

        serror = ""
        dEIRoverride = 0
        'checks the loan amount which is required
        Try
            ' A negative par is made positive and reformatted in the box; an unparsable par
            ' becomes 0 and is reported.
            dprincipal = Trim(TboxPrincipal.Text)
            If dprincipal < 0 Then
                dprincipal *= -1
                TboxPrincipal.Text = Format(dprincipal, "#,##0.00")
            End If

            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = 0
            serror = serror & "Invalid Par: " & TboxPrincipal.Text + smFeed
        End Try
        Dim iError As Integer

        Try
            'had to put this default in otherwise it errores out when pressing the PRINT button
            If Trim(TboxRate.Text) = "" Then TboxRate.Text = "0"
            ' A blank rate is treated as "0", and a negative rate is made positive. The rate goes
            ' to slot 1 and is copied to slot 40.
            dnoterate = Trim(TboxRate.Text)
            If dnoterate < 0 Then
                dnoterate *= -1
                TboxRate.Text = Format(dnoterate, "#0.00000")
            End If

            samRecord(1) = Format(dnoterate, "#0.00000")
            samRecord(40) = samRecord(1) ' the payment stream takes the coupon rate from field 40

        Catch
            dnoterate = 0
            serror = serror & "Invalid Rate: " & TboxRate.Text + smFeed
        End Try

        dConstantRate = dnoterate 'Have to use dConstantRate in order for the Call Date & money out do not affect the EIR calculation (Used in Initialize1stMonth)

        ' modTestDate signals failure through imError. Its code is captured for the message and
        ' then reset so the next date check starts clean. Valid dates are stored in the form
        ' ChangeToMDY returns.
        samRecord(3) = modTestDate(Trim(TboxTerm.Text))
        iError = imError
        If imError <> 0 Then
            imError = 0
            Select Case smUSCchoice
                Case "171"
                    serror = serror & "Invalid Issue date: " & TboxTerm.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                Case Else
                    serror = serror & "Invalid Begin date: " & TboxTerm.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
            End Select
        Else
            samRecord(3) = ChangeToMDY(samRecord(3))
        End If

        'Get the Maturity date into field 22
        samRecord(22) = modTestDate(Trim(TboxIncome.Text))
        iError = imError
        If imError <> 0 Then
            imError = 0
            serror = serror & "Invalid TO date: " & TboxIncome.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If
        If serror = "" Then
            ' The begin and maturity dates are compared through modDateYYYY. In the short-file
            ' mode a second failure adds the regional-settings note.
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                serror = serror & "TO date must be greater than Begin date." + smFeed
                serror = serror & "   " & ShowAnyDate(samRecord(3)) & " TO " & ShowAnyDate(samRecord(22)) + smFeed
                serror = serror & pfunModdocVALREREL("S71")
                If bShortFile Then
                    If bIShowedTwice Then
                        serror = serror & "If this error persists and you are certain the TO date is correct, please refer to the following about Regional Settings ...." + smFeed
                        serror = serror & smFeed
                        serror = serror & pfunModdocVALREREL("S70")
                    End If
                    'this is added to protect versions from having modDocValrerel referenced
                    bIShowedTwice = True
                End If
            Else
                ' The term is modCalcTime between the two dates plus one.
                dterm = modCalcTime(modGetDate(samRecord(3), True), modGetDate(samRecord(22), True), 1)
                dterm += 1
            End If
        End If

        If serror = "" Then
            ' The optional sale or early-redemption date (slot 31) must fall between the begin and
            ' maturity dates; a blank box clears the slot.
            If Trim(TBoxCallDate.Text) = "" Then
                TBoxCallDate.Text = ""
                samRecord(31) = ""
            Else
                samRecord(31) = modTestDate(Trim(TBoxCallDate.Text))
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    Select Case smUSCchoice
                        Case "171"
                            serror = serror & "Invalid Early Call Date: " & TBoxCallDate.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                        Case Else
                            serror = serror & "Invalid Sale/Early Redemption Date: " & TBoxCallDate.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                    End Select
                Else
                    samRecord(31) = ChangeToMDY(samRecord(31))

                    If modDateYYYY(samRecord(31)) > modDateYYYY(samRecord(22)) Then
                        Select Case smUSCchoice
                            Case "171"
                                serror = serror & "Invalid Early Date: Must be earlier than Maturity date." + smFeed
                            Case Else
                                serror = serror & "Invalid Sale/Early Redemption Date: Must be earlier than Maturity date." + smFeed
                        End Select

                    End If

                    If modDateYYYY(samRecord(31)) < modDateYYYY(samRecord(3)) Then
                        Select Case smUSCchoice
                            Case "171"
                                serror = serror & "Invalid Early Call Date: Must be later than Begin date." + smFeed
                            Case Else
                                serror = serror & "Invalid Sale/Early Redemption Date: Must be later than Begin date." + smFeed
                        End Select
                    End If

                End If
            End If
        End If

        'Get the new Purchase Price
        Dim sPayPrompt As String
        sPayPrompt = "Invalid Price "
        ' The price is read only when the desired-price box is empty.
        If Trim(TBoxDesired.Text) = "" Then
            Try
                dpayment = Trim(TboxPayment.Text)

                ' For "171" the entry is an issue cost subtracted from par, and for "271" an
                ' acquisition cost added to par. For example, 100,000 par with 2,000 issue cost
                ' gives a 98,000 price. Other choices take the entry as the price and make a
                ' negative one positive.
                Select Case smUSCchoice
                    Case "171"
                        dpayment = dprincipal - dpayment
                    Case "271"
                        dpayment = dprincipal + dpayment
                    Case Else
                        If dpayment < 0 Then
                            dpayment *= -1
                            TboxPayment.Text = Format(dpayment, "##.00000")
                        End If
                End Select

                If serror = "" Then
                    ' Only under "71" is a value below 200 read as a percent. For example, 98.34
                    ' on 100,000 par stores 98.34000 in slot 28 and makes the price 98,340.
                    ' Otherwise slot 28 is price divided by par times 100, and a zero par is
                    ' reported as an error.
                    If dpayment < 200 And smUSCchoice = "71" Then
                        samRecord(28) = Format(dpayment, "#0.00000")
                        dpayment = dprincipal * (dpayment / 100)
                    Else
                        Try
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(28) = Format(dpayment / dprincipal * 100, "#0.00000")
                        Catch
                            serror = serror & sPayPrompt & TboxPayment.Text & smFeed
                            serror = serror & "   Can not determine a %" + smFeed
                        End Try
                    End If
                    samRecord(27) = Format(dpayment, "#,##0.00")

                    'Get the new 'Income' accrued months
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    ' Slot 4 holds the discount (par above price) and slot 5 the premium (price
                    ' above par). For example, a 98,340 price on 100,000 par gives 1,660.00
                    ' discount and 0.00 premium.
                    If dprincipal > dpayment Then
                        samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                    End If
                    If dpayment > dprincipal Then
                        samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                    End If
                End If

            Catch
                dpayment = 0
                serror = serror & sPayPrompt & TboxPayment.Text & smFeed
            End Try
        End If

        If serror = "" Then
            Dim sConvertibleError As String
            ' The convertible date and rate are checked against the coupon rate in slot 1 by
            ' ModfunFASBConvertibleBondsTestField3738.
            sConvertibleError = ModfunFASBConvertibleBondsTestField3738(Trim(TBoxConvertibleDate.Text), Trim(TBoxConvertibleRate.Text), samRecord(1))
            If sConvertibleError <> "" Then
                serror = serror & sConvertibleError
            End If
        End If

        If serror = "" Then
            ' The optional call date (slot 43) must be after the begin date and not after
            ' maturity. A sale date must come before it unless
            ' bmACalledCallableBondRequiresASaleDate is set.
            If Trim(TboxNewCallDate.Text) = "" Then
                TboxNewCallDate.Text = ""
                samRecord(43) = ""
            Else
                samRecord(43) = modTestDate(Trim(TboxNewCallDate.Text))
                iError = imError
                If imError <> 0 Then
                    imError = 0
                    serror = serror & "Invalid Call Date: " & TboxNewCallDate.Text + smFeed + "   " & modErrorMessage(iError) + smFeed
                Else
                    samRecord(43) = ChangeToMDY(samRecord(43))
                    If modDateYYYY(samRecord(43)) > modDateYYYY(samRecord(22)) Then
                        serror = serror & "Invalid Call Date: Must be earlier than Maturity date." + smFeed
                    End If

                    If modDateYYYY(samRecord(43)) <= modDateYYYY(samRecord(3)) Then
                        serror = serror & "Invalid Call Date: Must be later than Begin date." + smFeed
                    End If

                    If samRecord(31) <> "" And samRecord(43) <> "" Then
                        If modDateYYYY(samRecord(31)) >= modDateYYYY(samRecord(43)) And Not bmACalledCallableBondRequiresASaleDate Then
                            serror = serror & "A Sale/Early Redeem date must be earlier than a Call Date." + smFeed
                        End If
                    End If
                End If
            End If
        End If

        If serror = "" Then
            ' The call price defaults to 100.00 (par). It needs a call date and cannot be
            ' negative. Below 200 it is a percent, and otherwise a dollar amount divided by par;
            ' for example, 104 or 104,000 on 100,000 par both store 104.00000.
            samRecord(44) = "100.00"
            If Trim(TboxNewCallPrice.Text) = "" Then
                TboxNewCallPrice.Text = ""
            ElseIf samRecord(43) = "" Then
                serror = serror & "A Call Price requires a Call Date." + smFeed
            Else
                Dim NewCallPrice As Double
                NewCallPrice = 0
                Try
                    NewCallPrice = Trim(TboxNewCallPrice.Text)
                    If NewCallPrice < 0 Then
                        serror = serror & "A Call Price can not be negative." + smFeed
                    End If
                    If serror = "" Then
                        If NewCallPrice < 200 Then
                            samRecord(44) = Format(NewCallPrice, "#.00000")
                        Else
                            If dprincipal = 0 Then Throw New DivideByZeroException()
                            samRecord(44) = Format(NewCallPrice / dprincipal * 100, "#.00000")
                        End If
                    End If
                Catch
                    NewCallPrice = 0
                    serror = serror & "Invalid Call Price: " & TboxNewCallPrice.Text + smFeed
                End Try
            End If
        End If

        If serror = "" Then
            ' The adjusted principal is par minus discount plus premium, which equals the price,
            ' and the deferral is the absolute difference between them. For example, a 1,660
            ' discount on 100,000 gives 98,340.00 and a 1,660.00 deferral.
            samRecord(14) = "1"
            dincome = samRecord(4)
            dexpense = samRecord(5)
            dadjustedprincipal = dprincipal - dincome + dexpense
            samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
            ddeferral = dincome - dexpense
            If ddeferral < 0 Then
                ddeferral *= -1
            End If
            samRecord(8) = Format(ddeferral, "#,##0.00")

        End If
        Return serror
    End Function


    Private Sub psubclose()
        Me.Close()
    End Sub



End Class
