''' <summary>
''' Runs batch conversions over the shared record list almRecords, whose first entry is a header row
''' that every record loop skips or copies unchanged. Each record pass follows one cycle: modUnpack
''' loads a record into the shared field array samRecord, fields are edited by position, and modPack
''' rebuilds the record from that array, so packing must happen before the next unpack. Results are
''' either written back into almRecords or collected into a new list and saved through
''' modDatasubSaveAnyFile. Two functions work on journal entries and depend on iAlvoniaFileNumber
''' and shared intercompany lists: one groups entries by account name and adds an offsetting line
''' per group, the other filters records for the current numbered file.
''' </summary>
Module ModLorvilor

    ''' <summary>
    ''' Builds one note line per record after the header and saves them all to smmodIDNotesFileName.
    ''' </summary>
    Friend Sub modsubCreateDummyNotes()

        ' With only the header row there are no records, and no file is written.
        If almRecords.Count > 1 Then
            Dim alNoteName As New ArrayList
            Dim i As Integer
            For i = 1 To almRecords.Count - 1
                modUnpack(almRecords.Item(i))
                Dim sm As String
                ' Field 30 comes first, separated by cmChar, so each note is keyed by it. "[CRLF]"
                ' is literal text in the note, not a line break.
                sm = samRecord(30) & cmChar & "Notes for ID: " & samRecord(30) & "   " & samRecord(1) & "[CRLF]" & "A heck of a whole lot more stuff."
                alNoteName.Add(sm)

            Next i
            ' The note list has no header row, unlike the other saves in this module.
            modDatasubSaveAnyFile(smmodIDNotesFileName, "Notes", alNoteName, True)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites field 9 of each record in place in almRecords, mapping the base code and the suffix
    ''' through two separate fixed tables. Nothing is saved to disk here.
    ''' </summary>
    Friend Sub ModsubDradeRo()
        Dim iSuperIndex As Integer
        For iSuperIndex = 1 To almRecords.Count - 1
            modUnpack(almRecords.Item(iSuperIndex))
            ' Field 9 is expected to hold a base code and a suffix joined by "-". A code without
            ' a dash is treated as having no suffix.
            Dim alTemp As String() = Split(samRecord(9), "-", -1, CompareMethod.Text)

            Dim sSub As String = ""
            ' An empty field 9 splits into one empty element, so it falls to Case Else and the
            ' field is left as it is.
            Select Case alTemp(0)
                Case "520000" 'International 10
                    sSub = "724000"
                Case "520100" 'Head office - New York 10
                    sSub = "719500"
                Case "520200" 'Canada
                    sSub = "703100"
                Case "523000" 'Tri-State FL 10
                    sSub = "720000"
                Case "523200" 'Tri-State 20
                    sSub = "722000"
                Case "523400" 'Tri-State 40
                    sSub = "724000"
                Case "523625" 'Wilmington 25
                    sSub = "735000"
                Case "523700" 'Boston 30
                    sSub = "726000"
                Case "523800" 'Charleston 30
                    sSub = "736000"
                Case "524800" 'Latin America 60
                    sSub = "794000"
                Case "530000" 'Chicago 20
                    sSub = "713000"
                Case "531500", "531700" 'Houston 50
                    sSub = "719000"
                Case "531510" 'Houston 50
                    sSub = "719100"
                Case "532100" 'Los Angeles 20
                    sSub = "716000"
                Case "570000" 'SF/Sacra 60
                    sSub = "760000"
                Case Else
                    sSub = ""
            End Select
            ' Only the base code is kept here, so the old suffix is dropped. For example,
            ' "520000-0040" becomes "724000" and then "724000-1012" below. An unmapped base keeps
            ' the whole old value, and a new suffix then replaces the old suffix.
            If sSub <> "" Then samRecord(9) = sSub

            sSub = ""
            ' The suffix comes from the original split in alTemp, not from the already updated
            ' field. A mapped base with an unmapped suffix, such as "520100-0099", ends as
            ' "719500" with no suffix at all.
            Select Case If(alTemp.Length > 1, alTemp(1), "")
                Case "0040"
                    sSub = "1012"
                Case "0001"
                    sSub = "2030"
                Case "0002"
                    sSub = "2031"
                Case "0003"
                    sSub = "2032"
                Case "0004"
                    sSub = "2033"
                Case "0005"
                    sSub = "2034"
                Case "0012"
                    sSub = "2035"
                Case "0011"
                    sSub = "2036"
                Case "0015"
                    sSub = "2037"
                Case "0013"
                    sSub = "2038"
                Case "0033"
                    sSub = "2096"
                Case "0055"
                    sSub = "**"
                Case "9997"
                    sSub = "2097"
                Case "0051"
                    sSub = "4074"
                Case "0052"
                    sSub = "4075"
                Case Else
                    sSub = ""
            End Select
            ' Re-splitting strips any suffix still present when the base was unmapped, so the new
            ' suffix is never stacked on the old one.
            If sSub <> "" Then samRecord(9) = Split(samRecord(9), "-", -1, CompareMethod.Text)(0) & "-" & sSub

            ' Packing writes the edited samRecord back before the next record is unpacked over it.
            almRecords.Item(iSuperIndex) = modPack()

        Next iSuperIndex
    End Sub

    ''' <summary>
    ''' Reassigns field 7 for records listed in IDs.txt, sets fields 9 and 10 to fixed codes for two
    ''' of the new values, then saves the whole record list, header included, as NewIDs.txt.
    ''' </summary>
    Friend Sub modsubLorvilor()
        Dim aloldID As New ArrayList
        Dim alNewID As New ArrayList
        Dim alTemp As ArrayList = modDataFunReadAnyFile("IDs.txt", "IDs")
        Dim i As Integer
        Dim sPieces As String()
        For i = 0 To alTemp.Count - 1
            ' Each line needs at least two cmChar-separated pieces. Old and new IDs stay paired by
            ' position in the two lists.
            sPieces = Split(alTemp(i), cmChar, -1, CompareMethod.Text)
            aloldID.Add(Trim(sPieces(0)))
            alNewID.Add(Trim(sPieces(1)))
        Next i

        Dim alIDs As New ArrayList
        alIDs.Add(almRecords(0))

        For i = 1 To almRecords.Count - 1
            modUnpack(almRecords.Item(i))
            Dim sThisID As String = samRecord(30)

            ' IndexOf is an exact, case-sensitive match of the untrimmed field 30 against the
            ' trimmed file values. When old IDs are duplicated, the first line wins.
            Dim iLoc As Integer = aloldID.IndexOf(samRecord(30))
            Dim sold As String = If(iLoc >= 0, CStr(aloldID(iLoc)), "")
            Dim ssalv As String = If(iLoc >= 0, CStr(alNewID(iLoc)), "")
            ' AndAlso stops at the first failing test, so CDec runs on field 26 only for listed
            ' records whose field 1 lacks the fixed text, and field 26 must then be numeric. Only
            ' records whose field 7 is exactly "84" change.
            If iLoc >= 0 AndAlso InStr(UCase(samRecord(1)), ("MASISA")) = 0 AndAlso CDec(samRecord(26)) <> 0 AndAlso samRecord(7) = "84" Then
                samRecord(7) = alNewID(iLoc)

                Select Case (samRecord(7))
                    Case "60"
                        ' A dash in field 9 is kept as a trailing dash with an empty suffix, and
                        ' any old suffix text is dropped. Other new values leave fields 9 and 10
                        ' alone.
                        If InStr(samRecord(9), "-") = 0 Then
                            samRecord(9) = "8300320"
                            samRecord(10) = "1762155"
                        Else
                            samRecord(9) = "8300320-"
                            samRecord(10) = "1762155"
                        End If
                    Case "120"
                        If InStr(samRecord(9), "-") = 0 Then
                            samRecord(9) = "8300322"
                            samRecord(10) = "1762157"
                        Else
                            samRecord(9) = "8300322-"
                            samRecord(10) = "1762157"
                        End If
                End Select
                ' Only changed records are repacked; the rest stay as they were in almRecords.
                almRecords.Item(i) = modPack()
            End If
        Next i
        modDatasubSaveAnyFile("NewIDs.txt", "New ids", almRecords, True)
    End Sub

    ''' <summary>
    ''' Replaces account codes in fields 9 to 11 using two parallel lists read from smAPPU: the line
    ''' at a position in GLold.txt maps to the line at the same position in GLnew.txt.
    ''' </summary>
    Friend Sub modsubEvvibex()
        ' load up files
        Dim aloldGLID As New ArrayList
        aloldGLID = modDataFunReadAnyFile(smAPPU & "GLold.txt", "IDs")
        Dim alNewGLID As New ArrayList
        alNewGLID = modDataFunReadAnyFile(smAPPU & "GLnew.txt", "IDs")

        Dim alIDs As New ArrayList
        alIDs.Add(almRecords(0))

        Dim i As Integer
        For i = 1 To almRecords.Count - 1
            modUnpack(almRecords.Item(i))
            Dim iLoc As Integer = -1
            For j As Integer = 9 To 11
                Dim sGL As String = Trim(samRecord(j))
                If sGL <> "" Then
                    ' Old list entries are compared untrimmed, so a stray space in GLold.txt
                    ' prevents a match. GLnew.txt must have at least as many lines as the matched
                    ' position.
                    iLoc = aloldGLID.IndexOf(sGL)
                    If iLoc > -1 Then
                        samRecord(j) = Trim(alNewGLID(iLoc))
                    End If
                End If
            Next
            ' Every record is repacked into almRecords, so the changes persist in memory as well
            ' as in the saved file.
            almRecords.Item(i) = modPack()

        Next i
        modDatasubSaveAnyFile(smAPPU & "NewIDs.txt", "New ids", almRecords, True)

    End Sub

    ''' <summary>
    ''' Resets terms for records whose field 11 contains any of three codes and whose field 26 is
    ''' positive, building a new list instead of editing almRecords.
    ''' </summary>
    Friend Sub modsubNancy()
        Dim alIDs As New ArrayList
        alIDs.Add(almRecords.Item(0))

        Dim i As Integer
        For i = 1 To almRecords.Count - 1
            modUnpack(almRecords.Item(i))
            Dim sole As String = samRecord(11)
            ' InStr matches anywhere in the field, so a longer code that contains one of these
            ' digit runs also qualifies.
            If InStr(sole, "1651") > 0 Or InStr(sole, "1657") > 0 Or InStr(sole, "1658") > 0 Then
                Dim iFun As Integer
                iFun = 48

                ' CDec requires field 26 to be numeric for every record that passed the code test.
                If CDec(samRecord(26)) > 0 Then
                    samRecord(18) = "07/01/2008"
                    samRecord(19) = samRecord(26)
                    ' The term starts from field 28, converted implicitly to Integer.
                    Dim iOrig As Integer = samRecord(28)
                    ' When field 7 is zero, the term is instead 36 minus the span from the field 3
                    ' date to the fixed start date, in the unit selected by the last argument 1.
                    ' For example, a span of 10 gives 26, which becomes 74 after iFun is added.
                    If CInt(samRecord(7)) = 0 Then
                        iOrig = modCalcTime(modGetDate(samRecord(3), True), modGetDate("07/01/2008", True), 1)
                        iOrig = 36 - iOrig
                    End If

                    iOrig += iFun
                    samRecord(20) = Format(iOrig, "#0")
                    ' Field 12 becomes the fixed start date advanced by the whole term in the same
                    ' unit, written in month/day/year form.
                    Dim dd As Date = modAddTime(modGetDate("07/01/2008", True), iOrig, 1)
                    samRecord(12) = ChangeDateToMDY(dd)

                End If
            End If
            ' Every record is added, changed or not, so the saved file keeps the full record set.
            alIDs.Add(modPack())
        Next i
        modDatasubSaveAnyFile(smAPPU & "NewIDs.txt", "New ids", alIDs, True)
    End Sub

    ''' <summary>
    ''' Moves field 13 into field 9 as a dash suffix and clears field 13. For example, field 9
    ''' "724000" with field 13 "A" becomes "724000-A". A blank field 13 leaves the record unchanged.
    ''' </summary>
    Friend Sub modsubdavid()
        Dim alIDs As New ArrayList
        alIDs.Add(almRecords.Item(0))

        Dim alNoteName As New ArrayList
        alNoteName.Add(almRecords.Item(0))

        For i = 1 To almRecords.Count - 1
            modUnpack(almRecords.Item(i))
            Dim smsource As String = samRecord(13)
            If Trim(smsource) <> "" Then
                ' Field 13 is appended untrimmed, and a field 9 that already has a suffix gains a
                ' second dash part.
                samRecord(9) &= "-" & smsource
                samRecord(13) = ""
            End If
            alIDs.Add(modPack())
        Next i

        modDatasubSaveAnyFile(smAPPU & "NewFXQIDs.txt", "New ids", alIDs, True)

    End Sub

    ''' <summary>
    ''' Turns almJVArray into runs of entries by account name, each followed by an offsetting line.
    ''' For file 1 it then records intercompany descriptions; for later files it narrows the result
    ''' to one intercompany description.
    ''' </summary>
    Friend Function modfunALVONIA() As ArrayList
        ' An empty input is returned as the same list object, not a copy.
        If almJVArray.Count = 0 Then
            'do nothing

            Return almJVArray
        End If

        'first load up an arraylist of sublist
        Dim alAlvoniaSubNames As New ArrayList
        Dim alAlvoniaout As New ArrayList

        Dim dmAmount As Decimal
        dmAmount = 0

        Dim i As Integer = 0
        Dim smNewSub As String = ""
        Dim smprevnumber As String
        Dim smprevdescription As String

        For i = 0 To almJVArray.Count - 1
            modsubAllocateUnpackJVArray(almJVArray.Item(i))
            If smJournalMisc <> "DELETE ME" Then
                ' Each kept entry is stored as its name plus its index in almJVArray, so the
                ' second pass can unpack the original entry again. Entries marked DELETE ME are
                ' left out of the output entirely.
                alAlvoniaSubNames.Add(smJVGLName & cmChar & i)
            End If
        Next
        smprevnumber = ""
        smprevdescription = ""

        ' Groups are runs of equal names in input order. A name that appears again later starts a
        ' separate group with its own offset line.
        For i = 0 To alAlvoniaSubNames.Count - 1
            Dim sPieces As String() = Split(alAlvoniaSubNames.Item(i), cmChar, -1, CompareMethod.Text)
            Dim smCurrent As String = sPieces(0)
            If i = 0 Then
                smNewSub = sPieces(0)
            End If

            ' A name change closes the previous group by negating its running total. Debits of 100
            ' and credits of 30 total 70, which becomes -70 and is written as a credit of 70.
            If smNewSub <> sPieces(0) Then
                ' The closing line takes the account number of the group's last entry and, as its
                ' description, that entry's misc field.
                smJVGLNumber = smprevnumber
                smJVGLName = ""
                smJournalDescription = smprevdescription

                dmAmount *= -1
                If dmAmount < 0 Then
                    smJournalDorC = "C"
                    dmAmount *= -1
                Else
                    smJournalDorC = "D"
                End If
                dmJournalAmount = dmAmount
                dmAmount = 0
                smJournalMisc = ""
                smJVGLName = ""

                alAlvoniaout.Add(modfunAllocatePackJVArray(smJVGLNumber, smJVGLName,
             smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc))
                'reset the new subtotal
                smNewSub = sPieces(0)
            End If
            ' This is always true here, because a name change has just reset smNewSub. Each entry
            ' is copied out with a blank name and added to the running total, with credits
            ' subtracted.
            If smNewSub = sPieces(0) Then 'sums up the amount
                Dim iLoc As Integer = sPieces(1)
                modsubAllocateUnpackJVArray(almJVArray.Item(iLoc))
                If smJournalDorC = "C" Then
                    dmAmount -= dmJournalAmount
                Else
                    dmAmount += dmJournalAmount
                End If
                smJVGLName = ""

                alAlvoniaout.Add(modfunAllocatePackJVArray(smJVGLNumber, smJVGLName,
             smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc))

                smprevnumber = smJVGLNumber
                smprevdescription = smJournalMisc
            End If
            ' After the last entry, the final group is closed the same way, so each group gets
            ' exactly one offset line. If every entry was marked DELETE ME, the loop never runs
            ' and the result is empty.
            If i = alAlvoniaSubNames.Count - 1 Then
                smJVGLNumber = smprevnumber
                smJVGLName = ""
                smJournalDescription = smprevdescription

                dmAmount *= -1
                If dmAmount < 0 Then
                    smJournalDorC = "C"
                    dmAmount *= -1
                Else
                    smJournalDorC = "D"
                End If
                dmJournalAmount = dmAmount
                dmAmount = 0
                smJournalMisc = ""
                smJVGLName = ""

                alAlvoniaout.Add(modfunAllocatePackJVArray(smJVGLNumber, smJVGLName,
             smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc))
                'reset the new subtotal
                If i = alAlvoniaSubNames.Count - 1 Then Exit For
                smNewSub = sPieces(0)
            End If
        Next i

        ' For the first file, descriptions found in the full intercompany list are collected once
        ' each into the rerun list.
        If iAlvoniaFileNumber = 1 Then
            For i = 0 To alAlvoniaout.Count - 1
                modsubAllocateUnpackJVArray(alAlvoniaout.Item(i))
                If sAlvoniaAllIntercompanyNames.IndexOf(smJournalDescription) >= 0 Then
                    If sAlvoniaIntercompanyReruns.IndexOf(smJournalDescription) < 0 Then
                        sAlvoniaIntercompanyReruns.Add(smJournalDescription)
                    End If
                End If
            Next i
        End If

        'check if smJournaldescription is the same as alvoniaIntercompanyname
        'if so make a journalvoucher out of this
        If iAlvoniaFileNumber > 1 Then
            ' For later files, only entries whose description equals sAlvoniaIntercompanyName are
            ' kept, and their net amount is offset by one line to a fixed account. Finding none
            ' empties the result and sets bmCancelPBar.
            If alAlvoniaout.Count > 0 Then
                Dim alTemp As New ArrayList
                Dim dmTotal As Double = 0
                For i = 0 To alAlvoniaout.Count - 1
                    modsubAllocateUnpackJVArray(alAlvoniaout.Item(i))
                    If smJournalDescription = sAlvoniaIntercompanyName Then
                        alTemp.Add(alAlvoniaout.Item(i))
                        If smJournalDorC = "D" Then
                            dmTotal += dmJournalAmount
                        Else
                            dmTotal -= dmJournalAmount
                        End If
                    End If
                Next i
                If alTemp.Count = 0 Then
                    alAlvoniaout = New ArrayList
                    bmCancelPBar = True
                Else
                    'make a jv for this.
                    smJVGLNumber = "21700 · Alvonia Williams, Inc."
                    smJVGLName = "Alvonia Williams"
                    smJournalDescription = sAlvoniaIntercompanyName
                    ' As above, a net debit total becomes a credit line and a net credit total
                    ' becomes a debit line, always with a positive amount.
                    dmTotal *= -1
                    If dmTotal < 0 Then
                        smJournalDorC = "C"
                        dmTotal *= -1
                    Else
                        smJournalDorC = "D"
                    End If
                    dmJournalAmount = dmTotal
                    dmAmount = 0
                    smJournalMisc = ""
                    smJVGLName = ""

                    alTemp.Add(modfunAllocatePackJVArray(smJVGLNumber, smJVGLName,
             smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc))
                    alAlvoniaout = New ArrayList
                    alAlvoniaout.AddRange(alTemp)

                End If
            End If
        End If

        Return alAlvoniaout
    End Function

    ''' <summary>
    ''' Chooses which records in alin go into the current numbered file, using alFASBErrors as a
    ''' list of names indexed by file number minus one. alFASBErrors is replaced with an empty list
    ''' on every path, so it must be refilled before the next call.
    ''' </summary>
    Friend Function modfunALVONIAcreatefile(ByVal alin As ArrayList) As ArrayList
        Dim alout As New ArrayList
        'create a file of all allocations for this l/l
        'in universe file.

        If (iAlvoniaFileNumber < 1) Or (iAlvoniaFileNumber > alFASBErrors.Count) Then
            alFASBErrors = New ArrayList
            Return alout
        End If
        ' File 1 takes every record unchanged.
        If iAlvoniaFileNumber = 1 Then
            alFASBErrors = New System.Collections.ArrayList
            Return alin
        End If

        Dim i As Integer = 0
        For i = 0 To alin.Count - 1
            modUnpack(alin.Item(i))

            Dim smll As String = Trim(UCase(samRecord(10)))

            Dim iloc As Integer
            Dim isave As Boolean = True
            Select Case iAlvoniaFileNumber
                Case 1
                    'nothing
                Case Else
                    ' A record is kept when its field 10 equals list entry n-1, with both sides
                    ' trimmed and compared in upper case. With file 3, for example, entry 2
                    ' decides.
                    If Trim(UCase(alFASBErrors.Item(iAlvoniaFileNumber - 1))) <> smll Then isave = False
            End Select
            If isave = True Then alout.Add(modPack())
        Next i

        If alout.Count > 0 Then
            ' The trimmed entry, in its original case, becomes the intercompany name that
            ' modfunALVONIA filters on, but only when at least one record matched.
            sAlvoniaIntercompanyName = Trim(alFASBErrors.Item(iAlvoniaFileNumber - 1))
        End If
        alFASBErrors = New ArrayList
        Return alout
    End Function

End Module
