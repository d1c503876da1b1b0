Module ModSLQ
    ' SLQ FUNCTIONS *************************************************************************************************************
    Friend smSLQEnterPostingDate As String = ""
    ' The line ends a pasted text box may already close with.
    Private Const cmCR As String = vbCr
    ''' <summary>
    ''' Only the last character of the text is compared with these constants, so text ending in CR
    ''' LF already counts as closed because LF is its final character.
    ''' </summary>
    Private Const cmLF As String = vbLf
    ''' <summary>
    ''' Notes lines for the record being displayed. They are printed at the end of the record
    ''' summary.
    ''' </summary>
    Friend alSLQIDNotes As ArrayList
    ''' <summary>
    ''' psubSLQ fills this list from the company's report code names file and pads it to at least
    ''' six entries. Entry n holds the name given to field 6 + n, so entry 0 names field 6 and entry
    ''' 5 names field 11.
    ''' </summary>
    Friend alSLQReportCodeNames As ArrayList
    ''' <summary>
    ''' Set by psubSLQ from the folder path, "SLQReportCodes" and the company number. The S40 help
    ''' topic prints the full name built from it.
    ''' </summary>
    Friend smSLQReportCodeFileName As String
    Friend bmSLQReportCodesHaveChanged As Boolean = False

    ''' <summary>
    ''' alSLQXapp1 and alSLQXapp2 are parallel lists. Index n of alSLQXapp1 holds the lookup key
    ''' "file:VALUE", and index n of alSLQXapp2 holds the display line "value description" for the
    ''' same entry. Any add or remove must touch both lists at the same index.
    ''' </summary>
    Friend alSLQXapp1 As ArrayList ' array file 1 Xapplication
    Friend alSLQXapp2 As ArrayList ' array file 2 Xapplication
    ''' <summary>
    ''' While this is True, every call to modfunSLQXapplicationData throws away both lists and
    ''' rereads all Report Code description files, so lookups stay current but each one costs a full
    ''' reload.
    ''' </summary>
    Friend bmSLQXappValuesHaveChanged As Boolean = False

    ''' <summary>
    ''' Label for the row holding the field 26 plus field 27 total. Both the printed and the plain
    ''' record summaries use it, and psubSLQ's field labels follow the same bracket style.
    ''' </summary>
    Friend sModSLQNetBoth As String = "$NetBoth[A+R-L+E-I]"
    ''' <summary>
    ''' The "Apprsl" token in this label is replaced with the entered appraisal name when a second
    ''' appraisal is shown.
    ''' </summary>
    Friend sModSLQAppraisalNetBoth As String = "$Apprsl-NetBoth"


    ''' <summary>
    ''' Returns a field value followed by its description from the Report Code description files.
    ''' Callers depend on the result starting with the value itself.
    ''' </summary>
    Friend Function modfunSLQXapplicationData(iItem As Integer, sValue As String) As String

        ' ACTUAL XAPP description
        If sValue = "" Or sValue = " " Then Return sValue
        ' Starting the result at sValue means every Exit Function below returns at least the value
        ' itself, and the hyphen branch further down appends its descriptions to this same result.
        modfunSLQXapplicationData = sValue
        Try
            ' acount for subitem 9= subject property
            If iItem = 4 Then
                ' For field 4 the answer comes from ModForm.qfunXApp with code 9 and is returned
                ' as is, so the Report Code lists below are neither loaded nor searched for that
                ' field.
                Return ModForm.qfunXApp(9, sValue)

            End If

            ' The two lists are rebuilt only when the change flag is set or nothing has been
            ' loaded yet. This function never clears bmSLQXappValuesHaveChanged, so whoever sets
            ' the flag decides when rebuilding stops.
            If bmSLQXappValuesHaveChanged Or alSLQXapp1 Is Nothing Then
                ' Fresh empty lists make Count zero, so the load block below runs and rereads
                ' every file from the start.
                alSLQXapp1 = New ArrayList
                alSLQXapp2 = New ArrayList
            End If

            ' iSub serves as the file number while the files load and later holds the index found
            ' by the search.
            Dim iSub As Integer = 0
            If alSLQXapp1.Count = 0 Then
                ' SLQ reads Report Code files 6 through 11. RTQ reads only files 6 through 9.
                Dim iMaxFiles As Integer = 11
                If smAPPU = "RTQ" Then iMaxFiles = 9
                For iSub = 6 To iMaxFiles
                    Dim alFileReadAll As New ArrayList
                    ' Each file name comes from modfunSLQXapplicationGetFileName, so SLQ and RTQ
                    ' read different files for the same number. The second argument is a caption
                    ' handed to the reader along with the name.
                    alFileReadAll = modDataFunReadAnyFile(modfunSLQXapplicationGetFileName(iSub), "Report Code Descriptions")
                    ' A file that gives no lines adds nothing, and the loop goes on to the next
                    ' file number, so later files still load.
                    If alFileReadAll.Count > 0 Then
                        Dim iCount As Integer = 0
                        For iCount = 0 To alFileReadAll.Count - 1
                            ' The Try sits around each line, so a line that fails to split or add
                            ' is skipped on its own without stopping the rest of the file.
                            Try
                                ' A line needs at least two non-blank pieces split on cmChar.
                                ' Lines with only a value, or only text, are dropped.
                                Dim saPieces() As String = Split(CStr(alFileReadAll(iCount)), CStr(cmChar), -1, CompareMethod.Text)
                                ' UBound above zero means the split produced at least two pieces,
                                ' so saPieces(1) exists before it is read.
                                If UBound(saPieces) > 0 Then
                                    If Trim(saPieces(0)) <> "" AndAlso Trim(saPieces(1)) <> "" Then
                                        ' The key joins the file number with the upper-cased
                                        ' value, for example file 7 and value "ab" give "7:AB".
                                        ' The search key below is upper-cased the same way, so
                                        ' lookups ignore case but still keep descriptions from
                                        ' different files apart.
                                        alSLQXapp1.Add(iSub & ":" & UCase(saPieces(0)))
                                        ' The display line keeps the value as the file wrote it,
                                        ' joined to its description by one space. The hyphen
                                        ' branch below relies on that first space to cut the value
                                        ' off.
                                        alSLQXapp2.Add(saPieces(0) & " " & saPieces(1))
                                    End If
                                End If
                            Catch
                            End Try

                        Next
                    End If
                Next
                ' The "Empty File" sentinel keeps Count above zero when no description files
                ' exist, so the Count = 0 test above does not reread every file on each call.
                If alSLQXapp1.Count = 0 Then
                    ' Written to both lists so their indexes stay paired, just as every other
                    ' entry is.
                    alSLQXapp1.Add("Empty File")
                    alSLQXapp2.Add("Empty File")
                End If
            End If

            ' empty file in folder so don't process
            If alSLQXapp1.Count = 1 Then
                If alSLQXapp1.Item(0) Is "Empty File" Then
                    ' With only the sentinel present there is nothing to search, so the value
                    ' comes back with no description and no file is reread.
                    Return sValue
                End If
            End If

            Dim sFindValue As String
            ' For example, iItem 6 and value "001" search for "6:001". A match returns the stored
            ' "value description" line, such as "001 Main office".
            sFindValue = iItem & ":" & UCase(sValue)
            ' ArrayList.IndexOf compares the strings by value and returns the first hit, so when a
            ' file repeats a value, or two rows differ only in case, the earlier row wins. A miss
            ' gives -1 and falls through to the hyphen check.
            iSub = alSLQXapp1.IndexOf(sFindValue)

            If iSub >= 0 Then
                ' The stored line begins with the value as spelled in the file, which can differ
                ' in case from sValue, and then carries its description after one space.
                modfunSLQXapplicationData = alSLQXapp2.Item(iSub)
                Exit Function
            End If

            ' ANALYZE any dashes, maybe a multiple condition item
            If InStr(sValue, "-") > 0 Then
                ' Split without a limit gives every part. Leading, trailing or doubled dashes
                ' produce empty parts that the Trim test skips, and parts with no entry add
                ' nothing.
                Dim saPieces() As String = Split(sValue, "-")
                If UBound(saPieces) >= 0 Then ' there was a dash
                    Dim i As Integer = 0
                    For i = 0 To UBound(saPieces)
                        If Trim(saPieces(i)) <> "" Then
                            Dim iX As Integer = 0
                            ' Each part is looked up with the same file prefix and upper-casing as
                            ' a whole value, so parts only match descriptions from the same file.
                            iX = alSLQXapp1.IndexOf(iItem & ":" & UCase(saPieces(i)))
                            If iX >= 0 Then
                                ' slqxapp1.name
                                ' slqxapp2 text
                                ' see if part of text duplicates name, only give part of it not do overdose

                                Dim sT As String = alSLQXapp2.Item(iX)
                                ' Cutting at the first space drops the stored value and keeps only
                                ' its description, so a hyphenated value does not list the piece
                                ' twice.
                                iX = InStr(sT, " ")
                                ' InStr is 1-based while Substring is 0-based, so Substring(iX)
                                ' starts just past the space: "456 Sales" has its space at 4 and
                                ' Substring(4) is "Sales". Len(sT) > iX makes sure something
                                ' follows the space.
                                If iX > 0 And Len(sT) > iX Then
                                    modfunSLQXapplicationData = modfunSLQXapplicationData _
                                        & " " & sT.Substring(iX)
                                Else
                                    modfunSLQXapplicationData = modfunSLQXapplicationData _
                                        & " " & alSLQXapp2.Item(iX)
                                End If


                            End If
                        End If

                    Next

                End If
            End If


            ' Leaves with the original value plus any descriptions added for hyphen pieces. When
            ' nothing matched, that is sValue unchanged.
            Exit Function

        Catch
        End Try

        ' Reached only through the Catch. Any failure during loading or lookup returns the value
        ' without a description.
        modfunSLQXapplicationData = sValue

    End Function


    ''' <summary>
    ''' Builds the Report Code description file name for file numbers 6 through 11. Any smAPPU other
    ''' than SLQ or RTQ returns "".
    ''' </summary>
    Friend Function modfunSLQXapplicationGetFileName(iFile As Integer) As String
        modfunSLQXapplicationGetFileName = ""

        Dim saPieces() As String
        ' samCompanies(0, 10) holds the SLQ description file names separated by "/". The split
        ' runs for every smAPPU, but only the SLQ branch reads the pieces.
        saPieces = Split(samCompanies(0, 10), "/")

        Select Case smAPPU
            Case "SLQ"
                ' Fewer than six "/" pieces in samCompanies(0, 10) means default file names such
                ' as "SLQRC7.txt". Otherwise, files 6 through 11 map to pieces 0 through 5.
                If UBound(saPieces) < 5 Then
                    modfunSLQXapplicationGetFileName = smAPPU & "RC" & iFile & ".txt"
                Else
                    ' The piece is used exactly as stored, with no folder or extension added, and
                    ' the list must hold at least six pieces to reach file 11.
                    modfunSLQXapplicationGetFileName = saPieces(iFile - 6)
                End If

            Case "RTQ"

                ' temporarily set imgl = rtqglnumber given code below inserts imgl
                Dim iKeepGL As Integer = imRTQGLNumber
                ' When smRTQGLStuff(4) is not empty it supplies the GL number used in the folder
                ' and file name. Text that CInt cannot convert leaves the saved number in place.
                If smRTQGLStuff(4) <> "" Then
                    Try
                        imRTQGLNumber = CInt(smRTQGLStuff(4))
                    Catch
                        imRTQGLNumber = iKeepGL
                    End Try
                End If

                ' The folder lookup comes after the GL override, so the override is in effect for
                ' it. An empty folder result leaves only the bare file name below.
                modfunSLQXapplicationGetFileName = modfunRTQReturnFullSubFolder(True)
                ' For example, company 3 and GL 1200 give "RTQ3-1200-RC6.txt" for file 6.
                Dim sFileX As String = "RTQ" & imCompanyNumber & "-" _
                     & imRTQGLNumber & "-RC" & iFile & ".txt"

                If modfunSLQXapplicationGetFileName = "" Then
                    modfunSLQXapplicationGetFileName = sFileX
                Else
                    modfunSLQXapplicationGetFileName = modfunSLQXapplicationGetFileName _
                        & "\" & sFileX
                End If

                ' Restores the global so callers see the same GL number they had before the call.
                imRTQGLNumber = iKeepGL

        End Select


    End Function

    ''' <summary>
    ''' Adds smFeed only when the text has at least two characters and does not already end in CR or
    ''' LF. Empty or one-character text is left as is.
    ''' </summary>
    Friend Sub modsubSLQVerifyTBoxHasCRLF(tbox As TextBox)

        ' verify feed
        Dim imL As Integer = Len(tbox.Text)
        If imL > 1 Then

            ' Only the final character is tested, so text ending in CR LF is left alone because LF
            ' ends it. Text ending in any other character gets smFeed appended once.
            If Not (tbox.Text.Substring(imL - 1, 1) = cmCR _
                Or tbox.Text.Substring(imL - 1, 1) = cmLF) Then _
                tbox.Text += smFeed
        End If

    End Sub

    ''' <summary>
    ''' Writes the Notes list to the permanent or temporary file chosen by bPT, creating the folder
    ''' first.
    ''' </summary>
    Friend Function modsubSLQSaveNotesFile(sIDNumber As String, alN As ArrayList, bPT As Boolean) As Boolean
        ' bCreateFolder is True here, so modfunSLQGetNotesFolder creates the permanent Notes
        ' folder, or its Temp twin when bPT is False, before the list is written.
        modDatasubSaveAnyFile(modfunSLQGetNotesFullFilePath(True, bPT, sIDNumber),
                                   "Notes for ID " & sIDNumber, alN, True)

    End Function

    ''' <summary>
    ''' A missing Notes file gives an empty list. The folder is not created by a read.
    ''' </summary>
    Friend Function modfunSLQReadNotesFile(sIDNumber As String, bPT As Boolean) As ArrayList

        modfunSLQReadNotesFile = New ArrayList
        ' bPT picks the same permanent or Temp path the save routine writes, so a read with the
        ' same flag finds what was saved.
        Dim sFile As String = modfunSLQGetNotesFullFilePath(False, bPT, sIDNumber)
        If IO.File.Exists(sFile) Then
            modfunSLQReadNotesFile = modDataFunReadAnyFile(sFile,
                                                           "Notes for ID " & sIDNumber)
        End If

    End Function

    ''' <summary>
    ''' Retrieve Notes folder path
    ''' </summary>
    Friend Function modfunSLQGetNotesFolder(bPorT As Boolean, bCreate As Boolean) As String

        imError = 0
        modfunSLQGetNotesFolder = ""

        If smAPPU = "RTQ" Then
            ' RTQ Notes live under the RTQ subfolder in a folder named for company and GL, so
            ' company 3 and GL 1200 give "<subfolder>\RTQNotes3-1200". An empty subfolder result
            ' leaves the name empty, and a temporary request then gets only "Temp".
            modfunSLQGetNotesFolder = modfunRTQReturnFullSubFolder(False)
            If modfunSLQGetNotesFolder <> "" Then
                modfunSLQGetNotesFolder += "\" & smAPPU & "Notes" & imCompanyNumber & "-" _
                     & imRTQGLNumber
            Else
                modfunSLQGetNotesFolder = ""
            End If

        Else
            ' Every non-RTQ system gets a bare folder name such as "SLQNotes3", with no parent
            ' path. The += acts as an assignment because the result was set to "" above.
            modfunSLQGetNotesFolder += smAPPU & "Notes" & imCompanyNumber
        End If
        ' The temporary Notes folder is the permanent name with "Temp" added, for example
        ' "SLQNotes3Temp".
        If bPorT = False Then modfunSLQGetNotesFolder += "Temp"

        ' The folder is created only when asked. Reads and deletes pass False.
        If bCreate Then moddatasubCreateASubfolder(modfunSLQGetNotesFolder)

    End Function


    ''' <summary>
    ''' Joins the Notes folder with a file name built from the ID. The Notes save, read and delete
    ''' routines and the S40 help all build their paths here, so a change to the naming moves every
    ''' one of them together.
    ''' </summary>
    Friend Function modfunSLQGetNotesFullFilePath(bCreateFolder As Boolean,
                                                   bPermOrTemp As Boolean,
                                                   sID As String) As String

        ' Prepare Notes filename
        modfunSLQGetNotesFullFilePath = modfunSLQGetNotesFolder(bPermOrTemp, bCreateFolder)

        ' For example, ID 101 gives "Notes101." plus samCompanies(0, 1) for SLQ, and
        ' "Notes3-1200-101." plus the same suffix for RTQ.
        Dim sFNotes As String = "Notes" ' for short files 
        If smAPPU = "RTQ" Then sFNotes = sFNotes & imCompanyNumber & "-" _
            & imRTQGLNumber & "-"
        ' samCompanies(0, 1) supplies the file extension, placed after the dot that follows the
        ' ID.
        sFNotes = sFNotes & sID & "." & samCompanies(0, 1)

        ' disregard folder path if short file
        If bShortFile And bPermOrTemp Then
            ' Only the permanent path drops the folder for a short file. The temporary path still
            ' goes through the Temp folder, so the two copies stay apart.
            modfunSLQGetNotesFullFilePath = sFNotes
        Else
            modfunSLQGetNotesFullFilePath += "\" & sFNotes
        End If

        Return modfunSLQGetNotesFullFilePath

    End Function


    ''' <summary>
    ''' sPorT picks which copies to remove, case-insensitive. "T" removes the temporary file, "P"
    ''' the permanent one, and "PT" both. Failed deletes are ignored.
    ''' </summary>
    Friend Sub modsubSLQDeleteNotes(sID As String, sPorT As String)
        Dim sFile As String = ""
        ' Upper-casing lets "t", "pt" or "Tp" work the same way. A string with neither letter
        ' deletes nothing.
        If InStr(UCase(sPorT), "T") > 0 Then
            ' False, False builds the temporary path without creating the Temp folder.
            sFile = modfunSLQGetNotesFullFilePath(False, False, sID)
            ' File.Exists skips a missing file, and the empty Catch drops any error from the
            ' delete itself, such as a file held open elsewhere.
            If IO.File.Exists(sFile) Then
                Try
                    IO.File.Delete(sFile)
                Catch
                End Try
            End If

        End If
        If InStr(UCase(sPorT), "P") > 0 Then
            ' False, True builds the permanent path. The same Exists check applies, and errors are
            ' ignored in the same way.
            sFile = modfunSLQGetNotesFullFilePath(False, True, sID)
            If IO.File.Exists(sFile) Then
                Try
                    IO.File.Delete(sFile)
                Catch
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Help text for field numbers 1 through 25. Any other number returns "".
    ''' </summary>
    Friend Function modfunSLQFieldDescription(iDo As Integer) As String
        modfunSLQFieldDescription = ""

        ' Shared paragraph for fields that have a Description file. Field 4 and fields 6 through
        ' 11 append it, each time followed by another smFeed.
        Dim sDescFile As String = "This field has a Description file into which " _
            & "field values and their definitions can be entered.  " _
            & "When editing the field, a value can be copied from its Description file " _
        & "by clicking or pressing F7." & smFeed

        ' Each case appends paragraphs ending in one or two smFeed so the help reads as separate
        ' blocks. The F99 listing puts the type description right after this text.
        Select Case iDo
            ' ModsFieldType = GL Purpose, A, R, L, E, I
            Case 1
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                     & "Information about this record to adequately " _
                    & "describe it on reports and other displays." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "If more room is required or reports are to be restricted " _
                    & "to a single Description line, insert any additional information " _
                    & "into the Notes file." & smFeed & smFeed

            Case 2
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The date this record was acquired." & smFeed & smFeed

            Case 3
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "Disposed date contains a blank value until the item has " _
                    & "been disposed." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "Once a disposed date is entered, the record will " _
                    & "cease appearing on reports unless a report specifically " _
                    & "requests records using a Disposed date range." & smFeed & smFeed

            Case 4
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The general ledger account number containing this record's " _
                    & "asset balance." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & sDescFile & smFeed

            Case 5
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The most recently appraised value of this record." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The system calculates several results using this field " _
                    & "so, even if estimated, a value other than zero should " _
                    & "be maintained." & smFeed & smFeed

            ' Fields 6 through 11 are Report Code fields 1 through 6. For example, field 8 reads
            ' "number 3 of six".
            Case 6 To 11
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "This is number " & iDo - 5 & " of six user defined reporting fields that will create subtotals " _
                    & "when the respective report is run." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The field contains user defined values correlating to " _
                    & "whatever purpose is desired.  " _
                    & "For example, the field might contain government report line numbers.  " _
                    & "Or county location codes.  Or property type codes." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & sDescFile & smFeed
                ' Only the Report Code fields mention F8, since their names come from the report
                ' code names file that psubSLQ loads and can be renamed.
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                & "The name of this field can be changed on the field editing " _
                & "screen when editing the field by clicking or pressing F8." & smFeed & smFeed

            ' Review dates use the even fields 12 through 18, and each reason uses the field after
            ' its date.
            Case 12, 14, 16, 18 ' REVIEW DATE
                ' iNum maps 12, 14, 16 and 18 to 1 through 4, the same as (iDo - 10) / 2, so field
                ' 16 gives 3.
                Dim iNum As Integer = 1
                Select Case iDo
                    Case 14
                        iNum = 2
                    Case 16
                        iNum = 3
                    Case 18
                        iNum = 4
                End Select

                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "This is number " & iNum & " of four review dates which can be used as " _
                    & "reminders as to when something must be acted upon " _
                    & "in the future, such as renewing an insurance policy or " _
                    & "paying a required fee." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "Each review date has a corresponding review reason " _
                    & "to support the date." & smFeed & smFeed

            Case 13, 15, 17, 19 ' REVIEW REASON
                ' iNum maps 13, 15, 17 and 19 to 1 through 4, the same as (iDo - 11) / 2, so field
                ' 17 gives 3.
                Dim iNum As Integer = 1
                Select Case iDo
                    Case 15
                        iNum = 2
                    Case 17
                        iNum = 3
                    Case 19
                        iNum = 4
                End Select

                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "This is number " & iNum & " of four review reasons to explain why a review date " _
                    & "was established." & smFeed & smFeed

            Case 20
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The Notes file can be used to log critical events " _
                    & "concerning a record.  " _
                    & "Insert new Notes at the top to keep them readily visible." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The system automatically inserts a balance " _
                    & "change at the end of the Notes file." & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "     Balance changes can be edited, thereby allowing " _
                    & "for the inclusion of pertinent information regarding the " _
                    & "balance change." & smFeed & smFeed

            Case 21 To 25
                ' Field 21 is Asset, and fields 22 through 25 are Liability, Reserve, Income and
                ' Expense.
                Dim sType As String = "Asset"
                Select Case iDo
                    Case 22
                        sType = "Liability"
                    Case 23
                        sType = "Reserve"
                    Case 24
                        sType = "Income"
                    Case 25
                        sType = "Expense"
                End Select
                ' sType fills in the balance name, so field 24 reads "The total amount posted for
                ' this record's Income."
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The total amount posted for this record's " _
                    & sType & "." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "When on the field editing screen:" & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "An entry increases or decreases this record's " _
                    & sType & " balance." & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "To change a balance, enter an amount, followed by:" & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "     + to increase the balance." & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "     - to decrease the balance." & smFeed & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "The system will insert a balance change into the " _
                    & "Notes file, including a Posting date." & smFeed
                modfunSLQFieldDescription = modfunSLQFieldDescription _
                    & "     The Posting date can be changed using the dropdown " _
                    & "calendar and, when changed, will remain so until another " _
                    & "change or exiting the system." & smFeed & smFeed
                ' Only the Liability field adds the advice about recording an expense in one
                ' category, after the posting text shared by all five balances.
                If iDo = 22 Then
                    modfunSLQFieldDescription = modfunSLQFieldDescription _
                        & "Liabilities typically reflect future funding " _
                        & "for an expense that has also been posted to " _
                        & "the general ledger.  However, in this system, the " _
                        & "expense should be recogized in one category " _
                        & "only, Liability OR Expense, NOT both." & smFeed
                    modfunSLQFieldDescription = modfunSLQFieldDescription _
                        & "     If an expense is reflected in both Liability and " _
                        & "Expense balances, certain display and " _
                        & "report calculations will overstate or understate that expense." _
                        & smFeed & smFeed
                    modfunSLQFieldDescription = modfunSLQFieldDescription _
                        & "It is recommended that expenses (whether funded or " _
                        & "not) be added to the Expense balance only and " _
                        & "Liabilities be used for non-incurred potential " _
                        & "expenses." _
                        & smFeed & smFeed
                End If
        End Select

    End Function

    ''' <summary>
    ''' A blank date is never overdue. A date equal to sTestAgainst counts as overdue. Both dates
    ''' are compared in the form modDateYYYY returns.
    ''' </summary>
    Friend Function modfunSLQIsThisDateOverdue(sDate As String, sTestAgainst As String) As Boolean

        ' Trim makes a date made only of spaces count as blank, so unfilled review dates never
        ' show as overdue.
        If Trim(sDate) = "" Then
            modfunSLQIsThisDateOverdue = False
        ElseIf modDateYYYY(sDate) <= modDateYYYY(sTestAgainst) Then
            ' For example, with sTestAgainst set to today, a review date of today or any earlier
            ' day is overdue, while tomorrow's date is not.
            modfunSLQIsThisDateOverdue = True
        Else
            modfunSLQIsThisDateOverdue = False
        End If

    End Function

    ''' <summary>
    ''' RTQ checks only review date 12. SLQ checks review dates 12, 14, 16 and 18. Any other smAPPU
    ''' returns False.
    ''' </summary>
    Friend Function modfunSLQIsAnyDateOverdue(sTestAgainst As String) As Boolean
        Dim i As Integer = 0

        Select Case smAPPU
            Case "RTQ"
                ' RTQ records carry a single review date, in field 12, so only that field is
                ' tested.
                If modfunSLQIsThisDateOverdue(samRecord(12), sTestAgainst) Then
                    modfunSLQIsAnyDateOverdue = True
                    Exit Function
                End If

            Case "SLQ"
                ' Review dates sit in every other field, with their reasons in the fields in
                ' between.
                For i = 12 To 18 Step 2
                    ' The first overdue date ends the search, so dates after it are not checked.
                    If modfunSLQIsThisDateOverdue(samRecord(i), sTestAgainst) Then
                        modfunSLQIsAnyDateOverdue = True
                        Exit Function
                    End If
                Next
        End Select
        ' Reached when no date is overdue, and also for any smAPPU other than RTQ and SLQ.
        modfunSLQIsAnyDateOverdue = False

    End Function


    ''' <summary>
    ''' Returns balance over appraisal as a percentage. For example, 75,000 over 100,000 gives
    ''' "75.00%". Either amount at zero or below gives "". Anything above 1 is shown as
    ''' "&gt;100.00%", so equal amounts still give "100.00%".
    ''' </summary>
    Friend Function modfunSLQAppraisalRatio(dAp As Decimal, dBal As Decimal) As String
        modfunSLQAppraisalRatio = ""

        ' A zero or negative balance or appraisal makes no ratio, so the function keeps its ""
        ' result and the caller prints no ratio line.
        If dBal > 0 And dAp > 0 Then
            Try
                ' dAp is above zero here, so the division is never by zero. The Catch returns ""
                ' for any other failure, such as an overflow from a very small appraisal.
                Dim dX As Decimal = dBal / dAp
                If dX > 1 Then
                    Return ">100.00%"
                Else
                    ' For example, 150,000 over 200,000 gives dX 0.75 and "75.00%". The "#0.00"
                    ' format keeps a leading zero, so a ratio of 0.0005 shows as "0.05%".
                    Return Format(dX * 100, "#0.00") & "%"
                End If
            Catch
                Return ""
            End Try
        End If

    End Function

    ''' <summary>
    ''' Builds the record summary from samRecord. When bUs is True, lines carry column codes for
    ''' printing. Otherwise, lines are plain "Name:  value" text for the screen or Clipboard.
    ''' </summary>
    Friend Function modfunSLQCreateDisplayRecord(sEnteredName As String, sEnteredAmount As String, bUs As Boolean) As ArrayList
        ' These stay empty unless a valid second appraisal differs from field 5. The printed
        ' layout still puts them in its rows, leaving those columns blank.
        Dim sAppraiserText As String = ""
        Dim sAppraiserTextAP As String = ""
        Dim sAppraiserTextBal As String = ""
        Dim sAppraiserTextAPL As String = ""
        Dim sApprsNetBoth As String = ""
        Dim sApprsNet As String = ""
        Dim sApprsNetA As String = ""
        ' alD collects the summary lines in display order and is returned to the caller.
        Dim alD As New ArrayList

        ' Filled only when a conversion fails below. The message is added at the top of the
        ' balances block, ahead of the ratio line.
        Dim sExcludeFromList As String = ""
        Try
            ' A name and amount different from the record's field 5 adds a second set of appraisal
            ' figures. An amount equal to field 5 clears the name, so no extra lines appear.
            If CDec(samRecord(5)) <> CDec(sEnteredAmount) Then
                ' For example, an entered amount of 120000 formats as "120,000.00".
                sApprsNet = Format(CDec(sEnteredAmount), "#,##0.00")
                ' saFName(28), saFName(29) and sModSLQAppraisalNetBoth all carry the token
                ' "Apprsl", which is replaced with the entered name to label the extra rows.
                sAppraiserText = saFName(28).Replace("Apprsl", sEnteredName)
                sAppraiserTextAP = saFName(29).Replace("Apprsl", sEnteredName)
                sApprsNetBoth = sModSLQAppraisalNetBoth.Replace("Apprsl", sEnteredName)
                ' For example, an entered 120,000 against field 21 of 90,000 shows 30,000.00. The
                ' two lines below subtract field 26, and then fields 26 plus 27, in the same way.
                sAppraiserTextBal = Format(CDec(sEnteredAmount) - CDec(samRecord(21)), "#,##0.00")
                sAppraiserTextAPL = Format(CDec(sEnteredAmount) - CDec(samRecord(26)), "#,##0.00")
                sApprsNetA = Format(CDec(sEnteredAmount) - (CDec(samRecord(26)) + CDec(samRecord(27))), "#,##0.00")
                ' The "$" prefix makes the entered name read like the "$" labels of fields 26
                ' through 29.
                sEnteredName = "$" & sEnteredName
            Else
                sEnteredName = ""
            End If
        Catch
            ' For example, name "Bank" with amount "abc" gives "Bank was excluded because abc is
            ' invalid." A CDec failure on field 5 also lands here and gives the same message.
            sExcludeFromList = sEnteredName & " was excluded because " & sEnteredAmount & " is invalid."
            sEnteredName = ""
        End Try

        Dim sData As String = ""

        ' The printed form starts with cmLineOne, an underline tag and a page number marker. The
        ' plain form starts with the company name and the current time.
        If bUs Then
            alD.Add(cmLineOne)
            alD.Add("<Underline>")
            alD.Add("ID " & samRecord(30) & cmPageNumber)
            alD.Add(" ")
        Else
            alD.Add(samCompanies(0, 4) & "             " & Trim(modfunTodayTime))
            alD.Add("ID " & samRecord(30))

        End If

        ' Field 1 is printed without a label right under the ID, which is why the loop below
        ' starts at field 2.
        alD.Add(samRecord(1))

        alD.Add(" ")

        Dim i As Integer = 0
        ' The inner loop runs exactly once per field. Its only job is to give Exit For and
        ' Continue For one body to leave, so either one skips the rest of the current field and
        ' moves on to the next i.
        For i = 2 To 21
            Dim j As Integer = 0
            For j = 1 To 1
                Select Case i
                    ' Field 5 appears inside the balances block. Fields 13, 15, 17 and 19 are
                    ' printed right after their review dates, and field 20 is shown as the Notes
                    ' section at the end.
                    Case 5, 13, 15, 17, 19, 20
                        Continue For
                End Select

                Select Case i
                    Case 6, 12, 14, 16, 18, 21, 26, 28
                        ' A blank value here skips both the field and its Description line. A
                        ' non-blank value gets an empty spacer line first.
                        If Trim(samRecord(i)) = "" Then Exit For
                        alD.Add(" ")

                    ' Blank Report Code fields 7 through 11 are skipped without a spacer line.
                    Case 7 To 11
                        If Trim(samRecord(i)) = "" Then Exit For

                End Select

                ' sData starts as the stored value. Dates are then reformatted and may gain the
                ' overdue marker.
                sData = samRecord(i)

                Select Case i
                    Case 2, 3, 12, 14, 16, 18
                        ' ShowAnyDate turns the stored acquired, disposed and review dates into
                        ' their display form.
                        sData = ShowAnyDate(sData)
                End Select

                Select Case i
                    Case 12, 14, 16, 18
                        ' The overdue test uses the raw stored date, not the ShowAnyDate text, and
                        ' compares it with smDate.
                        If modfunSLQIsThisDateOverdue(samRecord(i), smDate) Then
                            ' The marker goes after the formatted date, two spaces away from it.
                            sData = sData & "  ** OVERDUE **"
                        End If
                End Select

                ' Appraised Field
                If i = 21 Then
                    Dim dA As Decimal = CDec(samRecord(26))
                    Dim dL As Decimal = CDec(samRecord(27))
                    ' dAL is the combined net shown under the sModSLQNetBoth label. For example,
                    ' 150,000 + 10,000 = 160,000 shows as "160,000.00".
                    Dim dAL As Decimal = dA + dL
                    ' Net figure equals appraisal (field 5) minus the sum of fields 26 and 27. For
                    ' example, 200,000 - (150,000 + 10,000) = 40,000. Fields 5, 26 and 27 must
                    ' convert with CDec, because nothing in this block catches a failure.
                    Dim dNetBoth As Decimal = CDec(samRecord(5)) - dAL
                    Dim sNetBothAmount As String = Format(dAL, "#,##0.00")
                    Dim sAppraisalNetBothAmount As String = Format(dNetBoth, "#,##0.00")

                    ' The conversion message comes first in the balances block, so the reader sees
                    ' why the second appraisal figures are missing.
                    If Trim(sExcludeFromList) <> "" Then alD.Add(sExcludeFromList)
                    ' ratio appraisal to balance
                    Dim sRatio As String = modfunSLQAppraisalRatio(CDec(samRecord(5)), CDec(samRecord(21)))
                    Dim sRatioAP As String = ""
                    If Trim(sRatio) <> "" Then
                        ' With psubSLQ's field names this reads, for example, "Asset/Appraised
                        ' Value 75.00%".
                        sRatioAP = saFName(21) & "/" & saFName(5) & " " & sRatio
                    End If

                    If bUs Then
                        If Trim(sRatioAP) <> "" Then alD.Add(sRatioAP)
                        ' Each print row is column codes and texts joined by LB. Three
                        ' label/amount pairs are separated by L5 gaps, and the row ends with L1.
                        alD.Add("L20" & LB & "Balances:" & LB _
                                & "R16" & LB & " " & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & saFName(5) & LB _
                                & "R16" & LB & samRecord(5) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & sEnteredName & LB _
                                & "R16" & LB & sApprsNet & LB _
                                & "L1" & LB & " ")

                        ' Builds the same three-pair row through modfunFP, from a list of cells
                        ' that each start with their column code.
                        Dim aaB As New ArrayList
                        With aaB
                            ' This row pairs Asset with field 28 and with the entered amount minus
                            ' Asset.
                            .Add("L20" & saFName(21))
                            .Add("R16" & samRecord(21))
                            .Add("L05 ")

                            .Add("L20" & saFName(28))
                            .Add("R16" & samRecord(28))
                            .Add("L05 ")

                            .Add("L20" & sAppraiserText)
                            .Add("R16" & sAppraiserTextBal)
                            .Add("L01 ")
                        End With
                        alD.Add(modfunFP(aaB))

                        ' Liability (22), and Reserve (23) in the next row, fill only the first
                        ' pair. The other two pairs are spaces so the columns stay lined up with
                        ' the rows above.
                        alD.Add("L20" & LB & saFName(22) & LB _
                                & "R16" & LB & samRecord(22) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L1" & LB & " ")

                        alD.Add("L20" & LB & saFName(23) & LB _
                                & "R16" & LB & samRecord(23) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L1" & LB & " ")

                        ' Field 26 sits beside field 29 and beside the entered amount minus field
                        ' 26.
                        alD.Add("L20" & LB & saFName(26) & LB _
                                & "R16" & LB & samRecord(26) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & saFName(29) & LB _
                                & "R16" & LB & samRecord(29) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & sAppraiserTextAP & LB _
                                & "R16" & LB & sAppraiserTextAPL & LB _
                                & "L1" & LB & " ")

                        alD.Add(" ")
                        ' Income (24), Expense (25) and field 27 follow, each with only the first
                        ' pair filled.
                        alD.Add("L20" & LB & saFName(24) & LB _
                                & "R16" & LB & samRecord(24) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L1" & LB & " ")

                        alD.Add("L20" & LB & saFName(25) & LB _
                                & "R16" & LB & samRecord(25) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L1" & LB & " ")

                        alD.Add("L20" & LB & saFName(27) & LB _
                                & "R16" & LB & samRecord(27) & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & " " & LB _
                                & "R16" & LB & " " & LB _
                                & "L1" & LB & " ")

                        alD.Add(" ")


                        ' Last row: the field 26 plus 27 sum, then field 5 minus that sum, then
                        ' the entered amount minus the same sum, each under its own label.
                        alD.Add("L20" & LB & sModSLQNetBoth & LB _
                                & "R16" & LB & sNetBothAmount & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & sModSLQAppraisalNetBoth & LB _
                                & "R16" & LB & sAppraisalNetBothAmount & LB _
                                & "L5" & LB & " " & LB _
                                & "L20" & LB & sApprsNetBoth & LB _
                                & "R16" & LB & sApprsNetA & LB _
                                & "L1" & LB & " ")

                    Else
                        Dim iFP As Integer = 0
                        ' The same ":  " separator is used for the plain lines of the other
                        ' fields, so every plain line reads "Name:  value".
                        Dim sFPChar As String = ":  "
                        With alD
                            If Trim(sRatioAP) <> "" Then .Add(sRatioAP)
                            .Add("Balances:")
                            ' Plain layout lists fields 21 through 25. Field 26 follows field 23,
                            ' and field 27 follows field 25, before the net total.
                            For iFP = 21 To 25
                                ' The resulting order is 21, 22, 23, 26, spacer, 24, 25, 27,
                                ' spacer, then the net sum.
                                .Add(saFName(iFP) & sFPChar & samRecord(iFP))
                                If iFP = 23 Then
                                    .Add(saFName(26) & sFPChar & samRecord(26))
                                    .Add(" ")
                                End If
                                If iFP = 25 Then
                                    .Add(saFName(27) & sFPChar & samRecord(27))
                                    .Add(" ")
                                    .Add(sModSLQNetBoth & sFPChar & sNetBothAmount)
                                End If
                            Next
                            .Add(" ")
                            .Add(" ")
                            ' The appraisal group lists field 5, fields 28 and 29, and then field
                            ' 5 minus the field 26 plus 27 sum.
                            .Add(saFName(5) & sFPChar & samRecord(5))
                            .Add(saFName(28) & sFPChar & samRecord(28))
                            .Add(saFName(29) & sFPChar & samRecord(29))
                            .Add(sModSLQAppraisalNetBoth & sFPChar & sAppraisalNetBothAmount)
                            .Add(" ")
                            .Add(" ")

                            ' sEnteredName is non-blank only when the amount was valid and
                            ' differed from field 5. The "$" prefix added above keeps it
                            ' non-blank.
                            If Trim(sEnteredName) <> "" Then
                                .Add(sEnteredName & sFPChar & sApprsNet)
                                .Add(sAppraiserText & sFPChar & sAppraiserTextBal)
                                .Add(sAppraiserTextAP & sFPChar & sAppraiserTextAPL)
                                .Add(sApprsNetBoth & sFPChar & sApprsNetA)
                                .Add(" ")
                                .Add(" ")
                            End If
                        End With

                    End If
                Else

                    If bUs Then
                        ' Printed rows for ordinary fields use two columns, the label under L25
                        ' and the value under L90.
                        alD.Add("L25" & LB & saFName(i) & LB _
                                 & "L90" & LB & sData)
                    Else
                        alD.Add(saFName(i) & ":  " & sData)
                    End If

                    ' The reason sits in the field right after each review date and is added as
                    ' its own unlabeled line.
                    Select Case i
                        Case 12, 14, 16, 18
                            alD.Add(samRecord(i + 1))
                    End Select
                End If

                ' Description file
                Select Case i
                    ' Callers drop the first Len(value) characters of the lookup result to get the
                    ' description. For example, "001" looked up as "001 Main office" leaves "Main
                    ' office". A result no longer than the value adds no Description line.
                    Case 4, 6 To 11
                        ' Field 4 is included here, so its description comes through the
                        ' ModForm.qfunXApp path inside modfunSLQXapplicationData rather than
                        ' through the Report Code lists.
                        sData = Trim(samRecord(i))
                        If sData <> "" Then
                            Dim sDesc As String = modfunSLQXapplicationData(i, sData)
                            If Len(sDesc) > Len(sData) Then
                                sData = Trim(sDesc.Substring(Len(sData)))
                                If InStr(sData, "&") > 0 Then
                                    ' Text holding "&" goes through ModForm.qfunampersand before
                                    ' it is added in either layout.
                                    sData = ModForm.qfunampersand(sData)
                                End If

                                If bUs Then
                                    alD.Add("L25" & LB & " " & LB _
                                             & "L90" & LB & sData)
                                Else
                                    alD.Add("     Description:  " & sData)
                                End If
                            Else
                                sData = ""
                            End If
                        End If

                End Select
            Next
        Next

        ' notes display
        If alSLQIDNotes.Count > 0 Then
            ' alSLQIDNotes must be set before this function runs, because its Count is read with
            ' no Nothing check and no Try around it. Notes lines are added last, after a spacer
            ' and heading, in the order they are stored.
            alD.Add(" ")
            alD.Add("Notes:")

            For i = 0 To alSLQIDNotes.Count - 1
                alD.Add(CStr(alSLQIDNotes(i)))
            Next
        End If


        Return alD

    End Function

    ''' <summary>
    ''' Routes a documentation code by its first letter to the category handler, passing the whole
    ''' code on. Handlers expect imDocLoop to be 1 for a top-level request so that their header
    ''' appears.
    ''' </summary>
    Friend Function pfunModDocSLQ(sName As String) As String

        ' sName must be non-empty, since Substring(0, 1) throws on an empty string. Letters
        ' without a handler (H, I, O, P, T, U) get the not-found text.
        Select Case sName.Substring(0, 1)
            Case "C"
                Return PfunModSLQDocC(sName)

            Case "E"
                Return PfunModSLQDocE(sName)

            Case "F"
                Return PfunModSLQDocF(sName)

            Case "H"

            Case "I"
            Case "M"
                Return PfunModSLQDocM(sName)

            Case "O"
            Case "P"
            Case "R"
                Return PfunModSLQDocR(sName)

            Case "S"
                Return PfunModSLQDocS(sName)
            Case "T"
            Case "U"
        End Select

        Return "Documentation Category for SLQ not found"

    End Function


    ' ************************************************************************************************************************
    ' *****   C D O C   C D O C   C D O C ************************************************************************************
    ' ************************************************************************************************************************
    Friend Function PfunModSLQDocC(sNumber As String) As String

        ' Builds help text for codes starting with C. Each path replaces the empty result with the
        ' returned text.
        PfunModSLQDocC = ""

        Dim sText As String = ""

        ' The header is added only when imDocLoop is 1 on entry. Every call raises imDocLoop, so
        ' nested calls such as F00 pulling in F60 never repeat the header.
        If imDocLoop = 1 Then
            ' HC() gives the C category header, added only on a top-level request.
            sText = HC() & smFeed
        End If

        ' Nothing in this module sets imDocLoop back to 1, so a header appears again only after
        ' other code resets it.
        imDocLoop += 1
        Select Case sNumber

            Case "C00"
                ' Codes handed to the shared documentation return its text directly, and the
                ' header built above is discarded.
                Return PfunModDocC(sNumber)
            Case "C01"
                Return PfunModDocC(sNumber)
            Case "C03"
                ' C03 and C36 are the only C codes with text written here. Their tips are appended
                ' after the header, so a top-level call shows both.
                sText += "Tip: To display newest records first, click ID column to sort by ID, high to low." & smFeed & smFeed
                sText += "Tip: To isolate records falling within a specific general ledger account, click a column and sort by account." & smFeed & smFeed

            Case "C04"
                Return PfunModDocC(sNumber)

            Case "C05"
                Return PfunModDocC(sNumber)

            Case "C10"
                Return PfunModDocC(sNumber)

            Case "C20"
                Return PfunModDocC(sNumber)

            Case "C31"
                Return PfunModDocC(sNumber)

            Case "C32"
                Return PfunModDocC(sNumber)

            Case "C33"
                Return PfunModDocC(sNumber)

            Case "C34"
                Return PfunModDocC(sNumber)

            Case "C35"
                Return PfunModDocC(sNumber)

            Case "C36"
                sText += "Tip: To quickly delete a lot of consecutive records, use Flag Several at once." & smFeed
                sText += "     Flag Several at once can also be used to remove the Delete flag from multiple records." & smFeed & smFeed
                sText += "Tip: To undo a record already flagged for deletion:" & smFeed
                sText += "     Select the record" & smFeed
                sText += "     Click/press F9." & smFeed
                sText += "     To undo many flagged records, use Flag Several at once." & smFeed
                sText += "        Selected flagged records will have the flags removed." & smFeed & smFeed

            Case "C50"
                Return PfunModDocC(sNumber)

            Case "C99"
                ' C99 returns a single smFeed and drops the header.
                Return smFeed
        End Select
        ' On a first-level call the header already makes sText non-empty, so an unmatched code
        ' returns only the header, not the not-found message.
        If sText <> "" Then
            Return sText
        Else
            Return "Documentation C not found"
        End If

    End Function

    ''' <summary>
    ''' Builds help text for codes starting with E, using the same header and imDocLoop pattern as
    ''' the C handler.
    ''' </summary>
    Friend Function PfunModSLQDocE(sNumber As String) As String

        Dim sText As String = ""
        PfunModSLQDocE = ""

        If imDocLoop = 1 Then
            sText = HE() & smFeed
        End If
        imDocLoop += 1
        Select Case sNumber

            Case "E00"
                ' E00 comes from the shared handler, whose text replaces the header.
                Return PfunModDocE(sNumber)

            Case "E01"
                ' E01 describes the export options. Field names are read from saFName, so the text
                ' follows any renamed fields.
                sText += cmBold & cmFont12 & "Export Options" & smFeed
                sText += SRE()
                sText += smFeed
                sText += "The Report Options screen determined which records are to be " _
                & "exported.  This screen determines:" & smFeed
                sText += "     " & smdot & " Which fields will be exported." & smFeed
                sText += "     " & smdot & " Whether field Short Names should be included " _
                & "as column headings." & smFeed & smFeed
                sText += "Tip:  If primarily interested in monetary information, cancel Export, " _
                & "select the Alpha Report, select Export Report and, " _
                & "when displayed, copy all rows and paste elsewhere." & smFeed & smFeed

                sText += cmBold & smdot & "  Export Fields:" & smFeed
                sText += "The first (leftmost) field number in the Fields to export " _
                & "box will export as Column A." & smFeed
                sText += "     The next will export as Column B and so on." & smFeed & smFeed
                ' The two field lists, 30,1,4 and 4,30,1, show that column order follows entry
                ' order. The sample columns use saFName(4), so the current GL field name appears.
                sText += cmBold & cmGreen & "    30,1,4  " & cmSplit & "will export fields in this order:" & smFeed
                sText += "Column A            Column B              Column C" & smFeed
                sText += cmGreen & "ID                        Description            " _
                & saFName(4) & smFeed
                sText += cmGreen & "ID                        Description            " _
                & saFName(4) & smFeed & smFeed

                sText += cmBold & cmGreen & "    4,30,1  " & cmSplit & "will export fields in this order:" & smFeed
                sText += "Column A                     Column B                    Column C" & smFeed
                sText += cmGreen & saFName(4) & "              ID                           Description" & smFeed
                sText += cmGreen & saFName(4) & "              ID                           Description" & smFeed & smFeed

                sText += cmItalic & cmFont08 & "(the above examples show a field name for clarity, but it is the field " _
                & "value that will be exported)" & smFeed & smFeed

                sText += "To add field numbers to the Fields to export box:" & smFeed
                sText += "   " & smdot & " Enter field numbers and commas manually" & smFeed
                sText += "       or" & smFeed
                sText += "   " & smdot & " Click a field number in the field listing panel." & smFeed & smFeed

                sText += cmBold & "Partial field values" & smFeed
                sText += "Partial field values can be exported using String and Length.  " _
                & "A good time to use these are for general ledger account numbers that contain a cost " _
                & "center and an account when you want to export one or the other or both " _
                & "as separate columns." & smFeed

                ' The partial-value samples use one fixed value, so each String and Length result
                ' can be read off directly.
                sText += "Assume a field 4 " & saFName(4) & " is:" & smFeed
                sText += "     001-487007 where" & smFeed
                sText += "     001 = cost center" & smFeed
                sText += "     487007 = account number" & smFeed
                sText += "  The following could be entered for field 4:" & smFeed
                sText += "     4 = export entire value of 001-487007" & smFeed
                sText += "     4.1.3 = starting at String position 1 of the value, export a Length of 3 characters:" & smFeed
                sText += "         001 would be exported" & smFeed
                sText += "     4.5.6 = starting at String position 5 of the value, export a Length of 6 characters:" & smFeed
                sText += "         487007 would be exported" & smFeed
                sText += "     4.5.3 would export 487" & smFeed
                sText += "     4.99 would export all characters starting at String position 5." & smFeed
                sText += cmItalic & cmFont08 & "       (helpful when remaining length varies)" & smFeed & smFeed
                ' Inserts the text for code M03 through PfunModDoc in the middle of the
                ' partial-value section.
                sText += PfunModDoc("M03") & smFeed

                sText += cmBold & "Entering multiple fields" & smFeed
                sText += "Sample entry for multiple fields and a String, Length:" & smFeed
                sText += "30,1,2,4.1.3,4.5.6    would export:" & smFeed
                sText += "Col    Value" & smFeed
                sText += "   A      ID Number (field 30)" & smFeed
                sText += "   B      Description (field 1)" & smFeed
                sText += "   C      " & saFName(2) & " (field 2)" & smFeed
                sText += "   D      Cost center (in our above example, 001)" & smFeed
                sText += "   E      Account number (487007)" & smFeed
                sText += cmItalic & cmFont08 & "   (a single " & saFName(4) & " exports as two columns, " _
                    & "in this example, D and E.  If your account number also contained " _
                    & "a third distinction you wanted to segregate, " _
                    & "such as division, enter another 4.S.L accordingly)" & smFeed & smFeed

                sText += "String and Length partial values can be applied to any field.  " _
                & "The following String and Length values are reserved by the " _
                & "system for your use." & smFeed

                ' The fields listed here are among the "M" fields that psubSLQ sets up.
                sText += "Monetary fields 5, 21, 22, 23, 24, 25:" & smFeed
                sText += ".1.30 rounds an amount to the nearest dollar." & smFeed
                sText += "     if field 24 " & saFName(24) & " equals 2,345.67" & smFeed
                sText += "     24 exports 12,345.67" & smFeed
                sText += "     24.1.30 exports 12,346" & smFeed
                sText += cmItalic & cmFont08 _
                    & "        12,345.47 would export as 12,345" & smFeed & smFeed

                ' Only SLQ and RTQ get a date field list, and RTQ has review date 12 only.
                If smAPPU = "SLQ" Then sText += "Date fields 2, 3, 12, 14, 16, 18:" & smFeed
                If smAPPU = "RTQ" Then sText += "Date fields 2, 3, 12:" & smFeed

                sText += cmItalic & cmFont08 & "(dates are evaluated in MM/DD/YYYY format)" & smFeed
                sText += cmItalic & cmFont08 & "(a blank date first becomes 00/00/0000)" & smFeed
                ' The sample date lines use the current smDate, so each format example shows that
                ' date.
                sText += "     Sample Begin Date: " & smDate & smFeed
                sText += "     2 exports " & smDate & " (in regional date format)" & smFeed
                ' smDate must be in MM/DD/YYYY form. Characters 0-1 are the month, 3-4 are the
                ' day, and 8 onward are the two-digit year shown as MMDDYY.
                sText += "     2.1.6 exports " & smDate.Substring(0, 2) & smDate.Substring(3, 2) _
                         & smDate.Substring(8) & " (MMDDYY)" & smFeed
                ' modDateYYMM and modDateYYYY run on smDate, so the YYYYMM and YYYYMMDD samples
                ' match the Begin Date shown above.
                sText += "     2.1.7 exports " & modDateYYMM(smDate) & " (YYYYMM)" & smFeed
                sText += "     2.1.8 exports " & modDateYYYY(smDate) & " (YYYYMMDD)" & smFeed
                sText += "     2.1.9 exports " & smDate & " (MM/DD/YYYY)" & smFeed
                sText += smFeed
                sText += "Additionally, 2..6 results in the same as entering 2.1.6" & smFeed & smFeed

                sText += cmBold & smdot & "  Include/exclude field name column headings" & smFeed
                sText += "To include or exclude field names," & smFeed
                sText += "click 'Yes or  No' accordingly." & smFeed
                sText += "     Yes = Include field names." & smFeed
                sText += "        Field names will constitute the export file's first row." & smFeed & smFeed

                sText += cmBold & "F2 " & cmSplit & "Save selections for the next export file creation.  " _
                    & "A save is permanent until a new save is performed." & smFeed & smFeed
                sText += cmBold & "F3 " & cmSplit & "Set selections to all field numbers." & smFeed & smFeed
                sText += cmBold & "F4 " & cmSplit & "Continue with the export process but " _
                    & "do NOT save any selection changes which were made after a F2 Save." & smFeed
                sText += "Records will be:" & smFeed
                ' samCompanies(0, 15) is the export file name. The S40 topic shows the same file
                ' with its folder.
                sText += "     Saved in disk file: " & samCompanies(0, 15) & smFeed
                sText += "     Copied to the Clipboard for pasting to a spreadsheet." & smFeed & smFeed

                sText += cmBold & "Esc " & cmSplit & "Exit to the Report Options menu and " _
                    & "NOT save any new selection changes which were made after a F2 Save." & smFeed & smFeed

        End Select

        ' On a top-level call the header keeps sText non-empty, so the not-found message appears
        ' only for nested calls with an unmatched code.
        If sText <> "" Then
            Return sText
        Else
            Return "Documentation " & sNumber & " for SLQ not found"
        End If

    End Function

    ' ************************************************************************************************************************
    ' *****   F D O C   F D O C   F D O C ************************************************************************************
    ' ************************************************************************************************************************

    Friend Function PfunModSLQDocF(sNumber As String) As String

        ' Builds help text for codes starting with F, using the HF() header on a top-level call.
        Dim sText As String = ""
        PfunModSLQDocF = ""

        If imDocLoop = 1 Then
            sText = HF() & smFeed
        End If
        imDocLoop += 1
        Select Case sNumber

            Case "F00"
                sText += cmBold & cmFont12 & "Overview" & smFeed
                sText += SCF()
                sText += smFeed
                sText += cmBold & "F1 " & cmSplit & "Help regarding data value entry for the field being edited." & smFeed & smFeed
                sText += cmBold & "F2 " & cmSplit & "Edit and place cursor at end of existing field value." & smFeed & smFeed
                sText += cmBold & "F5 " & cmSplit & "View this record's field values, Notes and " _
                    & "calculations on a separate screen with option to print." & smFeed & smFeed
                sText += cmBold & "F7 " & cmSplit & "Copy a value from another record's field or, if " _
                & "one exists, the Description File." & smFeed & smFeed
                sText += cmBold & "F8 " & cmSplit & "Appears when editing a Report Code field " _
                & "and allows the name of the field to be edited." & smFeed & smFeed
                sText += cmBold & "F9 " & cmSplit & "Similar to the display produced using F5, " _
                    & "this selection copies the data to Windows Clipboard, allowing you " _
                    & "to paste the information elsewhere." & smFeed & smFeed

                ' F60 in turn appends F61, so F00 carries the overview, the Report Codes text and
                ' the example under one header.
                sText += PfunModSLQDocF("F60")

            Case "F60"
                ' F60 is reached directly or from F00. F00 has already raised imDocLoop, so the
                ' header comes only on a direct call.
                sText += cmBold & cmFont12 & "Report Codes" & smFeed
                sText += SCF()
                sText += smFeed

                Dim sSix As String = " six "
                ' RTQ help text speaks of three Report Code fields rather than six.
                If smAPPU = "RTQ" Then sSix = " three "

                sText += "There are " & sSix & " Report Code fields which you can name to reflect " _
                    & "various types of reporting required." & smFeed & smFeed
                sText += "First, determine how you might use one of these fields:" & smFeed
                sText += PfunModSLQDocF("F61")

                ' if just editing, take care of the field name and description now
                sText += "Report Code field names and Description files can be accessed from the Field " _
                    & "Editing screen while editing the respective field value." & smFeed
                sText += "   While editing a Report Code field, two icons will appear " _
                    & "at the top of the screen:" & smFeed
                sText += "     Get a value F7" & smFeed
                ' The text after cmLink starts with a documentation code handled in this module,
                ' here S85, followed by the words shown.
                sText += "         Provides access to the " & cmSplit & cmLink _
                    & "S85Description File." & smFeed
                sText += "               You can select a value and also add/edit Descriptions." & smFeed
                sText += "     Report Code F8" & smFeed
                sText += "         Allows editing of the Report Code name for the field." & smFeed
                sText += smFeed

            Case "F61"

                ' Plain assignment replaces anything built so far, including a header. F61 is
                ' meant to be pulled into F60's text.
                sText = "For example, if field values are to represent line numbers " _
                    & "on a regulatory report, set the Field name as the name of the " _
                    & "regulatory report.  If field values will represent geographical locations, " _
                    & "the Field name could be set to the type of location, such as " _
                    & """County Code"" or ""State Code""." & smFeed

                sText += smFeed & "A related Description file allows for meaningful field " _
                    & "value descriptions on reports and elsewhere." & smFeed
                sText += "Value    Description" & smFeed
                sText += "001       MyDescription for value 001" & smFeed
                sText += "002       MyDescription for value 002" & smFeed & smFeed

            Case "F99"
                ' F99 uses HApplication() in place of the F header and replaces anything built so
                ' far.
                sText = HApplication()
                sText += smFeed

                sText += cmBold & cmFont12 & cmGreen _
                       & "Field Listing" & smFeed
                sText += smFeed

                ' i starts at 1, so field 0 never appears in the listing.
                Dim i As Integer = 1
                ' ModsFieldType.Substring(i, 1) reads the type digit at index i for fields 1
                ' through 25. The string needs at least 26 characters, index 0 is not read, and
                ' each character must convert with CInt.
                For i = 1 To 25
                    sText += cmBold & cmGreen & cmFont12 _
                            & i & "-"
                    Dim sFN As String = saFName(i)

                    Select Case i
                        ' Fields 21 through 25 hold the posted balances, so their listing names
                        ' get " Balance".
                        Case 21 To 25
                            sFN = sFN & " Balance"
                    End Select
                    sText += UCase(sFN) & "    " _
                    & cmSplit _
                    & "Length up to " & iaFLen(i) & smFeed
                    sText += modfunSLQFieldDescription(i)

                    ' psubSLQ builds ModsFieldType as "9" plus one piece per field 1 to 30 from
                    ' pfunRTQTypeDigit, so index i holds field i's type digit.
                    sText += modDataType(CInt(ModsFieldType.Substring(i, 1)))
                    sText += smFeed
                    sText += smFeed


                Next

                sText += smFeed


        End Select

        If sText <> "" Then
            Return sText
        Else
            Return "Documentation " & sNumber & " for SLQ not found"
        End If

    End Function

    ''' <summary>
    ''' Builds help text for codes starting with M, with the MR() header on a top-level call.
    ''' </summary>
    Friend Function PfunModSLQDocM(sNumber As String) As String

        PfunModSLQDocM = ""

        Dim sText As String = ""

        If imDocLoop = 1 Then
            sText = MR() & smFeed
        End If
        imDocLoop += 1
        Select Case sNumber

            Case "M01"
                sText += SMR()
                sText += smFeed
                ' The shared M10 text comes before the SLQ sort default, which names field 2.
                sText += PfunModDocM("M10")
                sText += "       If there are no Sort Fields, records will be sorted by Field 2, " & saFName(2) & "." & smFeed & smFeed

                sText += "The easiest way to demonstrate a Subtotal Field is to view the Trial Balance which subtotals on Field 4, " _
                    & saFName(4) & "." & smFeed
                sText += "     1) Records are first sorted in ascending Field 4 value" & smFeed
                sText += "     2) Subtotals are displayed each time a Field 4 value (general ledger account number) changes" & smFeed & smFeed
                ' Field names 6 and 7 come from saFName, so the example uses the current Report
                ' Code names.
                sText += "To create a MyReport that groups records by Field 6, " _
                    & saFName(6) & " within Field 7, " & saFName(7) & ", Subtotal Fields would be entered as:" & smFeed
                sText += cmBold & "     6,7" & smFeed

                sText += "This would list, group and Subtotal records by each Field 6 value " _
                    & "that fall within the lowest Field 7 value.  After all records and subtotals for " _
                    & "the lowest Field 7 value have been displayed, a Subtotal for that Field 7 value " _
                    & "would be displayed.  The process then continues for the next Field 7 value." & smFeed & smFeed

                sText += "To display Subtotals in the reverse order, Field 7 within Field 6, enter:" & smFeed
                sText += cmBold & "     7,6" & smFeed
                sText += smFeed
                sText += "Up to four (4) Subtotal Fields may be entered, each separated by a comma." & smFeed
                sText += smFeed

                sText += cmBold & "Enhancing Subtotal Fields:" & smFeed

                sText += "     String (starting position)" & smFeed
                sText += "     Length" & smFeed
                sText += "     Top of Page (start new page following a Subtotal)" & smFeed

                sText += smFeed & cmBold & "String and Length create Subtotals using partial " _
                    & "field values." & smFeed

                sText += "For instance, let's say Field 4, " & saFName(4) & " values contain " _
                    & "a cost center number and you want a report that Subtotals on cost center number, " _
                    & "ignoring which account the cost center is assigned to.  Assume:" & smFeed
                sText += "        001-555555 exemplifies your chart of accounts." & smFeed
                sText += "        001 = cost center position, the first 3 characters." & smFeed
                sText += "        To Subtotal on field 4 cost center, use:" & smFeed
                sText += "        4.1.3 Subtotals field 4, String position 1 Length of 3." & smFeed
                sText += "     For a chart of accounts such as:" & smFeed
                sText += "        555555-001 (cost center is at the end)" & smFeed
                sText += "        4.8.3 Subtotals field 4, String position 8 Length of 3." & smFeed
                sText += "     For 77001555555" & smFeed
                sText += "        4.3.3" & smFeed
                sText += "     If you use hyphens, also see Field Hyphens, below." & smFeed

                sText += smFeed
                sText += "Using the original example, here's how to use the account number exclusive of cost center:" & smFeed
                sText += "         001-555555" & smFeed
                sText += "         4.5.6 = Subtotal on the 6 digit account number, regardless of cost center." & smFeed
                sText += "         Use a Length of 99 if remaining Lengths vary:  4.5.99" & smFeed
                sText += cmItalic & cmFont08 _
                    & "            (for an alternative way to handle hyphenated values, see Field Hyphens, below)" & smFeed & smFeed

                sText += "Tip:  When running your report, the Report Options screen " _
                    & "will allow a filter to only include records having a specific cost center(s) or account number(s)." & smFeed
                sText += smFeed

                sText += cmBold & "String and Lengths can be used for any field." & smFeed
                sText += "Another good time to use them is for date fields." & smFeed
                sText += cmItalic & cmFont08 & "(all dates are evaluated in MM/DD/YYYY format)" & smFeed
                sText += "     Field 2, " & saFName(2) & " contains values such as:" & smFeed
                ' smYear supplies the year in the sample date.
                sText += "     03/01/" & smYear & smFeed
                sText += "     2.7.4 = Subtotal BeginDates by year (the year portion of a date starts at String position 7)." _
                    & smFeed
                sText += "     2.1.2 = Subtotal BeginDates by month only, regardless of day or year." & smFeed
                sText += "     2.4.2 = Subtotal BeginDates by day only, regardless of month or year." & smFeed
                sText += smFeed

                sText += cmBold & "To execute a Top of Page following a Subtotal, include T." & smFeed
                sText += "     2.7.4T = start a new page following each Year's Subtotal." & smFeed
                sText += cmItalic & cmFont08 & "      (T will not do a Top of Page if the report is Totals " _
                    & "Only.  To always issue a Top of Page, use M for Must do)" & smFeed & smFeed

                sText += cmBold & "Example of multiple Subtotal Fields with a Top of Page:" & smFeed
                sText += "4.5.6,3.7.4T = " & smFeed
                sText += "     Subtotal field 4, String position 5 for a Length of 6." & smFeed
                sText += "     Do " & saFName(4) & " values for the first year, then" & smFeed
                sText += "     Subtotal  field 2, String position 7 for a Length of 4 (year)." & smFeed
                sText += "     Do Top of Page each time year changes." & smFeed & smFeed

                sText += cmBold & "A few other items about String and Length:" & smFeed
                sText += "     4.4 = Subtotal on field 4, String position 4 plus ANY/ALL remaining data value Length to " _
                    & "accommodate variable lengths." & smFeed
                sText += cmBold & cmRed & "     Exception: " & cmSplit _
                & "See Field Hyphens, below." & smFeed & smFeed

                sText += "     4..3 = Subtotal on field 4, implied String position 1 for a Length of 3." & smFeed & smFeed

                sText += "     If a field value is not long enough to meet the String " _
                    & "criteria, spaces will be added and, conceivably, its Subtotal value could " _
                    & "be a blank value." & smFeed & smFeed
                sText += "     If the field has a Description File, the system will still " _
                    & "search the Description File, but using the String and Length value (this " _
                    & "would, for example, allow cost center names to also be entered into " _
                    & "a General Ledger names Description File)." & smFeed & smFeed
                sText += "Again, any field can use String and Lengths." & smFeed
                sText += smFeed

                ' M03 is built by assignment, so the Field Hyphens section is added here without a
                ' header. M11 from the shared handler follows it.
                sText += PfunModSLQDocM("M03")

                sText += PfunModDocM("M11")

            Case "M02"
                ' M02 returns the shared text directly and drops the header, while M10 below
                ' appends the shared text and keeps the header.
                Return PfunModDocM(sNumber)

            Case "M03"
                ' Assignment rather than append, so M03 never carries a header, even when it is
                ' called first.
                sText = cmBold & "Field Hyphens" & smFeed
                sText += "For Alphanumeric fields, the system treats a String " _
                    & "with no Length as follows:" & smFeed
                sText += "        1) The system assumes ALL field values contain " _
                    & "a hyphen (if any do not, the selection value will begin at " _
                    & "the String position for a Length of 99)." & smFeed
                sText += "        2) The String position becomes 'which' hyphen value " _
                    & "is to be selected:" & smFeed
                sText += "           4.1 selects the first portion in a hyphenated value." _
                    & smFeed
                sText += "           4.2 select the second value, and so on if more " _
                    & "hyphens exist" & smFeed
                sText += "        Sample value:  001-55555-4444 " & smFeed
                sText += "           4.1 selects 001" & smFeed
                sText += "           4.2 selects 55555" & smFeed
                sText += "           4.3 selects 4444" & smFeed
                sText += "                The length of hyphenated values is irrelevant and " _
                    & "can therefore vary." & smFeed & smFeed

                sText += smFeed

            Case "M10"
                sText += PfunModDocM("M10")

        End Select
        If sText <> "" Then
            Return sText
        Else
            Return "Documentation " & sNumber & " for SLQ not found"
        End If

    End Function
    ' ************************************************************************************************************************
    ' *****   R D O C   R D O C   R D O C   R D O C   R D O C   R D O C ******************************************************
    ' ************************************************************************************************************************
    Friend Function PfunModSLQDocR(sNumber As String) As String

        ' Builds help text for codes starting with R, with the HR() header on a top-level call.
        Dim sText As String = ""
        PfunModSLQDocR = ""

        If imDocLoop = 1 Then
            sText = HR() & smFeed
        End If
        imDocLoop += 1
        Select Case sNumber

            Case "R01"

                ' SR() opens the R01 filter topic. The examples below read saFName, so renamed
                ' fields show up in the text.
                sText += SR()
                sText += "In the following, the word ""report"" includes other output such as Exporting, " _
                    & "and the content is applicable for both display types, Records and Totals Only." & smFeed

                sText += smFeed

                sText += cmBold & "Filters" & smFeed
                sText += "A report selected from the System Menu determines the " _
                    & "order in which records and subtotals will appear, not necessarily " _
                    & "the content.  For instance, there may be times when the Trial Balance " _
                    & "format is desired, but only for records meeting specific criteria, " _
                    & "which is the purpose of Filters." & smFeed

                sText += smFeed

                sText += "All reports can use one or more Filters to determine " _
                    & "which records will comprise the report and subtotals." & smFeed

                sText += "     - If Filters are used, they will be listed at the end of the " _
                    & "report as a reminder that the display, and subtotals, may not " _
                    & "contain all records." & smFeed

                sText += smFeed

                sText += cmBold & cmFont12 & "Date Filters" & smFeed
                sText += cmBold & "Any Date:  " & cmSplit _
                    & "If all dates are   From: Any Date   " _
                    & "Through: Any Date" & smFeed
                sText += "     then any date is acceptable." & smFeed
                sText += "     All records will be included (assuming no Field Filters are " _
                    & "in use)." & smFeed

                sText += "     (also see Review Date Filter, below)" & smFeed

                sText += smFeed
                sText += "Example of using a Date Filter:"
                sText += smFeed
                sText += "To only include records added since the first of " _
                    & "the year, set" & smFeed
                sText += "     BeginDate From: 01/01/" & smYear & smFeed
                sText += "     BeginDate Through: Any Date" & smFeed
                sText += "To only include records added during the first quarter, set" _
                    & smFeed
                sText += "     BeginDate From: 01/01/" & smYear & smFeed
                sText += "     BeginDate Through: 03/31/" & smYear & smFeed

                sText += smFeed
                sText += cmBold & "Review Date Filter" & smFeed
                sText += "The Review Date Filter is normally inactive with From and Through " _
                    & "values of Any Date." & smFeed
                sText += "     When inactive:" & smFeed
                sText += "        The report will not display Review Dates and Reasons." & smFeed
                sText += "     When active (From and/or Through contain a date):" _
                    & smFeed
                sText += "        ONLY records having a Review Date falling within the " _
                    & "range will be included." & smFeed
                sText += "        Only Review Dates falling within the range will be " _
                    & "displayed." & smFeed
                sText += "     When activated, it is recommended that the From Date " _
                    & "be set to January 1, 1901 in order to include ALL Review Dates including " _
                    & "Overdue Review Dates that could have been earlier than the From Date." & smFeed

                sText += smFeed
                sText += smFeed

                sText += cmBold & cmFont12 & "Field Filters" & smFeed
                sText += "Field Filters can be used in conjunction with Date Filters " _
                    & "or on their own." & smFeed
                sText += smFeed

                sText += "Suppose you want a report to only include records " _
                    & "meeting a date test AND only if they have either of " _
                    & "two General Ledger Asset account numbers:" & smFeed
                sText += "   Set From-Through Date Filter accordingly." & smFeed
                sText += "   Click Field '04 " & saFName(4) & "'." & smFeed
                sText += "   Keyin the account numbers desired: "
                sText = sText & cmSplit & cmItalic _
                    & "(or get them from the Description File or other records " _
                    & "by clicking/pressing F7)" & smFeed
                sText += cmBold & "     YourAccount1" & smFeed
                sText += cmBold & "     YourAccount2" & smFeed
                sText += smFeed
                ' The constant keeps the phrase identical in the three sentences that use it.
                Const sBN As String = "base number"
                sText += "If your chart of accounts has a " & sBN & " plus branch/department/etc. " _
                & "all as one long number, keyin:" & smFeed
                sText += cmBold & "     ? " & cmSplit & "followed by the " & sBN _
                    & " to obtain all that contain the same " & sBN & "." & smFeed
                sText += cmBold & "          ?" & cmSplit & "1500 will include 1500, " _
                    & "001-1500, 221500999." & smFeed

                sText += cmBold & "     - " & cmSplit & "followed by a branch number " _
                    & "to exclude those containing the branch." & smFeed
                sText += cmBold & "          -" & cmSplit & "001 will exclude 001-1500, " _
                & "1500001, 1555001888" & smFeed
                sText += "       Multiple tests can be performed on the same field." & smFeed
                sText += "          To the above, you could add ?002 or -002 ...." & smFeed
                sText += "Tip:  If cost center and base number are hyphenated " _
                & "(separated by a dash '-'), see # below." _
                & smFeed


                sText += smFeed
                sText += "To only include records having certain Debit accounts " _
                & "AND, of those selected, only those having zero " _
                & saFName(23) & "s," & smFeed
                sText += "     Click Field '23 " & saFName(23) & smFeed
                sText += "         Keyin:  0 (as a Filter value)" & smFeed
                sText += "     To instead find " & saFName(23) & "s ranging from 500.00 through 2000.00, keyin:" & smFeed
                sText += cmBold _
                & "         >" & cmSplit & "499.99" & smFeed
                sText += cmBold _
                & "         <" & cmSplit & "2,000.01" & smFeed
                sText += "     Or just " & saFName(23) & "s less than " _
                & "10,000.00, keyin:" & smFeed
                sText += cmBold _
                    & "         <" & cmSplit & "10000" & smFeed
                sText += smFeed

                sText += cmBold _
                    & "#5  " & cmSplit & "Apply above Filters starting " _
                    & "at position 5 in a field value." & smFeed
                sText += cmBold _
                    & "#1.7  " & cmSplit _
                    & "Start at position 1 for a length of 7 characters." & smFeed
                sText += cmBold _
                    & "#4.9  " & cmSplit _
                    & "Start at position 4 for a length of 9 characters." & smFeed

                sText += "Example:" & smFeed
                sText += "     #6.3 = Filter partial field value, position 6 for a length of 3" & smFeed
                sText += "     000 = Filter value" & smFeed
                sText += "     002 = Filter value" & smFeed
                sText += "     will include field value 9999900088  Position 6.3 = Filter 000" & smFeed
                sText += "     exclude field value 9999900188  Position 6.3 = 001 (not a Filter)" & smFeed
                sText += "     include field value 34567002  Position 6.3 = Filter 002" & smFeed

                sText += cmBold _
                    & "#1 and #2 and #3 ..." & smFeed
                sText += "Single digits can used when ALL field values contain " _
                    & "hyphens.  The digit signifies which hyphenated value " _
                    & "is desired." & smFeed
                sText += "Sample field value: 123-45-6789" & smFeed
                sText += "     #1 Apply Filters to first hyphenated value." & smFeed
                sText += "        If Filter value was 123, the above would be included." & smFeed
                sText += "     #2 Apply Filters to second hyphenated value." & smFeed
                sText += "        If Filter value was 45, the above would be included." & smFeed
                sText += "     #3 Apply Filters to third hyphenated value." & smFeed
                sText += "        If Filter value was 6789, the above would be included." & smFeed

                sText += "# is typically used with general ledger account numbers " _
                    & "so as to only include certain cost centers or account numbers " _
                    & "when separated by a hyphen." & smFeed
                sText += smFeed
                sText += "You can Search as many fields as required." & smFeed

                sText += smFeed
            Case "R03"
                ' R03 consists only of the R06 printer and screen text.
                sText += PfunModSLQDocR("R06")

            Case "R04"
                ' R04 starts with the R06 text and then explains filters. Which example follows
                ' depends on smAPPU.
                sText += PfunModSLQDocR("R06")

                sText += cmBold & "Field and Date Filters" & smFeed
                sText += "Most reports are comprised of all non disposed records" & smFeed
                If smAPPU = "RTQ" Then
                    sText += " belonging to the selected GL Account." & smFeed
                Else
                    sText += "." & smFeed
                End If
                sText += "Filters can be established to test field values so as to only include " _
                    & "certain records." & smFeed
                sText += smFeed

                ' SLQ gets the GL filter example and RTQ the ID filter example. Any other smAPPU
                ' gets neither.
                If smAPPU = "SLQ" Then
                    sText += "For instance, to rectify an out-of-balance situation:" & smFeed
                    sText += "     Use a " & saFName(4) & " Field Filter to only include records that " _
                        & "have a specific account number(s)." & smFeed
                    sText += cmItalic & cmFont08 & "     (click " & saFName(4) & " in the panel to the left to view Filter types)" & smFeed
                    sText += smFeed
                End If

                If smAPPU = "RTQ" Then
                    sText += "For instance, to create a report consisting of a few selected records only:" & smFeed
                    sText += "     Use " & saFName(30) & " as a Field Filter." & smFeed
                    sText += "     Click Field 30 and enter the requested ID numbers." & smFeed
                    sText += smFeed
                End If

                sText += "     Use a Date Filter to only include records " _
                    & "falling within a recent " & saFName(2) & " range." & smFeed
                sText += cmItalic & cmFont08 & "     (click a date field, then F1 to view Date Filters)" & smFeed
                sText += smFeed

                ' When bmMySubtotals is set, the report-specific text from R51 replaces the date
                ' filter note.
                If bmMySubtotals = False Then

                    sText += "The New Records, Review and Disposed reports insert " _
                        & "date Filter tests which can be modified to suit your " _
                        & "purpose." & smFeed
                    sText += smFeed

                Else
                    sText += PfunModSLQDocR("R51")
                End If

                ' Report 99 and any non-SLQ system stop before the Monetary Detail section is
                ' added.
                If imReportNumber = 99 Then Exit Select
                If smAPPU <> "SLQ" Then Exit Select
                sText += PfunModSLQDocR("R10")

            Case "R06"
                sText += cmBold & "To begin, click" & smFeed
                sText += " " & smsquare & " Printer icon: Send to printer." & smFeed
                sText += " " & smsquare & " Screen icon: View on screen, " _
                    & "option to print." & smFeed

                sText += smFeed

                sText += "  - Records & Totals display all data." & smFeed
                sText += "  - Totals Only is a shorter report." & smFeed
                sText += "    Record values comprising the totals are not displayed." & smFeed
                sText += smFeed

            Case "R10"
                sText += cmBold & "Monetary Detail" & smFeed
                sText += "If checked:" & smFeed
                sText += "     The report will contain all of the " _
                    & "monetary information about records." & smFeed
                sText += "     If a Screen display option chosen:" & smFeed
                sText += "          Each monetary field will be displayed as a column, " _
                    & "all of which can be copy/pasted to a spreadsheet." & smFeed
                sText += "     Otherwise, monetary information is displayed in a " _
                    & "format suitable for the printer." & smFeed
                sText += smFeed

            Case "R51"
                ' R51 comes from the shared handler and is appended, so it keeps any header. R04
                ' uses it in place of the date filter note.
                sText += PfunModDocR("R51")

        End Select
        If sText <> "" Then
            Return sText
        Else
            Return "Documentation " & sNumber & " for SLQ not found"
        End If

    End Function
    ' ************************************************************************************************************************
    ' *****   S D O C   S D O C   S D O C   S D O C   S D O C   S D O C ******************************************************
    ' ************************************************************************************************************************
    Friend Function PfunModSLQDocS(sNumber As String) As String

        ' Builds help text for codes starting with S, with the HS() header on a top-level call.
        Dim sText As String = ""
        PfunModSLQDocS = ""

        If imDocLoop = 1 Then
            sText = HS() & smFeed
        End If
        imDocLoop += 1
        Select Case sNumber

            Case "S00"
                ' S00 always starts without the header, even on the first call.
                sText = ""
                ' bShortFile selects the demo wording, an invitation and price link, in place of
                ' the licensee and company names.
                If bShortFile Then
                    sText += "Thank you for trying our software." & smFeed
                    Dim sURL As String = "www.vendor.example/prices/pricesslq.html"
                    sText += "   For prices or to order, click " & sURL & smFeed & smFeed
                Else
                    ' With more than one company, the licensee line comes first and the company
                    ' name is indented under it. With one company, the name stands alone in bold.
                    If imCompanyCount > 1 Then
                        sText += smLicensee & smFeed
                        sText += "     " & samCompanies(0, 4) & smFeed
                    Else
                        sText += cmBold & samCompanies(0, 4) & smFeed
                    End If
                    sText += PfunModDocS("S51")
                End If

                sText += cmBold & cmGreen & "Records" & smFeed
                sText += "To add, edit or delete " & samCompanies(0, 2) _
                    & " records, click" & smFeed
                sText += "   " & smdot & " " _
                    & samCompanies(0, 2) & " record listing  " _
                    & cmSplit & cmItalic & cmFont08 _
                    & "(located in the left panel)" & smFeed

                If bShortFile Then
                    ' Shows ibShortCount - 1 as the number of records the demo holds.
                    sText += "       The demo contains a few records and holds up to " & ibShortCount - 1 & "." & smFeed
                    sText += "       MyReportCodeA thru F names can be changed " _
                    & "while editing." & smFeed
                End If

                sText += smFeed
                sText += cmBold & cmGreen & "Reports" & smFeed
                sText += "To run a report, click a selection listed in the " _
                    & "above panel." & smFeed
                sText += smFeed

                If bShortFile Then
                    ' The S50 text appears only in the demo, between the Reports and Tips
                    ' sections.
                    sText += PfunModDocS("S50")
                End If
                sText += cmBold & cmGreen & "Tips" & smFeed
                sText += "For Tips about the System Menu and available choices, " _
                    & "click" & smFeed

                sText += "   " & smdot & " System Menu Tips " & cmSplit & cmItalic & cmFont08 _
                & "(located in the right panel)" & smFeed
                sText += "   " & smdot & " Help, Help Topics " & cmSplit & cmItalic & cmFont08 _
                & "(top row of this screen)." & smFeed
                sText += "     Topics of interest might include:" & smFeed
                ' Each link names another help code (F60, C50, M01, E01) ahead of its visible
                ' text.
                sText += "        " & cmSplit & cmLink & "F60Report Code fields" & smFeed
                sText += "        " & cmSplit & cmLink & "C50ID Numbers" & smFeed
                sText += "        " & cmSplit & cmLink & "M01MyReports" & smFeed
                sText += "        " & cmSplit & cmLink & "E01Export records" & smFeed
                sText += smFeed

                sText += cmBold & cmGreen & "Reporting flexibility" & smFeed
                sText += "A report selected from the System Menu determines " _
                    & "the order in which records and subtotals will appear, " _
                    & "not necessarily the content.  For instance, the Trial Balance " _
                    & "sorts and subtotals by general ledger Asset account.  By default, " _
                    & "all records are included.  However, there may be times when the " _
                    & "Trial Balance format is desired, but only for records meeting " _
                    & "specific criteria, which is the purpose of Filters." & smFeed
                sText += smFeed
                sText += "All reports can use one or more Filters to determine " _
                    & "which records will comprise the report and subtotals." & smFeed
                sText += smFeed
                sText += "     - Reporting flexibility is dramatically increased " _
                    & "because any report can be comprised of any records." & smFeed
                sText += smFeed

                sText += "     - A report listed on the System Menu indicates the " _
                    & "order in which records will appear on the report (sorting) " _
                    & "and the field upon which subtotal breaks will be provided." & smFeed
                sText += smFeed

                sText += "     - There is no reason why the Trial Balance report " _
                    & "can't be used to display all records that have a specific Report " _
                    & "Code.  Nor is there any reason why a Report Code report can't " _
                    & "display all records that have a specific Asset account.  And were " _
                    & "setup during the first quarter." & smFeed
                sText += smFeed

                sText += "If Filters are in use, they will be listed at the end of " _
                    & "the report as a reminder that the display, and subtotals, may not " _
                    & "contain all records." & smFeed
                sText += smFeed

                ' The demo stops here, so it never gets the S51 text.
                If bShortFile Then Exit Select

                ' Full-version text ends with S51 from the shared handler.
                sText += PfunModDocS("S51")

            ' S01, S03, S10, S70, S97 and S98 add nothing here. A top-level call returns only the
            ' header, and a nested call returns the not-found message.
            Case "S01"

            Case "S02"
                sText += cmBold & cmFont12 & "System Menu" & smFeed
                sText += smFeed
                sText += cmBold & "Reports" & smFeed
                sText += "Click a report in the System Menu's top panel " _
                    & "to open the " & cmSplit & cmLink & "R04Report Options Screen." & smFeed
                sText += smFeed
                sText += smFeed

                sText += cmBold & "Record Listing Screen" & smFeed
                sText += "In the System Menu's left panel, click " & samCompanies(0, 2) _
                    & " " & cmSplit & cmLink _
                    & "C00 Record Listing " & cmSplit _
                    & "to Create new, Edit or Delete records." & smFeed
                sText += smFeed
                sText += "Tip: Records on the listing screen can be sorted " _
                    & "using different field values." & smFeed
                sText += smFeed
                sText += smFeed


                sText += cmBold & "Export Records" & smFeed
                sText += "Click this System Menu left panel choice to " & cmSplit & cmLink & "E00 export " & cmSplit _
                    & "all or selected fields for all or selected records to a spreadsheet." & smFeed
                sText += smFeed
                sText += smFeed

                sText += cmBold & "MyReports" & smFeed
                sText += "In addition to all the reports that come with " _
                    & "the system, you can " & cmSplit & cmLink & "M01create your own reports." & smFeed
                sText += smFeed
                sText += smFeed

                sText += PfunModDocS("S21")
                sText += smFeed
                sText += smFeed

                ' The network installation link is left out of the demo.
                If bShortFile = False Then
                    sText += cmBold & cmFont12 & "Other items of interest:" & smFeed

                    sText += "Click here regarding " & cmSplit & cmLink & "S20Network installation." & smFeed

                    sText += smFeed
                    sText += smFeed
                End If

                sText += PfunModDocS("S22")

            Case "S03"

            Case "S04"
                ' Codes handed to PfunModDocS return its text directly, and the S header built
                ' above is discarded.
                Return PfunModDocS(sNumber)

            Case "S05"
                Return PfunModDocS(sNumber)

            Case "S10"

            Case "S20"
                Return PfunModDocS(sNumber)

            Case "S21"
                sText += cmBold & cmFont12 & "Company/File" & smFeed
                sText += SMenu()
                sText += smFeed
                sText += "If more than one Company or File exists, a listing " _
                    & "will appear at the bottom of the System Menu.  To select, " _
                    & "click the desired Company/File." & smFeed

            Case "S22"
                Return PfunModDocS(sNumber)

            Case "S30", "S35"
                Return PfunModDocS(sNumber)

            Case "S40"
                Dim sWhat As String = "(shared)."
                ' bmUseUserFiles decides whether the export and print preference files are
                ' described as shared or as in a personal folder.
                If bmUseUserFiles Then sWhat = "(personal folder)."

                sText += cmBold & cmFont12 & "File Names" & smFeed
                sText += smFeed

                sText += "All files are located within folder:" & smFeed
                ' The folder listed is the one ModForm.qfunGetWorkingFolder returns for smProgram.
                Dim sFolder As String = ModForm.qfunGetWorkingFolder(smProgram)
                sText += sFolder & smFeed
                sText += cmItalic & cmFont08 & "   (Notes files are in subfolders)" & smFeed
                sText += smFeed

                sText += cmBold & "Shared" & smFeed
                sText += "Shared comes into play if you have Multiple " _
                    & "Company/Files, evidenced at the bottom of " _
                    & "the System Menu by having a list of Company/Files from " _
                    & "which to choose." & smFeed
                sText += "   - Multiple Company generally means separate entities, " _
                    & "such as parent, subsidiary, and so forth." & smFeed
                sText += "   - Multiple Files typically refers to having more than one " _
                    & "software application." & smFeed
                sText += "   - Combinations of both." & smFeed

                sText += smFeed

                sText += cmBold & "Master File" & smFeed
                sText += sqFileMaster & smFeed
                sText += "Contains Master File records, including the Default Record." _
                    & smFeed
                sText += smFeed

                sText += cmBold & "Export File" & sWhat & smFeed
                ' The export file path is resolved with modDataFunGetUserFolder, the same call
                ' used for print preferences below.
                sText += modDataFunGetUserFolder(samCompanies(0, 15), True) & smFeed

                sText += "Contains:" & smFeed
                sText += "   - Exported records" & smFeed

                sText += cmItalic & cmFont08 _
                & "     (also see Export Records Options, below)" & smFeed
                sText += "   - Report rows copied while on the Report View screen" & smFeed
                sText += smFeed

                sText += cmBold & "Report Code Names" & smFeed
                ' Each qsubFullFileName call is read back through sqModFullFileName on the next
                ' line, so the call must come before that read.
                ModForm.qsubFullFileName(smSLQReportCodeFileName)
                sText += sqModFullFileName & smFeed
                sText += smFeed

                sText += cmBold & "Description Files" & smFeed
                sText += "General Ledger Names (sometimes Shared)" & smFeed
                ModForm.qsubFullFileName(samCompanies(0, 9))
                sText += sqModFullFileName & smFeed
                sText += smFeed

                Dim i As Integer = 0
                i = 6
                ' Lists Report Code description files 6 through 11 whatever smAPPU is, using the
                ' same names the lookup reads.
                Do While i <= 11
                    sText += saFName((i)) _
                        & " (sometimes Shared)" & smFeed
                    ' Names come from modfunSLQXapplicationGetFileName. For RTQ, that call briefly
                    ' switches imRTQGLNumber to the smRTQGLStuff(4) value and then restores it.
                    ModForm.qsubFullFileName(modfunSLQXapplicationGetFileName(i))
                    sText += sqModFullFileName & smFeed
                    sText += smFeed

                    i += 1
                Loop

                sText += cmBold & "Notes" & smFeed
                sText += "Each record ID has its own Notes File in a " _
                    & "permanent and folder and, while using the Field Editing " _
                & "screen, a temporary folder." & smFeed
                sText += "The permanent file path for ID 101 would be:" & smFeed
                ' Sample path for ID "101". It passes False, so showing help never creates the
                ' Notes folder.
                ModForm.qsubFullFileName(modfunSLQGetNotesFullFilePath(False, True, "101"))
                sText += sqModFullFileName & smFeed
                sText += smFeed

                sText += cmBold & "Print Preferences  " & cmSplit & sWhat & smFeed
                sText += modDataFunGetUserFolder(smPrintPrefFile, True) & smFeed
                sText += "Contains Print Preference selections." & smFeed
                sText += smFeed

                sText += cmBold & "MyReports  " & cmSplit & "(Shared by all)" & smFeed
                ModForm.qsubFullFileName("MyReports.txt")
                sText += sqModFullFileName & smFeed
                sText += "Contains user created report names with sort and " _
                    & "subtotal fields." & smFeed
                sText += smFeed

                sText += cmBold & "Export Records Export Options" & smFeed
                ' The export options file name is "ParamExport" plus the samCompanies(0, 1) value
                ' and the company number, then ".txt".
                ModForm.qsubFullFileName("ParamExport" & samCompanies(0, 1) & imCompanyNumber & ".txt")
                sText += sqModFullFileName & smFeed
                sText += "Contains a list of field numbers to export and other " _
                    & "options when exporting records." & smFeed

                sText += smFeed

            Case "S60"
                Return PfunModDocS(sNumber)

            Case "S61"
                Return PfunModDocS(sNumber)

            Case "S70"

            Case "S80"
                ' S80 and S81 start by assignment, so their text never carries the S header. Each
                ' one ends with S86 from the shared handler.
                sText = cmBold _
                    & cmGreen & cmFont12 & "General Ledger Descriptions" & smFeed
                sText += smFeed
                sText += "A General Ledger Description is the name of the Asset " _
                    & "account number." & smFeed
                sText += smFeed

                sText += "Descriptions are not required by the system and may be " _
                    & "entered at any time." & smFeed

                sText += smFeed
                sText += "If General Ledger descriptions exist:" & smFeed
                sText += "     - Numbers can be copy/pasted into fields " _
                    & "when creating or editing a record, thus simplifying and " _
                    & "verifying an entry at the same time." & smFeed
                sText += "     - A description will appear on the Field Editing " _
                    & "screen." & smFeed
                sText += "     - General Ledger names will appear on reports that " _
                    & "subtotal on Asset account." & smFeed
                sText += smFeed

                sText += PfunModDocS("S86")

            Case "S81"
                sText = cmBold _
                 & cmGreen & cmFont12 & saFName(ModCustomer.imDescriptionFile) & " Descriptions" & smFeed
                sText += SD()
                sText += smFeed
                sText += "If Descriptions exist for " & saFName(ModCustomer.imDescriptionFile) _
                        & " values:" & smFeed
                sText += "     - A value can be copy/pasted into the field when creating " _
                    & "or editing a record." & smFeed
                sText += "     - A description will appear on the Field Editing screen." & smFeed
                sText += "     - Descriptions will appear when the record is displayed, " _
                    & "copied for pasting elsewhere and on appropriate reports." & smFeed
                sText += smFeed

                sText += "Field values with a hyphen(s) can retrieve multiple " _
                    & "Descriptions, one for each value separated by a hyphen.  This " _
                    & "feature is helpful when dealing with values representing two " _
                    & "entities, such as Departments within Divisions because you would " _
                    & "not have to enter a Description for every possible combination but " _
                    & "would instead enter a Description for each entity." & smFeed
                sText += "     Example:" & smFeed
                sText += "     Value = 001-456" & smFeed
                sText += "     Description file contains 2 entries:" & smFeed
                sText += "         101     MyDivisionName for 101" & smFeed
                sText += "         456     MyDepartment for 456" & smFeed
                sText += "     When the Description for 123-456 is displayed, " _
                    & "it will contain both MyDivisionName for 101 and MyDepartment for 456." & smFeed
                sText += smFeed

                sText += "Descriptions are not required by the system." & smFeed
                sText += smFeed

                sText += PfunModDocS("S86")

            Case "S85"
                sText += cmBold & "Description Files" & smFeed
                sText += smFeed
                sText += "Description Files allow the value in a field to have a " _
                    & "more meaningful description included when the value is displayed." _
                    & smFeed
                sText += smFeed
                sText += "For example, when the Trial Balance displays a subtotal " _
                    & "for a " & saFName(4) & ", an entry from the Description file could " _
                    & "display the name of the account." & smFeed
                sText += smFeed

                sText += "Description files exist for:" & smFeed
                ' SLQ lists field 4 and Report Codes 6 through 11. Every other smAPPU gets the 6
                ' through 9 wording.
                If smAPPU = "SLQ" Then
                    sText += "     " & saFName(4) & smFeed
                    sText += "     Report Code field numbers 6 thru 11" & smFeed
                Else
                    sText += "     Report Code field numbers 6 thru 9 and Purpose Codes" & smFeed
                End If

                sText += smFeed
                sText += "If Descriptions exist for field values:" & smFeed
                sText += "     - A value can be copy/pasted into the field when creating " _
                    & "or editing a record." & smFeed
                sText += "     - A description will appear on the Field Editing screen." & smFeed
                sText += "     - Descriptions will appear when the record is displayed, " _
                    & "copied for pasting elsewhere and on appropriate reports." & smFeed
                sText += smFeed

                sText += "Description Files can be accessed when editing a respective field " _
                    & "value on the Field Editing screen." & smFeed
                sText += "     Place the cursor in the appropriate field." & smFeed
                sText += "           To edit Descriptions, use: Get a Value F7" & smFeed
                sText += "           Use Report Codes F8 to edit the name of " _
                    & "the " & cmSplit & cmLink & "F60Report Code." & smFeed
                sText += smFeed

            Case "S97"

            Case "S98"

            Case "S99"
                Return PfunModDocS(sNumber)

        End Select

        If sText <> "" Then
            Return sText
        Else
            Return "Documentation " & sNumber & " for SLQ not found"
        End If

    End Function


    ''' <summary>
    ''' Field names, short names, types and lengths of the SLQ record as its field help
    ''' (modfunSLQFieldDescription) and record display (modfunSLQCreateDisplayRecord) use them:
    ''' fields 6 to 11 are the six Report Codes, named from the company's report code names file
    ''' (six defaults written when it is missing), 21 to 25 the posted balances and 26 to 29 the
    ''' "$" figures calculated from them; field 30 is the ID.
    ''' </summary>
    Friend Sub psubSLQ()
        ' imMaxFields 30 sizes samRecord and saShortFName to indexes 0 through 30. saFName,
        ' saFType and iaFLen get five more slots, 31 through 35, which this routine leaves unset.
        imMaxFields = 30
        ReDim samRecord(0 To imMaxFields)
        ReDim saShortFName(0 To imMaxFields)
        ReDim saFName(0 To imMaxFields + 5)
        ReDim saFType(0 To imMaxFields + 5)
        ReDim iaFLen(0 To imMaxFields + 5)
        ' Slot 0 is not a real field. It gets type "A" and a single-space value.
        saFType(0) = "A"
        samRecord(0) = " "
        psubSLQField(1, "Description", "Desc", "A", 90)
        psubSLQField(2, "Acquired Date", "Acquired", "D", 10)
        psubSLQField(3, "Disposed Date", "Disposed", "D", 10)
        psubSLQField(4, "General Ledger", "GL", "A", 20)
        psubSLQField(5, "Appraised Value", "Appraised", "M", 16)

        ' For company 3 the name ends in "SLQReportCodes3.txt", after the path
        ' ModdataFunGetOurFolderPathAndFileName gives.
        smSLQReportCodeFileName = ModdataFunGetOurFolderPathAndFileName("SLQReportCodes") & imCompanyNumber & ".txt"
        alSLQReportCodeNames = modDataFunReadAnyFile(smSLQReportCodeFileName, "Report Code Names")
        ' Fewer than six names are padded and written back. For example, four stored names gain
        ' "ReportCodeE" and "ReportCodeF", since Chr(65 + 4) is "E", and the file then holds six.
        If alSLQReportCodeNames.Count < 6 Then
            For i As Integer = alSLQReportCodeNames.Count To 5
                alSLQReportCodeNames.Add("ReportCode" & Chr(65 + i))
            Next
            modDatasubSaveAnyFile(smSLQReportCodeFileName, "Report Code Names", alSLQReportCodeNames, True)
        End If
        For i As Integer = 6 To 11
            ' Name i - 6 labels field i, so the first stored name labels field 6. Once trimmed, it
            ' serves as both the full and the short name.
            psubSLQField(i, Trim(CStr(alSLQReportCodeNames(i - 6))), Trim(CStr(alSLQReportCodeNames(i - 6))), "A", 20)
        Next
        ' Four review dates (12, 14, 16, 18), each followed by its reason.
        For i As Integer = 1 To 4
            ' For i = 3, the date goes to field 16 and its reason to field 17, labelled "Review
            ' Date 3" and "Review Reason 3".
            psubSLQField(10 + i * 2, "Review Date " & i, "Review" & i, "D", 10)
            psubSLQField(11 + i * 2, "Review Reason " & i, "Reason" & i, "A", 40)
        Next
        ' Length 0 is what the F99 field listing shows for Notes.
        psubSLQField(20, "Notes", "Notes", "A", 0)
        psubSLQField(21, "Asset", "Asset", "M", 16)
        psubSLQField(22, "Liability", "Liability", "M", 16)
        psubSLQField(23, "Reserve", "Reserve", "M", 16)
        psubSLQField(24, "Income", "Income", "M", 16)
        psubSLQField(25, "Expense", "Expense", "M", 16)
        ' The sum of 26 and 27 is sModSLQNetBoth, "$NetBoth[A+R-L+E-I]"; the "Apprsl" in 28 and
        ' 29 is replaced by the name of a second appraisal.
        psubSLQField(26, "$Net[A+R-L]", "$Net[A+R-L]", "M", 16)
        psubSLQField(27, "$Net[E-I]", "$Net[E-I]", "M", 16)
        psubSLQField(28, "$Apprsl-Asset", "$Apprsl-Asset", "M", 16)
        psubSLQField(29, "$Apprsl-Net[A+R-L]", "$Apprsl-Net[A+R-L]", "M", 16)
        psubSLQField(30, "ID", "ID", "A", 12)
        ' The leading "9" fills index 0, so each field's type piece sits at its own field number,
        ' which F99 reads with Substring(i, 1).
        ModsFieldType = "9"
        For i As Integer = 1 To imMaxFields
            ModsFieldType = ModsFieldType & pfunRTQTypeDigit(saFType(i))
        Next
    End Sub

    ''' <summary>
    ''' Sets one field's entries in the four parallel arrays at index i and resets its record value.
    ''' </summary>
    Private Sub psubSLQField(ByVal i As Integer, ByVal sName As String, ByVal sShortName As String, ByVal sType As String, ByVal iLength As Integer)
        saFName(i) = sName
        saShortFName(i) = sShortName
        saFType(i) = sType
        iaFLen(i) = iLength
        ' Money fields start at "0.00", so a fresh record converts with CDec in
        ' modfunSLQCreateDisplayRecord. That function reads fields 5, 21, 26 and 27 in the
        ' balances block outside any Try. Other types start empty.
        If sType = "M" Then samRecord(i) = "0.00" Else samRecord(i) = ""
    End Sub

End Module
