' Loads the inputs for a run of this form: a percentages workbook, an optional cancellations
' workbook and rows pasted from the clipboard, and saves the input settings. pfunPasteData drives
' the sequence. It reads percentages first, then cancellations, and only then the clipboard, and
' it returns False at the first step that fails. Percentages end up in
' moddata.alVALREREL17Percentages as one cmChar-joined string per column. Cancellations become two
' index-aligned lists, account keys and MDY dates, which a worker thread fills behind the progress
' bar. The worker reports back only through shared fields such as iCancellationFileErrors,
' sCancellationFileErrorMessages, bmCancelPBar and imError, which psubGetCancellations reads after
' the progress bar call returns.
Imports System.IO
Imports System.Threading

Partial Public Class FormVALREREL17
    Inherits MasterForm

    ''' <summary>
    ''' Menu item that psubSaveInputData disables once the input data is saved, at the same time as
    ''' it hides LabelF5.
    ''' </summary>
    Private mMenuF5 As System.Windows.Forms.MenuItem

#Region "Input Cancellations File"
    ''' <summary>
    ''' Set after the demo explanation of the Cancellations file is shown, so that message appears
    ''' only once per form instance.
    ''' </summary>
    Dim bDemoCancellationMessageWasDisplayedAlready As Boolean
    ''' <summary>
    ''' Holds the cancellation dates in MDY form, index-aligned with alCancellationRecords: entry n
    ''' is the date for account n. Every place in this file that clears or fills one list does the
    ''' same to the other.
    ''' </summary>
    Dim alCancellationDates As ArrayList
    ''' <summary>
    ''' The worker thread writes these two fields, and psubGetCancellations reads them after the
    ''' progress bar returns. A nonzero count makes it show the messages and ask whether to
    ''' continue.
    ''' </summary>
    Dim iCancellationFileErrors As Integer
    Dim sCancellationFileErrorMessages As String

    ' percentages

#End Region

    ''' <summary>
    ''' Rebuilds moddata.alVALREREL17Percentages from the percentages sheet. It returns False after
    ''' telling the user why if the file is busy or unreadable, has no rows, has too many columns,
    ''' or has a column that does not total 100%. Index 0 holds a placeholder so that sheet column n
    ''' sits at index n.
    ''' </summary>
    Private Function psubGetPercentages() As Boolean
        moddata.alVALREREL17Percentages = New ArrayList
        moddata.alVALREREL17Percentages.Add(" ")
        Dim arrsplit() As String

        Dim smsg As String = ""
        Dim sPer As String = ""

        If True _
        Then
            ' A False result from the busy test ends the import before the file is read.
            If qfunTestIfImportFileIsBusy(Me, sPercentFile, _
                    "Percentages file", False _
                    ) = False _
            Then
                Return False
            End If

        Else

            Try
                Dim FS As FileStream = File.Open _
                (sPercentFile, FileMode.Open, _
                FileAccess.Read, FileShare.None)
                FS.Close()
            Catch ex As Exception
                smsg = cmBold & cmRed & _
                        "Percentages file is busy" & _
                        smFeed
                smsg = smsg & "The file," & smFeed
                smsg = smsg & sPercentFile & smFeed
                smsg = smsg & _
                        "appears to be open and can not be imported." & _
                        smFeed
                smsg = smsg & smFeed
                smsg = smsg & "If open, please close the file " & _
                        "and try again." & smFeed
                smsg = smsg & smFeed
                qsubOK(smsg & qfunPadForBiggerMsgBox(200), _
                        "Percentages file is busy")
                Try
                    Refresh()
                Catch
                End Try
                Return False
            End Try
        End If

        Dim oImp As ClassOpenAFile2012Dec = _
                    New ClassOpenAFile2012Dec

        Dim arrstring11 As New ArrayList
        ' Each returned row is a single string with its cells joined by cmChar, which is why every
        ' later step splits on cmChar.
        arrstring11 = oImp.ClassOpenAFileReadAFile( _
                    Me, sPercentFile, "", sPercentSheetName, _
                    False, False, 0, False)

        alExcelFileNamesAndSheets = New ArrayList
        bmCancelPBar = False

        ' On a read failure the returned rows carry error text instead of data. The rows are
        ' joined and shown, unless the text is just CANCELED, in which case the function returns
        ' False without a message.
        If imError <> False _
        Then
            imError = False
            Dim sMm As String = ""
            If arrstring11.Count > 0 Then
                Dim irow As Integer
                For irow = 0 To arrstring11.Count - 1
                    sMm = sMm & arrstring11(irow)
                Next
            End If
            If UCase(sMm) <> "CANCELED" Then
                qsubOK(sMm, "Results")
            End If
            ' ABEND
            arrstring11 = New ArrayList
            Return False
        End If

        If arrstring11.Count = 0 Then
            qsubOK("No percentages were imported from" & _
                    smFeed & sPercentFile & _
                    smFeed, _
                    "No Percent columns in file")
            Return False
        End If

        Try
            Dim icol As Integer
            Dim irow As Integer
            Dim iPctCount As Integer = 0
            ' The first row fixes the column count. Columns are counted from the left up to the
            ' first blank cell, so a first row of 40%, 60%, blank, 10% gives iPctCount = 2, and
            ' the 10% column is never read.
            arrsplit = Split(arrstring11(0), cmChar, -1, CompareMethod.Text)
            For icol = 0 To UBound(arrsplit)
                If Trim(arrsplit(icol)) = "" Then Exit For
                iPctCount += 1
            Next
            If iPctCount > 154 Then
                smsg = "Too many Percentage columns." & smFeed
                smsg = smsg & _
                "Maximum allowed = 154, through column EZ" & _
                smFeed
                smsg = smsg & smFeed
                qsubOK(smsg & qfunPadForBiggerMsgBox(200), _
                    "Maximum Percentage columns exceeded")
                Return False
            End If

            ' Per-column stop flags, holding Boolean values in Integer slots. Once a flag is set,
            ' that column takes no values from any later row.
            Dim aiIgnore(iPctCount + 1) As Integer
            For icol = 0 To UBound(aiIgnore)
                aiIgnore(icol) = False
            Next

            moddata.alVALREREL17Percentages = New ArrayList
            moddata.alVALREREL17Percentages.Add(" ")
            ' Seeds each column entry with the label from modfunGetSSColumn(icol + 1). The sum
            ' check later shows this label as the column name.
            For icol = 0 To iPctCount - 1
                moddata.alVALREREL17Percentages.Add( _
                    modfunGetSSColumn(icol + 1))
            Next

            ' Row 0 is included here, so the first row is both data and the width marker. A row
            ' with fewer cells than iPctCount raises an exception that reaches the outer Catch.
            For irow = 0 To arrstring11.Count - 1
                arrsplit = Split(arrstring11(irow), cmChar, -1, CompareMethod.Text)
                For icol = 0 To iPctCount - 1

                    ' A STOP cell ends its column and is not stored itself. A blank cell ends the
                    ' column the same way in the Else branch below.
                    If UCase(Trim(arrsplit(icol))) = "STOP" Then
                        aiIgnore(icol) = True
                    End If

                    If aiIgnore(icol) = False Then
                        If Trim(arrsplit(icol)) <> "" Then

                            ' Cells with a percent sign become fractions with five decimals, so
                            ' 12.5% gives 0.12500 and 0% gives 0.00. A cell that CDbl cannot read
                            ' is kept as typed, and the sum check below then rejects it as invalid
                            ' data.
                            If InStr(arrsplit(icol), "%") > 0 Then
                                Dim dP As Double
                                Try
                                    dP = _
                                    CDbl(Trim((arrsplit(icol)).Replace("%", "")))
                                    If dP <> 0 Then
                                        arrsplit(icol) = _
                                        Format(dP / 100, "#0.00000")
                                    Else
                                        arrsplit(icol) = "0.00"
                                    End If
                                Catch
                                End Try
                            End If
                            ' Appends the cell to its column entry. A column labelled L that holds
                            ' 50% and 50% becomes L, 0.50000, 0.50000, joined by cmChar.
                            sPer = moddata.alVALREREL17Percentages(icol + 1) & cmChar _
                                    & Trim(arrsplit(icol))
                            moddata.alVALREREL17Percentages(icol + 1) = sPer
                        Else
                            aiIgnore(icol) = True
                        End If
                    End If
                Next
            Next

            Try
                ' Each column must total 1 within 0.001 after rounding to five decimals. For
                ' example, 0.33333 + 0.33333 + 0.33334 = 1.00000 passes, while 0.5 + 0.4 = 0.9
                ' fails and the message names the column. If a value fails CDec, the Catch reports
                ' the column being checked, because sPer is set before its values are summed.
                For irow = 1 To moddata.alVALREREL17Percentages.Count - 1
                    arrsplit = Split(moddata.alVALREREL17Percentages(irow), cmChar, -1, CompareMethod.Text)
                    sPer = "Percentages File:" & smFeed & "Column " & _
                        arrsplit(0)
                    Dim idX As Integer = 0
                    Dim dSum As Decimal = 0
                    For idX = 1 To UBound(arrsplit)
                        dSum += CDec(arrsplit(idX))
                    Next
                    dSum = CDec(Format(dSum, "#0.00000"))
                    If dSum < 0.999 _
                    Or dSum > 1.001 Then
                        qsubOK(sPer & smFeed & _
                            "The sum of percentages is: " & _
                            Format(dSum, "#0.00000") & smFeed & _
                            "Totals do not add to 100%" & smFeed & _
                            qfunPadForBiggerMsgBox(200), _
                            "Incorrect percentages")
                        Return False
                    End If
                Next
            Catch
                qsubOK(sPer & smFeed & _
                        "contains invalid data" & smFeed & _
                        qfunPadForBiggerMsgBox(200), _
                        "Invalid data")
                Return False
            End Try

        Catch ex As Exception
            ' Any other failure, including a short row, shows the full exception text and returns
            ' False.
            sPer = "Error reading Percentages data" & smFeed
            sPer = sPer & ex.ToString
            qsubOK(sPer & qfunPadForBiggerMsgBox(200), _
                    "Error reading Percentages data")
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Imports the cancellations workbook on a worker thread and returns True when the caller may
    ''' go on. That can mean fresh records, records already held (including when the file dialog is
    ''' closed), or an import the user accepted despite row errors. False means stop. The lists are
    ''' cleared then, except after Cancel at the first prompt or a busy file, which leave them
    ''' untouched.
    ''' </summary>
    Private Function psubGetCancellations() As Boolean
        Dim sSourceData As String
        Dim sMsg As String
        sMsg = ""
        sSourceData = ""
        Dim sY As String = ""

        ' Offered only when more than one record is already held. Yes keeps them, Cancel stops,
        ' and No, the default, falls through to a fresh import.
        If alCancellationRecords.Count > 1 Then
            sSourceData = smFeed
            sSourceData = sSourceData & _
                    "A Cancellations File has " & _
                    "already been imported." & smFeed
            sSourceData = sSourceData & _
                    "     Cancellations count: " & _
                    Format(alCancellationRecords.Count, _
                    "#,##0") & smFeed
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
                    "Yes = Use existing Cancellations File." & _
                    smFeed
            sSourceData = sSourceData & _
                    "No  = Import the file again." & _
                    smFeed
            sSourceData = sSourceData & smFeed
            sY = qfunMsgBox(sSourceData, _
                        "Cancellations File exists", _
                        "YNC", "N", "")
            If sY = "C" Then Return False
            If sY = "Y" Then Return True
        End If

        ' In demo mode an explanation of the Cancellations file is shown once per form instance.
        If qfunTrialDemo() _
        AndAlso bDemoCancellationMessageWasDisplayedAlready = False _
        Then
            sSourceData = smFeed
            sSourceData = sSourceData & _
                    cmBold & "Cancellations file" & smFeed
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
            "The system allows records which have been canceled " & _
                "to be placed into a separate Excel Cancellations file " & _
                "containing account numbers and cancellation dates which, " & _
                "for big files, makes updating and tracking cancellations " & _
                "much easier." & smFeed
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
            "If a record is in the Cancellations file, the system will " & _
                "reverse Short Term and Long Term balances in the " & _
                "Cancellation month and also track records canceled " & _
                "in previous months." & smFeed
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
            "Currently, a parameter has been set to import a Cancellations " & _
            "file.  This parameter can be set to a value which will ignore " & _
            "Cancellations." & smFeed
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
            "The system will automatically import the Cancellations file " & _
            "and then open a browse dialogue for importing records." & smFeed
            sSourceData = sSourceData & smFeed
            qsubOK(sSourceData & qfunPadForBiggerMsgBox(400), _
                "About the Cancellations file")
            bDemoCancellationMessageWasDisplayedAlready = True
        End If

        Dim fd As OpenFileDialog = New OpenFileDialog()
        Dim strFileName As String

        Dim oImp As ClassOpenAFile2012Dec = _
                        New ClassOpenAFile2012Dec

        fd.Filter = oImp.ClassOpenAFileBrowseFilters(2)

        fd.Title = "Import the Cancellations File"
        fd.FileName = sCancellationsFile

        ' Demo mode skips the dialog and imports the stored sCancellationsFile path directly.
        ' Closing the dialog without choosing a file returns True, so the run continues with
        ' whatever cancellations are already held.
        If qfunTrialDemo() = False _
        Then
            If fd.ShowDialog() = DialogResult.OK _
            Then
                strFileName = fd.FileName
                sCancellationsFile = strFileName
                Refresh()
            Else
                Return True
            End If
        End If

        ' Reset before the worker runs, because the worker's empty-file check adds to this count
        ' rather than setting it.
        iCancellationFileErrors = 0
        sCancellationFileErrorMessages = ""
        sSourceData = ""

        If qfunTestIfImportFileIsBusy _
                (Me, sCancellationsFile, _
                "Cancellations File", False) _
        Then
        Else
            Return False
        End If

        bmAllowPBarToCancel = True

        Try
            ' The results below are read as soon as qsubPBarStartoThread returns, so the worker's
            ' shared fields must be final by then.
            oThread = New _
                Thread(AddressOf psubCancellationsBeginThread)
            qsubPBarStartoThread(Me, "Cancellations File")

        Catch ex As Exception
            sY = qfunMsgBox(ex.ToString, "Opening ProgressBar open in " & Me.Name.ToString, "K", "K", "1")
        End Try

        bmAllowPBarToCancel = False
        Refresh()

        ' A cancel, whether from the user or from the worker's own exception handler, discards any
        ' partial lists and resets the flag for the next import.
        If bmCancelPBar = True Then
            iCancellationFileErrors = 0
            sCancellationFileErrorMessages = ""
            alCancellationRecords = New ArrayList
            alCancellationDates = New ArrayList
            bmCancelPBar = False
            Return False
        Else
            ' An import that found no row errors but also no records is turned into one error, so
            ' the user is still asked before going on with an empty list.
            If iCancellationFileErrors = 0 _
            And alCancellationRecords.Count = 0 _
            Then
                iCancellationFileErrors += 1
                sCancellationFileErrorMessages = _
                    "No Cancellations were imported " & _
                        "from" & smFeed & sCancellationsFile & _
                        smFeed
            End If

            If iCancellationFileErrors = 0 _
            Then
                Return True
            End If

            sSourceData = smFeed
            sSourceData = sSourceData & _
            iCancellationFileErrors & _
                    " Errors in Cancellations File:" & _
                    smFeed
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
           sCancellationFileErrorMessages
            sSourceData = sSourceData & smFeed
            sSourceData = sSourceData & _
                    "     Continue with import?" & _
                    smFeed
            sY = qfunMsgBox(sSourceData & _
                             qfunPadForBiggerMsgBox(400), _
                                "Cancellations File errors", _
                                "YN", "N", "")
            ' Yes keeps the rows that passed their checks. No discards everything, so no partly
            ' checked list survives.
            If sY = "Y" _
            Then
                Return True
            Else

                alCancellationRecords = New ArrayList
                alCancellationDates = New ArrayList
                iCancellationFileErrors = 0
                sCancellationFileErrorMessages = ""
                Return False
            End If

        End If

    End Function

    ''' <summary>
    ''' Thread entry point. It wraps the worker in the progress bar begin and end calls and first
    ''' resets imError and bmCancelPBar, so values left over from an earlier import cannot cut this
    ''' run short. An unexpected exception becomes a single error message, which
    ''' psubGetCancellations then offers in its Continue prompt.
    ''' </summary>
    Private Sub psubCancellationsBeginThread()

        Try
            qsubPBarBeginoThread(Me)
            imError = False
            bmCancelPBar = False

            psubCancellationsThread()

            alExcelFileNamesAndSheets = New ArrayList
            qsubPBarEndoThread()

        Catch ex As Exception

            imError = False
            iCancellationFileErrors = 1
            sCancellationFileErrorMessages = _
                    "System error:" & smFeed & ex.ToString
        End Try
        imError = False
    End Sub

    ''' <summary>
    ''' Reads the cancellations sheet and checks each row from index 1 on, so row 0 is treated as a
    ''' header. Valid rows go into the two aligned lists, and invalid rows add a line to the error
    ''' text.
    ''' </summary>
    Private Sub psubCancellationsThread()
        alCancellationRecords = New ArrayList
        alCancellationDates = New ArrayList
        Dim oImp As ClassOpenAFile2012Dec = _
                        New ClassOpenAFile2012Dec
        Dim alCancellations As _
                    New ArrayList
        alCancellations = _
                oImp.ClassOpenAFileReadAFile _
                    (Me, sCancellationsFile, "", "", True, False, _
                    2, False)
        ' Stops at once if the read was canceled; psubGetCancellations then clears the lists.
        If bmCancelPBar Then Exit Sub

        ' find date
        If alCancellations.Count < 2 _
        Then
            ' Fewer than two rows means at most a header, so there is nothing to import; this is
            ' reported to the caller as one error.
            sCancellationFileErrorMessages = _
                "No Cancellation records " & _
                    "were imported" & smFeed
            iCancellationFileErrors += 1
            Exit Sub
        End If
        Dim idx As Integer = 0
        Dim sErrMsg As String = ""
        Dim ierr As Integer = 0
        Dim arrCRecsplit(2) As String

        Try
            qsubPBar(-1, alCancellations.Count, _
                "Verifying dates in Cancellations File")
            For idx = 1 To alCancellations.Count - 1
                ' The bar is moved and cancel is checked only every 25 rows, at idx 24, 49, 74 and
                ' so on.
                If (idx + 1) Mod 25 = 0 Then
                    qsubPBar(idx + 1, 0, " ")
                    If bmCancelPBar Then
                        Exit Sub
                    End If
                End If
                arrCRecsplit = Split(alCancellations(idx), cmChar, -1, CompareMethod.Text)
                ' A row with a blank first cell is skipped without counting as an error.
                If Trim(arrCRecsplit(0)) <> "" Then
                    If UBound(arrCRecsplit) > 0 _
                    Then
                        If Trim(arrCRecsplit(1)) <> "" Then
                            ' modTestDate reports failure through imError, so the flag is read
                            ' right after the call and reset here, leaving it clear for the next
                            ' row's test.
                            Dim smDate As String = _
                                        modTestDate(arrCRecsplit(1))
                            If imError <> False Then
                                imError = False
                                sErrMsg = sErrMsg & _
                                    pfunCancellationErrorRow(idx, alCancellations(idx)) & _
                                    "   " & arrCRecsplit(0) & _
                                    " has an invalid date: " & _
                                    arrCRecsplit(1) & smFeed
                                ierr = ierr + 1
                            Else
                                ' The account key is stored trimmed and upper-cased, and its date
                                ' is stored at the same index in MDY form.
                                alCancellationRecords.Add _
                                                (Trim(UCase(arrCRecsplit(0))))
                                alCancellationDates.Add _
                                                (ChangeToMDY(smDate))
                            End If
                        Else
                            sErrMsg = sErrMsg & _
                                pfunCancellationErrorRow(idx, alCancellations(idx)) & _
                                "   " & arrCRecsplit(0) & _
                                " has no date" & smFeed
                            ierr = ierr + 1
                        End If
                    Else
                        sErrMsg = sErrMsg & _
                            pfunCancellationErrorRow(idx, alCancellations(idx)) & _
                            "   " & arrCRecsplit(0) & _
                            " has no date" & smFeed
                        ierr = ierr + 1
                    End If
                End If

                ' Checking stops after the 26th error. Rows already accepted stay in the lists,
                ' and the message tells the user the import was canceled.
                If ierr > 25 Then
                    sErrMsg = sErrMsg & _
                        "Error count exceeded.  Canceling import." & _
                        smFeed
                    Exit For
                End If
            Next
            ' The shared error fields are written only when at least one row failed.
            If ierr > 0 Then
                iCancellationFileErrors = ierr
                sCancellationFileErrorMessages = sErrMsg
            End If
        Catch ex As Exception
            ' A failure while building the lists empties both of them and sets bmCancelPBar, so
            ' psubGetCancellations treats it as a cancel.
            alCancellationRecords = New ArrayList
            alCancellationDates = New ArrayList
            sErrMsg = ex.ToString
            qsubOK( _
              "Error building Cancellations list" & smFeed & _
              sErrMsg & smFeed, _
              "Error building Cancellations list" _
              )
            bmCancelPBar = True
        End Try

    End Sub

    ''' <summary>
    ''' Builds the location text for a bad row. By default it uses the list index plus 1, so idx 4
    ''' gives Row: 5. When several worksheets were imported together and the row has at least three
    ''' cells, a last cell of the form EFN/n/r points at entry n of alExcelFileNamesAndSheets, whose
    ''' second field is the worksheet name; the result is then Worksheet: name  Row: r. Any parse
    ''' failure keeps the plain row text.
    ''' </summary>
    Private Function pfunCancellationErrorRow(ByVal irow As Integer, _
                    ByVal sprow As String) As String
        Dim sp As String = "Row: " & irow + 1
        If bmOkayToImportMultipleWorksheets _
        AndAlso alExcelFileNamesAndSheets.Count > 1 _
        Then
            Try
                Dim sa() As String = Split(sprow, cmChar, -1, CompareMethod.Text)
                Dim ia As Integer = UBound(sa)
                If ia > 1 Then
                    Dim arr() As String = Split(sa(ia), "/", -1, CompareMethod.Text)
                    If arr(0) = "EFN" Then
                        ia = CInt(arr(1))
                        Dim sFn As String = ""
                        Dim sMark As String = ""
                        Dim irow2 As Integer = CInt(arr(2))
                        sMark = arr(2)
                        arr = _
                        Split(alExcelFileNamesAndSheets(ia), cmChar, -1, CompareMethod.Text)
                        sFn = arr(1)
                        sp = "Worksheet: " & sFn & _
                            "  Row: " & sMark
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        Return sp
    End Function

#Region "get percentages, copy data"

    ''' <summary>
    ''' Reset to False by pfunPasteData before each paste.
    ''' </summary>
    Private bThisIsSecondPass As Boolean


    ''' <summary>
    ''' Runs only when the user pasted and no file was imported; in both other cases it returns True
    ''' at once. Percentages and cancellations are loaded first when their paths are set, so a
    ''' failure there stops the run before the clipboard is touched. The clipboard text is then
    ''' saved to smUSCcopyfile and read back into alPastedArray.
    ''' </summary>
    Private Function pfunPasteData() As Boolean

        If bTheyPasted = False _
        Then
            Return True
        End If

        If bTheFileWasImported Then
            Return True
        End If

        moddata.smWorksheetImportedName = ""
        alExcelFileNamesAndSheets = New ArrayList

        If sPercentFile <> "" Then
            qsubDoing(True, "Reading Percentages file")
            If psubGetPercentages() = False _
            Then
                qsubDoing(False, "")
                Return False
            End If
            qsubDoing(False, "")
        End If

        If sCancellationsFile <> "" _
        AndAlso psubGetCancellations() = False _
        Then
            Return False
        End If
        ' Set whether or not a cancellations file was loaded.
        bDoTheCancellationsLookup = True
        bThisIsSecondPass = False

        alPastedArray = New ArrayList

        qsubDoing(True, "Pasting data")

        Dim bb As Boolean
        bb = True
        Dim ia As Integer
        For ia = 1 To 1
            Dim smsg As String = ""
            Try
                ' Clipboard content that is not text is reported instead of pasted; the message is
                ' appended to RTB2 below.
                Dim iData As IDataObject = Clipboard.GetDataObject
                If iData.GetDataPresent(DataFormats.Text) = False _
                Then
                    smsg = _
                    "Clipboard contains other than text data." & smFeed
                    smsg = smsg & _
                    "(one Clipboard serves ALL copy functions)" & smFeed
                    bb = False
                End If
            Catch ex As Exception
                smsg = _
                        ex.Message & smFeed
                bb = False
            End Try
            If bb Then

                ' On success the saved file is read back as the pasted rows, and the function
                ' returns True at once.
                bb = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)
                If bb Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, _
                            "Importing data")
                    qsubDoing(False, "")
                    Return bb
                End If
            End If

            If bb Then
                Dim ido As IDataObject = Clipboard.GetDataObject()
                Try
                    Dim usData As System.IO.StreamWriter
                    usData = System.IO.File.CreateText _
                            (modDataFunGetUserFolder(smUSCcopyfile, False))
                    usData.Write(CStr(ido.GetData(DataFormats.StringFormat)))
                    usData.Flush()
                    usData.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, _
                            "Pasted date")
                Catch ex As Exception
                    bb = False
                    Dim smsg2 As String = _
                        Err.Description & smFeed & ex.ToString & smFeed
                    Dim smsg3 As String = "Problem pasting clipboard data to disk." & _
                        smFeed & smFeed
                    smsg3 = smsg3 & _
                    "File: " & smUSCcopyfile & smFeed & smFeed & _
                    smsg2 & smFeed
                    ModForm.qsubFileError(smsg3)
                End Try
                qsubDoing(False, "")
                Exit For
            Else
                ' On failure the pasted rows are cleared, and the reason plus a request to paste
                ' again is appended to RTB2. The function then returns False.
                alPastedArray = New ArrayList
                smsg = smsg & smFeed & "Please copy data " & _
                             "and paste again." & smFeed
                RTB2.Text &= smsg
                qsubDoing(False, "")
                Refresh()
            End If
        Next
        ' Makes sure the busy panel is hidden on any path that reaches this point.
        If ModForm.qPanelDoing.Visible _
        Then
            qsubDoing(False, "")
        End If

        Return bb

    End Function

    ''' <summary>
    ''' Places the copy-row text in samRecord(2), then saves the single record from modPack to
    ''' smVALRERELPresets under Input Data. Afterwards it turns off the F5 prompt and menu item and
    ''' enables Refresh.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text

        Dim arrOut As New ArrayList
        arrOut.Add(modPack())
        modDatasubSaveAnyFileNew _
                (smVALRERELPresets, "Input Data", arrOut, True)

        LabelF5.Visible = False
        mMenuF5.Enabled = False
        mMenuRefresh.Enabled = True
    End Sub

#End Region

End Class
