' Print, graph, copy and paste-import routines for a form whose schedule is shown in ListView1 and
' whose records are held in almRecords. The paste path, psubF6, clears almRecords and hides the
' result controls, then reads pasted lines into alPastedArray and may ask about issue costs. It
' creates oThread on psubF6ThreadForBonds before calling qsubPBarStartoThread, then sets control
' visibility and shows notes. The print and copy paths read ListView1 into the shared salPage
' list. The graph path builds the cached alGraph from almRecords for FormGraphInput. These three
' paths clear the shared state they fill, such as salPage, the MLV lists, bmCancelPBar and the
' report-view strings, once they are done.
Option Explicit On

Partial Public Class FormVALRERELCompareDirectories
    Inherits MasterForm

    Friend WithEvents LabelF3 As Label
    Friend WithEvents LabelF2 As Label


    ''' <summary>
    ''' Set after the demo note in psubF6 has been shown, so that note appears at most once for each
    ''' instance of the form.
    ''' </summary>
    Dim bIShowedDemoMessage As Boolean

    ''' <summary>
    ''' Copied from sExcelReportFileNameOpened in psubF6 when the import leaves mMenuF2 enabled.
    ''' </summary>
    Dim sExcelReportFileName As String
    Dim sExcelReportFileNameOpened As String

    ''' <summary>
    ''' Reset to zero at the start of every paste in psubF6.
    ''' </summary>
    Dim iModCalcCounter As Integer



    ''' <summary>
    ''' Starts True, so the first psubF6 call resets alReDoArray, iSecondPeriodMonths,
    ''' alPass1Interest and bDoingIssueCosts; while it is False a paste keeps those values.
    ''' </summary>
    Dim bTheyPasted As Boolean = True
    ''' <summary>
    ''' Set by psubCopyListView to whether ListView1 had more than 30 rows when it was copied.
    ''' </summary>
    Dim bLVwasCopied As Boolean


    ''' <summary>
    ''' Turns the schedule in ListView1 into report lines in salPage and hands them to
    ''' qsubPrintDocument or the REPORTVIEW form. A cancel through bmCancelPBar jumps out of the
    ''' outer Try, so nothing is printed, but the cleanup after it still runs. Any exception is
    ''' shown with qsubOK.
    ''' </summary>
    Private Sub psubPrintListViewThread()
        ' print ListView1

        Dim iMax As Integer = ListView1.Items.Count
        Dim i As Integer

        ' The bar is sized to the row count here, moved at every 25th row in the loop, and
        ' finished at iMax + 1 after the outer Try.
        qsubPBar( -1, iMax, "Formatting " & iMax & " rows ....")

        ' The MLV lists are recreated empty here and again at the end, so each print starts and
        ' finishes without rows left from another run.
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList

        'Format to send to ReportView
        MLVText = ModDocVALREREL.modfunUSCname(smUSCchoice) & smFeed
        ' The header text of column 2 supplies the "as of" wording.
        MLVText += "Calculation, Accumulated and Balances as of " & ListView1.Columns(2).Text & moddata.smFeed

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(ModDocVALREREL.modfunUSCname(smUSCchoice) & cmPageNumber)
        ' The four title lines are cmLineOne, the name with the page number, the underline marker
        ' and the column header line added after the header loop.
        imTitleLines = 4
        salPage.Add("<Underline>")

        Try


            Dim iColumns As Integer

            ' RF gets one code string per column, and RD gets the trimmed header text of columns 0
            ' to 10. ListView1 therefore needs at least 11 columns, or the loop throws and the
            ' outer Catch reports it.
            ReDim RF(10)
            ReDim RD(10)

            RF(0) = "L16"   ' 11
            RF(1) = "R13"   '12
            RF(2) = "R13"   ' 13
            RF(3) = "R13"   '14
            RF(4) = "R13"   '15
            RF(5) = "R16"   '16
            RF(6) = "R16"   ' 17
            RF(7) = "R09"   ' 18
            RF(8) = "R09"   ' 19
            RF(9) = "R09"   ' 20
            RF(10) = "R03"   ' 21
            ' Each RF code is appended with a trailing cmChar, and sData follows the eleventh,
            ' giving all the codes and that list in one string.
            smFormReportViewSortStuff = ""
            For iColumns = 0 To 10
                RD(iColumns) = Trim(ListView1.Columns(iColumns).Text)
                smFormReportViewSortStuff &= RF(iColumns) & cmChar
            Next
            ' With RD holding header texts, the "C" join gives the column header line; the row
            ' loop refills RD and joins with "Y".
            salPage.Add(modfunListViewJoin("C"))
            Dim sData As String = "9,4,24,25,26,4,19,3,12,4,10"
            smFormReportViewSortStuff &= sData

            'Lines are formed in modcopy function

            smFormReportViewTotals = sScheduleTotalLines


        For i = 0 To ListView1.Items.Count - 1

            ' With 100 rows the bar moves at rows 25, 50, 75 and 100, and a cancel is noticed only
            ' at those points.
            If (i + 1) Mod 25 = 0 Then
                qsubPBar( i + 1, 0, " ")
                If bmCancelPBar Then Exit Try
            End If
            ' RD is overwritten for each row with that row's trimmed subitem texts before the
            ' join.
            For iColumns = 0 To ListView1.Items.Item(i).SubItems.Count - 1
                RD(iColumns) = Trim(ListView1.Items.Item(i).SubItems(iColumns).Text)
            Next
            salPage.Add(modfunListViewJoin("Y"))
        Next

        Try
                ' Drops the last iAmScheduleTotalLines entries of MLV, but only when MLV holds
                ' more than that: 3 total lines and 10 entries leave 7. Errors here are swallowed,
                ' so printing still goes ahead.
                If iAmScheduleTotalLines > 0 AndAlso MLV.Count > iAmScheduleTotalLines Then
                    For i = 0 To iAmScheduleTotalLines - 1
                        MLV.RemoveAt(MLV.Count - 1)
                    Next
                End If
            Catch

            End Try


        ' The printer and orientation flags are saved, forced to landscape and to the non-report
        ' printer for this output, and restored in Finally even if printing throws.
        Dim bSavesmreportprinter As Boolean = bmReportPrinter

        Dim bSavesmLandscape As Boolean = bmLandscape
        bmLandscape = True
        bmReportPrinter = False
        Try
            If bUseReportView = False Then
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Else
                ' imRVWidthReportNumber is 10 only while the REPORTVIEW form is being opened and
                ' is set back to 1 afterwards; bmCancelPBar is reset once the viewer returns.
                imRVWidthReportNumber = 10
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1

                bmCancelPBar = False
            End If
        Finally
            bmReportPrinter = bSavesmreportprinter
            bmLandscape = bSavesmLandscape
        End Try
        Catch ex As Exception
            ' Err.Description is shown ahead of the full exception text.
            Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(sError & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try
        '8/10/2011 to print from Schedule List from Report Viewer


            smFormReportViewSortStuff = ""
            smFormReportViewTotals = ""
        ' Runs whether the outer Try finished, was cancelled or failed. The report-view strings
        ' were cleared just above; this step completes the bar and empties the shared lists.
        qsubPBar( iMax + 1, 0, " ")

        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText &= ""

        salPage = New ArrayList
    End Sub


    ''' <summary>
    ''' Builds alGraph from almRecords when it is empty and shows FormGraphInput over it. alGraph
    ''' acts as a cache: when it already has lines the build is skipped. After the dialog it is
    ''' rebuilt from a copy, so changes made to it during the dialog are not kept. Only smUSCchoice
    ''' "12" has a layout, so for any other choice an empty alGraph is passed through as it is.
    ''' </summary>
    Private Sub psubF11()
        ' excel output

        Me.Cursor = Cursors.WaitCursor
        Dim i As Integer = 0



        ' initialize progress bar
        psubInitializealProgressBar()


        imGraphInputLV2Highlight = 4


        If alGraph.Count = 0 Then
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)
            Dim sGraphLine As String = ""

            Select Case smUSCchoice
                Case "12"

                    ' Header line: type "C", then the backslash-separated group titles, Desc and
                    ' Count, then seven value titles matching the seven numbers on each detail
                    ' line.
                    sGraphLine = "C"
                    sGraphLine &= cmChar & "Maturity Month"
                    sGraphLine &= "\Begin Month"
                    sGraphLine &= "\D/P codes"
                    sGraphLine &= "\GL Income Account"
                    sGraphLine &= "\GL Expense Account"
                    sGraphLine &= "\Net Income/Expense"
                    sGraphLine &= "\GL Liability Account"
                    sGraphLine &= "\GL Asset Account"
                    sGraphLine &= "\Net Liability/Asset"
                    sGraphLine &= "\ID Record"
                    sGraphLine &= "\Coupon Rate"
                    sGraphLine &= "\Coupon Rate, rounded .25"
                    sGraphLine &= "\RH-Row Headger Group"
                    sGraphLine &= "\Group"
                    sGraphLine &= cmChar & "Desc" & cmChar & "Count"
                    sGraphLine &= cmChar & "Deferral"
                    ' The first six characters of the column 2 header label the month columns, so
                    ' that header needs at least six characters.
                    Dim smonthName As String = ListView1.Columns(2).Text.Substring(0, 6)
                    ' When more than one month is calculated, the full column 2 header names the
                    ' period column instead of a month "Inc/Exp" label.
                    If iSecondPeriodMonths > 1 Then
                        sGraphLine &= cmChar & ListView1.Columns(2).Text
                    Else
                        sGraphLine &= cmChar & smonthName & " Inc/Exp"
                    End If
                    sGraphLine &= cmChar & smonthName & " Accumulated"
                    sGraphLine &= cmChar & smonthName & " Deferral Balance"
                    sGraphLine &= cmChar & "Par"
                    sGraphLine &= cmChar & smonthName & " Book Value"
                    sGraphLine &= cmChar & "$Weighted Coupon Rate"

                    alGraph.Add(sGraphLine)

                    ' Entries 1 to 7 hold the totals of the seven value columns; entries 0 and 8
                    ' are never added to.
                    Dim dTotalArray(8) As Double

                    Dim iColumn As Integer

                    For i = 0 To almRecords.Count - 1
                        ' The bar is updated every 50 records.
                        If (i + 1) Mod 50 = 0 Then
                            psubmodLVUpdatePbar(2, "", i, 1)
                        End If

                        ' modUnpack fills samRecord from the stored record, and every field read
                        ' below comes from samRecord.
                        modUnpack(almRecords.Item(i))

                        sGraphLine = "1"
                        ' Field 31, when not blank, replaces field 12 as the maturity month. A
                        ' date is reshaped as characters 6 to 9, a dash, characters 0 to 1 and
                        ' then the text from modFunGetAlphaMonth. A non-blank value therefore
                        ' needs at least ten characters, and a blank one becomes "<blank value>".
                        Dim s As String = samRecord(12)
                        If Trim(samRecord(31)) <> "" Then
                            s = Trim(samRecord(31))
                        End If
                        If s <> "" Then
                            s = s.Substring(6, 4) & "-" & s.Substring(0, 2) & " " & modFunGetAlphaMonth(s)
                        Else
                            s = "<blank value>"
                        End If
                        sGraphLine &= cmChar & s

                        ' The begin month from field 3 is reshaped the same way.
                        s = samRecord(3)
                        If s <> "" Then
                            s = s.Substring(6, 4) & "-" & s.Substring(0, 2) & " " & modFunGetAlphaMonth(s)
                        Else
                            s = "<blank value>"
                        End If
                        sGraphLine &= "\" & s
                        sGraphLine &= "\" & UCase(samRecord(11))
                        ' Code D puts field 9 in the income account slot and field 10 in the
                        ' liability slot, with SKIP in the expense and asset slots. Any other code
                        ' does the reverse, so each record fills one side of each account pair.
                        If UCase(samRecord(11)) = "D" Then
                            sGraphLine &= "\" & samRecord(9)
                            sGraphLine &= "\SKIP"
                            sGraphLine &= "\Net Income"
                            sGraphLine &= "\" & samRecord(10)
                            sGraphLine &= "\SKIP"
                            sGraphLine &= "\Net Liability"
                        Else
                            sGraphLine &= "\SKIP"
                            sGraphLine &= "\" & samRecord(9)
                            sGraphLine &= "\Net Expense"
                            sGraphLine &= "\SKIP"
                            sGraphLine &= "\" & samRecord(10)
                            sGraphLine &= "\Net Asset"
                        End If
                        sGraphLine &= "\" & samRecord(30)
                        sGraphLine &= "\" & samRecord(15)
                        sGraphLine &= "\"
                        sGraphLine &= "\" & samRecord(32)
                        sGraphLine &= "\" & samRecord(41)
                        sGraphLine &= cmChar
                        ' Placeholder for sorting of Group Detail lines
                        sGraphLine &= cmChar & "1"
                        ' detail lines after common data
                        Dim decSign As Decimal = 1
                        ' Code D reverses the sign of the signed columns: a field 4 value of 100
                        ' shows as -100.00 and lowers the Deferral total by 100.
                        If UCase(samRecord(11)) = "D" Then
                            decSign = -1
                        End If
                        Dim iArray As Integer = 0
                        Dim bNumberFormatNow As Boolean
                        ' Value columns map to fields as 1 to 4, 2 to 24, 3 to 25, 4 to 26, 5 to
                        ' 14, 6 to 17 and 7 to 15, and column 8 is skipped. Columns 1 to 6 go
                        ' through CDec and #,##0.00, with column 5 left unsigned.
                        For iColumn = 1 To UBound(dTotalArray)
                            bNumberFormatNow = True
                            Select Case iColumn
                                Case 1
                                    iArray = 4
                                Case 2
                                    iArray = 24
                                Case 3
                                    iArray = 25
                                Case 4
                                    iArray = 26
                                Case 5
                                    iArray = 14

                                    bNumberFormatNow = False
                                Case 6
                                    iArray = 17
                                Case 7
                                    iArray = 15
                                    bNumberFormatNow = False
                                Case 8
                                    Continue For
                            End Select
                            ' Column 7 is appended as the raw field text and added to its total
                            ' directly from that text.
                            If iColumn = 7 Then

                                sGraphLine &= cmChar & samRecord(iArray)
                                dTotalArray(iColumn) += samRecord(iArray)
                            Else
                                If bNumberFormatNow Then
                                    sGraphLine &= cmChar & Format(CDec(samRecord(iArray)) * decSign, "#,##0.00")
                                    dTotalArray(iColumn) += CDec(samRecord(iArray)) * decSign
                                Else
                                    ' Only column 5 reaches this branch, so field 14 keeps its own
                                    ' sign whatever the D/P code.
                                    sGraphLine &= cmChar & Format(CDec(samRecord(iArray)), "#,##0.00")
                                    dTotalArray(iColumn) += CDec(samRecord(iArray))
                                End If
                            End If
                        Next


                        alGraph.Add(sGraphLine)
                    Next
                    ' Totals line: type T, empty group and Desc fields, the record count, then
                    ' totals for columns 1 to 7. Column 7 uses five decimals and the others use
                    ' #,##0.00.
                    sGraphLine = "T" & cmChar & cmChar & cmChar & almRecords.Count
                    For i = 1 To UBound(dTotalArray)
                        Select Case i
                            Case 8
                                Continue For
                            Case 7
                                sGraphLine &= cmChar & Format(dTotalArray(i), "#0.00000")
                            Case Else
                                sGraphLine &= cmChar & Format(dTotalArray(i), "#,##0.00")
                        End Select
                    Next
                    alGraph.Add(sGraphLine)
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select

        End If
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' alGSave keeps the lines so alGraph can be rebuilt from them after the dialog.
        Dim alGSave As New ArrayList
        alGSave.AddRange(alGraph)
        ' bmGraphisFASBBondsLoans is True and bmGraphIsTHRIFTYPstuff is False only while
        ' FormGraphInput is open; Finally sets them back.
        bmGraphIsTHRIFTYPstuff = False
        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False
        Dim obj As New FormGraphInput
        Try
            ' Errors from the dialog are reported, and the Finally cleanup always runs.
            obj.ShowDialog(Me)
        Catch ex As Exception
            Dim ialGraph As Integer = alGraph.Count
            Dim sError As String = ex.ToString & smFeed
            qsubOK(sError & qfunPadForBiggerMsgBox(100), "An error occurred")
        Finally
            obj.Dispose()


            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try
                ' If rebuilding alGraph fails, the Catch hides LabelF6 and the method goes on.
                alGraph = New ArrayList
                alGraph.AddRange(alGSave)
            Catch
                LabelF6.Visible = False
            End Try
            ' smHelpDescription and imError are cleared after the dialog in every case.
            smHelpDescription = ""
            imError = 0

        End Try

        Try
            ' Errors while the progress bar is torn down are ignored.
            psubmodLVUpdatePbar( 3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch
        End Try

        imRVWidthReportNumber = 1
        ' The list holds only ListView1 when psubModColorSetFontSizes runs.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Copies ListView1 either as shown or with rows and columns switched. It saves the lines to
    ''' smUSCcopyfile and loads that file with qsubSetDataObjectFromAFile for the Clipboard.
    ''' </summary>
    Private Sub psubCopyListView()
        ' 2/18/2022  Report From View
        Me.Cursor = Cursors.WaitCursor

        Dim sTitle As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        sTitle &= smFeed
        sTitle &= "Yes = Current format" & smFeed
        sTitle &= "No  = Switch columns and rows" & smFeed
        sTitle &= smFeed
        ' qfunMsgBox returns Y, N or C. C skips the copy, but salPage and the cursor are still
        ' reset at the end.
        Dim smsg As String = qfunMsgBox(sTitle, "Output format?", "YNC", "Y", "")
        Refresh()

        'C = cancel
        If smsg <> "C" Then

            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList

            ' Y keeps the current layout; N uses the switched copy.
            If smsg = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If

            ' 31 rows gives True and 30 gives False.
            bLVwasCopied = ListView1.Items.Count > 30

            Try
                ' The file is written before the Clipboard step, so a failed write skips that step
                ' and goes to the error box.
                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                Dim ic As Integer = salPage.Count
                ' modfunPlural picks the wording: 1 gives "1 row was copied", 5 gives "5 rows were
                ' copied".
                sTitle = ic & modfunPlural(ic, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sTitle &= smFeed
                sTitle &= "The same data was also saved in this tab delimited file:" & smFeed
                sTitle &= ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sTitle &= smFeed
                sTitle &= smFeed

                qsubOK(sTitle & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception

                Dim sError As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(sError & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try

            qsubDoing(False, "")
        End If

        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Imports pasted data. It resets state for this import, calls pfunPasteData and may ask about
    ''' issue costs before starting the import thread. Afterwards it sets label, menu and group box
    ''' visibility and shows the cancel, first-row, demo and maturity notes.
    ''' </summary>
    Private Sub psubF6()
        ' paste  add directory names to alPasteArray

        alIDindex = New ArrayList

        iModCalcCounter = 0

        bFirstRowPastedOkay = False
        almRecords = New ArrayList


        sImportHeader = ""
        iMatured = 0
        iMaturedEarly = 0

        ' While bTheyPasted is False, these values are kept from the previous import.
        If bTheyPasted Then
            ' only originate alReDoArray when new data is pasted in
            bDoingIssueCosts = False
            alReDoArray = New ArrayList
            ' CBFontSize.Text is set to "1" while bIAmLoaded is False, and bIAmLoaded is True
            ' again before the rest of the method runs.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0

            alPass1Interest = New ArrayList
            bIAmLoaded = True

        End If

        Label1.Visible = False
        Me.Cursor = Cursors.WaitCursor

        ' These controls are hidden and the F2/F3 menus disabled up front; they are shown again
        ' below only if mMenuF2 ends up enabled.
        LabelF2.Visible = False
        LabelF8.Visible = True
        LabelF3.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        LabelF11.Visible = False
        CBFontSize.Visible = False

        RTB2.Text = pfunRTB2Text()

        psubSetLV1ColumnNames()

        Dim sMsg As String = ""
        Dim sResp As String = ""
        Dim bCancel As Boolean = False
        ' The issue-cost check and the thread start run only when pfunPasteData returns True; the
        ' visibility updates after this block run either way.
        If pfunPasteData() Then

            Dim bIsDefined As Boolean = False


            bmCancelPBar = False
            ' Issue costs are checked only for a new paste with a header plus at least one record,
            ' and only when VALREREL53 is not active. Row 0 must have a non-blank field 14.
            If bmVALREREL53IsActive = False AndAlso bTheyPasted AndAlso alPastedArray.Count > 1 Then

                Dim sLines() As String
                Try
                    ' A header row with fewer than 15 fields or a blank field 14 leaves bIsDefined
                    ' False, and an error while splitting it is treated the same way.
                    sLines = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                    If UBound(sLines) > 13 _
                        AndAlso Trim(sLines(14)) <> "" Then
                        Try
                            ' Stops at the first data row whose field 14 converts to a non-zero
                            ' number, skipping values that fail to convert. Rows of "0", "abc" and
                            ' "250" find the cost on the third row.
                            For iRow As Integer = 1 To alPastedArray.Count - 1
                                sLines = Split(alPastedArray(iRow), cmChar, -1, CompareMethod.Text)
                                If UBound(sLines) > 13 AndAlso sLines(14) <> "" Then
                                    Try
                                        If CDbl(sLines(14)) <> 0 Then
                                            bIsDefined = True
                                            Exit For
                                        End If
                                    Catch

                                    End Try
                                End If
                            Next
                        Catch
                            bIsDefined = False
                            bDoingIssueCosts = False
                        End Try

                    End If
                Catch
                    ' issue is not pasted
                    bIsDefined = False
                    bDoingIssueCosts = False
                End Try
            End If
            If bIsDefined Then

                sMsg = ModDocVALREREL.pfunModDocFASBPasteCost()


                ' C cancels the import, N turns issue-cost amortization on, and any other answer
                ' turns it off.
                sResp = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Amortize which?", "YNC-P-O", "Y", "")
                Refresh()

                If sResp = "C" Then
                    bmCancelPBar = True
                    bCancel = True
                ElseIf sResp = "N" Then
                    bDoingIssueCosts = True
                Else
                    bDoingIssueCosts = False
                End If
            End If


            ' A cancel at the prompt skips the thread entirely, and bCancel keeps the later
            ' "Operation canceled" box from appearing.
            If Not (bmCancelPBar) Then
                oThread = New System.Threading.Thread(AddressOf psubF6ThreadForBonds)


                qsubPBarStartoThread(Me,  "Importing")
                mMenuF5.Enabled = True
            End If
        End If
            ListView1.Refresh()
            Me.Refresh()

            ' mMenuF2 was disabled above, so these controls come back only if the import enabled
            ' it again. LabelF11 also needs more than one record.
            If mMenuF2.Enabled = True Then
                LabelF8.Visible = True
                LabelF3.Visible = True
                CBFontSize.Visible = True
                If almRecords.Count > 1 Then
                    LabelF11.Visible = True
                Else
                    LabelF11.Visible = False
                End If

                sExcelReportFileName = sExcelReportFileNameOpened


            End If
            ' GroupBox2 is shown only for choice "12", outside issue-cost mode and when VALREREL53
            ' is not active.
            If bDoingIssueCosts Then
                GroupBox2.Visible = False

            Else
                Select Case smUSCchoice

                    Case "12"
                        If Not bmVALREREL53IsActive Then
                            GroupBox2.Visible = True
                        Else
                            GroupBox2.Visible = False

                        End If


                    Case Else
                        GroupBox2.Visible = False
                End Select

            End If
            If bmVALREREL53IsActive Then
                LabelF8.Visible = True
                LabelF11.Visible = False
            End If
            ' The pasted lines are dropped once the import step has been started or skipped.
            alPastedArray = New ArrayList

            Try

                ' Moves to the end of RTB2, scrolls there and clears the selection. When RTB2 is
                ' empty the start would be -1, and the empty Catch absorbs any exception.
                ' ListView1 gets focus in every case.
                RTB2.SelectionStart = RTB2.TextLength - 1
                RTB2.SelectionLength = 1


                RTB2.ScrollToCaret()
                RTB2.Focus()
                RTB2.SelectionLength = 0


            Catch
            Finally
                ListView1.Focus()
            End Try

            ' resets the progress bar

        If bmCancelPBar Then
            ' The cancel flag is cleared here, and the warning appears only when the cancel did
            ' not come from the issue-cost prompt.
            bmCancelPBar = False
            If bCancel = False Then
                qsubOK("All records may not be accounted for.", "Operation canceled")
            End If
        Else


            ' These notes are shown only when the import was not cancelled.
            If bFirstRowPastedOkay Then

                qsubOK(ModDocVALREREL.modfunVALRERELFirstPastedRow(), "First row appears to be a record")

            End If

            ' Label1 was hidden above, so these notes appear only if the import made it visible
            ' again. The demo note also needs bShortFile and appears once per form.
            If Label1.Visible AndAlso bShortFile AndAlso Not (bIShowedDemoMessage) Then

                sMsg = ""
                sMsg &= "Demo note:" & smFeed

                sMsg &= smFeed
                sMsg &= "You can now" & smFeed
                sMsg &= "Double click a row to view lifetime recognition for a record." & smFeed
                sMsg &= "Change the calendar date and calculate ""as of"" a different month." & smFeed
                sMsg &= "     Set to the end of your fiscal year for a projection." & smFeed
                If bmVALREREL53IsActive = False Then


                    sMsg &= "Click """ & Trim(LabelF8.Text) & """ and create PDF file." & smFeed
                    If GroupBox2.Visible Then

                        sMsg &= "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                        sMsg &= "     (located above the schedule, to the right)" & smFeed
                    End If
                End If


                sMsg &= "Set ""Number of months to calculate"" (to the right of the yellow label) to span multiple months (a period)." & smFeed


                sMsg &= "Export screen contents:" & smFeed
                sMsg &= "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed

                sMsg &= smFeed
                sMsg &= "To calculate a quarter or an entire year:" & smFeed
                sMsg &= "     Set calendar date to beginning of the period." & smFeed
                sMsg &= "     Set ""Number of months to calculate"" to 3 or 12." & smFeed

                sMsg &= smFeed
                sResp = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(400), "Done with import", "O", "O", "")
                Refresh()
                bIShowedDemoMessage = True
            End If

            ' Matured and early-matured counts get separate lines: 1 matured and 3 early give "1
            ' record has" and "3 records have".
            If Label1.Visible AndAlso (iMatured > 0 _
                Or iMaturedEarly > 0) Then

                sMsg = "Note:  Based on the selected Calendar Month," & smFeed
                If iMatured > 0 Then
                    sMsg &= "     " & iMatured & modfunPlural(iMatured, " record has", " records have") & " reached or exceeded Column D Maturity date." & smFeed
                End If

                If iMaturedEarly > 0 Then
                    sMsg &= "     " & iMaturedEarly & modfunPlural(iMaturedEarly, " record has", " records have") & " reached or exceeded Column R Early Maturity date." & smFeed
                    sMsg &= "          Full Amortization will be recognized ""as of"" the Early Maturity month." & smFeed
                End If
                If bmVALREREL53IsActive = False Then
                    sMsg &= "          Interest accruals will be ""TO"" this date and thereafter cease." & smFeed

                End If
                sMsg &= "          Matured records will not be included in $Weighted rate calculations." & smFeed
                sMsg &= "Records meeting the above condition have been flagged with ""*"" in column " & ListView1.Columns(0).Text & "." & smFeed

                sMsg &= smFeed
                ' For a period of several months, or when amCF(1) comes after smDate by
                ' modDateYYMM, only padding is added; otherwise the text from
                ' pfunModDocFASBBondHasMatured is appended.
                If iSecondPeriodMonths > 1 Then
                    sMsg &= qfunPadForBiggerMsgBox(200)
                Else
                    If modDateYYMM(amCF(1)) > modDateYYMM(smDate) Then
                        sMsg &= qfunPadForBiggerMsgBox(200)
                    Else

                        sMsg &= ModDocVALREREL.pfunModDocFASBBondHasMatured()
                    End If
                End If
                qsubOK(sMsg, "Maturity notification")

                Refresh()
            End If


        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)

        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Thread body for the paste import. It clears imError and bmCancelPBar, then passes
    ''' alPastedArray to qsubCreatePDF between the begin and end progress calls. An exception is
    ''' reported through qsubThreadExError and skips qsubPBarEndoThread; imError is zero on exit
    ''' either way.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()

        Try
            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False


            qsubCreatePDF(alPastedArray)

            qsubPBarEndoThread()
        Catch ex As Exception
            Dim sError As String = ex.Message
            qsubThreadExError(sError, ex.ToString)
        End Try
        imError = 0
    End Sub


    ''' <summary>
    ''' Follows the same pattern around psubF8ThreadSub, except that a failure also leaves
    ''' bmCancelPBar set to True before the early exit.
    ''' </summary>
    Private Sub psubF8ThreadForJV()

        Try

            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()

            qsubPBarEndoThread()
        Catch ex As Exception
            Dim sError As String = ex.Message
            qsubThreadExError(sError, ex.ToString)

            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0


    End Sub


End Class
