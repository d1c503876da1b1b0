' Prints ListView1, builds graph input from the loaded records, and copies ListView1 to the
' Clipboard and a tab-delimited file. Each action fills shared module-level lists and flags:
' ModListView's MLV lists and alGraph, ModCustomer.salPage, and the printer and graph switches. It
' then hands off to a print, report-view, graph or save routine that reads them. Afterwards each
' action empties or restores that shared state and reapplies ListView1's font sizes, so the next
' action starts clean.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class FormVALREREL44
    Inherits MasterForm
#Region "  Data Descriptions"
    ''' <summary>
    ''' Set by psubCopyListView to True when the copied list had more than 30 items, and False
    ''' otherwise.
    ''' </summary>
    Dim bLVwasCopied As Boolean
#End Region

    ''' <summary>
    ''' Fills ModCustomer.salPage with four title entries and one joined line per ListView1 row.
    ''' modfunListViewJoin builds each line from the per-column RF codes and RD texts. The lines are
    ''' then printed or shown in REPORTVIEW, and the shared report state is cleared afterwards.
    ''' </summary>
    Private Sub psubPrintListViewThread()
        Dim iRowCount As Integer = ListView1.Items.Count
        ' Uses the row count as the bar's total; later calls at 52 and 96 report positions against
        ' it.
        qsubPBar(-1, iRowCount, "Formatting " & CStr(iRowCount) & " rows ....")
        ' Empties the shared report lists so that only this run's rows are held in them.
        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ModListView.MLVText = ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        ModListView.MLVText = ModListView.MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & moddata.smFeed
        ModCustomer.salPage = New ArrayList
        ModCustomer.salPage.Add(moddata.cmLineOne)
        ModCustomer.salPage.Add(ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice) & CStr(moddata.cmPageNumber))
        ' Counts the four title entries: cmLineOne, the title with page number, the underline
        ' marker and the column header line added at 45.
        moddata.imTitleLines = 4
        ModCustomer.salPage.Add("<Underline>")
        Try
            ' Twelve slots, one per column 0 to 11. RF holds each column's format code, and RD is
            ' refilled with header text first and then with each row's text before every join.
            ModListView.RF = New String(11) {}
            ModListView.RD = New String(11) {}
            ModListView.RF(0) = "L17"
            ModListView.RF(1) = "R07"
            ModListView.RF(2) = "R13"
            ModListView.RF(3) = "R13"
            ModListView.RF(4) = "R13"
            ModListView.RF(5) = "R13"
            ModListView.RF(6) = "R14"
            ModListView.RF(7) = "R14"
            ModListView.RF(8) = "R08"
            ModListView.RF(9) = "R08"
            ModListView.RF(10) = "R07"
            ModListView.RF(11) = "R02"
            ModListView.smFormReportViewSortStuff = ""
            Dim iCol As Integer = 0
            ' Reads header columns 0 through 11, so ListView1 needs at least twelve columns. Each
            ' format code is appended with a trailing cmChar, and the sort column list from 46
            ' follows them.
            For iCol = 0 To 11
                ModListView.RD(iCol) = Trim(ListView1.Columns(iCol).Text)
                ModListView.smFormReportViewSortStuff = ModListView.smFormReportViewSortStuff & ModListView.RF(iCol) & CStr(moddata.cmChar)
            Next
            ModCustomer.salPage.Add(ModListView.modfunListViewJoin("C"))
            Dim sSortColumns As String = "9,4,5,8,24,25,26,27,3,22,29,10"
            ModListView.smFormReportViewSortStuff &= sSortColumns
            ModListView.smFormReportViewTotals = sScheduleTotalLines
            Dim iRow As Integer = 0
            For iRow = 0 To ListView1.Items.Count - 1
                ' Updates the bar and checks for cancel on every 25th row; for example, iRow 24
                ' reports 25. Exit Try skips total trimming and output, but the cleanup after the
                ' outer Try still runs.
                If (iRow + 1) Mod 25 = 0 Then
                    qsubPBar(iRow + 1, 0, " ")
                    If moddata.bmCancelPBar Then
                        Exit Try
                    End If
                End If
                For iCol = 0 To ListView1.Items(iRow).SubItems.Count - 1
                    ModListView.RD(iCol) = Trim(ListView1.Items(iRow).SubItems(iCol).Text)
                Next
                ModCustomer.salPage.Add(ModListView.modfunListViewJoin("Y"))
            Next
            Try
                ' Drops the last iAmScheduleTotalLines entries from MLV, but only when MLV holds
                ' more than that. For example, 3 total lines and 50 entries leave 47. Any error
                ' here is ignored.
                If iAmScheduleTotalLines > 0 AndAlso ModListView.MLV.Count > iAmScheduleTotalLines Then
                    For iRow = 0 To iAmScheduleTotalLines - 1
                        ModListView.MLV.RemoveAt(ModListView.MLV.Count - 1)
                    Next
                End If
            Catch ex As Exception
            End Try
            ' Forces landscape output to the non-report printer for this schedule; the Finally
            ' restores both saved settings even if printing throws.
            Dim bSaveReportPrinter As Boolean = ModCustomer.bmReportPrinter
            Dim bSaveLandscape As Boolean = ModCustomer.bmLandscape
            ModCustomer.bmLandscape = True
            ModCustomer.bmReportPrinter = False
            Try
                If Not bUseReportView Then
                    qsubPrintDocument(moddata.imTitleLines, "Schedule", ModCustomer.bmReportPrinter)
                Else
                    ' Width setting 10 applies only while REPORTVIEW is open, after which it
                    ' returns to 1 and the cancel flag is cleared.
                    ModListView.imRVWidthReportNumber = 10
                    qfunOpenAForm(moddata.FPBarForm, "REPORTVIEW")
                    ModListView.imRVWidthReportNumber = 1
                    moddata.bmCancelPBar = False
                End If
            Finally
                ModCustomer.bmReportPrinter = bSaveReportPrinter
                ModCustomer.bmLandscape = bSaveLandscape
            End Try
        Catch ex As Exception
            ' Shows both Err.Description and the full exception text, and then falls through to
            ' the same cleanup as a normal finish.
            Dim sMsg As String = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString() & moddata.smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        ' Runs after completion, cancel or error alike, leaving the shared lists empty and
        ' ListView1's fonts reapplied.
        ModListView.smFormReportViewSortStuff = ""
        ModListView.smFormReportViewTotals = ""
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        ' Passes one past the last row so the bar reports the end.
        qsubPBar(iRowCount + 1, 0, " ")
        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ' Keeps the report text and only turns Nothing into an empty string.
        ModListView.MLVText = If(ModListView.MLVText, "")
        ModCustomer.salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' Builds graph input lines in ModListView.alGraph from moddata.almRecords, then opens
    ''' FormGraphInput modally. Afterwards alGraph is restored from a copy taken before the dialog.
    ''' </summary>
    Private Sub psubF11()
        Me.Cursor = Cursors.WaitCursor
        Dim iRec As Integer = 0
        psubInitializealProgressBar()
        ModListView.imGraphInputLV2Highlight = 4
        Dim adTotals() As Double
        Dim alSaveGraph As ArrayList
        Dim frmGraph As Form
        ' Graph input is built only while alGraph is empty, and only for VALREREL choices 13, 40 and
        ' 44; other choices open the graph screen with whatever alGraph holds.
        If ModListView.alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, moddata.almRecords.Count)
            Dim sLine As String = ""
            Select Case ModDocVALREREL.smUSCchoice
                Case "13", "40", "44"
                    ' The header line is "C", then the group field names joined by backslashes,
                    ' then Desc, Count and eight value column titles joined by cmChar. The sixteen
                    ' group names line up with the sixteen backslash-separated fields of each
                    ' record line.
                    sLine = "C"
                    sLine = sLine & CStr(moddata.cmChar) & "Maturity Month"
                    sLine &= "\Begin Month"
                    sLine &= "\D/P codes"
                    sLine &= "\GL Income Account"
                    sLine &= "\GL Expense Account"
                    sLine &= "\Net Income/Expense"
                    sLine &= "\GL Liability Account"
                    sLine &= "\GL Asset Account"
                    sLine &= "\Net Liability/Asset"
                    sLine &= "\ID Record"
                    sLine &= "\Coupon Rate"
                    sLine &= "\Effective (EIR) Rate"
                    sLine &= "\Coupon Rate, rounded .25"
                    sLine &= "\Effective (EIR) Rate, rounded .25"
                    sLine &= "\RH-Row Headger Group"
                    sLine &= "\Group"
                    sLine = sLine & CStr(moddata.cmChar) & "Desc" & CStr(moddata.cmChar) & "Count"
                    sLine = sLine & CStr(moddata.cmChar) & ListView1.Columns(2).Text
                    ' Takes the first six characters of column 3's header, so that header must be
                    ' at least six characters long.
                    Dim sWork As String = ListView1.Columns(3).Text.Substring(0, 6)
                    ' Uses column 3's full header when the second period spans more than one
                    ' month; otherwise uses its six-character prefix plus " Inc/Exp".
                    If iSecondPeriodMonths > 1 Then
                        sLine = sLine & CStr(moddata.cmChar) & ListView1.Columns(3).Text
                    Else
                        sLine = sLine & CStr(moddata.cmChar) & sWork & " Inc/Exp"
                    End If
                    sLine = sLine & CStr(moddata.cmChar) & sWork & " Accumulated"
                    sLine = sLine & CStr(moddata.cmChar) & sWork & moddata.saFName(26)
                    sLine = sLine & CStr(moddata.cmChar) & ListView1.Columns(6).Text
                    sLine = sLine & CStr(moddata.cmChar) & sWork & "BookValue"
                    sLine = sLine & CStr(moddata.cmChar) & "$Weighted Coupon Rate"
                    sLine = sLine & CStr(moddata.cmChar) & "$Weighted EIR"
                    ModListView.alGraph.Add(sLine)
                    ' Indices 1 to 8 hold one running total per value column; index 0 is not used.
                    ReDim adTotals(8)
                    For iRec = 0 To moddata.almRecords.Count - 1
                        ' This single-pass loop lets Exit For skip only the current record, acting
                        ' as a continue.
                        For iOnce As Integer = 1 To 1
                            If CDec(iRec + 1) Mod 50 = 0 Then
                                ModListView.psubmodLVUpdatePbar(2, "", iRec, 1)
                            End If
                            moddata.modUnpack(CStr(moddata.almRecords(iRec)))
                            ' When RB9 is checked, records whose field 3 month falls after the
                            ' amortize-through date are left out of the graph lines.
                            If RB9.Checked AndAlso moddata.modDateYYMM(moddata.samRecord(3)) > moddata.modDateYYMM(sParAmortizeThruDate) Then
                                Exit For
                            End If
                            sLine = "1"
                            ' Maturity month comes from field 31 when it is not blank, else from
                            ' field 22. The text is read as month in positions 0 to 1 and year in
                            ' 6 to 9, so "03/15/2030" becomes "2030-03 " plus
                            ' modFunGetAlphaMonth's result. Non-blank text shorter than ten
                            ' characters throws.
                            sWork = moddata.samRecord(22)
                            If Trim(moddata.samRecord(31)) <> "" Then
                                sWork = Trim(moddata.samRecord(31))
                            End If
                            If sWork <> "" Then
                                sWork = sWork.Substring(6, 4) & "-" & sWork.Substring(0, 2) & " " & moddata.modFunGetAlphaMonth(sWork)
                            Else
                                sWork = "<blank value>"
                            End If
                            sLine = sLine & CStr(moddata.cmChar) & sWork
                            sWork = moddata.samRecord(3)
                            If sWork <> "" Then
                                sWork = sWork.Substring(6, 4) & "-" & sWork.Substring(0, 2) & " " & moddata.modFunGetAlphaMonth(sWork)
                            Else
                                sWork = "<blank value>"
                            End If
                            sLine = sLine & "\" & sWork
                            sLine = sLine & "\" & UCase(moddata.samRecord(6))
                            ' "D" records put fields 9 and 10 under the income and liability slots
                            ' with SKIP in the expense and asset slots. All other codes mirror
                            ' this into the expense and asset slots.
                            If UCase(moddata.samRecord(6)) = "D" Then
                                sLine = sLine & "\" & moddata.samRecord(9)
                                sLine &= "\SKIP"
                                sLine &= "\Net Income"
                                sLine = sLine & "\" & moddata.samRecord(10)
                                sLine &= "\SKIP"
                                sLine &= "\Net Liability"
                            Else
                                sLine &= "\SKIP"
                                sLine = sLine & "\" & moddata.samRecord(9)
                                sLine &= "\Net Expense"
                                sLine &= "\SKIP"
                                sLine = sLine & "\" & moddata.samRecord(10)
                                sLine &= "\Net Asset"
                            End If
                            sLine = sLine & "\" & moddata.samRecord(30)
                            sLine = sLine & "\" & moddata.samRecord(1)
                            sLine = sLine & "\" & moddata.samRecord(16)
                            ' The two empty fields fill the rounded coupon and rounded EIR group
                            ' positions.
                            sLine &= "\"
                            sLine &= "\"
                            sLine = sLine & "\" & moddata.samRecord(32)
                            sLine = sLine & "\" & moddata.samRecord(41)
                            ' Leaves Desc empty and sets Count to 1 for each record line.
                            sLine &= CStr(moddata.cmChar)
                            sLine = sLine & CStr(moddata.cmChar) & "1"
                            ' Signed values are negated for "D" records. For example, field 8
                            ' holding 1000 is written as "-1,000.00" and adds -1000 to total 1.
                            Dim decSign As Decimal = 1D
                            If UCase(moddata.samRecord(6)) = "D" Then
                                decSign = -1D
                            End If
                            Dim iField As Integer = 0
                            ' Maps totals 1 to 8 onto record fields 8, 24, 25, 26, 42, 29, 1 and
                            ' 16. Fields 42, 1 and 16 are not signed. Totals 7 and 8 are written
                            ' as raw field text, and the others use "#,##0.00".
                            For iTotal As Integer = 1 To UBound(adTotals, 1)
                                Dim bSigned As Boolean = True
                                Select Case iTotal
                                    Case 1
                                        iField = 8
                                    Case 2
                                        iField = 24
                                    Case 3
                                        iField = 25
                                    Case 4
                                        iField = 26
                                    Case 5
                                        iField = 42
                                        bSigned = False
                                    Case 6
                                        iField = 29
                                    Case 7
                                        iField = 1
                                        bSigned = False
                                    Case 8
                                        iField = 16
                                        bSigned = False
                                End Select
                                Select Case iTotal
                                    Case 7, 8
                                        sLine = sLine & CStr(moddata.cmChar) & moddata.samRecord(iField)
                                        adTotals(iTotal) += CDbl(moddata.samRecord(iField))
                                    Case Else
                                        If bSigned Then
                                            sLine = sLine & CStr(moddata.cmChar) & Format(CDec(moddata.samRecord(iField)) * decSign, "#,##0.00")
                                            adTotals(iTotal) += CDbl(CDec(moddata.samRecord(iField)) * decSign)
                                        Else
                                            sLine = sLine & CStr(moddata.cmChar) & Format(CDec(moddata.samRecord(iField)), "#,##0.00")
                                            adTotals(iTotal) += CDbl(CDec(moddata.samRecord(iField)))
                                        End If
                                End Select
                            Next
                            ModListView.alGraph.Add(sLine)
                        Next
                    Next
                    ' The total line mirrors the header layout: "T", empty group and Desc fields,
                    ' then almRecords.Count as the count, including records skipped at 158.
                    sLine = "T" & CStr(moddata.cmChar) & CStr(moddata.cmChar) & CStr(moddata.cmChar) & CStr(moddata.almRecords.Count)
                    For iRec = 1 To UBound(adTotals, 1)
                        Select Case iRec
                            Case 7, 8
                                ' Totals 7 and 8 are shown with five decimals; the rest use two.
                                sLine = sLine & CStr(moddata.cmChar) & Format(adTotals(iRec), "#0.00000")
                            Case Else
                                sLine = sLine & CStr(moddata.cmChar) & Format(adTotals(iRec), "#,##0.00")
                        End Select
                    Next
                    ModListView.alGraph.Add(sLine)
                    ModListView.imGraphInputLV2Highlight = 4
                    ModListView.psubmodLVUpdatePbar(2, "", moddata.almRecords.Count, 1)
            End Select
        End If
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        ' Copies alGraph before the dialog so the Finally can rebuild it even if the graph screen
        ' changes the shared list.
        alSaveGraph = New ArrayList
        alSaveGraph.AddRange(ModListView.alGraph)
        ' The FASB flag is on only while the dialog is open; the Finally turns it off and turns
        ' the THRIFTYP flag back on.
        ModListView.bmGraphIsTHRIFTYPstuff = False
        ModListView.bmGraphisFASBBondsLoans = True
        ModListView.bmGraphCountIsZero = False
        frmGraph = New FormGraphInput
        Try
            ' Exceptions from the dialog are discarded, and the Finally always disposes the form
            ' and hides qBoxGraph.
            frmGraph.ShowDialog(Me)
        Catch ex As Exception
        Finally
            frmGraph.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            ModListView.bmGraphisFASBBondsLoans = False
            ModListView.bmGraphIsTHRIFTYPstuff = True
            Try
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alSaveGraph)
            Catch ex As Exception
                ' If restoring alGraph fails, LabelF6 is hidden.
                LabelF6.Visible = False
            End Try
            moddata.smHelpDescription = ""
            moddata.imError = 0
        End Try
        Try
            ' Closes the progress bar and empties its list, ignoring any error.
            ModListView.psubmodLVUpdatePbar(3, "", 0, 0)
            ModListView.alProgressBar = New ArrayList
        Catch ex As Exception
        End Try
        ModListView.imRVWidthReportNumber = 1
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks whether to copy ListView1 as shown or with rows and columns switched. It builds the
    ''' lines, saves them to smUSCcopyfile, and loads the Clipboard from that file.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor
        Dim sMsg As String = "The report can be copied in its current format or columns and rows can be switched." & moddata.smFeed
        sMsg &= moddata.smFeed
        sMsg = sMsg & "Yes = Current format" & moddata.smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & moddata.smFeed
        sMsg &= moddata.smFeed
        ' "C" cancels. "Y" keeps the current layout; any other answer switches rows and columns.
        Dim sAnswer As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")
        Me.Refresh()
        If sAnswer <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor
            ModCustomer.salPage = New ArrayList
            If sAnswer = "Y" Then
                ModCustomer.salPage = ModListView.modfunListViewCopyRegular(ListView1, False)
            Else
                ' Passes 2 to the switch copy; its meaning lies inside modfunListViewCopySwitch.
                ModCustomer.salPage = ModListView.modfunListViewCopySwitch(ListView1, 2, False)
            End If
            ' Threshold is more than 30 items; exactly 30 sets False.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If
            Try
                ' The file is saved before the Clipboard is filled from it, so a save error skips
                ' the Clipboard and shows the error message instead.
                moddata.modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", ModCustomer.salPage, True)
                qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)
                ' Counts the lines the copy function returned, which is what the message reports
                ' as rows.
                Dim iRows As Integer = ModCustomer.salPage.Count
                sMsg = CStr(iRows) & moddata.modfunPlural(iRows, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & moddata.smFeed
                sMsg &= moddata.smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & moddata.smFeed
                sMsg = sMsg & moddata.ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & moddata.smFeed
                sMsg &= moddata.smFeed
                sMsg &= moddata.smFeed
                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim sError As String = Err.Description & moddata.smFeed & moddata.smFeed & ex.ToString() & moddata.smFeed
                qsubOK(sError & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
            qsubDoing(False, "")
        End If
        ' Cleared after both a copy and a cancel so no copied lines stay in the shared page list.
        ModCustomer.salPage = New ArrayList
        ' The list takes the keyboard back from the copy's question and note, so F8 and F3 are heard again.
        ListView1.Focus()
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
End Class
