' Reads Excel, Access or text files into ArrayLists of delimited row strings for the calling
' program. ClassOpenAFileReadAFile checks the path, opens an OLE DB connection only to list and
' pick the sheet or sheets, then passes each file and sheet pair to ClassReadTheFile.
' ClassReadTheFile fills a DataSet and turns it into strings with
' ClassOpenAFileChangeDataSetToArrayList, or reads text lines and re-splits CSV lines through
' ClassOpenAFileClearCommas. A path containing CHAINTHRIFTY is read as a chain: each of its lines
' names another file, every file is read in turn, and a summary report is shown at the end. Row
' strings on success and message strings on failure come back in the same ArrayList, so callers
' tell them apart by the module-level imError, which these methods share with bmCancelPBar,
' alMLVColumnNames and the report globals.
Imports System.Collections
Imports System.Data
Imports System.IO
Imports JetExcel
Imports System.Text.RegularExpressions


''' <summary>
''' Keeps no per-instance data; its only fields are Shared, so every instance sees the same
''' connection template and last sheet name.
''' </summary>
Public Class ClassOpenAFile

#Disable Warning IDE0090 ' Simplify 'new' expression
    ''' <summary>
    ''' FILENAME is replaced with the real path when each connection string is built. Because the
    ''' field is Shared, the switch to the ACE provider made for an .xlsx file stays in place for
    ''' every later call in the process.
    ''' </summary>
    Private Shared connectionString As String = "PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=FILENAME" '(MS Access mdb file)
#Enable Warning IDE0090 ' Simplify 'new' expression

    ''' <summary>
    ''' Set by ClassReadTheFile to the exact sheet name it read, or to empty for text files, and
    ''' read back when a chain status line is written.
    ''' </summary>
    Private Shared sClassOpenSheetRead As String = ""
    'use function below (ClassOpenAFileReadAFile) or function ClassOpenAFileReadTheFile only.

    Public Function ClassOpenAFileReadAFile(ByVal fCallingForm As Form, sFileToRead As String, ByVal sPassword As String, ByVal sSheetWanted As String, ByVal bReadMultipleSheets As Boolean, ByVal bErrorOkayToSayPaste As Boolean) As ArrayList 'Opens data file
        'AUTHORITY: This is the only routine to READ file data, that is to be called by the requesting program.
        'AUTHORITY: However, process includes Delegate calls to subroutines to change progressbar message which changes the whole routine to background

        'EXIT Conditions.  imError must be set to 0 prior to opening the file.  If not, first files opened in list are not read.
        'ImError set to 1 to exit to prevent reading additional sheets.

        'This routine should parse out filestoread, sheetwanted individually and remove from list of WorkArray MLV
        'This routine should be able to accomodate if nothing is in SheetWanted
        'This routine should send the failure/success message and append filestoread for access to same on error.

        'NOTE: If caller requests a blank sheet, in some cases all will be returned and they will have to pick and choose from
        'multiple request limitations.

        'Return alOptionsArray = Array of File | Sheetname combinations

        Dim alphaReadAFile As New ArrayList
        Dim aFileX As String

        ' Pairs are path, cmChar, sheet; every later step splits on cmChar to recover them. This
        ' first pair is replaced once the real sheet name is resolved.
        aFileX = sFileToRead & cmChar & sSheetWanted
        alphaReadAFile.Add(aFileX)

        Dim ifileToRead As String
        Dim salertOption As String = ""
        ifileToRead = sFileToRead
        Dim sPasteError As String = ""
        ' Callers that pass False get error messages without the copy/paste hint.
        If bErrorOkayToSayPaste Then
            sPasteError = "If problem persists, use copy/paste option." & smFeed
        End If

        ' Every failure branch below sets imError to 1, and the checks after the connection and
        ' after each read depend on starting from 0 here.
        imError = 0

        Dim alphaErrorMessage As New ArrayList
        Dim alphaFilesToReadList As New ArrayList
        Dim alphxErrorMessage As New ArrayList
        Dim icounter As Integer
        Dim iloop As Integer = 1 'alternatively chain files
        ' A chain keeps the loop running; for any other path bcontin is cleared on the first pass
        ' and the loop body runs exactly once.
        If InStr(UCase(sFileToRead), UCase("CHAINTHRIFTY")) > 0 Then
            iloop = 2
        End If
        icounter = 0
        Dim bcontin As Boolean = True
        Dim ii As Integer
        Dim iSumOfAllLines As Integer = 0
        Dim avhold() As String
        Dim ifcanlines As Integer = 0
        Dim iBeginline As Integer = 0   'Line numbers if specified
        Dim iEndLine As Integer = 0
        ' Pass 1 reads the named file itself; for a chain that yields one entry per chain line.
        ' Pass 2 turns those lines into alphaFilesToReadList and moves icounter to 3. Each later
        ' pass reads list entry icounter-3. With two files listed, ifcanlines is 4: passes 3 and 4
        ' read entries 0 and 1, and pass 5 writes the summary.
        Do While bcontin
            icounter += 1   ' counter=1 =just before chain file, 2 = just past chain file
            iBeginline = 0
            iEndLine = 0

            ' Only passes 1 and 2 clear the column names. The first chained sheet that yields
            ' headers keeps them for the rest of the chain, which also stops later sheets from
            ' adding their own.
            If icounter < 3 Then
                alMLVColumnNames = New ArrayList
            End If
            If iloop = 1 Then
                bcontin = False
            End If
            If icounter = 2 Then
                If alphaErrorMessage.Count > 0 Then
                    alphaFilesToReadList = New ArrayList
                    For ii = 0 To alphaErrorMessage.Count - 1
                        ' Each chain line is file, sheet and an optional row restriction,
                        ' separated by cmChar. Lines whose file part is blank are dropped.
                        avhold = Split(CStr(alphaErrorMessage(ii)), cmChar, -1, CompareMethod.Text)
                        If Not Trim(avhold(0)) = "" Then alphaFilesToReadList.Add(alphaErrorMessage(ii)) 'Filter out any blank carriage returns in chain file.
                    Next ii

                End If
                ' An empty chain ends the call with imError set and this message returned.
                If alphaErrorMessage.Count = 0 Or alphaFilesToReadList.Count = 0 Then
                    imError = 1
                    alphaErrorMessage.Add(sFileToRead & smFeed & "The above Chain contained no files to read.")
                    Exit Do
                Else
                    ' The two extra counts match the offset of 3 in icounter-3, so ifcanlines is
                    ' the last pass that still reads a file.
                    ifcanlines = alphaFilesToReadList.Count + 2
                    alphaFilesToReadList.Add("Import file count: " & CStr(alphaFilesToReadList.Count)) 'Add (+2) for line labels
                End If
                ' Clears the chain file's own lines so they are not counted as imported rows.
                alphaErrorMessage = New ArrayList
                alphaFilesToReadList.Add(" ")
                alphaFilesToReadList.Add("Import status:")
                icounter += 1
            End If

            If icounter > 2 Then
                If alphaErrorMessage.Count > 0 Then
                    ' Rows from each finished file are kept in alphxErrorMessage. The status line
                    ' gives the file's row count and its first row in the combined result, e.g.
                    ' files of 10 and 5 rows start at rows 1 and 11.
                    alphxErrorMessage.AddRange(alphaErrorMessage)
                    alphaFilesToReadList.Add(CStr(icounter - 3) & ") " & sFileToRead & cmChar & sClassOpenSheetRead & salertOption)
                    alphaFilesToReadList.Add("Imported row count: " & CStr(alphaErrorMessage.Count) & "   Import row: " & CStr(iSumOfAllLines + 1) & cmChar & " ")
                    iSumOfAllLines += alphaErrorMessage.Count
                    alphaErrorMessage = New ArrayList
                End If
                ' After the last file, a report page is built in the shared globals salPage,
                ' MLVText, MLVColumns and MLV and shown through the report form. The globals are
                ' then emptied, and the combined rows are returned after Exit Do.
                If icounter > ifcanlines Then
                    alphaErrorMessage = New ArrayList
                    alphaFilesToReadList.Add("Total Imported row count: " & CStr(iSumOfAllLines) & cmChar & " ")
                    If alphxErrorMessage.Count > 0 Then
                        alphaErrorMessage.AddRange(alphxErrorMessage)
                        alphxErrorMessage = New ArrayList
                    End If
                    salPage = New ArrayList
                    salPage.Add(cmLineOne)
                    Dim sampmsg As String = "Chain File results.  List of files and sheet names requested for Chain:"
                    salPage.Add(sampmsg & cmPageNumber)
                    MLVText = sampmsg & smFeed
                    salPage.Add("<Underline>")
                    sampmsg = ifileToRead
                    salPage.Add(sampmsg)
                    MLVText = MLVText & sampmsg & smFeed
                    MLVColumns = New ArrayList
                    sampmsg = "L95" & LB & "Import File Path" & LB & "R25" & LB & "Sheet Name|Row Restrictions"
                    MLVColumns.Add(sampmsg)
                    salPage.Add(sampmsg)
                    ' A third field, the row restriction, is joined to the sheet with " | ". The
                    ' list entry is rewritten so MLV receives just two fields per line.
                    For ii = 0 To alphaFilesToReadList.Count - 1
                        avhold = Split(CStr(alphaFilesToReadList(ii)), cmChar, -1, CompareMethod.Text)
                        Dim sa1 As String = avhold(0)
                        Dim sa2 As String = " "
                        If UBound(avhold) > 0 Then
                            sa2 = avhold(1)
                            If UBound(avhold) > 1 Then
                                If Not Trim(avhold(2)) = "" Then
                                    sa2 = sa2 & " | " & avhold(2)
                                    alphaFilesToReadList(ii) = sa1 & cmChar & sa2
                                End If
                            End If
                        End If
                        salPage.Add("L95" & LB & sa1 & LB & "R25" & LB & sa2)
                    Next

                    sampmsg = "Row Restriction examples:  Nothing = all rows.  8 = start at Row 8 and all rows thereafter.   4,25 = rows 4 through 25 only."
                    salPage.Add(" ")
                    salPage.Add(sampmsg)
                    MLVText = MLVText & sampmsg & smFeed
                    bmReportPrinter = False
                    MLV = New ArrayList
                    MLV.AddRange(alphaFilesToReadList)
                    ModForm.qfunOpenAForm(FPBarForm, "REPORTVIEW")
                    salPage = New ArrayList
                    MLVText = ""
                    MLV = New ArrayList
                    MLVColumns = New ArrayList
                    alphaFilesToReadList = New ArrayList
                    Exit Do
                End If
                ' Entries read here come from the front of the list; the status lines appended
                ' above sit after them and are never read as files.
                avhold = Split(CStr(alphaFilesToReadList(icounter - 3)), cmChar, -1, CompareMethod.Text)
                sFileToRead = avhold(0)
                If UBound(avhold) > 0 Then
                    sSheetWanted = avhold(1)
                Else
                    sSheetWanted = ""
                End If

                salertOption = ""
                ' The restriction is "begin[,end]", e.g. "4,25" gives 4 and 25. A part that is not
                ' a number becomes 0 and clears ipipe, so the restriction is left out of the
                ' status line.
                If UBound(avhold) > 1 Then
                    'Start on specific line if requested
                    Dim ipipe As Boolean = True
                    Try
                        Dim avhold2() As String
                        avhold2 = Split(avhold(2), ",", -1, CompareMethod.Text)
                        Try
                            iBeginline = CInt(avhold2(0))
                        Catch
                            iBeginline = 0
                            ipipe = False
                        End Try
                        If UBound(avhold2) > 0 Then
                            Try
                                iEndLine = CInt(avhold2(1))
                            Catch
                                iEndLine = 0
                                ipipe = False
                            End Try
                        End If
                    Catch
                        iBeginline = 0
                        iEndLine = 0
                    End Try
                    If ipipe Then salertOption = " | " & avhold(2)
                End If
                ' Only the chained sheet is read. Turning off multiple-sheet reading means a blank
                ' sheet in a chain line takes the file's first table instead of showing the sheet
                ' picker.
                alphaReadAFile = New ArrayList
                alphaReadAFile.Add(sFileToRead & cmChar & sSheetWanted)
                bReadMultipleSheets = False
            End If

            Dim id As Integer
            id = InStr(sFileToRead, ".", CompareMethod.Binary)
            ' id is the 1-based position of the last dot, or 0 when there is none. A path must
            ' exist, be at least 5 characters long and have an extension.
            id = sFileToRead.LastIndexOf(".") + 1
            If Not File.Exists(sFileToRead) Or Len(sFileToRead) < 5 Or id = 0 Then
                imError = 1
                alphaErrorMessage.Add("File name or path is invalid." & smFeed & "File: " & sFileToRead & smFeed)
                ' Returning from inside the loop means a bad path in a chain ends the whole chain,
                ' with only this message returned.
                Return alphaErrorMessage
            End If

            Dim cn As New OleDbConnection
            Dim da As New OleDbDataAdapter
            Dim ds As New DataSet
            Dim sShortFilename As String
            ' The extension keeps its dot and is uppercased, e.g. "C:\d\b.xlsx" gives ".XLSX".
            sShortFilename = UCase(sFileToRead.Substring(id - 1))
            If sShortFilename = ".XLSX" Then
                'this connectionstring transfers read from xls but gives error on other writes to same file, if not read: select onlyif excelAndXExcel
                connectionString = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=FILENAME"
            End If
            Dim strConn As String = connectionString.Replace("FILENAME", sFileToRead)

            If Not Trim(sPassword) = "" Then
                strConn = strConn & ";Password=" & sPassword  'only needed if bad password ever used
            End If

            Try
                ' Only .XLS, .XLSX and .MDB open a connection here to resolve sheet names. Any
                ' other extension goes straight to the read loop with its pair unchanged and is
                ' read as text.
                If sShortFilename = ".XLS" Or sShortFilename = ".XLSX" Or sShortFilename = ".MDB" Then
                    Dim iExcel As Boolean = False
                    If sShortFilename = ".XLS" Or sShortFilename = ".XLSX" Then
                        iExcel = True
                    End If
                    Const SHEET_USED3 As String = "TABLE_NAME"

                    If sShortFilename = ".XLS" Then
                        strConn = strConn + ";Extended Properties=""Excel 8.0;IMEX=1"""
                    ElseIf sShortFilename = ".XLSX" Then
                        strConn = strConn + ";Extended Properties=""Excel 12.0;IMEX=1"""
                    End If
                    cn = New OleDbConnection(strConn)

                    Dim schemaTable As DataTable

                    Dim iFoundSheetWanted As String

                    ' The current progress text is saved so it can be restored once the connection
                    ' attempt ends, whether it succeeds or fails.
                    Dim spbarmsg As String = FPBarForm.GboxProgression.Text
                    Dim spbarappendmsg As String = "Establishing"
                    If sShortFilename = ".XLS" Or sShortFilename = ".XLSX" Then
                        spbarappendmsg = spbarappendmsg & " Excel "
                    Else
                        spbarappendmsg = spbarappendmsg & " OLEDB " 'This is processed for an Access accdb
                    End If
                    spbarappendmsg = spbarappendmsg & "Connection.  Please wait ...."

                    ModInvokeDelegates.ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, spbarappendmsg)

                    Dim irow As Integer
                    Try
                        cn.Open()
                    Catch ex As Exception
                        Dim stemp As String
                        stemp = "Unable to open file." & smFeed & "File state: " & cn.State.ToString & smFeed & sFileToRead & smFeed
                        If cn.State = ConnectionState.Closed Then
                            stemp = stemp & "Closed = File may be locked or in use by someone, including yourself." & smFeed
                            If sShortFilename = ".MDB" Then
                                stemp = stemp & "Or, MSAccess may not be resident." & smFeed
                            End If
                        End If
                        stemp = stemp & sPasteError
                        stemp = stemp & smFeed & ex.ToString & smFeed
                        Try
                            cn.Close()
                        Catch
                        End Try
                        ModInvokeDelegates.ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, spbarmsg)
                        alphaErrorMessage.Add(stemp)
                        imError = 1
                        ' Jumps to the end of the Try block and skips the sheet lookup; imError
                        ' then makes the method return this message after cleanup.
                        GoTo GETOUT
                    End Try

                    ModInvokeDelegates.ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, spbarmsg)

                    schemaTable = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
                    ' The first table is the default when no sheet is named and the picker is not
                    ' used. A file with no tables makes Rows(0) throw, which is reported through
                    ' the outer Catch.
                    iFoundSheetWanted = schemaTable.Rows(0).Item(SHEET_USED3).ToString()
                    Dim listSheetsCount As Integer = schemaTable.Rows.Count

                    ' With no sheet named, the user picks only when the file has several tables
                    ' and the caller allows multiple sheets. Otherwise the first table is used.
                    If Trim(sSheetWanted) = "" Then
                        If listSheetsCount > 1 And bReadMultipleSheets Then
                            'Request sheet name(s) to read 
                            Dim sMultii As String = ""

                            cn.Close()
                            alFormOptionArray = New ArrayList
                            For irow = 0 To listSheetsCount - 1
                                sMultii = schemaTable.Rows(irow).Item(SHEET_USED3).ToString()
                                If sShortFilename = ".XLSX" Then
                                    If InStr(sMultii, "$") = 0 Then  'xlsx returns functions as a sheet
                                        sMultii = "" 'xlsx names only have "$" for sheets, so ignore functions, charts, etc.
                                    End If
                                End If
                                If Not Trim(sMultii) = "" Then
                                    alFormOptionArray.Add(sMultii)
                                End If
                            Next irow

                            If alFormOptionArray.Count > 1 Then
                                Dim sofferStuff As String = sFileToRead & smFeed
                                sofferStuff = sofferStuff & "This file has more than one sheet/data set." & smFeed
                                sofferStuff = sofferStuff & cmFont08 & cmItalic & "(some files disclose multiple sheets even if all are not active)" & smFeed
                                sofferStuff = sofferStuff & smFeed
                                sofferStuff = sofferStuff & "Please double click a sheet to import." & smFeed
                                sofferStuff = sofferStuff & "Or, click multiple sheets to import by holding down the Control Key." & smFeed
                                sofferStuff = sofferStuff & "     Column headings, if detected, will be imported from the first sheet in which they are detected, beginning with the uppermost selected sheet on this list." & smFeed
                                sofferStuff = sofferStuff & "Note: To preselect sheets and the order of, view Help topic: Chaining Import files" & smFeed
                                sofferStuff = sofferStuff & smFeed
                                ' "C" means cancel. Otherwise smHelpDescription holds the chosen
                                ' positions in alFormOptionArray, separated by cmChar; for example
                                ' "0" and "2" give two pairs, read in that order.
                                Dim stest As String = ModForm.qfunOptionBox(fCallingForm, sofferStuff, "Multiple sheets", "M", "C", "", True)
                                fCallingForm.Refresh()

                                If stest = "C" Then
                                    imError = 1
                                    alphaErrorMessage.Add("Canceled")
                                    ' bmCancelPBar also stops the read loop and the outer loop,
                                    ' and the caller gets "Canceled" as its only entry.
                                    bmCancelPBar = True
                                Else
                                    Try
                                        avhold = Split(smHelpDescription, cmChar, -1, CompareMethod.Text)
                                        Dim alphtemp As New ArrayList
                                        For irow = 0 To UBound(avhold)
                                            Dim iwhich As Integer = CInt(avhold(irow))
                                            alphtemp.Add(sFileToRead & cmChar & CStr(alFormOptionArray(iwhich)))
                                        Next
                                        alphaReadAFile = New ArrayList
                                        alphaReadAFile.AddRange(alphtemp)
                                    Catch
                                    End Try
                                End If
                            ElseIf alFormOptionArray.Count = 1 Then 'If only one sheet is listed, use it
                                alphaReadAFile = New ArrayList
                                alphaReadAFile.Add(sFileToRead & cmChar & CStr(alFormOptionArray(0)))
                            End If

                        Else
                            'Single sheet = no sheet name requested but file has only one sheet.
                            'NOTE: That's a perfectly logical proposition but if you move sheets around when saving, all this gets invalid
                            'i.e. sheet that was tabbed first moved to last, and previous last one is deleted so sheets now resequenced by alphabetical order to select same sheet
                            alphaReadAFile = New ArrayList
                            alphaReadAFile.Add(sFileToRead & cmChar & iFoundSheetWanted)
                        End If
                    Else
                        ' The match ignores case, quotes, apostrophes and "$", but the schema's
                        ' exact name is stored, because that exact name is what ends up in the
                        ' SELECT.
                        Dim iFound As Boolean = False
                        For irow = 0 To listSheetsCount - 1
                            Dim iResult As String
                            iResult = schemaTable.Rows(irow).Item(SHEET_USED3).ToString()
                            If ClassOpenAFileFunctionCompareSheets(iResult, sSheetWanted) Then
                                iFoundSheetWanted = iResult
                                iFound = True
                                alphaReadAFile = New ArrayList
                                alphaReadAFile.Add(sFileToRead & cmChar & iResult)
                                Exit For
                            End If
                        Next irow
                        If Not iFound Then
                            cn.Close()
                            alphaErrorMessage.Add(sFileToRead & smFeed & "Can not find requested sheet in above file." & smFeed & "Name: " & sSheetWanted & smFeed & smFeed & sPasteError)
                            imError = 1
                        End If
                    End If
                End If
GETOUT:
            Catch ex As Exception
                alphaErrorMessage.Add(Err.Description.ToString() & smFeed & sFileToRead & smFeed)
                imError = 1
            End Try
            ' Cleanup runs on every path that reaches here; failures during disposal are ignored
            ' so they cannot replace the read result.
            Try
                If cn.State = ConnectionState.Open Then
                    cn.Close()
                End If
                cn.Dispose()
                da.Dispose()
                ds.Dispose()
                alFormOptionArray = New ArrayList
            Catch
            End Try
            ' Errors stop the method before any data is read, and only the messages are returned.
            If imError > 0 Then Return alphaErrorMessage
            alphaErrorMessage = New ArrayList
            For ii = 0 To alphaReadAFile.Count - 1
                avhold = Split(CStr(alphaReadAFile(ii)), cmChar, -1, CompareMethod.Text)
                sFileToRead = avhold(0)
                ' Column names are collected only while alMLVColumnNames is empty, so the first
                ' sheet that has headers supplies them.
                Dim bLimitNumberImported As Boolean = True
                If alMLVColumnNames.Count > 0 Then
                    bLimitNumberImported = False
                End If
                sSheetWanted = avhold(1)

                Dim arRecord As New ArrayList
                Dim sloopX As String = ""
                ' Progress text gets a suffix such as "2 of 3" when several sheets are read.
                If alphaReadAFile.Count > 1 Then
                    sloopX = CStr(ii + 1) & " of " & CStr(alphaReadAFile.Count)
                End If
                arRecord = ClassReadTheFile(sFileToRead, strConn, sSheetWanted, sPasteError, bLimitNumberImported, sloopX, iBeginline, iEndLine)
                ' Good rows are appended. After an error or cancel, the list holds only this
                ' read's result, which is then the message text, and no further sheets are read.
                If Not imError > 0 And Not bmCancelPBar Then 'Add to pre-existing good file list
                    alphaErrorMessage.AddRange(arRecord)
                Else
                    alphaErrorMessage = New ArrayList
                    alphaErrorMessage.AddRange(arRecord)
                    Exit For
                End If
            Next
            If imError > 0 Or bmCancelPBar Then
                Exit Do
            End If
        Loop
        Return alphaErrorMessage
    End Function

    ''' <summary>
    ''' Reads one file and sheet into row strings. It finds the sheet again from the schema, fills a
    ''' DataSet, converts it, and then keeps only the requested row range.
    ''' </summary>
    Public Function ClassReadTheFile(ByVal sFileToRead As String, ByVal sConn As String, ByVal sSheetWanted As String, ByVal sPasteError As String, ByVal bSetColumnNames As Boolean, ByVal sLoopnumber As String, ByVal iBeginLine As Integer, ByVal iEndLine As Integer) As ArrayList 'Opens data file

        Dim alphaError As New ArrayList

        Dim cn As OleDbConnection = Nothing
        Dim da As OleDbDataAdapter = Nothing
        Dim ds As DataSet = Nothing
        Dim sShortFilename As String
        Dim iii As Integer
        ' Same extension logic as the caller, so both methods choose the same branch.
        Dim id As Integer = InStr(sFileToRead, ".", CompareMethod.Binary)
        id = sFileToRead.LastIndexOf(".") + 1
        sShortFilename = UCase(sFileToRead.Substring(id - 1))
        Dim iColumnCount As Integer = 0
        Try
            If sShortFilename = ".XLS" Or sShortFilename = ".XLSX" Or sShortFilename = ".MDB" Then
                Dim iExcel As Boolean = False
                If sShortFilename = ".XLS" Or sShortFilename = ".XLSX" Then
                    iExcel = True
                End If
                Const SHEET_USED3 As String = "TABLE_NAME"
                cn = New OleDbConnection(sConn)

                Dim schemaTable As DataTable 'variable defined here
                Dim irow As Integer

                Try
                    cn.Open()
                Catch ex As Exception
                    Dim stemp As String
                    stemp = "Unable to open file." & smFeed & "File state: " & cn.State.ToString & smFeed & sFileToRead & smFeed
                    If cn.State = ConnectionState.Closed Then
                        stemp = stemp & "Closed = File may be locked or in use by someone, including yourself." & smFeed
                    End If
                    stemp = stemp & sPasteError
                    stemp = stemp & smFeed & ex.ToString & smFeed
                    Try
                        cn.Close()
                    Catch
                    End Try
                    alphaError.Add(stemp)
                    imError = 1
                    GoTo GETOUT
                End Try
                schemaTable = cn.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, Nothing)
                Dim listSheetsCount As Integer = schemaTable.Rows.Count
                Dim iFound As Boolean = False
                Dim iFoundSheetWanted As String = ""
                For irow = 0 To listSheetsCount - 1
                    Dim iResult As String
                    iResult = schemaTable.Rows(irow).Item(SHEET_USED3).ToString()
                    If ClassOpenAFileFunctionCompareSheets(iResult, sSheetWanted) Then
                        iFoundSheetWanted = iResult
                        iFound = True
                        Exit For
                    End If
                Next irow
                If Not iFound Then
                    cn.Close()
                    alphaError.Add("Can not find requested file: " & sSheetWanted & smFeed & sPasteError)
                    imError = 1
                    GoTo GETOUT
                End If
                sClassOpenSheetRead = iFoundSheetWanted '08/09/98 Limited to 32x65536 lines (excel 2003 limitations
                ' The connection is closed before Fill; OleDbDataAdapter.Fill opens a closed
                ' connection itself and closes it again afterwards.
                da = New OleDbDataAdapter("select * from [" & iFoundSheetWanted & "]", cn)
                cn.Close()
                ds = New DataSet()
                Try
                    ' The table is named after the sheet. On failure, the rows loaded before the
                    ' error plus one give the row reported, e.g. 40 loaded rows give row 41.
                    da.Fill(ds, iFoundSheetWanted) 'tries to read cell characteristics to import.
                Catch exx As Exception
                    Dim stempExp As String = "Error reading data/records." & smFeed & Err.Description.ToString & smFeed & sFileToRead & smFeed
                    stempExp = stempExp & "File importing uses a Microsoft routine which inherently assumes all cells in a column are formatted the same.  Placing monetary values in a column initially formatted for dates, as well as other inconsistent formatting, can cause errors." & smFeed
                    Try
                        Dim ihold As Integer
                        ihold = ds.Tables(0).Rows.Count
                        If ihold > 0 Then
                            ihold = ihold + 1
                            stempExp = stempExp & "The error appears to be located on row " & ihold.ToString & "." & smFeed
                        End If
                    Catch
                    End Try
                    stempExp = stempExp & smFeed
                    stempExp = stempExp & "Sheet: " & iFoundSheetWanted & smFeed
                    stempExp = stempExp & sPasteError
                    alphaError.Add(stempExp)
                    imError = 1
                    GoTo GETOUT
                End Try
                ' A non-zero column count later tells the row-restriction code that a header row
                ' sits above the data.
                iColumnCount = ds.Tables(0).Columns.Count

                ' bSetColumnNames is True only when the caller had no column names yet.
                If iColumnCount > 0 And bSetColumnNames Then
                    For der As Integer = 0 To iColumnCount - 1
                        Dim sTempHold As String = Trim(ds.Tables(0).Columns(der).ColumnName.ToString)
                        alMLVColumnNames.Add(sTempHold)
                    Next
                End If
                ' Replaces the result with the converted rows. The sheet name without "$" and the
                ' loop suffix become the progress text.
                alphaError = ClassOpenAFileChangeDataSetToArrayList(ds, iFoundSheetWanted.Replace("$", "") & " " & sLoopnumber, bSetColumnNames)

            Else
                ' Every other extension is read as plain lines, and the cleared sheet name keeps
                ' the chain status line from showing a sheet.
                sClassOpenSheetRead = ""
                Try
                    Using sr As StreamReader = File.OpenText(sFileToRead)
                        Do While sr.Peek() <> -1
                            alphaError.Add(sr.ReadLine)
                        Loop
                        sr.Close()
                    End Using
                Catch ex As Exception
                    alphaError.Add(Err.Description.ToString() & smFeed & sFileToRead & smFeed & sPasteError)
                    imError = 1
                End Try

                'Clear invalid commas if code set to to import as CSV file
                If sShortFilename = ".CSV" Then  'Detect CSV file structure
                    ' CSV lines are re-split on unquoted commas and rejoined with cmChar, so they
                    ' match the field separator used for spreadsheet rows.
                    If imError = 0 Then
                        alphaError = ClassOpenAFileClearCommas(alphaError)
                    End If
                End If
            End If
GETOUT:
        Catch ex As Exception
            alphaError.Add(Err.Description.ToString() & smFeed & sFileToRead & smFeed)
            imError = 1
        End Try

        Try
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
            cn.Dispose()
            da.Dispose()
            ds.Dispose()
        Catch
        End Try

        ' Errors and empty results are returned without trimming, as are reads where both limits
        ' are 0.
        If imError > 0 Or alphaError.Count = 0 Then
            Return alphaError
        ElseIf iBeginLine = 0 And iEndLine = 0 Then 'No line restrictions
            Return alphaError
        Else
            ' For sheets, data index 0 is sheet row 2, so both limits move down by one. E.g.
            ' "4,25" becomes 3 and 24, then begin becomes 2 below, which keeps indexes 2 through
            ' 23, sheet rows 4 to 25. Text files keep line numbers as given.
            If iColumnCount > 0 Then 'Column names exist on first row so check if requested line is zero or one?  It is a column header row.
                iBeginLine = iBeginLine - 1
                iEndLine = iEndLine - 1
            End If
            If iBeginLine <= 0 Then iBeginLine = 1
            ' "8" alone has end 0, which becomes 9999999, so everything from row 8 on is kept.
            ' "10,5" has an end below the begin, so end becomes 10 and one row is returned.
            If iEndLine < iBeginLine Then 'No end line or less than first line
                If iEndLine <= 0 Then
                    iEndLine = 9999999
                Else
                    iEndLine = iBeginLine 'Match beginning line
                End If
            End If
            iBeginLine = iBeginLine - 1 'Align for array skip
            Dim alphatemp As New ArrayList
            alphatemp.AddRange(alphaError)
            alphaError = New ArrayList
            For iii = 0 To alphatemp.Count - 1
                If iii >= iBeginLine And iii < iEndLine Then
                    alphaError.Add(alphatemp(iii))
                End If
            Next
            Return alphaError
        End If
    End Function

    ''' <summary>
    ''' Builds one string per row of the first table, with fields joined by cmChar. DBNull becomes
    ''' empty, and a value that cannot be converted becomes "Invalid Data".
    ''' </summary>
    Public Function ClassOpenAFileChangeDataSetToArrayList(ByVal dSet As DataSet, ByVal spbarmsg As String, bFirstRowisColumns As Boolean) As ArrayList 'A for processing chained import pbar messages
        Dim alReturn As New ArrayList
        If dSet Is Nothing Then
            Return alReturn
        End If
        Dim irow As Integer
        Dim icol As Integer
        Dim imax As Integer
        Dim icount As Integer
        Dim sRow As String

        imax = dSet.Tables(0).Rows.Count  'Get data from one sheet
        icount = dSet.Tables(0).Columns.Count
        ModListView.psubmodLVUpdatePbar(1, spbarmsg, 0, imax)

        Dim ddot As Decimal = 0
        Try
            For irow = 0 To imax - 1   'This reads all contents/skipped field delineations and rebuild to deliminated string
                ddot = ddot + 1
                ' Progress and the cancel flag are checked only every qfunBumpPbar(imax) rows; a
                ' cancel returns an empty list.
                If CDbl(ddot) Mod ModForm.qfunBumpPbar(imax) = 0 Then
                    ModListView.psubmodLVUpdatePbar(2, "", irow, 0)
                    If bmCancelPBar Then
                        alReturn = New ArrayList
                        Return alReturn
                    End If
                End If
                sRow = ""
                For icol = 0 To icount - 1
                    Dim sfourRow As String = ""
                    If Not (dSet.Tables(0).Rows(irow).Item(icol).GetType Is GetType(DBNull)) Then
                        Try
                            sfourRow = Trim(CStr(dSet.Tables(0).Rows(irow).Item(icol)))
                        Catch
                            sfourRow = "Invalid Data"
                        End Try
                    End If
                    ' No separator follows the last field, e.g. values a, null and c give a,
                    ' cmChar, cmChar, c.
                    If icol = icount - 1 Then
                        sRow = sRow & sfourRow
                    Else
                        sRow = sRow & sfourRow & cmChar
                    End If
                Next
                alReturn.Add(sRow)
            Next irow
        Catch ex As Exception
            ' Any error replaces all rows built so far with a single message and sets imError.
            alReturn = New ArrayList
            alReturn.Add("Error converting data from dataset to tabbed arraylist." & smFeed & Err.Description.ToString & smFeed)
            imError = 1
        End Try
        ModListView.psubmodLVUpdatePbar(3, "Importing File", 0, imax)
        Return alReturn
    End Function

    ''' <summary>
    ''' Sheet names are equal after removing quotes, apostrophes and "$", trimming, and ignoring
    ''' case, e.g. "'Sheet1$'" matches "sheet1".
    ''' </summary>
    Friend Function ClassOpenAFileFunctionCompareSheets(ByVal sSheet1 As String, ByVal sSheet2 As String) As Boolean
        If UCase(Trim(sSheet1.Replace("""", "").Replace("'", "").Replace("$", ""))) = UCase(Trim(sSheet2.Replace("""", "").Replace("'", "").Replace("$", ""))) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Splits each CSV line on unquoted commas, strips all quote marks from each field, trims it,
    ''' and rejoins the fields with cmChar. An empty input list is returned as is.
    ''' </summary>
    Public Function ClassOpenAFileClearCommas(iList As ArrayList) As ArrayList
        If iList.Count = 0 Then
            Return iList
        End If
        Dim alRecord As New ArrayList

        For y As Integer = 0 To iList.Count - 1
            Dim stemp As String
            stemp = CStr(iList(y))
            Dim saparts() As String = ClassOpenAFileClearCommasOneLine(stemp)
            Dim imax As Integer = UBound(saparts)
            If imax < 0 Then
                Continue For 'don't add blank line if blank return at end of file
            End If
            stemp = ""
            ' For a,"b,c", d the fields a, "b,c" and  d become a, b,c and d, with no separator
            ' after the last.
            For x As Integer = 0 To imax
                stemp = stemp & Trim(saparts(x).Replace("""", ""))
                If x <> imax Then
                    stemp = stemp & cmChar
                End If
            Next
            alRecord.Add(stemp)
        Next
        Return alRecord
    End Function

    Public Function ClassOpenAFileClearCommasOneLine(oneLine As String) As String()
        'The expression ,(?=(?:[^"]*"[^"]*")*(?![^"]*")) employs a lookahead assertion to ensure that the comma is not within a quoted section.
        Dim sqqq As String
        ' A comma splits only when an even number of quote marks follows it up to the end of the
        ' line. In a,"b,c" the first comma has two quotes after it and splits, while the inner
        ' comma has one and does not.
        sqqq = ",(?=(?:[^""]*""[^""]*"")*(?![^""]*""))"

        Dim splitter As New Regex(sqqq)
        Return splitter.Split(oneLine)
    End Function

    ''' <summary>
    ''' Returns file-dialog filter text as description|pattern pairs: 1 gives general import types,
    ''' 2 gives Excel only, and any other value gives text and all files.
    ''' </summary>
    Public Function ClassOpenAFileBrowseFilters(iwhich As Integer) As String
        Dim sfiletypes As String = "Text files (*.txt)|*.txt|all files (*.*)|*.*"
        Select Case iwhich
            Case 1
                sfiletypes = "Typical files (*.txt; *.xls; *.xlsx; *.csv)"
                sfiletypes = sfiletypes & "|*.txt; *.xls; *.xlsx; *.csv"
                sfiletypes = sfiletypes & "|Text, Tabbed (*.txt)|*.txt"
                sfiletypes = sfiletypes & "|Excel (*xls; *.xlsx)|*.xls; *xlsx"
                sfiletypes = sfiletypes & "|Text, Commas (*.csv)|*.csv"
                sfiletypes = sfiletypes & "|all files (*.*)|*.*"
            Case 2
                sfiletypes = "Excel files (*.xls;*.xlsx)"
                sfiletypes = sfiletypes & "|*.xls;*.xlsx"
                sfiletypes = sfiletypes & "|all files (*.*)|*.*"
        End Select
        Return sfiletypes
    End Function

End Class
