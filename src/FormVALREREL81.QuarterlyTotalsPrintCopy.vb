' Builds the total rows for the schedule in ListView1, prints or copies that schedule, opens the
' graph input dialog, saves the form's inputs and builds its help text. Printing and copying both
' collect text lines in the shared ModCustomer.salPage list and empty it when done. Printing fills
' RD and calls modfunListViewJoin with per-column codes in ModListView.RF. The total rows from
' psubQuarterlyTotals have eight cells, which is the count the print loop reads from every row.
' Saved inputs go to two files: the packed record goes to the presets file, and the totals mode
' with the fiscal month goes to sQuarterFile.
Partial Public Class FormVALREREL81
    Inherits MasterForm

    ''' <summary>
    ''' Adds a quarter total row and, when one is due, an annual total row to MyLV. DQ1 to DQ4 fill
    ''' the quarter row's amount cells and DA1 to DA4 fill the annual row's. sThisMonth gives the
    ''' month in its first two characters and the year in characters 7 to 10. Returns True once the
    ''' month is a quarter end or the last row, even if bShowQuarterlyTotals is off and no annual
    ''' row is due.
    ''' </summary>
    Private Function psubQuarterlyTotals(ByVal bQuarterlyIsActive As Boolean, ByVal MyLV As ListView, ByVal bIsLVdone As Boolean, ByVal iFiscalMonth As Integer, ByVal sThisMonth As String, ByVal DQ1 As Decimal, ByVal DQ2 As Decimal, ByVal DQ3 As Decimal, ByVal DQ4 As Decimal, ByVal DQ5 As Decimal, ByVal DA1 As Decimal, ByVal DA2 As Decimal, ByVal DA3 As Decimal, ByVal DA4 As Decimal, ByVal DA5 As Decimal) As Boolean
        'returns true if a title line was loaded
        If Not bQuarterlyIsActive And Not bShowAnnualTotals Then Return False Else If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False 'this shouldn't happen
        ' Only the first three quarter amounts are tested, so a month with zero in all three adds
        ' no rows.
        If DQ1 = 0 And DQ2 = 0 And DQ3 = 0 Then Return False ' nothing to display
        Dim bThisIsQuarterEnd As Boolean = False
        ' The two characters are converted to Integer implicitly, so "03" gives 3; a non-numeric
        ' prefix throws here.
        Dim iThisMonth As Integer = sThisMonth.Substring(0, 2)
        Dim sField = ""
        If iFiscalMonth = 12 Then sField = sThisMonth.Substring(6, 4) & " "
        sField &= "Annual Total"
        'this compare the date of the LV2 record to your input value, as to determine if this entry is the last month of a fiscal quarter.
        Dim iFQN As Integer = modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        If iFQN > 0 Then
            bThisIsQuarterEnd = True
        End If

        Dim sFQN = "" 'sFQN is the quarter number name (ex. 1st, 2nd, Final)
        ' A mid-quarter month still gets a "Final" quarter total when it is the last schedule row,
        ' so the partial quarter at the end is closed out.
        If bThisIsQuarterEnd = False Then
            If bIsLVdone = True Then
                bThisIsQuarterEnd = True
                sFQN = "Final"
            End If
        Else 'determine the sFQN value (quarter number name)
            ' Any positive quarter number other than 2, 3 or 4 keeps "1st".
            sFQN = "1st"
            Select Case iFQN
                Case 2 : sFQN = "2nd"
                Case 3 : sFQN = "3rd"
                Case 4 : sFQN = "4th"
            End Select
        End If
        If bThisIsQuarterEnd = False Then Return False
        Dim MyLine As New ListViewItem("")
        ' The quarter row is added only when bShowQuarterlyTotals is set. It has a label cell plus
        ' seven subitems, eight cells in all, which matches the eight cells psubPrintListView
        ' reads per row.
        If bShowQuarterlyTotals Then
            sFQN &= " Quarter total"
            MyLine = New ListViewItem(sFQN)
            ' UseItemStyleForSubItems must be False for a per-cell BackColor to show; otherwise
            ' the item's own style paints every cell.
            MyLine.UseItemStyleForSubItems = False
            With MyLine
                .SubItems.Add(Format(DQ1, "#,##0.00"))
                .SubItems.Add(Format(DQ2, "#,##0.00"))
                .SubItems.Add(Format(DQ3, "#,##0.00"))
                .SubItems.Add(Format(DQ4, "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ' Only the label and the four amount cells get the quarter color; the three blank
            ' cells keep the default.
            MyLine.SubItems(0).BackColor = ModColor.ModColorST1
            MyLine.SubItems(1).BackColor = ModColor.ModColorST1
            MyLine.SubItems(2).BackColor = ModColor.ModColorST1
            MyLine.SubItems(3).BackColor = ModColor.ModColorST1
            MyLine.SubItems(4).BackColor = ModColor.ModColorST1
            Try
                ' Cell 3 holds DQ3 because cell 0 is the label, so a negative DQ3 colors that cell
                ' with the error label's back color. The empty Catch lets the row be added even if
                ' coloring fails.
                If DQ3 < 0 Then
                    MyLine.UseItemStyleForSubItems = False
                    MyLine.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                End If
            Catch
            End Try
            ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, MyLine)
        End If
        ' The annual row follows when this month equals the fiscal year-end month or this is the
        ' last schedule row.
        If iThisMonth = iFiscalMonth Or bIsLVdone = True Then
            Dim sAnnualLine = ""
            ' For a December year-end the label is just the year. Otherwise the month name from
            ' modFunGetAlphaMonth comes before the year, which tells a non-calendar fiscal year
            ' apart.
            If iFiscalMonth = 12 Then
                sAnnualLine = sThisMonth.Substring(6, 4) & " Annual Total"
            Else
                sAnnualLine = moddata.modFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " Annual Total"
            End If
            MyLine = New ListViewItem(sAnnualLine)
            MyLine.UseItemStyleForSubItems = False
            With MyLine
                .SubItems.Add(Format(DA1, "#,##0.00"))
                .SubItems.Add(Format(DA2, "#,##0.00"))
                .SubItems.Add(Format(DA3, "#,##0.00"))
                .SubItems.Add(Format(DA4, "#,##0.00"))
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ' Unlike the quarter row, all eight cells of the annual row take the annual color,
            ' including the three blanks.
            MyLine.SubItems(0).BackColor = ModColor.ModColorST2
            MyLine.SubItems(1).BackColor = ModColor.ModColorST2
            MyLine.SubItems(2).BackColor = ModColor.ModColorST2
            MyLine.SubItems(3).BackColor = ModColor.ModColorST2
            MyLine.SubItems(4).BackColor = ModColor.ModColorST2
            MyLine.SubItems(5).BackColor = ModColor.ModColorST2
            MyLine.SubItems(6).BackColor = ModColor.ModColorST2
            MyLine.SubItems(7).BackColor = ModColor.ModColorST2
            Try
                ' This repeats the negative check for DA3 in cell 3; UseItemStyleForSubItems was
                ' already set to False when this row was created.
                If DA3 < 0 Then
                    MyLine.SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                End If
            Catch
            End Try
            ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, MyLine)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs only while LabelF6 is visible. It clears the shared graph flags, snapshots the graph
    ''' list and the highlighted row, shows FormGraphInput modally, and then restores the snapshot
    ''' whatever the dialog did. An exception from the dialog is shown in full and hides LabelF6,
    ''' which blocks later calls until the label is shown again.
    ''' </summary>
    Private Sub psubf6()
        If LabelF6.Visible = True Then
            ModListView.smCalculateGraphDate = ""
            ModListView.bmGraphRecordsHaveNotBeenCalculated = False
            ModListView.bmGraphDidNegativeAmountsExist = False
            ModListView.imGraphMultipleMonths = 0
            ' AddRange copies the elements into a separate list, so the snapshot survives if the
            ' graph form replaces or clears ModListView.alGraph.
            Dim alOldGraph = New ArrayList
            alOldGraph.AddRange(ModListView.alGraph)
            Dim iOldLVHighlight = ModListView.imGraphInputLV2Highlight
            ' Progress step 1 here and step 3 in the Finally block bracket the dialog.
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
            psubInitializealProgressBar()
            Dim F As Form = New FormGraphInput
            Try
                F.ShowDialog(Me)
            Catch ex As Exception
                Dim b = ModListView.alGraph.Count
                Dim sMsg = String.Concat(ex.ToString, moddata.smFeed)
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
                LabelF6.Visible = False
            Finally
                ' The Finally block runs after success and after an error alike, so the form is
                ' always disposed and the progress box hidden.
                F.Dispose()
                qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
                qBoxGraph.Visible = False
                Try
                    ' Puts back the graph list and highlighted row from before the dialog; if this
                    ' restore throws, LabelF6 is hidden as on the error path.
                    ModListView.alGraph = New ArrayList
                    ModListView.alGraph.AddRange(alOldGraph)
                    ModListView.imGraphInputLV2Highlight = iOldLVHighlight
                Catch
                    LabelF6.Visible = False
                End Try 'if cancel is pressed on Graph form, this fails
                ' The shared help description and error code are cleared so values left by the
                ' graph form do not carry over.
                moddata.smHelpDescription = ""
                moddata.imError = 0
            End Try
            ' Afterwards the report width number is set to 1. Font sizes are reapplied to
            ' ListView1 only, by making it the sole entry in the list psubModColorSetFontSizes
            ' reads.
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
    End Sub
    ''' <summary>
    ''' Resets the desired-price area: hides the panel, restores the discount caption and empties
    ''' its seven text boxes.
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
    ''' <summary>
    ''' Builds the printed schedule as lines in ModCustomer.salPage and passes them to
    ''' qsubPrintDocument. The order is three heading lines, a three-line input block, the column
    ''' header, then one line per ListView1 row. Each formatted line comes from modfunListViewJoin
    ''' after RD and RF have been set.
    ''' </summary>
    Private Sub psubPrintListView()
        Cursor = Cursors.WaitCursor
        qsubDoing(True, "Preparing")
        ModCustomer.salPage = New ArrayList
        ModCustomer.salPage.Add(moddata.cmLineOne)
        ModCustomer.salPage.Add(modfunUSCname(smUSCchoice) & cmPageNumber)
        ModCustomer.salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)
        Try
            ' This first set of RF codes is used only for the three input-block lines; it is
            ' replaced before the column header.
            ModListView.RF = New String(7) {}
            RD = New String(7) {}
            ModListView.RF(0) = "L25"
            ModListView.RF(1) = "L25"
            ModListView.RF(2) = "L25"
            ModListView.RF(3) = "L25"
            ModListView.RF(4) = "L5"
            ModListView.RF(5) = "L5"
            ModListView.RF(6) = "L5"
            ModListView.RF(7) = "L15"

            ' iStartIndex picks which ListView row is followed by the "<Underline>" marker: row 1,
            ' or row 2 when bIWasCalledByReports is set.
            Dim iStartIndex = 1
            If bIWasCalledByReports Then iStartIndex += 1
            ' RD is cleared once before the block, so RD(3) to RD(7) are empty on the first input
            ' line. The later cases overwrite only cells 0 to 3, so RD(4) to RD(7) stay empty
            ' throughout.
            For I = 0 To 7
                RD(I) = ""
            Next
            ' Case 3 blanks the first four cells, which makes a spacer line between the input
            ' block and the column header.
            For I = 1 To 3
                Select Case I
                    Case 1
                        RD(0) = LabelPrincipal.Text & ":  " & TboxPrincipal.Text
                        RD(1) = LabelRate.Text & ":  " & TboxRate.Text
                        RD(2) = LabelPayment.Text & ":  " & TboxPayment.Text
                    Case 2
                        RD(0) = LabelTerm.Text & ":  " & TboxTerm.Text
                        RD(1) = LabelIncome.Text & ":  " & TboxIncome.Text
                        RD(2) = " "
                        RD(3) = " "
                    Case 3
                        RD(0) = " "
                        RD(1) = " "
                        RD(2) = " "
                        RD(3) = " "
                End Select

                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("N"))
            Next I

            ' This second RF set applies to the column header and to every data row.
            ModListView.RF(0) = "L14"
            ModListView.RF(1) = "R17"
            ModListView.RF(2) = "R17"
            ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17"
            ModListView.RF(5) = "R17"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R18"
            ' Reads columns 0 to 7, so ListView1 needs at least eight columns; with fewer, the
            ' outer Catch shows the error and nothing prints.
            For I = 0 To 7
                RD(I) = Trim(ListView1.Columns(I).Text)
            Next
            ModCustomer.salPage.Add(ModListView.modfunListViewJoin("N"))
            Dim J As Integer
            Dim iLVviewCount = ListView1.Items.Count - 1
            ' Every row must have eight cells. A shorter row throws and ends the whole print
            ' through the outer Catch.
            For I = 0 To iLVviewCount
                J = 0
                Do
                    RD(J) = Trim(ListView1.Items(I).SubItems(J).Text)
                    J += 1
                Loop Until J > 7
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("N"))
                Try
                    ' If the first cell contains "#" and the second is blank, the formatted line
                    ' just added is replaced by a plain concatenation with fixed spacing. That row
                    ' is therefore printed without the RF column codes.
                    If RD(0) <> "" Then
                        If InStr(RD(0), "#") > 0 Then
                            If Trim(RD(1)) = "" Then
                                ModCustomer.salPage.RemoveAt(ModCustomer.salPage.Count - 1)
                                ModCustomer.salPage.Add(RD(0) & "              " & RD(1) & "    " & RD(2) & "   " & RD(3) & RD(4) & RD(5) & RD(6) & RD(7))
                            End If
                        End If
                    End If
                Catch
                End Try
                ' imTitleLines is the line count after the underline marker, plus one. Example:
                ' three heading lines, three input lines, the header and rows 0 and 1 give 9 lines
                ' with iStartIndex 1; the marker makes 10, so imTitleLines is 11.
                If I = iStartIndex Then
                    ModCustomer.salPage.Add("<Underline>")
                    imTitleLines = ModCustomer.salPage.Count + 1
                End If
                ' Any row whose first cell contains "Annual", such as an annual total row, is
                ' followed by an empty line.
                If InStr(RD(0), "Annual") > 0 Then
                    ModCustomer.salPage.Add("") 'add a blank after annual total line before starting the next year
                End If
            Next
            Try
                ' When called by reports, the first row's first cell is repeated as the last line;
                ' the empty Catch ignores an empty list.
                If bIWasCalledByReports Then
                    ModCustomer.salPage.Add(ListView1.Items(0).SubItems(0).Text)
                End If
            Catch ex As Exception
            End Try

            Dim b = ModCustomer.bmReportPrinter
            ' The report-printer flag is forced off for this print and restored after it, even
            ' when printing fails.
            ModCustomer.bmReportPrinter = False
            Try
                qsubPrintDocument(imTitleLines, "Schedule", ModCustomer.bmReportPrinter)
            Finally
                ModCustomer.bmReportPrinter = b
            End Try

        Catch ex As Exception
            Dim sMsg = Err.Description & moddata.smFeed & moddata.smFeed
            sMsg &= ex.ToString & moddata.smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        ' salPage is emptied after a print or a failure, so its lines are not reused by the next
        ' print or copy.
        ModCustomer.salPage = New ArrayList
        qsubDoing(False, "")
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)

        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies the schedule to the clipboard and to a file after asking for a layout. Yes keeps the
    ''' rows as shown, No switches columns and rows, and Cancel only restores the cursor. Ten input
    ''' lines, each a label and a value joined by cmChar, come before the schedule lines.
    ''' </summary>
    Private Sub psubCopyListView()
        Cursor = Cursors.WaitCursor
        Dim sMsg As String
        sMsg = "The schedule can be copied in its current format or columns and rows can be switched." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= "Yes = Current format" & moddata.smFeed
        sMsg &= "No  = Switch columns and rows" & moddata.smFeed
        sMsg &= moddata.smFeed
        ' Any result other than "C" goes ahead, and any result other than "Y" takes the switched
        ' layout.
        Dim sChoice As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Refresh()
        If sChoice <> "C" Then
            qsubDoing(True, "Copying schedule")
            Cursor = Cursors.WaitCursor
            ModCustomer.salPage = New ArrayList
            ModListView.RF = New String(7) {}
            RD = New String(7) {}
            ModListView.RF(0) = "L14"
            ModListView.RF(1) = "R17"
            ModListView.RF(2) = "R17"
            ModListView.RF(3) = "R16"
            ModListView.RF(4) = "R17"
            ModListView.RF(5) = "R17"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R18"
            For I = 0 To 7
                RD(I) = ""
            Next

            ' Each pass overwrites only RD(0) and RD(1), so every line is exactly label, cmChar,
            ' value; a blank field still produces a line.
            For I = 1 To 10
                Select Case I
                    Case 1
                        RD(0) = LabelPrincipal.Text
                        RD(1) = TboxPrincipal.Text
                    Case 2
                        RD(0) = LabelRate.Text
                        RD(1) = TboxRate.Text
                    Case 3
                        RD(0) = LabelPayment.Text
                        RD(1) = TboxPayment.Text
                    Case 4
                        RD(0) = LabelTerm.Text
                        RD(1) = TboxTerm.Text
                    Case 5
                        RD(0) = LabelIncome.Text
                        RD(1) = TboxIncome.Text
                    Case 6
                        RD(0) = LblNewCallDate.Text
                        RD(1) = TboxNewCallDate.Text
                    Case 7
                        RD(0) = LblNewCallPrice.Text
                        RD(1) = TboxNewCallPrice.Text
                    Case 8
                        RD(0) = LabelConvertibleDate.Text
                        RD(1) = TBoxConvertibleDate.Text
                    Case 9
                        RD(0) = LabelConvertibleRate.Text
                        RD(1) = TBoxConvertibleRate.Text
                    Case 10
                        RD(0) = LabelCallDate.Text
                        RD(1) = TBoxCallDate.Text
                End Select
                ModCustomer.salPage.Add(RD(0) & cmChar & RD(1))
            Next
            If sChoice = "Y" Then
                ModCustomer.salPage.AddRange(ModListView.modfunListViewCopyRegular(ListView1, False))
            Else
                ModCustomer.salPage.AddRange(ModListView.modfunListViewCopySwitch(ListView1, 5, False))
            End If
            ' bLVwasCopied is True only for more than 30 rows; exactly 30 leaves it False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else : bLVwasCopied = False
            End If
            Try
                ' The file is saved first and the clipboard is filled from that file, so a failed
                ' save skips the clipboard step and shows the exception instead.
                moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", ModCustomer.salPage, True)
                qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)
                ' The count includes the ten input lines as well as the schedule lines;
                ' modfunPlural picks singular or plural wording.
                Dim iLines = ModCustomer.salPage.Count
                sMsg = iLines & moddata.modfunPlural(iLines, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & moddata.smFeed
                sMsg &= moddata.smFeed
                sMsg &= "The same data was also saved in this tab delimited file:" & moddata.smFeed
                sMsg &= moddata.ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & moddata.smFeed
                sMsg &= moddata.smFeed
                sMsg &= moddata.smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                sMsg = Err.Description & moddata.smFeed & moddata.smFeed
                sMsg &= ex.ToString & moddata.smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' salPage is reset even after Cancel, when nothing was added to it.
        ModCustomer.salPage = New ArrayList
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Saves the inputs in two files. After psubSetSamRecord runs, the single string from modPack
    ''' goes to the presets file. Then a one-letter totals mode and the ending fiscal month go to
    ''' sQuarterFile.
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()
        Dim sObs As New ArrayList
        sObs.Add(modPack())
        moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smVALRERELPresets, "Input Data", sObs, True)
        sObs = New ArrayList
        ' CB1 takes precedence: "T" when CB1 is checked, "A" when only CB2 is checked, and "F"
        ' when neither is.
        If CB1.Checked = True Then
            sObs.Add("T")
        Else
            If CB2.Checked = True Then
                sObs.Add("A")
            Else
                sObs.Add("F")
            End If
        End If
        sObs.Add(CStr(iEndingFiscalMonth))
        moddata.modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", sObs, True)

        LabelF5.Visible = False 'If you have pressed F5, then you do not need to press F5 again
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub
    ''' <summary>
    ''' Builds the help text, with cmBold, cmGreen and cmItalic markers at the start of the lines
    ''' they apply to. The sections change with smUSCchoice, bShortFile, bmUSCcrossapp and
    ''' bmVALREREL80isVALREREL82. In cross-app mode, building the text also changes the LabelRate
    ''' and Label5 captions, so calling it has visible effects on the form.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim sMsg = cmBold & cmGreen & modfunUSCname(smUSCchoice) & moddata.smFeed
        sMsg &= moddata.smFeed
        If ModCustomer.bShortFile Then
            sMsg &= "Note:  The demo allows all input values to be changed except " & smVALREREL80FaceValue & "." & moddata.smFeed
            sMsg &= moddata.smFeed
        End If
        ' Cross-app mode shows the ID from samRecord(30). A non-blank samRecord(48) adds the index
        ' and base rate line and relabels the rate fields; otherwise LabelRate gets the
        ' single-rate caption.
        If bmUSCcrossapp Then
            sMsg &= "ID " & moddata.samRecord(30) & moddata.smFeed
            If Trim(samRecord(48)) <> "" Then
                sMsg &= "   Index: " & samRecord(48) & "  Excel column E Base Rate: " & samRecord(49) & moddata.smFeed : LabelRate.Text = "Excel column N Original Rate"
                Label5.Text = "Excel E Base Rate: " & samRecord(49)
                sMsg &= moddata.smFeed
            Else : LabelRate.Text = "Excel column E Rate"

            End If
            sMsg &= moddata.smFeed
        Else : sMsg &= "Enter data under the Input column as positive values." & moddata.smFeed
            sMsg &= moddata.smFeed
        End If

        sMsg &= cmBold & Trim(BtnDisplay.Text) & moddata.smFeed
        sMsg &= "Click button or press F7 to update the schedule.  View, print and copy the schedule elsewhere, such as to Excel." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & Label2.Text & moddata.smFeed
        sMsg &= "Calculated by the software using Input column values." & moddata.smFeed
        sMsg &= "     Scroll down for more information on how the Effective Rate and Constant Rate are calculated." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & Label4.Text & moddata.smFeed
        sMsg &= "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Input values" & moddata.smFeed
        sMsg &= cmBold & smVALREREL80FaceValue & moddata.smFeed
        sMsg &= "Initial value of the instrument upon which interest will be calculated." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Interest rate" & moddata.smFeed
        If bmVALREREL80isVALREREL82 Then
            sMsg &= "The interest rate as of the Begin Date." & moddata.smFeed
            sMsg &= "Example: Enter six and three eighths percent as 6.375" & moddata.smFeed
            sMsg &= "     Interest rate can be zero." & moddata.smFeed
        Else
            sMsg &= "For Add-on interest loans, the interest rate should be 0.00" & moddata.smFeed
            sMsg &= cmItalic & "(other software programs we offer utilize this same screen for which an interest rate is valid)" & moddata.smFeed
        End If
        sMsg &= moddata.smFeed
        ' Choices "171" and "271" leave out the book value paragraph.
        Select Case smUSCchoice
            Case "171", "271"
            Case Else
                sMsg &= cmBold & smVALREREL80BookValue & moddata.smFeed
                sMsg &= "Enter actual $Dollar amount, such as 98,340.00 as " & smVALREREL80FaceValue & " minus income or plus expense." & moddata.smFeed
        End Select
        sMsg &= moddata.smFeed
        Select Case smUSCchoice
            ' Only "171" gets the "Issue Date" heading, and every other choice gets "Begin Date".
            ' Each date section ends with the text from pfunModDocUSCYY.
            Case "171" 'purchased discounted notes
                sMsg &= cmBold & "Issue Date" & moddata.smFeed
                sMsg &= "The date amortization is to commence.  Amortization includes this day." & moddata.smFeed
                sMsg &= pfunModDocUSCYY()
            Case Else
                sMsg &= cmBold & "Begin Date" & moddata.smFeed
                sMsg &= "The date amortization is to commence.  Amortization includes this day.  Often, Begin Date is the settlement date or closing date." & moddata.smFeed
                sMsg &= pfunModDocUSCYY()
        End Select
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Maturity Date" & moddata.smFeed
        sMsg &= "Interest and Effective Rate are calculated TO, not through, this date." & moddata.smFeed
        sMsg &= "     A Maturity Date of the 1st causes deferral recognition to finish as of (through) the previous month." & moddata.smFeed
        sMsg &= "A Sale/Early Payoff Date will override Maturity Date." & moddata.smFeed
        sMsg &= "     Any remaining deferral balance as of the Sale/Early Payoff date will be recognized in full." & moddata.smFeed
        sMsg &= pfunModDocUSCYY()
        sMsg &= moddata.smFeed
        Select Case smUSCchoice
            Case "171" 'purchased discounted notes
                sMsg &= cmBold & "Early Call Date" & moddata.smFeed
            Case Else
                sMsg &= cmBold & "Early Payoff or Sale Date" & moddata.smFeed
        End Select
        sMsg &= "Normally contains a blank value." & moddata.smFeed
        sMsg &= "Otherwise, enter a date to cease calculations and recognize the deferral balance in full prior to the Maturity date." & moddata.smFeed
        sMsg &= "     Typically used to evidence the was paid off, sold or otherwise disposed and remaining deferral balance needs to be recognized that month." & moddata.smFeed
        sMsg &= pfunModDocUSCYY()
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Basis" & moddata.smFeed
        ' The outer Select has only Case Else, so the 360 lines always appear. Choice "4" then
        ' gets the single Actual line; every other choice gets the 365 and 366 lines, plus
        ' Actual/360 when bmVALREREL80isVALREREL82 is set.
        Select Case smUSCchoice
            Case Else
                sMsg &= "     360 = every month has 30 days." & moddata.smFeed
                sMsg &= "          Maturity of the 30th = 29 days." & moddata.smFeed
                sMsg &= "          Maturity on the 31st = 29 days." & moddata.smFeed
                Select Case smUSCchoice
                    Case "4" : sMsg &= "     Actual = 365 or 366 actual year days." & moddata.smFeed
                    Case Else : sMsg &= "     365 = all years have 365 days, no leap day." & moddata.smFeed
                        sMsg &= "     366 = actual days.  366 in a leap year, otherwise 365." & moddata.smFeed
                        sMsg &= "     Note:  Annual results for 365 and 366 will typically agree.  However, if a rate change occurs during a leap year, the two will produce different results for the balance of the year due to the denominator remaining at 365 or 366 (even though February 29th has passed, the balance of a leap year is still calculated on a 366 day basis)." & moddata.smFeed
                        If bmVALREREL80isVALREREL82 Then sMsg &= "     Actual/360 = actual 365 or 366 days in a year with calculations over a 360 day denominator." & moddata.smFeed
                End Select
        End Select
        sMsg &= moddata.smFeed
        sMsg &= cmBold & CB1.Text & moddata.smFeed
        sMsg &= "If checked, schedule provides Quarterly and Annual totals." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & Trim(LabelFiscal.Text) & moddata.smFeed
        sMsg &= "The ending month of your fiscal year (applicable when displaying quarterly and annual totals)." & moddata.smFeed
        sMsg &= "     For calendar year results, set to ""12""" & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Effective Rate" & moddata.smFeed
        ' The Effective Rate explanation comes from PfunModVALRERELDocF with the key "F02".
        sMsg &= PfunModVALRERELDocF("F02")
        sMsg &= moddata.smFeed
        sMsg &= cmBold & "Notes:" & moddata.smFeed
        sMsg &= "Schedule column D" & moddata.smFeed
        sMsg &= "Column D, final month recognition as of Maturity or Early sale Date, is the remaining premium or discount balance, which is not necessarily the difference between columns C and E." & moddata.smFeed

        sMsg &= "     Monthly amounts are rounded to the nearest penny.  Column Totals are the sum of monthly rounding.  Because amounts had to be rounded each month, column E Totals may be off by pennies." & moddata.smFeed
        sMsg &= "     In such circumstances, the system attempts to increase or decrease column D final month amount in order for columns to foot." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg &= moddata.smFeed
        Return sMsg
    End Function
End Class
