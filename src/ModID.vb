''' <summary>
''' Keeps an in-memory notes store and a list of record ID numbers for the master file, both held in
''' module-level Friend fields. Notes load into two parallel ArrayLists: the full "ID, cmChar, note"
''' lines and their leading IDs. An ID's index in the ID list is also the index of its line, so get,
''' save and delete must keep both lists in step. Changes stay in memory until
''' modIDsubSaveTheNotesFile writes them, and closing discards them. The ID section builds a sorted
''' list of padded IDs from almRecords, validates a typed ID against such a list, and puts the next
''' free ID into samRecord(30).
''' </summary>
Module ModID

    Friend bmFieldFileNameExists As Boolean = False

    Friend alModIDNotesFile As ArrayList
    Friend almodIDNotesIDList As ArrayList

    Friend alSetupEditAutoPasteFields As ArrayList
    Friend immodIDEditSeveralField As Integer = 0
    Friend bmmodIDAutoPasteGetNext As Boolean = False

    Friend bmmodIDExportNotes As Boolean = False
    Friend bmmodIDDisplayNotesOnSetupEdit As Boolean = False

    Friend smmodIDDonorID As String = ""
    Friend bmmodIDNotesWereSentToReportView As Boolean = False
    Friend smmodIDNotesFileName As String = "NotesMaster..." 'NOTES MASTER
    Friend smmodIDNotesFileDate As String = "Current Notes File"

    Friend bmmodIDNotesIsOpen As Boolean = False
    Friend bmmodIDNotesChanged As Boolean = False

    Friend smmodIDNotesForOneId As String = ""
    Friend bmIDNotesForThisIDChanged As Boolean = False
    Friend bmIDNotesWereChangedInFormNotes As Boolean = False
    Friend bmNotesDoesNotEqualHistoryMonth As Boolean = False


    Friend alModIDNumbers As ArrayList
    Friend bmSetupEditAutoPasteIsActive As Boolean = False
    Friend bmOkayToEditAReportRecord As Boolean = False
    Friend imOkayToEditIDColumn As Integer = 0
    Friend bmEditingAReportRecord As Boolean = False
    Friend smEditingAReportID As String = ""
    Friend bmOkayToEditARecordWasFromHistory As Boolean = False
    Friend bmIamRerunningaReport As Boolean = False
    Friend smIamRerunningIDNumber As String = ""
    Friend bmIWasCalledFromSetUpEdit As Boolean = False
    Friend smIWasCalledFromSetUpEditIDtoEdit As String = ""
    Friend bmWalkingThruFields As Boolean = False
    Friend bmWalkingThruGetPrior As Boolean = False
    ''' <summary>
    ''' Starts at 5, is reset from iaFLen(30) when the ID list is built, then raised to the longest
    ''' ID seen. It sets the number of nines in the ID ceiling, so a length of 5 caps new IDs at
    ''' 99999.
    ''' </summary>
    Friend imodLongestIDLength As Integer = 5

#Region "NOTESFILE"
    ''' <summary>
    ''' Does nothing if the notes are already open. With history on and a 10-character date, the
    ''' first two characters are read as the month and characters 7 to 10 as the year. It then looks
    ''' for the notes file under EOM&lt;year&gt;File&lt;company&gt; in the working folder. Passing
    ''' "C", as the save routine does, is too short for that test, so the current file is loaded.
    ''' </summary>
    Friend Sub modIDsubNotesOpen(sdate As String)
        If bmmodIDNotesIsOpen Then Exit Sub
        bmmodIDNotesChanged = False
        alModIDNotesFile = New ArrayList
        almodIDNotesIDList = New ArrayList
        bmNotesDoesNotEqualHistoryMonth = False
        smmodIDNotesFileDate = "Current Notes File"
        Dim sFileName As String = smmodIDNotesFileName

        If ((Len(sdate) = 10) And (bmCreateHistory)) Then
            Try
                Dim smYear As String = sdate.Substring(6, 4)
                Dim smtest As String = ModForm.qfunGetWorkingFolder(smProgram) & "\EOM" & smYear & "File" & imCompanyNumber
                smtest = smtest & "\" & smYear & sdate.Substring(0, 2) & smmodIDNotesFileName

                If System.IO.File.Exists(smtest) Then
                    sFileName = smtest
                    smmodIDNotesFileDate = modFunGetAlphaFullMonth(sdate) & ", " & smYear & " Notes File"
                Else
                    ' The history month has no notes file, so the current notes file is loaded,
                    ' and this flag records the mismatch.
                    bmNotesDoesNotEqualHistoryMonth = True
                End If
            Catch
                sFileName = smmodIDNotesFileName
                bmNotesDoesNotEqualHistoryMonth = True
            Finally
                If Not (bmCreateHistory) Then bmNotesDoesNotEqualHistoryMonth = False
            End Try
        End If

        Try
            ' If the read throws, the open flag stays False. modIDsubNotesSaveANote then exits
            ' without saving, and the next open call tries again.
            alModIDNotesFile = modDataFunReadAnyFile(sFileName, "Notes")
            If alModIDNotesFile.Count > 0 Then
                For i As Integer = 0 To alModIDNotesFile.Count - 1
                    Dim sArray = Split(alModIDNotesFile(i), cmChar, -1, CompareMethod.Text)
                    ' The first cmChar field is the ID. It goes at the same index as its line,
                    ' which is what keeps the two lists aligned.
                    almodIDNotesIDList.Add(sArray(0))
                Next
            End If
            bmmodIDNotesIsOpen = True
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Finds the ID's index in the ID list and reads the line at that index in the notes list. If
    ''' the first field matches, it returns the second field with [CRLF] turned back into smFeed. It
    ''' returns "" if there is no note or the lists were never created, because the exception is
    ''' caught.
    ''' </summary>
    Friend Function modIDfunNotesGetANote(sID As String) As String
        'use the idnotes file when available
        sID = Trim(sID)
        Dim sValue As String = ""
        Try
            If almodIDNotesIDList.Count > 0 Then
                Dim iPointer As Integer = almodIDNotesIDList.IndexOf(sID)
                If iPointer >= 0 Then
                    Dim sArray = Split(alModIDNotesFile(iPointer), cmChar, -1, CompareMethod.Text)
                    If Trim(sArray(0)) = sID Then
                        If UBound(sArray) > 0 Then sValue = Trim(sArray(1)).Replace("[CRLF]", smFeed)
                    End If
                End If
            End If
        Catch
        End Try
        Return sValue
    End Function

    ''' <summary>
    ''' Opens the current notes file if needed. A non-blank note replaces the line at the ID's index
    ''' or is appended to both lists. A blank note deletes the entry. Only the in-memory lists and
    ''' the changed flag are updated here.
    ''' </summary>
    Friend Sub modIDsubNotesSaveANote(sid As String, sNote As String)
        If Not (bmmodIDNotesIsOpen) Then modIDsubNotesOpen("C")
        If Not (bmmodIDNotesIsOpen) Then Exit Sub
        sid = Trim(sid)
        Dim sValue As String = ""
        Dim iPointer As Integer = -1
        Try
            If almodIDNotesIDList.Count > 0 Then
                iPointer = almodIDNotesIDList.IndexOf(sid)
            End If
            If Not (Trim(sNote) = "") Then
                ' Line breaks are stored as [CRLF] so each note stays on one line of the file.
                ' modIDfunNotesGetANote reverses this.
                sValue = sNote.Replace(smFeed, "[CRLF]")
                bmmodIDNotesChanged = True
                If iPointer >= 0 Then
                    alModIDNotesFile(iPointer) = sid & cmChar & sValue
                Else
                    alModIDNotesFile.Add(sid & cmChar & sValue)
                    almodIDNotesIDList.Add(sid)
                End If

            Else 'NOTES DELETED. REMOVE FROM PLACES
                ' Removing at the same index from both lists keeps ID and line positions matched
                ' for later lookups.
                If iPointer > -1 Then
                    almodIDNotesIDList.RemoveAt(iPointer)
                    alModIDNotesFile.RemoveAt(iPointer)
                    bmmodIDNotesChanged = True
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes to the current notes file name only when the lists were loaded from the current
    ''' notes file, not a history copy. The changed flag is cleared whether or not anything was written.
    ''' </summary>
    Friend Sub modIDsubSaveTheNotesFile()
        If bmmodIDNotesChanged And (smmodIDNotesFileDate = "Current Notes File") Then
            modDatasubSaveAnyFile(smmodIDNotesFileName, "Notes", alModIDNotesFile, True)
        End If
        bmmodIDNotesChanged = False
    End Sub

    ''' <summary>
    ''' Clears both lists and all flags without writing. Call modIDsubSaveTheNotesFile first, or
    ''' pending edits are lost; the next open rereads the file.
    ''' </summary>
    Friend Sub modIDNotesCloseNotes()
        bmmodIDNotesIsOpen = False
        bmmodIDNotesChanged = False
        alModIDNotesFile = New ArrayList
        almodIDNotesIDList = New ArrayList
        smmodIDNotesForOneId = ""
        bmIDNotesForThisIDChanged = False
    End Sub

    Friend Function modIDfunNotesCopyQuestion() As String
        Dim sMsg As String = smFeed
        sMsg = sMsg & "Notes can be copied as a single column cell for each record or the system can create multiple" _
            & " column cells." & smFeed
        sMsg = sMsg & cmItalic & cmFont08 & "(Multiple cells are determined by the presence of a carriage return and line feed (created by the Enter key)." _
            & "  The second of two consecutive carriage return and line feeds is ignored (a cell will not be created)" _
            & " inasmuch as the second represents vertical spacing)" & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Copy Notes for pasting to a single cell." & smFeed
        sMsg = sMsg & "No  = Not a single cell.  Copy for pasting to multiple cells, one cell for each Note." & smFeed
        sMsg = sMsg & smFeed
        Return sMsg
    End Function

    ''' <summary>
    ''' Single-cell mode turns smdiamond into "&gt;" and every line break into a space. Multi-cell
    ''' mode first collapses each pair of breaks to one, then turns the remaining breaks into cmChar
    ''' cell separators. For example, "A", feed, feed, "B" becomes "A", cmChar, "B". Three breaks in
    ''' a row collapse to two, which leaves one empty cell.
    ''' </summary>
    Friend Function modIDfunNotesAsSingleCell(sNote As String, bSingleCell As Boolean) As String
        Dim sValue As String = ""
        If Not (Trim(sNote) = "") Then
            Try
                If bSingleCell Then
                    sValue = sNote.Replace(smdiamond, ">").Replace(smFeed, " ")
                Else
                    Dim sDoubleCR = smFeed & smFeed
                    sValue = sNote.Replace(smdiamond, ">").Replace(sDoubleCR, smFeed)
                    Return sValue.Replace(smFeed, cmChar)
                End If
            Catch
                sValue = "" 'error in setting
            End Try
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Splits on vbCrLf into one entry per printed line. A blank note gives a single " " entry, so
    ''' the caller always gets at least one line.
    ''' </summary>
    Friend Function modIDfunNotesPrintArray(sNotes As String) As ArrayList
        Dim alNote As New ArrayList
        If Trim(sNotes) = "" Then
            alNote.Add(" ")
            Return alNote
        End If
        Try
            Dim sArray() As String = Split(sNotes, vbCrLf, -1, CompareMethod.Text)
            For i As Integer = 0 To UBound(sArray)
                alNote.Add(sArray(i))
            Next
        Catch
            alNote.Add(" ")
        End Try
        Return alNote
    End Function

#End Region

#Region "GetNewIDNumber"
    ''' <summary>
    ''' When bRead is True, the master file is reread first. Record 0 is treated as the default
    ''' record: its ID is forced to "Default" and its list entry is all zeros. Every other record
    ''' adds its padded field 30 to the list. The list is sorted, and its last entry becomes
    ''' LmHighestIDNumber.
    ''' </summary>
    Friend Sub ModIDReadMasterCreateIDCreateList(bRead As Boolean, gpbar As ProgressBar)
        alModIDNumbers = New System.Collections.ArrayList
        Dim bChanged As Boolean = False
        If bRead Then ModForm.qsubReadMasterFileNoDisplay()
        Try
            ' Progress-bar setup errors are ignored here so the list is still built.
            gpbar.Value = 1
            gpbar.Maximum = almRecords.Count()
        Catch
        End Try

        imodLongestIDLength = iaFLen(30)
        Dim dTemp As Double = 0
        For i As Integer = 0 To almRecords.Count - 1
            dTemp += 1
            If dTemp Mod 1000 = 0 Then gpbar.Value = i
            modUnpack(almRecords(i))
            ' A record with too few fields gets one more field holding its index, then is unpacked
            ' again. bChanged makes the master file save once after the loop.
            If UBound(samRecord) < imMaxFields Then
                Dim sRecord As String = almRecords(i)
                sRecord = sRecord & cmChar & i
                almRecords(i) = sRecord
                modUnpack(almRecords(i))
                bChanged = True
            End If
            If i = 0 Then
                alModIDNumbers.Add("000000000000")
                If Not (samRecord(30) = "Default") Then
                    samRecord(30) = "Default"
                    almRecords(i) = modPack()
                End If
            Else
                If Len(samRecord(30)) > imodLongestIDLength Then imodLongestIDLength = Len(samRecord(30))
                alModIDNumbers.Add(modZeroFill((samRecord(30)), 12))
            End If
        Next
        ' The sort compares strings, so the last entry is the highest number only while all
        ' entries have the same width.
        alModIDNumbers.Sort()
        If bChanged Then ModForm.qsubSaveMasterFile(99)
        If alModIDNumbers.Count > 0 Then
            LmHighestIDNumber = alModIDNumbers(alModIDNumbers.Count - 1)
        Else
            LmHighestIDNumber = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns "" for blank input or an error message starting "Entered value:". On success it
    ''' returns the value after CLng, so "007" comes back as "7". The per-character test rejects
    ''' signs and spaces. The Catch covers values too large for Long.
    ''' </summary>
    Friend Function modIDfunTestForValidIDNumber(sIDNumber As String, iLen As Integer, alduplist As ArrayList) As String
        If Trim(sIDNumber) = "" Then Return ""
        Dim smsg As String = "Entered value: " & sIDNumber & smFeed & "Error: "
        If Len(sIDNumber) > iLen Then
            Return smsg & "Exceeds maximum number of " & iLen & " characters." & smFeed
        End If

        For i As Integer = 0 To Len(sIDNumber) - 1
            If (sIDNumber.Substring(i, 1) < "0") Or (sIDNumber.Substring(i, 1) > "9") Then
                Return smsg & "Must be numbers only." & smFeed
            End If
        Next

        Try
            sIDNumber = CLng(sIDNumber)
        Catch
            Return smsg & "Must be numeric only." & smFeed
        End Try

        Dim ilen1 As Integer = Len(CStr(alduplist(0)))
        ' The value is padded to the width of the list's first entry before searching, matching
        ' how the list was built.
        If alduplist.IndexOf(modZeroFill(sIDNumber, ilen1)) >= 0 Then Return smsg & "Already exists." & smFeed
        Return sIDNumber
    End Function

    ''' <summary>
    ''' "N" builds the prompt for a generated ID and "C" the prompt for changing an ID. History and
    ''' additional-reporting warnings are added only when those settings are on. Any other value
    ''' gives just the final line. That line adds, after cmChar, the label, smdot and the ID.
    ''' </summary>
    Friend Function modIDFunIsThisIDOkay(sWhich As String, sID As String) As String
        Dim sMsg As String = smFeed
        Dim sIDName As String = "IDentification number"
        Select Case UCase(sWhich)
            Case "N"
                sMsg = sMsg & "The system has generated the next ID number: " & sID & smFeed
                sMsg = sMsg & "     To accept, press Enter or click/press F4." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "Or change the ID to a different number." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "To have the system automatically assign an ID number and skip this dialog:" & smFeed
                sMsg = sMsg & "     On the top row of the Record Listing screen, click IDNumbers, then Assigned by" & smFeed
                sMsg = sMsg & smFeed
            Case "C"
                sMsg = sMsg & "Current ID number: " & sID & smFeed
                sMsg = sMsg & "Enter a new ID number." & smFeed
                If bmCreateHistory Then
                    sMsg = sMsg & smFeed
                    sMsg = sMsg & "WARNING about History:" & smFeed
                    sMsg = sMsg & "Monthly History files contain records with historical ID numbers." _
                    & "  History files will not be updated with the newly assigned ID number." _
                    & "  Therefore, changing this record's ID number will remove its history (and possibly " _
                    & """swap"" it with a different record should its ID number be changed to this current ID number)." & smFeed
                End If
                If bmAdditionalReporting Then
                    Select Case smAPPU
                        Case "LSQ"
                            sMsg = sMsg & smFeed
                            sMsg = sMsg & "WARNING about Detail loans:" & smFeed
                            sMsg = sMsg & "The Detail loans file points to the ID number." _
                            & "  If the ID number is changed, the Detail loans file may also need to be changed." & smFeed
                        Case Else
                            sMsg = sMsg & smFeed
                            sMsg = sMsg & "Notes file:" & smFeed
                            sMsg = sMsg & "If the record has Notes, they will be switched from the old ID number to the new ID number." _
                            & "  In other words, Notes will be retained for the record." & smFeed
                    End Select
                End If
                sMsg = sMsg & smFeed
        End Select
        sMsg = sMsg & cmChar & sIDName & smdot & sID
        Return sMsg
    End Function

    ''' <summary>
    ''' The next ID is the highest listed ID plus one. Above the ceiling of imodLongestIDLength
    ''' nines, it scans upward from 1 for the first ID not in the list. For example, with length 5
    ''' and highest 99999, the candidate 100000 is too big, so the first gap is used. The ID is
    ''' always written to samRecord(30), but it is added to the list only when bAssignIt is True.
    ''' </summary>
    Friend Sub ModIDAssignNextID(bAssignIt As Boolean)
        Dim bnewid As Boolean = False
        Dim smax As String = "0"
        Try
            smax = alModIDNumbers(alModIDNumbers.Count - 1)
        Catch
            smax = "0"
        End Try

        ' CLng drops the padding, so "000000000042" becomes 42, and the next candidate is 43.
        Dim ltemp As Long = CLng(smax)
        ltemp = ltemp + 1
        Dim smaxRecCounter As String = ""
        For im As Integer = 1 To imodLongestIDLength
            smaxRecCounter = smaxRecCounter & "9"
        Next
        Dim lMaxNumID = CLng(smaxRecCounter)
        If ltemp > lMaxNumID Then 'lMaxNumID reached
            ' The loop runs to one past the ceiling, so when every ID is taken the last pass
            ' reaches the out-of-room message and ends the program.
            For ltemp = 1 To lMaxNumID + 1
                If ltemp > lMaxNumID Then
                    ModForm.qfunMsgBox("No more room for new ID numbers", "Out of ID number", "K", "K", "2")
                    ModForm.bqMustEnd = True
                    ModForm.qsubEnd()
                End If
                Dim sTest As String = ltemp
                If Not (alModIDNumbers.LastIndexOf(modZeroFill(sTest, 12)) >= 0) Then
                    bnewid = True
                    Exit For
                End If
            Next
        End If

        samRecord(30) = ltemp
        If bAssignIt Then
            smax = modZeroFill(ltemp, 12)
            alModIDNumbers.Add(smax)
            ' Sorting is needed only after filling a gap. Otherwise the appended ID is already the
            ' largest, so the list stays in order.
            If bnewid Then alModIDNumbers.Sort()
        End If
    End Sub
#End Region
End Module
