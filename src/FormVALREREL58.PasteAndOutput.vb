' Loads a loan record and optional paydown and rate-change rows, from the clipboard or from an
' already imported file. It puts the values into the form's text boxes and frequency radio
' buttons, then reruns the schedule through the F7 handler. psubF9 drives the flow: pfunPasteData
' fills alPastedArray, pfunF9ReadPastedData reads its second row, psubSetVariables validates, and
' modfunFASBReadPaydownImportFile reads rows from index 3 onward into the shared FASB change
' lists. psubPrintListView and psubCopyListView send the displayed ListView to the printer or the
' clipboard through the shared salPage list and empty it afterward. psubSaveInputData stores the
' packed inputs as presets.
Option Explicit On

Partial Public Class FormVALREREL58
    Inherits MasterForm

#Region " Windows Form Designer generated code "
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
#End Region

#Region "paste"
    ''' <summary>
    ''' Lines of the pasted or imported text. Index 1 holds the loan record, index 2 is not read
    ''' here, and indexes from 3 onward hold paydowns and rate changes. psubF9 clears the list after
    ''' each run unless bTheFileWasImported is set.
    ''' </summary>
    Private alPastedArray As System.Collections.ArrayList
    ''' <summary>
    ''' Loan ID, first payment date and frequency taken from the loan record. pfunF9ReadPastedData
    ''' resets them to "999", empty and "12" before reading, and psubF9 passes them on to the change
    ''' reader.
    ''' </summary>
    Private sPastedID As String
    Private sPastedFirstPayDate As String
    Private sPastedFreq As String
    Private bTheyPastedOkay As Boolean
    ''' <summary>
    ''' True only when column A of the loan record is not blank; it makes the printout treat the
    ''' first two list rows as title rows.
    ''' </summary>
    Private bDisplayTheirLoanID As Boolean
    Private bIWasCalledByImport As Boolean
    Private bIamAfile As Boolean
    Private saccrue As String
    Private bIamsecondRBchange As Boolean

    Private Sub psubF9()
        Try

            ' Each run starts with empty change lists, so the counts shown later reflect only this
            ' paste, and bmCancelPBar is cleared so only errors from this run stop the schedule.
            almRecords = New ArrayList
            Dim bErrors As String = ""

            LabelRateChanges.Visible = False


            Me.Cursor = Cursors.WaitCursor

            alFASBLoanPaydownNumbers = New ArrayList
            alFASBLoanPaydownAmounts = New ArrayList
            alFASBLoanRateChangeNumbers = New ArrayList
            alFASBLoanRateChangeRates = New ArrayList
            bmCancelPBar = False

            ' If pasting fails, bErrors stays empty and alPastedArray is empty, so the form's
            ' current values are still validated below and no change rows are read.
            If pfunPasteData() Then
                Call qsubDoing(True, "Reading loan record")
                bErrors = pfunF9ReadPastedData()
                Call qsubDoing(False, "")
            End If


            Call qsubDoing(True, "Testing record")
            ' psubSetVariables returns an error text that is empty when the inputs pass; any error
            ' stops the run before change rows are read.
            Dim S As String = psubSetVariables("")
            Call qsubDoing(False, "")
            If S <> "" Then
                Call psubdisplayerror(S)
                Exit Sub
            End If

            ' In a short file the principal must format as exactly 165,000.00. Any other amount is
            ' replaced by it and the run stops, and a non-numeric entry makes CDbl throw, which
            ' also stops the run.
            If bShortFile Then
                Try
                    Dim sRes As String = Format(CDbl(TboxPrincipal.Text), "#,##0.00")
                    If sRes <> "165,000.00" Then
                        TboxPrincipal.Text = "165,000.00"
                        sRes = "For demo purposes, loan amount must be 165,000.00" & smFeed
                        sRes = sRes & "Other data values can vary." & smFeed
                        Call psubdisplayerror(sRes)
                        Exit Sub
                    End If
                Catch
                    Call psubdisplayerror("")
                    Exit Sub
                End Try
            End If


            If bErrors = "" Then
                'if user pasted in changes, read them now.
                If alPastedArray.Count > 3 Then
                    Call qsubDoing(True, "Reading Changes")
                    bErrors = bErrors & modfunFASBReadPaydownImportFile(alPastedArray, sPastedID, sPastedFirstPayDate, TboxTerm.Text, TboxRate.Text, sPastedFreq, 3, alPastedArray.Count - 1)
                    Call qsubDoing(False, "")
                End If
            End If

            ' Any read error sets bmCancelPBar, so the schedule is not rerun below.
            If bErrors <> "" Then
                bmCancelPBar = True
                Call qsubOK(bErrors & qfunPadForBiggerMsgBox(200), "Import errors")
            End If


            If Not bmCancelPBar Then
                ' The summary label appears only when at least one paydown or rate change was
                ' read, and the dollar total is added only when it is not zero.
                If alFASBLoanPaydownNumbers.Count > 0 Or alFASBLoanRateChangeNumbers.Count > 0 Then
                    Dim dPaydowns As Double = 0
                    If alFASBLoanPaydownAmounts.Count > 0 Then
                        Try
                            For I As Integer = 0 To alFASBLoanPaydownAmounts.Count - 1
                                dPaydowns += CDbl(alFASBLoanPaydownAmounts(I))
                            Next
                        Catch
                        End Try
                    End If

                    Dim sCounts As String = "Paydowns count: " & alFASBLoanPaydownNumbers.Count
                    If dPaydowns <> 0 Then
                        sCounts &= smFeed & "Total $" & Format(dPaydowns, "#,##0.00")
                    End If
                    LabelRateChanges.Text = "Imported Changes:" & smFeed & "Rate changes count: " & alFASBLoanRateChangeNumbers.Count & smFeed & sCounts
                    LabelRateChanges.Visible = True
                End If

                ' bTheyPastedOkay is set before the F7 handler is called with LabelF9 as sender,
                ' so that handler runs the schedule for the pasted data.
                bTheyPastedOkay = True
                Dim e As EventArgs
                e = New EventArgs
                btnf7_Click(LabelF9, e) 'the F7 code will tell us bTheyPastedokay

                ListView1.Refresh()
                Me.Refresh()
                ' An imported file keeps its rows so a later F9 can reuse them without the
                ' clipboard; pasted rows are dropped.
                If Not bTheFileWasImported Then alPastedArray = New ArrayList


                ' Scrolls only when jump-to is checked and a positive row was set; an index
                ' outside the list is ignored through the empty Catch.
                If CBJumpTo.Checked AndAlso iJumptoRow > 0 Then
                    Try
                        ListView1.EnsureVisible(iJumptoRow)
                    Catch
                    End Try
                End If

                Try
                    ListView1.Focus()
                Catch
                End Try

            End If

        Catch
            psubdisplayerror("")
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string on success, otherwise a message ending in smFeed. The first failure
    ''' returns at once, so values from earlier columns are already written to the form.
    ''' </summary>
    Private Function pfunF9ReadPastedData() As String
        Dim sError As String = ""

        sPastedID = "999"
        sPastedFirstPayDate = ""
        sPastedFreq = "12"
        bDisplayTheirLoanID = False


        ' Row 0 is taken as a header, so at least the header and one loan row are needed.
        If alPastedArray.Count < 2 Then
            sError = "Not enough rows were imported." & smFeed
            Return sError
        End If

        Dim sarr As String()
        Try
            sarr = Split(alPastedArray.Item(1), cmChar, -1, CompareMethod.Text)
            Dim UB As Integer = UBound(sarr)
            ' UB below 7 means fewer than the eight columns A through H; columns I (frequency) and
            ' J (balloon term) are optional.
            If UB < 7 Then
                sError = "Not enough columns were imported." & smFeed
                Return sError
            End If

            'sample columns in use:
            'Loan ID	First_Payment_Date	Term	Income	Expense	Principal	Interest_Rate	Payment Freq
            For iGo = 0 To UB
                Select Case iGo
                    Case 0
                        sPastedID = Trim(sarr(0))
                        ' A blank ID falls back to "999" and keeps the loan ID out of the printout
                        ' title; either way the ID is stored in samRecord(30).
                        If sPastedID = "" Then
                            sPastedID = "999"
                        Else
                            bDisplayTheirLoanID = True
                        End If
                        samRecord(30) = sPastedID

                    Case 1
                        If Trim(sarr(1)) <> "" Then
                            sPastedFirstPayDate = Trim(sarr(1))
                            If sPastedFirstPayDate <> "" Then
                                ' ModDataTestImportDate reports a bad date through imError, which
                                ' is cleared before returning so the next check starts clean; a
                                ' good date is then passed through modfunFASBcheckfor28th.
                                sPastedFirstPayDate = ModDataTestImportDate(sPastedFirstPayDate)
                            Else
                                imError = 1
                            End If
                            If imError Then
                                imError = 0
                                sError = "Invalid column B First payment date = " & sPastedFirstPayDate & smFeed
                                Return sError
                            End If
                            sPastedFirstPayDate = modfunFASBcheckfor28th(sPastedFirstPayDate)
                        End If

                    Case 2
                        TboxTerm.Text = Trim(sarr(2))
                    Case 3
                        TboxIncome.Text = Trim(sarr(3))
                    Case 4
                        TboxExpense.Text = Trim(sarr(4))
                    Case 5
                        TboxPrincipal.Text = Trim(sarr(5))
                    Case 6
                        TboxRate.Text = Trim(sarr(6))
                    Case 7
                        TboxPayment.Text = Trim(sarr(7))
                    Case 8
                        bIamsecondRBchange = True
                        Dim sChoice As String = Trim(sarr(8))
                        ' The frequency code 26 selects RB1, 4 selects RB3, 2 selects RB4 and 1
                        ' selects RB5; any other value, blank included, selects RB2 with frequency
                        ' 12.
                        Select Case sChoice
                            Case "26"
                                If RB1.Checked = False Then
                                    RB1.Checked = True
                                End If
                                sPastedFreq = "26"
                            Case "4"
                                If RB3.Checked = False Then
                                    RB3.Checked = True
                                End If
                                sPastedFreq = "4"
                            Case "2"
                                If RB4.Checked = False Then
                                    RB4.Checked = True
                                End If
                                sPastedFreq = "2"
                            Case "1"
                                If RB5.Checked = False Then
                                    RB5.Checked = True
                                End If
                                sPastedFreq = "1"
                            Case Else
                                If RB2.Checked = False Then
                                    RB2.Checked = True
                                End If
                                sPastedFreq = "12"
                        End Select


                    Case 9
                        TBoxTermBalloon.Text = Trim(sarr(9))

                    Case Else
                End Select

            Next

        Catch
            ' Any exception while reading the columns is reported against row 2, which is how the
            ' user numbers index 1.
            sError = "Problem reading the loan record on row 2." & smFeed
            Return sError
        End Try

        Return sError

    End Function

    ''' <summary>
    ''' Saves the clipboard text to smUSCcopyfile and reads that file back into alPastedArray, so
    ''' the user can inspect the saved copy. Returns True on success; when an imported file is
    ''' already loaded, it returns True without touching the clipboard or alPastedArray.
    ''' </summary>
    Private Function pfunPasteData() As Boolean

        If bTheFileWasImported Then
            Return True
        End If

        alExcelFileNamesAndSheets = New ArrayList

        Dim bOkay As Boolean = True
        Dim sMsg As String = ""
        alPastedArray = New ArrayList
        Call qsubDoing(True, "Pasting data")
        For i As Integer = 1 To 1

            sMsg = ""
            Try
                Dim iData As IDataObject = Clipboard.GetDataObject()
                ' Clipboard content that is not text fails the paste.
                If Not iData.GetDataPresent(DataFormats.Text) Then
                    sMsg = "Clipboard contains other than text data." & smFeed
                    sMsg = sMsg & "(one Clipboard serves ALL copy functions)" & smFeed
                    bOkay = False
                End If
            Catch ex As Exception
                sMsg = ex.Message & smFeed
                bOkay = False
            End Try

            If bOkay Then
                'save to disk so user can double check data
                bOkay = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)

                ' On success the progress panel is hidden and the method returns here, so only a
                ' failed text check or a failed save goes further.
                If bOkay Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    Call qsubDoing(False, "")
                    Return bOkay
                End If
            End If

            If bOkay Then
                'save to disk so user can double check data
                Dim myDataObj As IDataObject
                myDataObj = Clipboard.GetDataObject()
                Dim sw As System.IO.StreamWriter
                Try
                    sw = System.IO.File.CreateText( _
                        modDataFunGetUserFolder(smUSCcopyfile, False))
                    sw.Write(CStr(myDataObj.GetData(DataFormats.StringFormat)))
                    sw.Flush()
                    sw.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bOkay = False
                    Dim sMessageString As String = Err.Description & smFeed & _
                                            ex.ToString & smFeed
                    Dim smessage As String = "Problem pasting clipboard data to disk." & smFeed & smFeed
                    smessage = smessage & "File: " & smUSCcopyfile & smFeed & smFeed
                    smessage = smessage & sMessageString & smFeed
                    ModForm.qsubFileError(smessage)
                End Try

                Call qsubDoing(False, "")


            Else
                ' On failure alPastedArray is left empty so the caller reads no stale rows, and
                ' False is returned.
                alPastedArray = New ArrayList
                sMsg = sMsg & smFeed & "Please copy data and paste again." & smFeed

                Call qsubDoing(False, "")
                Refresh()

            End If
        Next
        If ModForm.qPanelDoing.Visible Then Call qsubDoing(False, "")

        Return bOkay

    End Function

    ''' <summary>
    ''' smDate is read with the month at positions 0-1 and the year at 6-9. Unless the data came
    ''' from a file, saccrue becomes the 15th of that month for RB1 (biweekly) or the 1st for any
    ''' other frequency.
    ''' </summary>
    Private Sub psubSetAccrueFromDates()
        Dim sDateOld As String = saccrue

        If bIamAfile = False Then
            If RB1.Checked Then 'biweekly is 15th or last day of the month. We defaulted to 15th, may change to last day later
                saccrue = smDate.Substring(0, 2) & "/" & "15" & "/" & smDate.Substring(6, 4)
                samRecord(3) = saccrue
            Else
                saccrue = smDate.Substring(0, 2) & "/" & "01" & "/" & smDate.Substring(6, 4)
            End If
        End If

        ' For frequencies other than biweekly, samRecord(3) gets saccrue advanced by dTermForCalcs
        ' through modAddTime, while saccrue itself keeps the start date.
        If Not RB1.Checked Then
            'this code here prevent from the date rolling ahead a year
            'when the ending payment period is less than the beginning period
            sDateOld = ChangeDateToMDY(modAddTime(modGetDate(saccrue, True), dTermForCalcs, 1))
            samRecord(3) = sDateOld
        End If

        ' A first payment date from the pasted loan record overrides both values, so it wins over
        ' every computed date.
        If Trim(sPastedFirstPayDate) <> "" Then
            saccrue = sPastedFirstPayDate
            samRecord(3) = saccrue
        End If


    End Sub

#End Region

#Region "file"
    ''' <summary>
    ''' When True the rows in alPastedArray came from a file: pfunPasteData leaves them in place and
    ''' psubF9 does not clear them.
    ''' </summary>
    Private bTheFileWasImported As Boolean
    ''' <summary>
    ''' Zero or less means no jump.
    ''' </summary>
    Private iJumptoRow As Integer

    Private Sub psubf6()
    End Sub

#End Region

#Region "output"

    ''' <summary>
    ''' Builds salPage and prints it as "Schedule". salPage holds a title line, the program name up
    ''' to its first "-" followed by cmPageNumber, a frequency and term line, the column heading
    ''' line, and then one line per list row.
    ''' </summary>
    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' Eight fixed column format codes; headings and cells come from every column except
            ' the last.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            ' The underline marker goes after list row 0, or after row 1 when the data came from
            ' an import or shows the user's loan ID, so those rows join the title. imTitleLines is
            ' set to the line count at that point plus one and is passed to qsubPrintDocument.
            Dim iRow As Integer = 0
            If bIWasCalledByImport Then iRow = 1
            If bDisplayTheirLoanID Then iRow = 1
            For iLine As Integer = 0 To ListView1.Items.Count - 1
                For iCol As Integer = 0 To ListView1.Columns.Count - 2
                    modListView.RD(iCol) = Trim(ListView1.Items.Item(iLine).SubItems.Item(iCol).Text)
                Next
                salPage.Add(modfunListViewJoin("N"))
                If iLine = iRow Then
                    salPage.Add("<Underline>")
                    imTitleLines = salPage.Count + 1
                End If
            Next

            Dim bOld As Boolean = bmReportPrinter
            ' The report printer flag is off only for this print, and the old value is restored
            ' when the print ends.
            bmReportPrinter = False
            Try
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Finally
                bmReportPrinter = bOld
            End Try

        Catch ex As Exception
            Dim sMessageString As String = Err.Description & smFeed & smFeed & _
                                    ex.ToString & smFeed
            qsubOK(sMessageString & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' salPage is shared, so it is emptied after printing whether or not an error occurred.
        salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks whether to copy the list as shown (Yes), switched (No) or not at all (Cancel). The
    ''' chosen layout is saved to smUSCcopyfile and the clipboard is loaded from that file, so both
    ''' hold the same tab delimited text.
    ''' </summary>
    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched."
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed
        Dim sChoice As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")

        Me.Refresh()

        If sChoice <> "C" Then
            Call qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList
            If sChoice = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 5, False)

            End If
            ' bLVwasCopied records whether the copied list had more than 30 rows.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                Call modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                Call qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' The heading line that starts salPage is not counted in the number reported.
                Dim i As Integer = salPage.Count - 1
                sMsg = i & modfunPlural(i, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
                Call qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim sMessageString As String = Err.Description & smFeed & smFeed & _
                                        ex.ToString & smFeed
                Call qsubOK(sMessageString & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try

            Call qsubDoing(False, "")
        End If

        ' salPage is emptied on every path, including Cancel.
        salPage = New System.Collections.ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "presets"
    Private bLVwasCopied As Boolean
    Private alMoveCursorArray As System.Collections.ArrayList


    ''' <summary>
    ''' samRecord is refreshed from the form before modPack is called. The packed record is saved as
    ''' line one and the jump-to checkbox as "T" or "F" on line two. After saving, F5 is hidden and
    ''' disabled and Refresh is enabled.
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()

        Dim lArr As New ArrayList
        lArr.Add(modPack)
        If CBJumpTo.Checked Then
            lArr.Add("T")
        Else
            lArr.Add("F")
        End If

        Call modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", lArr, True)
        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True

    End Sub
    Private mMenuF5 As System.Windows.Forms.MenuItem

#End Region

    Private mMenuRefresh As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' dterm and dpaymentsperyear appear in the printout heading; dTermForCalcs is separate and is
    ''' used here only to advance the accrual date.
    ''' </summary>
    Private dterm As Double
    Private dpaymentsperyear As Double


    Private dTermForCalcs As Double


End Class
