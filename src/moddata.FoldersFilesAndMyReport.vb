' Resolves data file paths, reads and writes text files as ArrayLists of lines, and prepares
' record lists for the My Report printout. Path lookups either route selected names into the RTQ
' subfolder or fall back to ModForm.qsubFullFileName, which returns its answer through the shared
' sqModFullFileName. Save and read errors go to ModForm.qsubFileError, or to bmThreadError and
' smThreadErrorMessage in the thread variant. modprogramfunMYREPORT parses smMyReportOptions(0)
' and (1), appends derived subtotal columns after field imMaxFields in each record, and builds
' smMyReportOptions(2), which modDataGetPrintWorkPreset later splices into a preset line. When
' bmWeb is set, most disk operations return early.
Option Strict Off
Option Explicit On
Imports System.Drawing.Color
Imports System.Windows.Forms
Partial Module moddata
	
    ''' <summary>
    ''' Compared by ModdataFunGetOurFolderPathAndFileName, so a name equal to this value, ignoring
    ''' case, is placed in the RTQ subfolder.
    ''' </summary>
    Public msPasteFile As String
    Public msTempFile As String
	''' <summary>
	''' Record list; moddataTestCalculateDemoFile reads Item(1), so the check there needs at least
	''' two entries.
	''' </summary>
	Public almRecords As New System.Collections.ArrayList
    ''' <summary>
    ''' Replaced with a new empty list by modKillClipboard.
    ''' </summary>
    Public balClipboardArray As System.Collections.ArrayList
    Public msExportFileName As String
    ''' <summary>
    ''' Field names, lengths and types are parallel arrays indexed by field number;
    ''' modprogramfunMYREPORT writes indexes imMaxFields+1 to imMaxFields+5, so each must reach at
    ''' least that upper bound.
    ''' </summary>
    Public saFName() As String
    Public iaFLen() As Integer
    Public saFType() As String
    ''' <summary>
    ''' For smAPPU "RTQ" and a name in the list below, returns the RTQ subfolder plus the name; any
    ''' other name is resolved by ModForm.qsubFullFileName.
    ''' </summary>
    Function ModdataFunGetOurFolderPathAndFileName(ByVal sName As String) As String
        If smAPPU = "RTQ" Then
            Dim bMorph As Boolean = False
            Dim bKeepGLNum As Boolean = False
            ' Each Case compares upper-cased text, and the first match wins, so a name equal to
            ' two entries gets the flags of the earlier one.
            Select Case UCase(sName)
                Case UCase("RTQReportCodes")
                    bMorph = True
                    bKeepGLNum = True
                Case UCase(ModCustomer.samCompanies(0, ModCustomer.ENUMCUSTOMERINDEX.CoCalendar))
                    bMorph = True
                Case UCase(msTempFile)
                    bMorph = True
                Case UCase(msPasteFile)
                    bMorph = True
                Case UCase("ParamExport" & ModCustomer.samCompanies(0, ModCustomer.ENUMCUSTOMERINDEX.CoAcronym) & ModCustomer.imCompanyNumber & ".txt")
                    bMorph = True
                    bKeepGLNum = True
                Case UCase("Notes" & ModCustomer.imCompanyNumber & ".txt")
                    bMorph = True
                Case UCase("RTQNoteErrors" & ModCustomer.imCompanyNumber & ".txt")
                    bMorph = True
                Case UCase("MyPReports.txt")
                    bMorph = True
                    bKeepGLNum = True
                ' Builds the name from the company and GL numbers; for example, company 3 and GL
                ' number 2 give "ParamAssignID3-2.txt".
                Case UCase("ParamAssignID") 'have company number on front
                    sName = sName & ModCustomer.imCompanyNumber & "-" & ModRTQ.imRTQGLNumber & ".txt"
                    bMorph = True
		        Case UCase("JVDISPLAY" & ModCustomer.imCompanyNumber & ".TXT")
			        bMorph = True
                Case UCase(ModCustomer.samCompanies(0, ModCustomer.ENUMCUSTOMERINDEX.CoHCMCodes))
                    bMorph = True
                Case Else
                    bMorph = False
            End Select
            If bMorph Then
                ' The global GL number is temporarily replaced for names that keep the GL count,
                ' then restored before returning, so callers see it unchanged.
                Dim imHldGLNum As Integer = ModRTQ.imRTQGLNumber
                If bKeepGLNum And ModRTQ.smRTQGLStuff(ModRTQ.ENUMRTQGLSTUFF.iRTQGLNumberOfGLNumbers) <> "" Then
                    Try
                        ' A non-numeric count makes the conversion throw; the Catch keeps the
                        ' saved number.
                        ModRTQ.imRTQGLNumber = CType(ModRTQ.smRTQGLStuff(ModRTQ.ENUMRTQGLSTUFF.iRTQGLNumberOfGLNumbers), Integer)
                    Catch
                        ModRTQ.imRTQGLNumber = imHldGLNum
                    End Try
                End If
                Dim sTempPath As String = ModRTQ.modfunRTQReturnFullSubFolder(True)
                ' An empty subfolder returns the bare name, which then resolves relative to the
                ' current directory.
                If sTempPath = "" Then
                    sTempPath = sName 'All files into pc dir
                Else
                    sTempPath = sTempPath & "\" & sName

                End If
                ModRTQ.imRTQGLNumber = imHldGLNum
                Return sTempPath
            End If
        End If
        ' qsubFullFileName writes its result into sqModFullFileName, so this call must come before
        ' the return below reads it.
        ModForm.qsubFullFileName(sName)
        imError = 0
        ModdataFunGetOurFolderPathAndFileName = sqModFullFileName
    End Function
    ''' <summary>
    ''' Copies the file from the current-directory folder into the per-user folder only when no copy
    ''' exists there, so an existing user copy is never overwritten; every failure is ignored.
    ''' </summary>
    Sub moddataMoveToUserFolder(ByVal sFileToMove As String)
        Try
            Dim sU As String = modfunGetOurFolder()
            Dim sM As String = modfungetVALRERELUserFolderpath() & sFileToMove
            If Not IO.File.Exists(sM) Then
                Try
                    IO.File.Copy(sU & sFileToMove, sM)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Web mode returns smWebLocation; otherwise returns "&lt;current dir&gt;\Users\&lt;login
    ''' name&gt;\", creating it on demand. For example, C:\App gives "C:\App\Users\&lt;login
    ''' name&gt;\".
    ''' </summary>
    Function modfungetVALRERELUserFolderpath() As String
        If bmWeb Then
            modfungetVALRERELUserFolderpath = ModCustomer.smWebLocation
        Else
            Dim sDir As String = modfunGetOurFolder()
            Dim sSave As String = sDir
            Dim sUser As String = System.Environment.UserName.ToString
            Dim sFolderPath As String = "Users\" & sUser
            Try
                sDir = sDir & sFolderPath
                If Not IO.Directory.Exists(sDir) Then
                    IO.Directory.CreateDirectory(sDir)
                End If
                sDir = sDir & "\"
            Catch ex As Exception
                ' If creation fails, the plain current folder, which already ends with a
                ' backslash, is used instead.
                sDir = sSave
            End Try
            modfungetVALRERELUserFolderpath = sDir
        End If
    End Function
    ''' <summary>
    ''' Always ends with a backslash, so callers append file names directly.
    ''' </summary>
    Function modfunGetOurFolder() As String
        modfunGetOurFolder = System.Environment.CurrentDirectory.ToString & "\"
    End Function
    ''' <summary>
    ''' Same output as modDatasubSaveAnyFile, but errors only set bmThreadError and
    ''' smThreadErrorMessage instead of showing a dialog, and the name is first passed through
    ''' ModDataFunGetUserFolder.
    ''' </summary>
    Sub modDatasubSaveAnyFileSetThreadError(ByVal sFileName As String, ByVal sUserDescription As String, ByVal sArrayList As System.Collections.ArrayList, ByVal bAddCRLF As Boolean)
        If bmWeb Then
            Exit Sub
        End If
        sFileName = ModDataFunGetUserFolder(sFileName, False)
        Dim ModFileSave As IO.StreamWriter = Nothing
        Try
            ' CreateText replaces any existing file.
            ModFileSave = IO.File.CreateText(sFileName)
            If sArrayList.Count > 0 Then
                For I = 0 To sArrayList.Count - 1
                    ' A failing item stops the loop; lines written before it stay in the file and
                    ' the message gives its index.
                    Try
                        If bAddCRLF Then
                            ModFileSave.WriteLine(sArrayList.Item(I))
                        Else
                            ModFileSave.Write(sArrayList.Item(I))
                        End If
                    Catch ex As Exception
                        bmThreadError = True
                        smThreadErrorMessage = "Invalid data type on row: " & I & smFeed
                        Exit For
                    End Try
                Next I
            Else
                ' An empty list still leaves an empty file on disk.
                ModFileSave.Write("")
            End If
            ModFileSave.Flush()
            ModFileSave.Close()
        Catch ex As Exception
            bmThreadError = True
            smThreadErrorMessage = Err.Description & smFeed
        Finally
            Try
                ' Close may already have run above; the guard and empty Catch make the second call
                ' harmless.
                If ModFileSave IsNot Nothing Then ModFileSave.Close()
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Returns one entry per line without line terminators; a missing file gives an empty list
    ''' rather than an error.
    ''' </summary>
    Function modDataFunReadAnyFile(ByVal sFileName As String, ByVal sUserDescription As String) As System.Collections.ArrayList
        If bmWeb Then
            Return modDataFunReadAWebDataFile(sFileName, sUserDescription)
        End If
        Dim almReadFile As New System.Collections.ArrayList

        ModForm.qsubFullFileName(sFileName)
        If IO.File.Exists(sqModFullFileName) Then
            Dim ModFileOpen As IO.StreamReader = Nothing
            Try
                ModFileOpen = IO.File.OpenText(sqModFullFileName)
                ' Peek returns -1 at end of stream, so reading stops after the last line.
                Do While ModFileOpen.Peek <> -1
                    almReadFile.Add(ModFileOpen.ReadLine())
                Loop
                ModFileOpen.Close()
            Catch ex As Exception
                ' On a read error, lines read so far stay in the list and are still returned after
                ' the message.
                Dim sMessage As String = Err.Description & smFeed & ex.ToString & smFeed
                Dim sTitle As String = "Problem with " & sUserDescription & "   " & smFeed & smFeed
                sTitle = sTitle & sqModFullFileName & smFeed & smFeed
                sTitle = sTitle & sMessage & smFeed
                ModForm.qsubFileError(sTitle)
            Finally
                If ModFileOpen IsNot Nothing Then ModFileOpen.Close()
            End Try
        End If
        Return almReadFile
    End Function
    ''' <summary>
    ''' Writes to sFileName exactly as given and reports failures in a dialog through
    ''' ModForm.qsubFileError.
    ''' </summary>
    Sub modDatasubSaveAnyFile(ByVal sFileName As String, ByVal sUserDescription As String, ByVal sArrayList As System.Collections.ArrayList, ByVal bAddCRLF As Boolean)
        If bmWeb Then
            Exit Sub
        End If
        Dim ModFileSave As IO.StreamWriter
        Try
            ModFileSave = IO.File.CreateText(sFileName)
            If sArrayList.Count > 0 Then
                For I = 0 To sArrayList.Count - 1
                    If bAddCRLF Then
                        ModFileSave.WriteLine(sArrayList.Item(I))
                    Else
                        ModFileSave.Write(sArrayList.Item(I))
                    End If
                Next I
            Else
                ModFileSave.Write("")
            End If
        Catch ex As Exception
            Dim sMessage As String = Err.Description & smFeed & ex.ToString & smFeed

            Dim sTitle As String = "Problem with " & sUserDescription & "   " & smFeed & smFeed
            sTitle = sTitle & sFileName & smFeed & smFeed
            sTitle = sTitle & sMessage & smFeed
            ModForm.qsubFileError(sTitle)
        Finally
            Try
                ' If CreateText threw, ModFileSave is Nothing here; the empty Catch absorbs the
                ' resulting exception.
                ModFileSave.Close()
            Catch
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Returns True when the file is deleted or was already absent, and False only when deletion
    ''' throws; web mode returns True without touching the disk.
    ''' </summary>
    Function modDataFunDeleteAFile(ByVal sDeleteFileName As String) As Boolean
        If bmWeb Then
            Return True
        End If
        Dim bDelete As Boolean = False
        Try
            If IO.File.Exists(sDeleteFileName) Then
                IO.File.Delete(sDeleteFileName)
            End If
            bDelete = True
        Catch
            bDelete = False
        End Try
        Return bDelete
    End Function
    ''' <summary>
    ''' Does nothing if the folder exists; a failure to create it is reported through
    ''' ModForm.qsubFileError.
    ''' </summary>
    Sub moddatasubCreateASubfolder(ByVal sNewFullPath As String)
        If bmWeb Then
            Exit Sub
        End If
        If IO.Directory.Exists(sNewFullPath) = False Then
            Try
                IO.Directory.CreateDirectory(sNewFullPath)
            Catch ex As Exception
                Dim sMessage As String = Err.Description & smFeed & ex.ToString & smFeed
                Dim sTitle As String = "Error trying to create folder " & sNewFullPath & "   " & smFeed & smFeed
                sTitle = sTitle & sNewFullPath & smFeed & smFeed
                sTitle = sTitle & sMessage & smFeed
                ModForm.qsubFileError(sTitle)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' sDate must have the year at characters 7 to 10 and the month at 1 to 2; anything shorter
    ''' than 10 characters throws. The result is "&lt;working
    ''' folder&gt;\EOM&lt;year&gt;File&lt;company&gt;\&lt;year&gt;&lt;month&gt;" with the file name
    ''' appended right after the month digits.
    ''' </summary>
    Function modDataFunFullHistoryFilePath(ByVal swhich As String, ByVal sDate As String) As String
        Dim sSend As String = ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\"
        sSend = sSend & "EOM" & sDate.Substring(6, 4) & "File" & ModCustomer.imCompanyNumber & "\" & sDate.Substring(6, 4) & sDate.Substring(0, 2)
        ' "H", "M" and "R" pick the master, method-name or cost-center file; any other letter
        ' returns the prefix with no file name.
        Select Case UCase(swhich)
            Case "H"
                sSend = sSend & ModCustomer.sqFileMaster
            Case "M"
                sSend = sSend & ModAllocate.smMasterMethodNames
            Case "R"
                sSend = sSend & ModAllocate.smMasterCostCenters
        End Select
        modDataFunFullHistoryFilePath = sSend
    End Function
    Function modDatafunMasterRecordsLackFields() As String
        Dim sMessage As String = ""
        sMessage = "The number of fields in the Master Records should be: " & imMaxFields & smFeed
        ' UBound gives the highest index, the count this message reports next to imMaxFields.
        sMessage = sMessage & "Your current field count is: " & UBound(samRecord) & smFeed
        sMessage = sMessage & "Please close this window and, from the System Menu, select the Record Listing screen to Add, Edit and Delete." & smFeed
        sMessage = sMessage & "Doing so will automatically update your records." & smFeed
        modDatafunMasterRecordsLackFields = sMessage
    End Function
    ''' <summary>
    ''' Uses field 23 of record 1 as the test date; when modCalcTime reports a positive day count up
    ''' to smDate, recalculates the master file for the last day of the previous month.
    ''' </summary>
    Sub moddataTestCalculateDemoFile()
        If almRecords.Count <= 1 Then Exit Sub
        modUnpack(almRecords.Item(1))

        Try
            Dim dTestDate As Date = modGetDate(samRecord(23), True)
            Dim dNow As Date = modGetDate(smDate, True)
            Dim iDays As Long = modCalcTime(dTestDate, dNow, 1)
            If iDays > 0 Then
                ' Subtracting the current day number steps back to the last day of the previous
                ' month; day 15 minus 15 days lands there.
                Dim sLastMonth As String = ChangeDateToMDY(DateAdd(DateInterval.Day, -dNow.Day, dNow))
                ModForm.qsubCalculateMasterFile(sLastMonth, sLastMonth, "")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites smMyReportOptions(1) as valid two-digit field numbers and smMyReportOptions(0) as
    ''' two-digit display fields, appends derived subtotal values to each record, and returns the
    ''' changed list.
    ''' </summary>
    Function modprogramfunMYREPORT(ByVal Alist As System.Collections.ArrayList) As System.Collections.ArrayList
        bmMySubtotalsSplitField2 = False
        ' Ten-character marker string; a T or M total entry replaces the character at position
        ' 4+imSubCount.
        Dim sSplit As String = "PPPPPPPPPP"
        Dim lSubFieldStart(0) As Integer
        Dim lSubFieldLen(0) As Integer
        ' Slots for derived subtotals; fields numbered imMaxFields+1 onward describe them.
        imMyReportSubtotals = New Integer(5) {}
        lSubFieldStart = New Integer(5) {}
        lSubFieldLen = New Integer(5) {}
        Dim imSubCount As Integer = 0 'FIRST ONE HAS TO BE A TOTAL OR A DETAIL.
        'add 5 extra fields to field array for the split fields, then send the new array,count(fields) to subPrintHeader.
        For I = imMaxFields + 1 To imMaxFields + 5
            ' Clears the extra slots before reuse; the lengths grow again from the data in the
            ' record pass below.
            iaFLen(I) = 0
            saFName(I) = ""
            saFType(I) = "A"
        Next I
        ' For example, "3,12,x,99" with imMaxFields 20 and fields 3 and 12 of nonzero length
        ' becomes "0312"; "x" fails conversion and 99 is out of range.
        Dim sPut As String = smMyReportOptions(1) 'TOTAL ORDER
        If Trim(sPut) <> "" Then
            Try
                Dim saTempOrder() As String = Split(sPut, ",")
                sPut = ""
                If UBound(saTempOrder) >= 0 Then ' Reformat the order to 2-digit strings
                    Dim I As Integer
                    Dim iTemp As Integer
                    For I = 0 To UBound(saTempOrder)
                        Try
                            ' Under Option Strict Off the string converts implicitly; non-numeric
                            ' text throws and is skipped.
                            iTemp = saTempOrder(I)
                            If Not (iTemp < 1 Or iTemp > imMaxFields) Then
                                If iaFLen(iTemp) > 0 Then
                                    sPut = sPut & modZeroFill(iTemp, 2)
                                End If
                            End If
                        Catch
                        End Try
                    Next I
                End If
            Catch
                sPut = ""
            End Try
        End If
        smMyReportOptions(1) = sPut
        'For splitting code like "2\"
        sPut = smMyReportOptions(0) 'TOTAL MY CODE
        ' Rebuilt entry by entry below; left empty if no entry is usable.
        smMyReportOptions(0) = ""

        If Trim(sPut) <> "" Then
            ' Runs once; the loop exists so Exit For can abandon parsing and skip the record pass.
            For tRow As Integer = 1 To 1
                Try
                    Dim saTempOrder() As String = Split(sPut, ",")
                    Dim iHowMany As Integer = UBound(saTempOrder)
                    Dim I As Integer
                    For I = 0 To iHowMany
                        ' Entries after the fifth are ignored.
                        If I < 5 Then
                            Dim sPartTotal As String = saTempOrder(I)
                            If sPartTotal = "2\" Then
                                If imSubCount < 2 Then
                                    Try
                                        ' imSubCount 0 or 1 both give imMaxFields+1 as the insert
                                        ' position.
                                        Dim iSplitHere As Integer = imMaxFields + imSubCount
                                        If imSubCount = 0 Then iSplitHere = iSplitHere + 1
                                        bmMySubtotalsSplitField2 = True
                                        'Put in split field and change field number in imMyReportSubtotals(imSubCount)
                                        Alist = modSortfunAddExtraDescFields(Alist, iSplitHere)
                                        ' Adds imMySubtotalsSplitMaximum+1 consecutive field
                                        ' numbers after imMaxFields for the inserted split fields.
                                        For J = 1 To imMySubtotalsSplitMaximum + 1
                                            imSubCount = imSubCount + 1
                                            smMyReportOptions(0) = smMyReportOptions(0) & modZeroFill(imMaxFields + imSubCount, 2)
                                        Next
                                    Catch
                                    End Try
                                End If
                            Else
                                ' Records the T or M letter in sSplit and strips it, so "5.2.3T"
                                ' continues as "5.2.3".
                                If InStr(sPartTotal, "T") > 0 Or InStr(sPartTotal, "M") > 0 Then ' TOTAL
                                    Dim imTotal As Integer = InStr(sPartTotal, "T")
                                    If imTotal = 0 Then imTotal = InStr(sPartTotal, "M")
                                    Dim sComp As String = sSplit.Substring(0, 3 + imSubCount) & sPartTotal.Substring(imTotal - 1, 1) & sSplit.Substring(4 + imSubCount)
                                    sSplit = sComp
                                    If InStr(sPartTotal, "T") > 0 Then
                                        sComp = sPartTotal.Replace("T", "")
                                    Else
                                        sComp = sPartTotal.Replace("M", "")
                                    End If
                                    sPartTotal = sComp
                                End If
                                ' A trailing dot makes a bare number such as "7" split into at
                                ' least two parts.
                                If InStr(sPartTotal, ".") = 0 Then
                                    sPartTotal = sPartTotal & "."
                                End If
                                ' The parts are field, start and length; "7.2.3" means field 7,
                                ' from character 2, three characters long.
                                Dim sTotThisPart() As String = Split(sPartTotal, ".")
                                Dim iField As Integer = 0, iSubStart As Integer = 0, iSubLen As Integer = 0
                                Try
                                    If UBound(sTotThisPart) >= 0 Then
                                        ' A non-numeric or out-of-range field, or one with zero
                                        ' length, leaves iField at 0, so the entry is skipped.
                                        iField = sTotThisPart(0)
                                        If iField < 1 Or iField > imMaxFields Then
                                            iField = 0
                                            GoTo ThisOneDone
                                        End If
                                        If iaFLen(iField) = 0 Then
                                            iField = 0
                                            GoTo ThisOneDone
                                        End If
                                        If UBound(sTotThisPart) > 0 Then
                                            Try
                                                iSubStart = sTotThisPart(1)
                                            Catch
                                                iSubStart = 0
                                            End Try
                                        End If
                                        If UBound(sTotThisPart) > 1 Then
                                            Try
                                                iSubLen = sTotThisPart(2)
                                            Catch
                                                iSubLen = 0
                                            End Try
                                        End If
                                    End If
                                Catch
                                End Try
ThisOneDone:
                                If iField <> 0 Then 'if =0, don't show here but will show in totals line.
                                    If iSubStart = 0 And iSubLen = 0 Then 'just straight total.
                                        smMyReportOptions(0) = smMyReportOptions(0) & modZeroFill(iField, 2)
                                    Else 'Make new subtotal field here.
                                        ' Creates a derived field numbered imMaxFields+imSubCount
                                        ' after the increment; with imMaxFields 40, the first
                                        ' becomes "41" in the code list.
                                        imMyReportSubtotals(imSubCount) = iField
                                        lSubFieldStart(imSubCount) = iSubStart
                                        lSubFieldLen(imSubCount) = iSubLen
                                        imSubCount = imSubCount + 1
                                        smMyReportOptions(0) = smMyReportOptions(0) & modZeroFill(imMaxFields + imSubCount, 2)
                                        ' Label appended to the source name, for example
                                        ' "[S.2,L.3]" for start 2 and length 3, or "H-2" for start
                                        ' 2 alone on an alpha field.
                                        Dim sFormat As String = ""
                                        If iSubStart = 0 And iSubLen > 0 Then 'just length
                                            sFormat = "S1,L." & iSubLen
                                        End If
                                        If iSubStart > 0 And iSubLen = 0 Then 'just start
                                            If saFType(iField) <> "A" Then
                                                sFormat = "S." & iSubStart & "L"
                                            Else
                                                sFormat = "H-" & iSubStart
                                            End If
                                        End If
                                        If iSubStart > 0 And iSubLen > 0 Then 'start and length
                                            sFormat = "S." & iSubStart & ",L." & iSubLen
                                        End If
                                        saFName(imMaxFields + imSubCount) = saFName(iField) & " [" & sFormat & "]"
                                        saFType(imMaxFields + imSubCount) = saFType(iField)
                                        iaFLen(imMaxFields + imSubCount) = iaFLen(iField)
                                        ' A date field keeps type D only when the slice is a plain
                                        ' first 10 characters; any start or other length makes it
                                        ' A.
                                        If saFType(iField) = "D" Then
                                            If iSubStart > 0 Then saFType(imMaxFields + imSubCount) = "A"
                                            If iSubLen > 0 And iSubLen <> 10 Then
                                                saFType(imMaxFields + imSubCount) = "A"
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next I
                Catch
                    Exit For
                End Try
                ' Second phase: unpacks each record and appends one value per derived field, in
                ' slot order.
                If imSubCount > 0 Then
                    For I = 0 To Alist.Count - 1
                        Dim sRec As String = Alist.Item(I)
                        modUnpack(sRec)
                        For J = 0 To imSubCount - 1
                            Dim sTempField As String = samRecord(imMyReportSubtotals(J))
                            If lSubFieldStart(J) = 0 And lSubFieldLen(J) > 0 Then 'already have length portion but need to get start
                                ' Length only: keeps the first N characters.
                                If Len(sTempField) > lSubFieldLen(J) Then
                                    sTempField = sTempField.Substring(0, lSubFieldLen(J))
                                End If
                            End If
                            ' Start only: for an alpha field containing dashes, start picks the
                            ' dash-separated segment, so "AB-CD-EF" with start 2 gives "CD" and a
                            ' missing segment gives "". Otherwise start is a character position.
                            If lSubFieldStart(J) > 0 And lSubFieldLen(J) = 0 Then 'Extract to end with no length
                                ' Unless the acronym is "SLQ", spaces in fields 9 to 11 become
                                ' dashes, so they also act as segment separators.
                                If UCase(samCompanies(0, ENUMCUSTOMERINDEX.CoAcronym)) <> "SLQ" Then
                                    Select Case imMyReportSubtotals(J)
                                        Case 9 To 11
                                            If Trim(sTempField) <> "" Then sTempField = sTempField.Replace(" ", "-")
                                    End Select
                                End If
                                If InStr(sTempField, "-") > 0 And saFType(imMyReportSubtotals(J)) = "A" Then
                                    Try
                                        Dim saSplit() As String = Split(sTempField, "-")
                                        If UBound(saSplit) >= lSubFieldStart(J) - 1 Then
                                            sTempField = saSplit(lSubFieldStart(J) - 1)
                                        Else
                                            sTempField = ""
                                        End If
                                    Catch
                                    End Try
                                ElseIf Len(sTempField) >= lSubFieldStart(J) Then
                                    sTempField = sTempField.Substring(lSubFieldStart(J) - 1)
                                Else
                                    sTempField = ""
                                End If
                            End If
                            If lSubFieldStart(J) > 0 And lSubFieldLen(J) > 0 Then 'Extract start to length
                                ' Start and length: a value too short for the full slice is taken
                                ' to its end, or becomes "" if shorter than the start.
                                If Len(sTempField) >= (lSubFieldStart(J) + lSubFieldLen(J) - 1) Then
                                    sTempField = sTempField.Substring(lSubFieldStart(J) - 1, lSubFieldLen(J))
                                Else
                                    If Len(sTempField) >= lSubFieldStart(J) Then
                                        sTempField = sTempField.Substring(lSubFieldStart(J) - 1)
                                    Else
                                        sTempField = ""
                                    End If
                                End If
                            End If
                            ' Values are joined with cmChar after the existing fields; the value
                            ' for slot J lands in field imMaxFields+J+1.
                            sRec = sRec & cmChar & sTempField
                            ' Widens the derived field's length to the longest value seen.
                            If Len(sTempField) > iaFLen(imMaxFields + J + 1) Then
                                iaFLen(imMaxFields + J + 1) = Len(sTempField)
                            End If
                        Next J
                        Alist.Item(I) = sRec
						' Every 100 records the progress bar updates while the worker thread runs;
						' cancelling leaves later records unchanged.
						If I > 0 AndAlso I Mod 100 = 0 AndAlso ModForm.qfunIs2014NthreadAlive Then
							ModForm.qsubPBar(I, 0, "")
                            If bmCancelPBar Then
                                Exit For
                            End If
                        End If
                    Next I
                End If
            Next tRow
        Else
            ' With no codes, "00" is used as the code list.
            smMyReportOptions(0) = "00"
        End If
        'PREPARE FOR PRINT
        Dim sPrint As String = "TBPPQ"
        Select Case UCase(samCompanies(0, ENUMCUSTOMERINDEX.CoAcronym))
            Case "SLQ"
                sPrint = "TBSLQ"
            Case "RTQ"
                sPrint = "TBRTQ"
            Case "ILE", "ILF"
                sPrint = "TBILF"
            Case "LSQ"
                sPrint = "TBLSQ"
        End Select
        ' The prefix, a space and the ten-character sSplit fill the first 16 characters, for
        ' example "TBRTQ PPPTPPPPPP 4142 MyReport"; modDataGetPrintWorkPreset cuts at that index.
        smMyReportOptions(2) = sPrint & " " & sSplit & " " & smMyReportOptions(0) & " MyReport"
        modprogramfunMYREPORT = Alist
    End Function
    Function modDataGetPrintWorkPreset(ByVal iPre As Integer) As String
        Dim sSearchfile As String = "Print." & samCompanies(0, ENUMCUSTOMERINDEX.CoAcronym)
        Dim alWork As New System.Collections.ArrayList
        Dim sPut As String = ""
        alWork = modDataFunReadAnyFile(sSearchfile, "Print Work Presets")
        sPut = alWork.Item(iPre)
        If bmMyReportsIsActive Then
            sPut = alWork.Item(1).Substring(0, 16) & smMyReportOptions(2).Substring(16)
        End If
        modDataGetPrintWorkPreset = sPut
    End Function
    ''' <summary>
    ''' Emits, for each item, its first three characters upper-cased, LB, then the rest, or a single
    ''' space if there is no rest, with LB between items; ["abcXY","def"] gives "ABC" LB "XY" LB
    ''' "DEF" LB " ".
    ''' </summary>
    Function modfunFP(ByVal sFormat As ArrayList) As String
        Dim sW As String = ""
        For I = 0 To sFormat.Count - 1
            Dim sT As String = sFormat(I)
            If I > 0 Then sW = sW & LB
            sW = sW & UCase(sT.Substring(0, 3)) & LB
            If Len(sT) > 3 Then
                sW = sW & sT.Substring(3)
            Else
                sW = sW & " "
            End If
        Next I
        modfunFP = sW
    End Function
    Sub modKillClipboard()
        ' Resets all clipboard state together: two column slots, an empty array, the inactive flag
        ' and the paste export name.
        ReDim modaClipColumns(1)
        balClipboardArray = New System.Collections.ArrayList
        bmClipboardActive = False
        msExportFileName = ""  'IF PASTE USED THIS VARIABLE
    End Sub
    ''' <summary>
    ''' Shows the details of a failure (the exception text) so that it can be passed on to support.
    ''' </summary>
    Sub modomsgForDebug(ByVal sMessage As String)
        ModForm.qfunMsgBox(sMessage, "Debug information", "O", "O", "")
    End Sub
End Module
