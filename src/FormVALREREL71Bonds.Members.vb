' Drives a bond premium and discount schedule screen: it builds the menus, column headers and
' rich-text help, moves input between the text boxes and the shared samRecord array, and turns the
' ListView1 schedule into printed, copied or graphed output. psubRefreshInput loads presets or
' defaults into samRecord and psubSetBoxes copies them to the screen, while psubSetSamRecord and
' psubSaveInputData go the other way and write the preset and quarter files that psubRefreshInput
' later reads. psubQuarterlyTotals appends quarter and annual subtotal rows while the schedule is
' built, consuming accumulators it resets after use. Printing and copying fill the ModListView RF
' and RD arrays row by row and collect lines in salPage. Keyboard movement among input boxes
' follows the alBoxes order set up in psubInitialize.
Partial Class FormVALREREL71Bonds

    '====================================================================================================
    Private Function psubQuarterlyTotals(bQuarterlyIsActive As Boolean, MyLV As ListView, bIsLVdone As Boolean,
                         iFiscalMonth As Integer, sThisMonth As String,
                         DQ1 As Decimal, DQ2 As Decimal, DQ3 As Decimal, DQ4 As Decimal, DQ5 As Decimal, DQ6 As Decimal,
                         DA1 As Decimal, DA2 As Decimal, DA3 As Decimal, DA4 As Decimal, DA5 As Decimal, DA6 As Decimal) As Boolean
        ' DQ6/DA6 are the coupon (cash) payments of the period; they go under the payment column
        ' (subitem 11) where the coupon rows show them.

        If bQuarterlyIsActive = False And bShowAnnualTotals = False Then Return False
        ' Decides whether subtotal rows go into MyLV for this schedule month. It returns True once
        ' a fiscal quarter ends this month or bIsLVdone marks the last month, whether or not a row
        ' was added, and returns False for a fiscal month outside 1 to 12, when DQ1, DQ2 and DQ3
        ' are all zero, or when neither condition holds.
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False
        If DQ1 = 0 And DQ2 = 0 And DQ3 = 0 Then Return False

        Dim bAfiscalMonthEnds As Boolean
        Dim iThisMonth As Integer
        ' sThisMonth must hold the month number in its first two characters and the four-digit
        ' year starting at index 6; a shorter or non-numeric string makes Substring or CInt throw.
        iThisMonth = CInt(sThisMonth.Substring(0, 2))
        bAfiscalMonthEnds = False
        Dim sLVdate As String = ""
        If iFiscalMonth = 12 Then
            sLVdate = sThisMonth.Substring(6, 4) & " "
        End If
        sLVdate = sLVdate & "Annual Total"
        Dim iFiscalQuarterToday As Integer
        ' A positive result is taken to mean a fiscal quarter closes in this calendar month, and
        ' its value 2, 3 or 4 picks the ordinal label; any other positive value keeps 1st.
        iFiscalQuarterToday = modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        If iFiscalQuarterToday > 0 Then
            bAfiscalMonthEnds = True
        End If
        Dim sQuarterIn As String
        sQuarterIn = ""
        If bAfiscalMonthEnds = False Then
            ' With no quarter ending, the last schedule month still gets a subtotal labelled Final
            ' Quarter total, so a partial last quarter is not dropped.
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
        ' The quarter row is built only when quarterly totals are shown; with annual-only totals
        ' the method can still return True after adding just the annual row below.
        If bShowQuarterlyTotals = True Then
            sQuarterIn = sQuarterIn & " Quarter total"
            item1 = New ListViewItem(sQuarterIn)
            item1.UseItemStyleForSubItems = False
            With item1
                .SubItems.Add(Format(DQ1, "#,##0.00"))
                .SubItems.Add(Format(DQ2, "#,##0.00"))
                .SubItems.Add(Format(DQ3, "#,##0.00"))
                .SubItems.Add(Format(DQ4, "#,##0.00"))
                ' Subitem 5 shows DQ5 only for a convertible bond; otherwise it is an empty
                ' string, so the subitem count stays the same.
                If bDoingAConvertibleBond = True Then
                    .SubItems.Add(Format(DQ5, "#,##0.00"))
                Else
                    .SubItems.Add("")
                End If
                ' Straight-line schedules blank subitems 4 and 5, matching the headers that
                ' psubSetLV1ColumnNames relabels as E and F for that method.
                If bmVALREREL72DoingStraightLine = True Then
                    item1.SubItems(4).Text = ""
                    item1.SubItems(5).Text = ""
                End If
                ' In totals-only mode the monthly balance columns carry the quarterly deferral
                ' balance and book value instead of blanks, and both accumulators are zeroed here
                ' so the next quarter starts from 0.
                If bTotalsOnly = False Then
                    .SubItems.Add(" ")
                    .SubItems.Add(" ")
                Else
                    .SubItems.Add(Format(dQuarterlyDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dQuarterlyBookValue, "#,##0.00"))
                    dQuarterlyDeferralBalance = 0
                    dQuarterlyBookValue = 0
                End If
                ' Three blank subitems pad columns 8 to 10 so DQ6 lands in subitem 11; a zero
                ' coupon payment shows as blank rather than 0.00.
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add(If(DQ6 = 0, "", Format(DQ6, "#,##0.00")))
            End With
            ' UseItemStyleForSubItems is False so these per-subitem colours take effect; columns 6
            ' and 7 are coloured only when they hold totals.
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
                ' A negative DQ3 is flagged with the error label's back colour on column 3; any
                ' exception here is ignored and the row is still added.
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
                    ' As with the quarter row, the annual deferral balance and book value appear
                    ' only in totals-only mode and are reset to 0 once shown.
                    .SubItems.Add(Format(dAnnualDeferralBalance, "#,##0.00"))
                    .SubItems.Add(Format(dAnnualBookValue, "#,##0.00"))
                    dAnnualDeferralBalance = 0
                    dAnnualBookValue = 0
                End If
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add(If(DA6 = 0, "", Format(DA6, "#,##0.00")))
            End With
            ' Unlike the quarter row, all eight leading subitems take the annual colour whether or
            ' not totals-only mode is on.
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

    Private Sub psubSetLV1ColumnNames()

        ' Before any header is set, samRecord(14) is forced to 1, the FASB zero-rate flag is
        ' cleared and ListView1 is emptied, so each call rebuilds the white header rows from
        ' scratch.
        moddata.samRecord(14) = "1"
        ModFASB.bFASBZERORATEOKAY = False

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        Dim itmx As ListViewItem
        Dim t, itm, m, n As String
        With ListView1

            .Columns(0).Text = "Activity"
            .Columns(1).Text = "B=C+or-D"
            ' Record fields 5 and 4 decide the sign shown in column B: field 5 larger gives C-D,
            ' otherwise C+D; if either fails CDbl the neutral C+or-D label is kept.
            Try 'premium vs discount instrument

                If CDbl(moddata.samRecord(5)) > CDbl(moddata.samRecord(4)) Then 'yld>coupon
                    .Columns(1).Text = "B=C-D"
                Else
                    .Columns(1).Text = "B=C+D"
                End If
            Catch ex As Exception
                .Columns(1).Text = "B=C+or-D"
            End Try

            ' Until a bond is loaded or read from a file the headers show formula names;
            ' afterwards they show the actual coupon text, and the EIR and constant rate formatted
            ' to five decimals.
            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(2).Text = "C=Par*Coupon"
            Else
                .Columns(2).Text = "C=Par*" & Trim(TboxRate.Text)

            End If


            ' Column D's formula depends on whether dincome exceeds dexpense; for a convertible
            ' bond D is measured against F, the constant-rate interest, rather than against C.
            If bDoingAConvertibleBond = False Then
                If dincome > dexpense Then
                    .Columns(3).Text = "D=E-C"

                Else
                    .Columns(3).Text = "D=C-E"

                End If
            Else : If dincome > dexpense Then
                    .Columns(3).Text = "D=E-F"

                Else
                    .Columns(3).Text = "D=F-E"

                End If

            End If

            If bIAmLoaded = False And bIamAfile = False Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & Format(dEIR, "#0.00000")

            End If


            If bDoingAConvertibleBond = True Then
                If bIAmLoaded = False And bIamAfile = False Then
                    .Columns(5).Text = "F=Par*Constant"
                Else
                    .Columns(5).Text = "F=Par*" & Format(dConstantRate, "#0.00000")
                End If
            Else
                ' For a non-convertible bond column F is labelled F=Convertible, or just F when
                ' bmMarketing is True.
                If ModCustomer.bmMarketing = False Then
                    .Columns(5).Text = "F=Convertible"
                Else
                    .Columns(5).Text = "F"
                End If

            End If

            .Columns(6).Text = "G=PriorG-D"
            ' Column H adds G to Par when expense exceeds income and subtracts it otherwise; the
            ' call case further down can override this.
            If dexpense > dincome Then
                .Columns(7).Text = "H=Par+G"
            Else
                .Columns(7).Text = "H=Par-G"
            End If


            ' Straight-line relabelling of D, E and F comes last, so it overrides every label
            ' chosen above.
            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                .Columns(3).Text = "D=Recognition"
                .Columns(4).Text = "E"
                .Columns(5).Text = "F"

            End If

        End With


        itmx = ModListView.pfunLVNewWHITEFiller("Activity")


        With itmx
            .SubItems.Add("Days---------------")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With

        Dim p As String
        ' When opened from reports an extra first row shows the record name from field 30,
        ' prefixed OID: or Cost: by the import flags; if both flags are set the Cost: prefix wins
        ' because it is assigned last.
        If bIWasCalledByReports = True Then
            p = moddata.samRecord(30)
            If bImportRecordisOID = True Then
                p = "OID: " & moddata.samRecord(30)
            End If
            If bImportRecordisIssueCosts = True Then
                p = "Cost: " & moddata.samRecord(30)
            End If

            itmx = ModListView.pfunLVNewWHITEFiller(p)
            With itmx
                .SubItems.Add(" ")
                If moddata.bmCostBasisAccounting = True Then
                    .SubItems.Add("Earned(calculated)")
                Else
                    .SubItems.Add(" ")
                End If
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, itmx)
        End If

        ' t becomes the column D heading, itm the column G heading, and m and n the second-line
        ' captions under D and G; all start as the discount and accretion defaults.
        t = "Discount"
        itm = t
        m = "Accretion"
        n = "Balance"

        ' Choice 271 switches to Premium and Amortization, and 171 keeps Discount but uses
        ' Amortization, before any record comparison is made.
        If ModDocVALREREL.smUSCchoice = "271" Then
            t = "Premium"
            m = "Amortization"
        End If

        If ModDocVALREREL.smUSCchoice = "171" Then
            m = "Amortization"
        End If

        ' For a loaded or cross-application record the premium or discount wording comes from
        ' comparing fields 5 and 4, and a field 44 value other than 100 adds & CallGain to the
        ' column D heading only. A parse failure in the outer Try resets all three captions to the
        ' discount defaults; one in the inner Try only skips the CallGain suffix.
        If bIAmLoaded = True Or ModDocVALREREL.bmUSCcrossapp = True Then

            Try 'premium vs discount instrument

                If CDbl(moddata.samRecord(5)) > CDbl(moddata.samRecord(4)) Then 'yld>coupon
                    t = "Premium"
                    itm = t
                    m = "Amortization"

                    Try 'same as below
                        If CDbl(moddata.samRecord(44)) <> 100 Then 'COSTBASIS
                            t = "Premium & CallGain"
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    t = "Discount"
                    itm = t

                    Try 'same as above
                        If CDbl(moddata.samRecord(44)) <> 100 Then 'COSTBASIS
                            t = "Discount & CallGain"
                        End If
                    Catch ex As Exception

                    End Try
                End If


            Catch ex As Exception
                t = "Discount"
                itm = t
                m = "Accretion"

            End Try
        End If

        ' Equal fields 5 and 4 with field 44 not 100 switch columns D and G to call recognition
        ' and make G grow by D; H then adds G when field 44 exceeds 100 (say 104) and subtracts it
        ' otherwise (say 98). This test has no Try, so fields 5 and 4, and field 44 when they are
        ' equal, must parse as numbers here.
        If CDbl(moddata.samRecord(5)) = CDbl(moddata.samRecord(4)) Then 'yld=coupon

            If CDbl(moddata.samRecord(44)) <> 100 Then 'COSTBASIS
                If bIAmLoaded = True Or ModDocVALREREL.bmUSCcrossapp = True Then
                    t = "Call"
                    itm = t
                    m = "Recognition"
                    n = "Recognized"
                    ListView1.Columns(6).Text = "G=PriorG+D"

                    If CDbl(moddata.samRecord(44)) > 100 Then 'COSTBASIS
                        ListView1.Columns(7).Text = "H=Par+G"

                    Else
                        ListView1.Columns(7).Text = "H=Par-G"

                    End If

                End If


            End If
        End If

        itmx = ModListView.pfunLVNewWHITEFiller("Accrual days,")




        With itmx
            .SubItems.Add("Coupon Interest")
            .SubItems.Add("Interest at")
            .SubItems.Add(t)
            .SubItems.Add("Interest at")

            ' Column F's caption is N/A for non-convertibles, blank when bmMarketing is True, and
            ' Interest at for convertibles; the second header row follows the same split.
            If bDoingAConvertibleBond = False Then
                If ModCustomer.bmMarketing = False Then
                    .SubItems.Add("N/A")
                Else
                    .SubItems.Add("")
                End If

            Else
                .SubItems.Add("Interest at")

            End If

            .SubItems.Add(itm)

            ' Column H reads Book Value or Cost Basis Book Value across the two header rows,
            ' depending on bmUseCostBasis.
            If moddata.bmUseCostBasis = False Then
                .SubItems.Add("Book")
            Else
                .SubItems.Add("Cost Basis")
            End If

            ' Straight-line mode reuses columns E and F for the captions Rate change and Reduction
            ' to Par.
            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                itmx.SubItems(4).Text = "Rate"
                itmx.SubItems(5).Text = "Reduction"
            End If

        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, itmx)


        itmx = ModListView.pfunLVNewWHITEFiller("Month'Year")
        With itmx
            ' Column B's second caption repeats the sign choice made for its header, falling back
            ' to blank if field 5 or 4 does not parse.
            Try ' add or sub
                If CDbl(moddata.samRecord(5)) > CDbl(moddata.samRecord(4)) Then 'yld>coupon
                    .SubItems.Add("minus Column D")
                Else
                    .SubItems.Add("plus Column D")
                End If


            Catch ex As Exception
                .SubItems.Add("")
            End Try

            .SubItems.Add("Coupon rate")
            .SubItems.Add(m)
            .SubItems.Add("Effective rate")


            If bDoingAConvertibleBond = False Then
                If ModCustomer.bmMarketing = False Then
                    .SubItems.Add("")
                Else
                    .SubItems.Add("")
                End If

            Else
                .SubItems.Add("Constant rate")

            End If


            .SubItems.Add(n)


            If moddata.bmUseCostBasis = False Then
                .SubItems.Add("Value")
            Else
                .SubItems.Add("Book Value")
            End If

            If ModFASB.bmVALREREL72DoingStraightLine = True Then
                itmx.SubItems(4).Text = "change"
                itmx.SubItems(5).Text = "to Par"
            End If

        End With
        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, itmx)


        ' Column widths are recalculated only before a bond is loaded, with
        ' ModListView.imRVWidthReportNumber set to 1.
        If bIAmLoaded = False Then
            ModListView.imRVWidthReportNumber = 1
            ModListView.modLVsubgetReportWidths(ListView1)

        End If

    End Sub

    Private Function pfunRTB1Text() As String

        ' Builds the help pane text as one string of inline style markers (cmBold, cmGreen,
        ' cmItalic, cmFont08, cmRed) and smFeed line breaks, which psubInitialize hands to
        ' psubModDocCreateRichTextBox for RTB1. Sections vary with smUSCchoice, the cost-basis and
        ' cross-application flags, and straight-line mode.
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


        ' The short-file note about par matches psubRefreshInput, which puts the default par back
        ' into samRecord(2) in that mode.
        If bShortFile = True Then
            sa = sa & "Note:  The demo allows all input values to be changed except par." &
                smFeed
            sa = sa & smFeed
        End If

        ' Cross-application records name the imported item from samRecord(30); the instructions
        ' for editing it are shown only when cost-basis accounting is off.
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


        ' Section headings reuse the live captions of BtnDisplay, Label2, Label4, CB1, LabelFiscal
        ' and CBTotalsOnly, so the help follows the screen text.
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


        ' This changes Label2's caption on the form itself, not only in the help string, before
        ' the caption is read on the next statement.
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


        ' The Override section is left out in straight-line mode.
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


        ' The third input's heading follows the choice: Issue costs for 171, Acquisition costs for
        ' 271, and Price for every other value.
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

        ' Choice 171 titles the start date Issue Date and all others Begin Date; each date section
        ' ends with the text from pfunModDocUSCYY.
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

        ' The Call Price section appears only when bmUseCostBasis is True.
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

        ' saFName(39) supplies the name of the column F rate used throughout these paragraphs.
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


        ' Choice 4 describes only an actual-days basis, consistent with psubInitialize hiding RB6
        ' for that choice.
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
        ' The Effective Rate section text comes from PfunModVALRERELDocF with the key F02.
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

        ' The explanation of a red column D is added only when cost-basis accounting is off.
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

    Private Sub psubMyMainMenu()
        ' The File menu title is copied from the first item of moddata.ModForm.MainMenu1. The
        ' print, copy, graph, save and refresh items are kept in fields and start disabled;
        ' psubSaveInputData and psubRefreshInput are the routines here that change the save and
        ' refresh items.
        Dim nwTtry As New MainMenu
        With nwTtry
            .MenuItems.Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add("P&rint Preferences", New EventHandler(AddressOf btnPrintPrefs_Click))


                'TFS 8089
                .Add("Bond Settin&gs", New EventHandler(AddressOf btnPrintPrefs_Click))
                .Add("-")

                mMenuF2 = New MenuItem("&Print schedule", New EventHandler(AddressOf btnf2_Click))
                mMenuF2.Enabled = False
                .Add(mMenuF2)

                mMenuF3 = New MenuItem("&Copy schedule", New EventHandler(AddressOf btnf3_Click))
                mMenuF3.Enabled = False
                .Add(mMenuF3)

                mmenuF6 = New MenuItem("&Graph schedule", New EventHandler(AddressOf btnf6_Click))
                mmenuF6.Enabled = False
                .Add(mmenuF6)
                .Add("-")

                mMenuF5 = New MenuItem("&Save Input data", New EventHandler(AddressOf btnf5_Click))
                mMenuF5.Enabled = False
                .Add(mMenuF5)
                .Add("-")
                mMenuRefresh = New MenuItem("Refresh &Input data", New EventHandler(AddressOf InputRefresh_Click))
                mMenuRefresh.Enabled = False
                .Add(mMenuRefresh)

                .Add("-")
                .Add("E&xit", New EventHandler(AddressOf btnEscape_Click))
                ' The marketing entries, including a caption-only Marketing .... item with no
                ' handler, are added only when bmMarketing is True.
                If bmMarketing = True Then
                    .Add("-")
                    .Add("Marketing ....")
                    .Add("&Marketing Screen", New EventHandler(AddressOf psubShowMarketing_click))
                End If
            End With

            .MenuItems.Add(WBarEdit)


            .MenuItems.Add("&View")
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add("&Font: Set display style and size", New EventHandler(AddressOf qsubmenuLVFontFamily_Click))    '10/21/12 -new sub

                Dim mMenu1 As New MenuItem("Font: &Size only")
                ' pfunModColorGetViewMenuFonts fills mMenu1's submenu, whose first entry is
                ' removed before the submenu is attached.
                pfunModColorGetViewMenuFonts(mMenu1)
                mMenu1.MenuItems.RemoveAt(0)
                .Add(mMenu1)
            End With

            .MenuItems.Add("&Help")
            With .MenuItems(.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")

                .Add("&Enlarge Help display", New EventHandler(AddressOf btnf1_Click))
                .Add("-")

                'Add web site
                If Trim(moddata.smPricePageLink) <> "" Then
                    ' The Price item is added only when smPricePageLink is not blank.
                    .Add("&Price", New EventHandler(AddressOf qsubAboutHelp_Click))
                    .Add("-")
                End If

                .Add(WBarAbout)
            End With

        End With

        ' As its twin FormVALREREL71IssueCostsCalculatorVALREREL574 does: with the 2019 menu strip
        ' and no thread alive, a MenuStrip replaces MainMenu1 (the Load and the schedule routines
        ' use menustrip1, menuFileOpen and menuFileCopy); otherwise the menu above is merged.
        If bmUse2019MenuStrip = True And ModForm.qfunIsEitherThreadAlive() = False Then
            ' Exceptions while disposing MainMenu1 or PanelHelp are ignored so the switch to the
            ' menu strip still goes ahead.
            Try
                Me.MainMenu1.Dispose()
                Me.PanelHelp.Dispose()
            Catch exc As Exception
            End Try
            menustrip1 = qfunInitializeMenuStrip("FEVH")
            Dim tsItem As ToolStripMenuItem = CType(menustrip1.Items.Item("File"), ToolStripMenuItem)
            ' menuFileOpen holds the print item that runs btnf2_Click, and menuFileCopy holds the
            ' copy item; both are created with False where the other items pass True, mirroring
            ' the disabled MainMenu items.
            menuFileOpen = qfunInitializeToolStripItem(tsItem, "MenuFileOpen", "&Print preview", "printer", False, "Send schedule to printer", AddressOf Me.btnf2_Click)
            qfunInitializeToolStripItem(tsItem, "menuFilePrintPrefs", "P&rinter Settings", "PrintPrefs", True, "Set printer font style size", AddressOf Me.btnPrintPrefs_Click)
            menuFileCopy = qfunInitializeToolStripItem(tsItem, "menuFileCopy", "&Copy schedule", "Copy", False, "Copy the schedule and paste elsewhere", AddressOf Me.btnf3_Click)
            If bmMarketing = True Then
                qfunInitializeToolStripItem(tsItem, "menufileMarketingscreen", "&Marketing Screen", "", True, "Open Marketing text box", AddressOf psubShowMarketing_click)
            End If
            qfunInitializeToolStripItem(tsItem, "menuFileexit", "E&xit", "Exit", True, "Close this screen", AddressOf Me.btnEscape_Click)

            tsItem = CType(menustrip1.Items.Item("Edit"), ToolStripMenuItem)
            ' The form's own Edit items are reused in the strip, and qsubEBarDisable runs straight
            ' after they are attached.
            tsItem.DropDownItems.AddRange(New ToolStripItem() {menuEditUndo, menuEditCut, menuEditCopy, menuEditPaste, menuEditDelete, menuEditSelectAll})
            qsubEBarDisable()

            tsItem = CType(menustrip1.Items.Item("View"), ToolStripMenuItem)
            qfunInitializeToolStripItem(tsItem, "menuViewListViewPrefs", "&Font: Set schedule display style and size", "Settings", True, "Change the look of the list", AddressOf qsubmenuLVFontFamily_Click)
            ' The Size item has no handler of its own; its five children call the ModColorFontSize
            ' handlers and take their captions from msize6 to msize10.
            Dim tsSize As ToolStripMenuItem = qfunInitializeToolStripItem(tsItem, "menuViewListViewPrefs", "Font: &Size only", "Settings", True, "Change font size only", Nothing)
            menuViewlistview6 = qfunInitializeToolStripItem(tsSize, "menuViewTemp6", msize6.Text, "", True, "", AddressOf ModColorFontSize6_Click)
            menuViewlistview7 = qfunInitializeToolStripItem(tsSize, "menuViewTemp7", msize7.Text, "", True, "", AddressOf ModColorFontSize7_Click)
            menuViewlistview8 = qfunInitializeToolStripItem(tsSize, "menuViewTemp8", msize8.Text, "", True, "", AddressOf ModColorFontSize8_Click)
            menuViewlistview9 = qfunInitializeToolStripItem(tsSize, "menuViewTemp9", msize9.Text, "", True, "", AddressOf ModColorFontSize9_Click)
            menuViewlistview10 = qfunInitializeToolStripItem(tsSize, "menuViewTemp10", msize10.Text, "", True, "", AddressOf ModColorFontSize10_Click)

            tsItem = CType(menustrip1.Items.Item("Help"), ToolStripMenuItem)
            qfunInitializeToolStripItem(tsItem, "menuhelptopics", "&Help Topics", "Help", True, "View Help screens", AddressOf WBarHelpFiles_Click)
            qfunInitializeToolStripItem(tsItem, "menuhelpenlarge", "&Enlarge this screen's Help section", "Tips", True, "View Help section in a larger viewing area", AddressOf btnf1_Click)
            If Trim(smPricePageLink) <> "" Then
                tsItem.DropDownItems.Add("-")
                qfunInitializeToolStripItem(tsItem, "menuhelpprices", "&Prices", "prices", True, "View price page", AddressOf qsubAboutHelp_Click)
                qfunInitializeToolStripItem(tsItem, "menuhelpemail", "E&mail a question", "email", True, "How to send an email", AddressOf qsubAboutHelp_Click)
                qfunInitializeToolStripItem(tsItem, "menuhelpecall", "&Call us", "phone", True, "How to call us", AddressOf qsubAboutHelp_Click)
                tsItem.DropDownItems.Add("-")
            End If
            qfunInitializeToolStripItem(tsItem, "menuhelpabout", "&About the software", "beltera", True, "Information about this software", AddressOf qsubAboutHelp_Click)

            ' The strip is added to the form and pinned to the top, and PanelScreens is moved to
            ' start one pixel below it.
            Me.Controls.Add(menustrip1)
            menustrip1.Top = 0
            menustrip1.Visible = True
            menustrip1.BringToFront()
            With PanelScreens
                .Top = menustrip1.Height + 1
                .Left = 0
            End With
            psubModColorBlueFade(Me, PanelScreens)
        Else
            ' Without the strip, the existing MainMenu1 is emptied before the new menu is merged
            ' in, so repeated calls do not duplicate items.
            MainMenu1.MenuItems.Clear()
            MainMenu1.MergeMenu(nwTtry)
        End If
    End Sub

    Private Sub psubInitialize()
        'format screen components appropriately.
        If smUSCchoice = "5" Then
            'change label text
        End If


        ' Choice 4 hides RB6, the 365 option, leaving 360 and actual days.
        If smUSCchoice = "4" Then   '7/5/11
            RB6.Visible = False
        End If

        ' The help pane and headers are set first; psubRefreshInput runs last, after alBoxes and
        ' the box handlers are in place.
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubSetLV1ColumnNames() 'Set the names for lv1
        psubSetDesiredBlank()   'set initial values (blank) for lvDesired

        TBoxDesired.Text = ""
        TBoxDesired.Visible = False

        Dim i As Integer
        ' Only direct children of the form whose type is exactly TextBox get the KeyPress handler;
        ' boxes nested in panels or derived from TextBox fail this test.
        For i = 0 To Me.Controls.Count - 1  '11/3/2019
            Dim obj As Object = Me.Controls.Item(i)
            If obj.GetType Is GetType(System.Windows.Forms.TextBox) Then
                Dim tBox As TextBox = DirectCast(obj, TextBox)
                Try
                    AddHandler tBox.KeyPress, AddressOf qsubWin7TextBoxKeyPress  '7/26/2021
                Catch
                End Try
            End If
        Next
        alBoxes = New ArrayList
        Dim ttexte As New TextBox
        With alBoxes
            ' The placeholder TextBox at index 0 makes the real boxes start at 1, so the handler
            ' loop and psubGetNextBox and psubGetPriorBox treat 1 as the first box and the last
            ' index as the end.
            .Add(ttexte)    '1/21/02 done so boxes & index numbers are same
            .Add(TboxPrincipal)
            .Add(TboxRate)
            .Add(TboxPayment)
            .Add(TboxTerm)
            .Add(TboxIncome)

            .Add(TboxNewCallDate)
            .Add(TboxNewCallPrice)

            .Add(TBoxConvertibleDate)
            .Add(TBoxConvertibleRate)
            .Add(TBoxCallDate)

        End With

        For i = 1 To alBoxes.Count - 1 '11/3/2019
            AddHandler CType(alBoxes(i), TextBox).Enter, AddressOf TB1_Enter
            ' TB1_Enter and the empty TB1_Leave are both attached to Enter; KeyDown sends Enter
            ' and the arrow keys to MyBoxes_KeyDown for navigation.
            AddHandler CType(alBoxes(i), TextBox).Enter, AddressOf TB1_Leave
            AddHandler CType(alBoxes(i), TextBox).KeyDown, AddressOf MyBoxes_KeyDown
        Next

        psubRefreshInput()


    End Sub

    Private Function pfunMoveTextToVariables() As String
        Dim sa As String
        Dim saerror As String

        sa = ""
        saerror = ""
        ' pfuntesttextboxes returns an empty string when the inputs pass; any non-empty message
        ' skips every assignment below and is returned as it is for the caller to show.
        saerror = pfuntesttextboxes()
        If saerror = "" Then

            bFASBZERORATEOKAY = False

            Try
                ' A blank or non-numeric EIR box falls back to dnoterate; the day basis is then
                ' copied into samRecord(21) with no decimals, so 365.0 becomes 365.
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


            ' The dates in samRecord(3) and samRecord(22) are pushed to DP1 and DP2; a value CDate
            ' cannot parse leaves that picker unchanged.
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

    Private Sub psubSetDesiredBlank()
        ' Besides hiding the desired-price panel, this clears the call and convertible inputs, so
        ' it has to run before psubRefreshInput fills them, as psubInitialize does.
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

    ''' <summary>
    ''' bFirstPass True prints the amortization columns (0 to 7) with the input block; False is the
    ''' second pass, printed when the bond has a payment code, with the payment columns (8 to 13)
    ''' of the rows that carry them. In PDF mode each pass is added to SalPageTwo.
    ''' </summary>
    Private Sub psubPrintListView(ByVal bFirstPass As Boolean)
        ' The first pass prints slots 0 to 7 from columns 0 to 7; the second pass maps seven slots
        ' to column 0 and columns 8 to 13, so slot 7 always prints blank.
        Cursor = Cursors.WaitCursor
        Dim aiCols() As Integer = {0, 1, 2, 3, 4, 5, 6, 7}
        If Not bFirstPass Then aiCols = New Integer() {0, 8, 9, 10, 11, 12, 13}
        qsubDoing(True, "Preparing")
        ' salPage starts with a first-line marker, the title with a page-number marker, and the
        ' date range from TboxTerm and TboxIncome.
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            RF = New String(7) {}
            RD = New String(7) {}
            ' These first format codes lay out the input-value rows; they are replaced before the
            ' column header row is joined.
            RF(0) = "L25" : RF(1) = "L25" : RF(2) = "L25" : RF(3) = "L25"
            RF(4) = "L5" : RF(5) = "L5" : RF(6) = "L5" : ModListView.RF(7) = "L15"
            ' iAnnualNumber is the index of the last header row in ListView1: 1 normally, 2 when
            ' psubSetLV1ColumnNames added the reports row first.
            Dim iAnnualNumber As Integer = 1
            If bIWasCalledByReports = True Then
                iAnnualNumber += 1
            End If
            For J As Integer = 0 To 7
                RD(J) = ""
            Next
            ' On the first pass three rows of label and value pairs describe the inputs; on the
            ' second pass the range is 1 To 0, so none are printed.
            For J As Integer = 1 To If(bFirstPass, 3, 0)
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
            ModListView.RF(0) = "L14" : ModListView.RF(1) = "R17" : ModListView.RF(2) = "R17" : ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17" : ModListView.RF(5) = "R17" : ModListView.RF(6) = "R16" : ModListView.RF(7) = "R18"
            ' The header row uses the ListView column captions, mapped through aiCols.
            For J As Integer = 0 To 7
                RD(J) = ""
                If J < aiCols.Length Then RD(J) = Trim(ListView1.Columns(aiCols(J)).Text)
            Next
            salPage.Add(modfunListViewJoin("N"))
            'now for each line of data
            For K As Integer = 0 To ListView1.Items.Count - 1
                'build the data for a line
                For J As Integer = 0 To 7
                    ModListView.RD(J) = ""
                    ' Subitems beyond an item's count print as blank, so short header rows and
                    ' rows without payment columns do not throw.
                    If J < aiCols.Length AndAlso aiCols(J) < ListView1.Items(K).SubItems.Count Then ModListView.RD(J) = Trim(ListView1.Items(K).SubItems(aiCols(J)).Text)
                Next
                ' On the second pass rows with nothing in slots 1 to 6 are skipped, leaving only
                ' rows that carry payment data.
                If Not bFirstPass AndAlso (ModListView.RD(1) & ModListView.RD(2) & ModListView.RD(3) & ModListView.RD(4) & ModListView.RD(5) & ModListView.RD(6)).Trim = "" Then Continue For
                Try
                    ' A row with slots 1 and 2 blank prints only its first column as a label line;
                    ' other rows are joined by the format codes and, when the item's back colour
                    ' is not white, boxed with moddatasubInsertBox.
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
                        ' A first column containing # or + with slot 1 blank replaces the line
                        ' just added with a hand-spaced line of slots 0 to 5.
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
                ' After the last header row an underline marker is added, and imTitleLines is set
                ' one past the current line count before qsubPrintDocument receives it.
                If K = iAnnualNumber Then
                    salPage.Add("<Underline>")
                    imTitleLines = salPage.Count + 1
                End If
                ' Any row whose first column contains Annual is followed by a blank line.
                If InStr(ModListView.RD(0), "Annual") > 0 Then
                    salPage.Add("")
                End If
            Next
            ' bmReportPrinter is forced False for this print and restored afterwards; in PDF mode
            ' the lines go to SalPageTwo instead of the printer, and salPage is kept rather than
            ' reset.
            Dim bTemp As Boolean = bmReportPrinter
            bmReportPrinter = False
            If bDoingPDF = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                SalPageTwo.AddRange(salPage)
            End If

            bmReportPrinter = bTemp
        Catch ex As Exception
            ' An exception while building or printing shows the error text, and control still
            ' falls through to reset the progress display and cursor.
            qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        If bDoingPDF = False Then
            salPage = New ArrayList
        End If
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub psubPrintPrefs()
        'print preference dialog
        Me.Cursor = Cursors.WaitCursor  '8/2/05
        ' The P lock is taken before the dialog and released in Finally after a refresh; the
        ' dialog opens only when imError is 0.
        qsubLock("P") '10/9/06 - to eliminate text refresh problem if click on print icon

        If imError = 0 Then
            Dim Ftemp As Form = New FormPrintPrefs
            Try
                ' Any exception from showing or using the dialog is reported, with the dialog
                ' form's name, through qsubInternalError and not raised.
                Ftemp.ShowDialog(Me)    '4/7/04 changed to modal

            Catch ex As Exception 'added *** 4/5/09 because of possible bug on this form (?) requiring debug

                Dim outstr As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubInternalError("An error occurred trying to open (or while operating within) module: " & Ftemp.Name & smFeed, outstr)

            Finally
                Ftemp.Dispose()


                Try
                    Me.Refresh()
                    qsubUnLock("P") '10/9/06 added to eliminate text refresh problem when return to form
                Catch
                End Try


            End Try
        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default 'added 4/15/10

    End Sub

    Private Sub psubSaveInputData()
        ' psubSetSamRecord copies the boxes into samRecord first, so modPack stores the current
        ' screen, which psubRefreshInput later unpacks from the same preset file.
        psubSetSamRecord()
        Dim alData As New ArrayList
        alData.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alData, True)
        alData = New ArrayList
        ' The second file holds three values read back by psubRefreshInput: a totals code (T when
        ' CB1 is checked, else A when CB2 is, else F), the ending fiscal month, and T or F for
        ' totals-only. Example: CB1 unchecked, CB2 checked, month 6 and totals-only off write A,
        ' 6, F.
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
        ' Saving hides the unsaved indicator, disables Save and enables Refresh, since a preset
        ' now exists to reload.
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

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
            ' A failure while the graph form is open hides LabelF6, which also blocks later btnf6
            ' clicks.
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
            ' imError and the help description are cleared whatever the outcome.
            imError = 0
        End Try
        '--------------------------------------------------------------------------
        imRVWidthReportNumber = 1
        ' Font sizes are reapplied with ListView1 as the only control in the list.
        alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub psubCopyListView()
        '===================================================================================================================
        Cursor = Cursors.WaitCursor
        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed

        ' qfunMsgBox returns Y, N or C from the YNC choice; C skips copying but still resets
        ' salPage and the cursor.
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


            ' Ten label and value pairs for the inputs, separated by cmChar, come before the
            ' schedule rows.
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
            ' Y copies rows as shown; N copies them with rows and columns switched.
            If sAnswer = "Y" Then
                salPage.AddRange(modfunListViewCopyRegular(ListView1, False))
            Else
                salPage.AddRange(modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' bLVwasCopied is set only when the schedule has more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' When bmWeb is False the lines are saved to smUSCcopyfile and the clipboard is
                ' loaded from that file; the row count in the message includes the ten input
                ' lines.
                If bmWeb = False Then
                    modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)

                    qsubSetDataObjectFromAFile(smUSCcopyfile)
                End If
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
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub psubRefreshInput()
        'pull in data/refresh input screen
        mMenuRefresh.Enabled = False


        ' Cross-application records skip presets and defaults and keep samRecord as it stands; the
        ' totals settings below still apply to them.
        If bmUSCcrossapp = False Then
            Dim drincipal As Double = 49200
            Dim spri As String = "49,200.00"
            ' When modCultureIsOurCulture is False the default par is rebuilt with the current
            ' culture's ToString, giving 49200 with no group separator, and placed straight in the
            ' box.
            If modCultureIsOurCulture = False Then
                spri = drincipal.ToString
                TboxPrincipal.Text = spri
            End If

            If System.IO.File.Exists(smVALRERELPresets) And bmWeb = False Then  '10/21/09  -added '*** 12/13/07 
                Try
                    ' The first Input Data entry of the preset file is unpacked into samRecord; a
                    ' failure is ignored, and a stored convertible rate of 0.00000 is turned back
                    ' into blank.
                    modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                    mMenuRefresh.Enabled = True

                    If samRecord(38) = "0.00000" Then samRecord(38) = ""    '9/2/2014 - (Note: Fortunately, because qsubCopyNewFileSpecificRecordOnly doesn't store blank value in index 38, so it didn't get tainted)
                Catch

                End Try

                ' In short-file mode the par from the preset is replaced by the default par before
                ' psubSetBoxes shows it.
                If bShortFile = True Then

                    samRecord(2) = spri
                Else
                    'preset path is fine

                End If

            Else        'no presets - set standard defaults

                If bShortFile = True Then
                    TboxPrincipal.Text = spri
                Else
                    'no files for VALREREL2 crossapp -2/24/2019
                End If
                Dim sd As String

                Select Case smUSCchoice
                    Case "171"  '7/27/09
                        TboxPayment.Text = "500.00"
                    Case "271"
                        TboxPayment.Text = "500.00"
                End Select

                TboxEIRC.Text = ""

                TBoxOverride.Text = ""
                RB2.Checked = True

                TboxTerm.Text = ShowAnyDate(smDate)

                ' The end date takes smDate with the two characters after the first three replaced
                ' by 15, converts it, and passes it to modAddTime with 60 and 1.
                sd = smDate.Substring(0, 3) & "15" & smDate.Substring(5)
                TboxIncome.Text = ChangeDateToString(modAddTime(modGetDate(sd, True), 60, 1), False)
                ' The defaults are stored in samRecord here because psubSetBoxes, called below,
                ' reads the screen values back from samRecord.
                psubSetSamRecord()

            End If
        End If
        ' Totals default to annual only, with the fiscal year ending in month 12; when bmWeb is
        ' True these defaults stay.
        bTotalsOnly = False
        CBTotalsOnly.Checked = False

        CB1.Checked = False
        CB2.Checked = True
        bShowQuarterlyTotals = False
        bShowAnnualTotals = True

        Dim alTemp As New ArrayList

        iEndingFiscalMonth = 12     '1/7/05
        If bmWeb = True Then
            CB1.Checked = False
            bShowQuarterlyTotals = False

            CB2.Checked = True
            bShowAnnualTotals = True
        Else
            Try

                ' The quarter file written by psubSaveInputData overrides the defaults value by
                ' value: T turns quarterly on and leaves annual on, a bad month falls back to 12,
                ' and a read error keeps whatever was set so far.
                alTemp = modDataFunReadAnyFile(sQuarterFile, "Input Data")    '1/7/05
                If alTemp.Count > 0 Then
                    If CStr(alTemp(0)) = "F" Then
                        CB1.Checked = False
                        bShowQuarterlyTotals = False

                        CB2.Checked = False
                        bShowAnnualTotals = False

                    ElseIf CStr(alTemp(0)) = "A" Then   'added for annual only totals option
                        CB1.Checked = False
                        bShowQuarterlyTotals = False

                        CB2.Checked = True
                        bShowAnnualTotals = True

                    ElseIf CStr(alTemp(0)) = "T" Then
                        CB1.Checked = True
                        bShowQuarterlyTotals = True
                    End If
                End If
                If alTemp.Count > 1 Then    '1/7/05
                    Try
                        iEndingFiscalMonth = CInt(alTemp(1))
                    Catch
                        iEndingFiscalMonth = 12
                    End Try
                End If
                If alTemp.Count > 2 Then
                    If CStr(alTemp(2)) = "T" Then
                        CBTotalsOnly.Checked = True
                        bTotalsOnly = True
                    End If
                End If
            Catch
            End Try
        End If

        CBFiscalMonth.Text = CStr(iEndingFiscalMonth)
        ' psubSetBoxes shows samRecord on screen and sets the radio buttons; then the save
        ' indicator is hidden and the day and payment values are recomputed from the radio
        ' buttons.
        psubSetBoxes()
        mMenuF5.Enabled = False
        LabelF5.Visible = False
        psubsetRB1text()
        psubsetRB3text()
    End Sub


    Private Sub TB1_Enter(ByVal sender As Object, ByVal e As EventArgs)

        Try
            ' A sender not in alBoxes gives index -1, the lookup throws and focus moves to RTB1;
            ' otherwise the box becomes current and its whole text is selected so typing replaces
            ' it.
            Dim i As Integer = alBoxes.IndexOf(sender)
            iCurrentBox = CType(alBoxes(i), TextBox)
            imCurrent = i

            iCurrentBox.SelectionStart = 0                   '1/21/02
            iCurrentBox.SelectionLength = Len(iCurrentBox.Text)
        Catch
            RTB1.Focus()
        End Try
    End Sub

    Private Sub TB1_Leave(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub MyBoxes_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' CStr of the Keys value yields its numeric code: 13 (Enter) and 40 (Down) move forward,
        ' 38 (Up) moves back, and other keys do nothing.
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "13", "40" 'enter, down arrow
                psubGetNextBox()
            Case "38" 'up arrow
                psubGetPriorBox()
            Case Else
        End Select
    End Sub

    Private Sub psubSetSamRecord()
        samRecord(14) = "1"
        samRecord(2) = Trim(TboxPrincipal.Text)
        samRecord(1) = Trim(TboxRate.Text)
        samRecord(17) = Trim(TboxPayment.Text)
        samRecord(3) = Trim(TboxTerm.Text)
        samRecord(22) = Trim(TboxIncome.Text)
        ' Field 5 is always set to 0.00 here, which feeds the field 5 against field 4 comparisons
        ' in psubSetLV1ColumnNames.
        samRecord(5) = "0.00"
        samRecord(16) = Trim(TboxEIRC.Text)
        samRecord(15) = Trim(TBoxOverride.Text)
        samRecord(31) = Trim(TBoxCallDate.Text)
        samRecord(37) = Trim(TBoxConvertibleDate.Text)  '6/14/2021
        samRecord(38) = Trim(TBoxConvertibleRate.Text)  '6/14/2021


        samRecord(43) = Trim(TboxNewCallDate.Text)
        samRecord(44) = Trim(TboxNewCallPrice.Text)

        ' The day basis is 360 for RB1, 365 for RB6 and 366 for any other state.
        If RB1.Checked = True Then
            samRecord(21) = "360"
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"
        Else
            samRecord(21) = "366"   '2/10/2023
        End If


        ' RB2 is forced checked, so field 20 is 12 unless RB3, RB4 or RB5 still reads checked
        ' afterwards, in which case the later test wins.
        If RB2.Checked = False Then RB2.Checked = True      'default to monthly 12 compounded payments per year

        If RB2.Checked = True Then
            samRecord(20) = "12"
        End If
        If RB3.Checked = True Then
            samRecord(20) = "4"
        End If
        If RB4.Checked = True Then
            samRecord(20) = "2"
        End If
        If RB5.Checked = True Then
            samRecord(20) = "1"
        End If
        'only invertible code needing this 
        dpaymentsperyear = CDbl(samRecord(20))
        ' ddaysinyear is parsed from the field 21 value just set, for example 365, so it matches
        ' what was stored.
        ddaysinyear = CDbl(samRecord(21))

    End Sub

    Private Sub psubSetBoxes()
        'set all data on screen
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)

        ' Cross-application records take the rate from field 40 and the payment from field 27,
        ' format dates with ShowAnyDate, clear the override and blank a call price of 100.00 or
        ' 0.00; plain records copy fields as stored and blank only 0.00.
        If bmUSCcrossapp Then
            TboxRate.Text = samRecord(40)

            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))

            TBoxOverride.Text = ""

            TboxPayment.Text = Trim(samRecord(27))


            Try
                TBoxCallDate.Text = ShowAnyDate(samRecord(31))
            Catch
                TBoxCallDate.Text = ""
            End Try

            Try
                If Trim(samRecord(37)) <> "" Then
                    TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37))
                Else
                    TBoxConvertibleDate.Text = ""

                End If

            Catch
                TBoxConvertibleDate.Text = ""
            End Try

            ' The convertible rate is shown only when a convertible date exists.
            If Trim(samRecord(37)) = "" Then
                TBoxConvertibleRate.Text = ""
            Else
                TBoxConvertibleRate.Text = samRecord(38)
            End If

            Try
                If Trim(samRecord(43)) <> "" Then
                    TboxNewCallDate.Text = ShowAnyDate(samRecord(43))
                Else
                    TboxNewCallDate.Text = ""
                End If
            Catch
                TboxNewCallDate.Text = ""
            End Try

            Try
                TboxNewCallPrice.Text = Trim(samRecord(44))
                If samRecord(44) = "100.00" Or samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""

            Catch
                TboxNewCallPrice.Text = ""

            End Try

        Else

            TboxTerm.Text = samRecord(3)
            TboxIncome.Text = samRecord(22)


            TBoxOverride.Text = Trim(samRecord(15))


            TboxPayment.Text = samRecord(17)

            TBoxCallDate.Text = samRecord(31)
            TBoxConvertibleDate.Text = samRecord(37)    '6/14/2021
            TBoxConvertibleRate.Text = samRecord(38)
            TboxNewCallDate.Text = ""
            TboxNewCallPrice.Text = ""
            Try
                TboxNewCallDate.Text = samRecord(43)
                TboxNewCallPrice.Text = samRecord(44)
                If samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""
            Catch

            End Try
        End If
        TboxExpense.Text = ""
        TboxEIRC.Text = samRecord(16)

        ' An unknown day basis falls back to RB1, the 360 option.
        Select Case samRecord(21)
            Case "360"
                RB1.Checked = True
            Case "365"
                RB6.Checked = True
            Case "366"  '2/10/2023
                RB7.Checked = True
            Case Else
                RB1.Checked = True

        End Select

        ' A field 20 value of 26 leaves the current radio selection untouched; any unknown value
        ' selects RB2.
        Select Case samRecord(20)
            Case "26"
            Case "4"
                RB3.Checked = True
            Case "2"
                RB4.Checked = True
            Case "1"
                RB5.Checked = True
            Case Else
                RB2.Checked = True

        End Select

        ' Dates that CDate cannot parse set the pickers to today.
        Try
            DP1.Value = CDate(TboxTerm.Text)
        Catch
            DP1.Value = Date.Today
        End Try
        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
            DP2.Value = Date.Today
        End Try
        'triggers on radiobuttons take care of everything else
        psubsetRB1text()
        ' The day and payment values are recomputed from the radio states just set.
        psubsetRB3text()
    End Sub


    Private Sub psubGetNextBox()
        ' Forward movement wraps from the last box back to 1, and an unknown current box (-1)
        ' becomes 0 and is then raised to 1, skipping the placeholder.
        Dim i As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If i < alBoxes.Count - 1 Then
                i = i + 1
                If i < 1 Then i = 1
            Else
                i = 1
            End If

        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes(i), TextBox)

            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

    Private Sub psubGetPriorBox()
        ' Backward movement stops at box 1 without wrapping; an unknown current box leaves -1, the
        ' lookup throws and focus goes to RTB1.
        Dim i As Integer = alBoxes.IndexOf(iCurrentBox)
        Try
            If i > 1 Then
                i = i - 1
            End If
        Catch
            RTB1.Focus()
        End Try

        Try
            iCurrentBox = CType(alBoxes(i), TextBox)

            iCurrentBox.Focus()
        Catch
            RTB1.Focus()
        End Try

    End Sub

End Class
