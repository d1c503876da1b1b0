''' <summary>
''' Compares an old and a new list of packed records, matched by the ID in field 30, and writes a
''' readable audit into salPage. It also collects labelled copies of the affected records in
''' almRecords for a later trial balance. ModAuditCompareTheFiles drives the work: it unpacks each
''' record into the shared samRecord array with modUnpack and builds a key list for each file. It
''' then finds IDs only in the old list (-Gone) or only in the new list (+New), and compares field
''' by field the records found in both. pfunModAuditMoney and pfunmodauditnegativeamount read
''' samRecord, so the right record must be unpacked before they run. modAuditSubMessage prints a
''' legend once, on the first field change, using the file names and paths stored at the start of
''' the compare.
''' </summary>
Module ModAuditReport
    ' "P" while a master-file Record Listing (PPQ, DEQ, FXQ, ACR) is open; FormSort and
    ' FormViewDescriptions list that application's fields for it.
    Friend smAppType As String = ""
    'Prepared 9/9/11


    Friend Sub ModAuditCompareTheFiles(ByVal sOldName As String, ByVal OldRec As ArrayList, ByVal sNewName As String, ByVal NewRec As ArrayList, ByVal bWereFiltersUsed As Boolean, ByVal saud1 As String, ByVal saud2 As String)

        Dim i As Integer
        Dim iX As Integer
        Dim lOldID As Long
        Dim lMaxID As Long
        Dim sOldID As String
        ' Counts changed fields across all records in this run. When it reaches 1 the legend is
        ' printed, and if it is still 0 at the end the "identical" message is written.
        Dim lErrLine As Integer = 0
        Dim dcTotalAmt As Decimal
        Dim dcTotalBMT As Decimal
        Dim sOldAmt As String
        Dim sNewAmt As String
        Dim sOldGL As String
        Dim sNewGL As String
        Dim dcBalOldAmt As Decimal
        Dim dcBalNewAmt As Decimal

        ' Names and paths go into module fields because modAuditSubMessage, called from inside the
        ' compare loop, reads them from there.
        sOldFileName = sOldName
        sNewFileName = sNewName
        sAuditPath1 = saud1
        sAuditPath2 = saud2

        ' almRecords starts empty on every call, so trial-balance records from an earlier
        ' comparison are dropped.
        almRecords = New ArrayList

        lOldID = 0
        ' OldKeys and NewKeys stay index-parallel to OldRec and NewRec; the change pass finds a
        ' record by looking up its key's position in these lists.
        OldKeys = New ArrayList
        NewKeys = New ArrayList
        Deleted = New ArrayList
        NewRecords = New ArrayList
        Dim dcPBar As Decimal = 0


        'Gather ID numbers in both files
        Dim dcHits As Integer
        Dim iTop As Integer
        Dim sa As String
        Dim iHandle As Integer
        Dim iHandles As Integer


        dcHits = NewRec.Count
        If dcHits > 0 Then
            ' Progress follows one pattern throughout: qsubPBar(-1, total, caption) starts a bar,
            ' and every 25th item updates it and checks bmCancelPBar. A cancel returns at once and
            ' leaves salPage and almRecords partly filled.
            ModForm.qsubPBar(-1, dcHits, "Creating ID Record Keys in " & sNewFileName)
            iHandles = dcHits - 1
            For iHandle = 0 To iHandles
                dcPBar = dcPBar + 1
                If dcPBar Mod 25 = 0 Then
                    ModForm.qsubPBar(dcPBar, 0, " ")
                    If bmCancelPBar Then Exit Sub
                End If

                modUnpack(NewRec(iHandle))
                ' The key is field 30 run through modZeroFill at width 12. IndexOf and the later
                ' Sort match on this text, so both key lists must be built the same way.
                NewKeys.Add(modZeroFill(samRecord(30), 12))
            Next
            ModForm.qsubPBar(dcHits + 1, 0, " ")
        Else
            ' An empty new list gets one placeholder key. It never produces a +New record, because
            ' that pass requires i < NewRec.Count, which is false when NewRec is empty.
            NewKeys.Add("ZZZZZ") 'nothing in list
        End If


        dcPBar = 0
        'Gather ID numbers in both files
        dcHits = OldRec.Count
        ' The old list gets no placeholder; with zero old records the deleted and change passes do
        ' nothing.
        ModForm.qsubPBar(-1, dcHits, "Creating ID Record Keys in " & sOldFileName)
        iHandles = dcHits - 1
        For iHandle = 0 To iHandles
            dcPBar = dcPBar + 1
            If dcPBar Mod 25 = 0 Then
                ModForm.qsubPBar(dcPBar, 0, " ")
                If bmCancelPBar Then Exit Sub
            End If

            modUnpack(OldRec(iHandle))
            OldKeys.Add(modZeroFill(samRecord(30), 12))
        Next
        ModForm.qsubPBar(dcHits + 1, 0, " ")
        ' Build list of differences

        dcPBar = 0
        'Check for Deleted Records
        'For each oldkey, check to see if it still exists in the newkeys file.  If not, add the ID record LINE to DELETED list
        dcHits = OldKeys.Count
        ModForm.qsubPBar(-1, dcHits, "Comparing Keys for Deleted records")
        ' Walking backwards lets RemoveAt drop items without shifting the indexes still to be
        ' visited. OldRec is the caller's ArrayList object, so these removals also change the
        ' caller's list.
        For i = dcHits - 1 To 0 Step -1
            dcPBar = dcPBar + 1
            If dcPBar Mod 25 = 0 Then
                ModForm.qsubPBar(dcPBar, 0, " ")
                If bmCancelPBar Then Exit Sub
            End If

            sOldID = OldKeys(i)
            ' Assigning the key text to a Long converts it implicitly, so a key that is not
            ' numeric throws here.
            lOldID = sOldID
            If lMaxID < lOldID Then lMaxID = lOldID
            ' IndexOf is a linear search, so this pass costs roughly old count times new count
            ' comparisons.
            If NewKeys.IndexOf(sOldID) < 0 Then
                ' Deleted fills in the reverse of OldRec's order; the -Gone loop later walks it
                ' backwards, so records print in their original order.
                Deleted.Add(OldRec(i))
                ' Removing the key and the record together keeps OldKeys and OldRec parallel.
                ' Afterwards OldKeys holds only IDs that also exist in the new list.
                OldKeys.RemoveAt(i)
                OldRec.RemoveAt(i)
            End If
        Next
        ModForm.qsubPBar(dcHits + 1, 0, " ")

        dcPBar = 0
        'Check for New Records
        'For each newkey, check to see if it existed already in the oldkeys file.  If not, add the ID record LINE to NEW list
        dcHits = NewKeys.Count
        ModForm.qsubPBar(-1, dcHits, "Comparing Keys for New records")
        For i = dcHits - 1 To 0 Step -1
            dcPBar = dcPBar + 1
            If dcPBar Mod 25 = 0 Then
                ModForm.qsubPBar(dcPBar, 0, " ")
                If bmCancelPBar Then Exit Sub
            End If

            sOldID = NewKeys(i)
            ' Only presence is tested, and NewRecords also fills in reverse order, which the +New
            ' loop undoes by walking backwards.
            If OldKeys.IndexOf(sOldID) < 0 And i < NewRec.Count Then NewRecords.Add(NewRec(i))
        Next
        ModForm.qsubPBar(dcHits + 1, 0, " ")

        If OldRec.Count > 0 Then
            Dim sortedOKeys As New ArrayList 'since OldKeys for Deleted loop above had some removed because they are already checked, I've added a second ArrayList to hold the keys in sorted order
            sortedOKeys.AddRange(OldKeys)
            ' Sorting the keys gives ascending ID order for the change report. Each record is then
            ' found again through its position in the unsorted OldKeys.
            sortedOKeys.Sort()
            dcPBar = 0
            'Check for Changes in remaining ID (identical) records between files
            dcHits = OldRec.Count
            ModForm.qsubPBar(-1, dcHits, "Comparing ID Records in each File for field changes")
            For i = 0 To sortedOKeys.Count - 1
                dcPBar = dcPBar + 1
                If dcPBar Mod 25 = 0 Then
                    ModForm.qsubPBar(dcPBar, 0, " ")
                    If bmCancelPBar Then Exit Sub
                End If

                Dim sID As String = sortedOKeys(i)
                Dim iIDindex As Integer = OldKeys.IndexOf(sID)
                If iIDindex >= 0 Then
                    ' Prefixing " " and cmChar shifts every field up one index, so the old record
                    ' uses the same field numbers as samRecord in this loop.
                    Dim samOldFile As String() = Split(" " & cmChar & OldRec(iIDindex), cmChar, , CompareMethod.Text)
                    ' With duplicate IDs, IndexOf returns the first match, so only the first
                    ' occurrence in each list is compared.
                    Dim iNIDindex As Integer = NewKeys.IndexOf(sID)
                    ' This Exit For ends the whole change pass, not just the current record.
                    If iNIDindex < 0 Then Exit For 'this should never happen because of earlier checks
                    Dim sage As String = NewRec(iNIDindex)
                    ' samRecord now holds the new record, which pfunModAuditMoney reads for the
                    ' new GL in field 9.
                    modUnpack(sage)
                    iX = 0
                    iTop = 0
                    Dim bChangeFound As Boolean = False
                    ' Fields 1 to 22 are always checked. When field 6 is "5" in either record,
                    ' fields 24 to 29 are checked too, with 23 skipped below.
                    Dim iMaxLoop As Integer = 22
                    If samRecord(6) = "5" Or samOldFile(6) = "5" Then iMaxLoop = 29
                    For iHandle = 1 To iMaxLoop
                        ' Any Exit For inside this single-pass loop leaves only this loop, so it
                        ' moves on to the next field rather than ending the record.
                        For ii = 1 To 1 'fake for/next loop 1 time for iHandle field.
                            If iHandle = 23 Then Exit For 'skip accumulated AmoType fields

                            Dim sWork As String 'holds calculated amounts for amounts fields
                            Dim sFldType As String = "N" 'add fields to this list as needed for non-"N" types
                            sWork = ""
                            ' Fields whose iaFLen entry is zero are never compared. Values are
                            ' trimmed first, so padding alone does not count as a change.
                            If iaFLen(iHandle) > 0 Then
                                If Trim(samRecord(iHandle)) <> Trim(samOldFile(iHandle)) Then
                                    iX = iX + 1
                                    lErrLine = lErrLine + 1
                                    ' The record header is written once per record, before its
                                    ' first changed field. The legend is written once per run,
                                    ' before the very first changed field.
                                    If iX = 1 Then 'iX is # of changed fields in this record
                                        If lErrLine = 1 Then 'only print this once
                                            modAuditSubMessage()
                                        End If
                                        sa = "L30" & LB & "Changes to ID " & samRecord(30)
                                        sa = sa & LB & "L95" & LB & samRecord(1)
                                        If Trim(samRecord(2)) <> "" Then sa = sa & "\" & samRecord(2)
                                        salPage.Add(sa)
                                        If Trim(samRecord(26)) <> Trim(samOldFile(26)) Then
                                        End If
                                    End If
                                    Dim sf As String = saFName(iHandle)
                                    ' Every changed field gets a code. N is the default; B covers
                                    ' amount, date and similar fields; R covers 13 to 17; G covers
                                    ' GL fields 9 to 11. Fields 24 to 26 become B only when field
                                    ' 6 is "5", and otherwise stay N.
                                    Select Case iHandle
                                        Case 1, 2
                                            sFldType = "N"
                                        Case 3, 4, 5, 6, 7, 8, 12, 18, 19, 20, 21 '18 is B/F,19 is B/T
                                            sFldType = "B"
                                            Select Case iHandle
                                                Case 6
                                                    'ammo/fix may involve multiple fields
                                                Case 7
                                                    'ammo/fix may involve multiple fields
                                                Case 20
                                                    'amount paid, should affect fields elsewhere
                                                Case 4, 5, 19 'amounts
                                                    ' sWork shows the signed change. For example, old
                                                    ' 4.00 and new 5.00, with neither GL ending in "-",
                                                    ' gives +1.
                                                    sWork = pfunModAuditMoney(samOldFile(iHandle), samOldFile(9), samRecord(iHandle))
                                                Case 3, 8, 12, 18, 21 'dates
                                                    ' When field 6 is "3" in either record, a changed
                                                    ' date stays B. Otherwise field 12 is left by the
                                                    ' Exit For after being counted in iX and lErrLine,
                                                    ' and other dates drop to N when modDateYYMM gives
                                                    ' the same result for both.
                                                    If samOldFile(6) <> "3" And samRecord(6) <> "3" Then
                                                        If iHandle = 12 Then
                                                            'could be all inclusive events
                                                            Exit For
                                                        Else
                                                            If modDateYYMM(samOldFile(iHandle)) = modDateYYMM(samRecord(iHandle)) Then sFldType = "N"
                                                        End If
                                                    End If
                                            End Select
                                        Case 13, 14, 15, 16, 17 '13 is desc
                                            sFldType = "R"
                                        Case 9, 10, 11
                                            sFldType = "G"
                                            'a GL that affects the Trial Balance's sub and grand totals is affected regardless of AmoType
                                        Case 24, 25, 26 'various money types
                                            If samOldFile(6) = "5" Or samRecord(6) = "5" Then
                                                sWork = pfunModAuditMoney(samOldFile(iHandle), samOldFile(9), samRecord(iHandle))
                                                sFldType = "B"
                                            End If
                                    End Select
                                    sf = sf & " (" & sFldType & ")"
                                    ' bmChanged is set for any differing field, whatever code it
                                    ' gets.
                                    bmChanged = True
                                    sa = "L30" & LB & "  " & sf
                                    sa = sa & LB & "L40" & LB & " #1= " & samOldFile(iHandle)
                                    sa = sa & LB & "L40" & LB & " #2= " & samRecord(iHandle)
                                    sa = sa & LB & "R18" & LB & sWork
                                    salPage.Add(sa)

                                    ' Only B and G changes send records to almRecords for the
                                    ' trial balance.
                                    If sFldType = "B" Or sFldType = "G" Then
                                        'collect into list
                                        iTop = iTop + 1
                                        bChangeFound = True
                                        ' Later B or G fields of the same record add nothing more.
                                        ' Field 1 was compared first, so the "(-#1)"/"(+#2)"
                                        ' prefix written here is never reported as a change.
                                        If iTop = 1 Then
                                            'only one entry possible per record for both the + and - items
                                            Dim svn As String = "(-#1)" & samOldFile(1)
                                            samOldFile(1) = svn
                                            ' Join rebuilds the old record, and Substring(2)
                                            ' removes the blank element and separator added before
                                            ' Split. modPack then supplies the new side from the
                                            ' relabelled samRecord.
                                            almRecords.Add(Join(samOldFile, cmChar).Substring(2))
                                            svn = "(+#2)" & samRecord(1)
                                            samRecord(1) = svn
                                            almRecords.Add(modPack())

                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next

                    If bChangeFound Then
                        ' A record with a B or G change gets an extra summary line when field 26
                        ' differs. Raising iX makes sure the blank separator line follows.
                        If Trim(samRecord(26)) <> Trim(samOldFile(26)) Then
                            Dim sWork As String = pfunModAuditMoney(samOldFile(26), samOldFile(9), samRecord(26))
                            sa = "L30" & LB & "->" & UCase(saFName(26)) & " CHANGE"
                            sa = sa & LB & "L40" & LB & " #1= " & samOldFile(26)
                            sa = sa & LB & "L40" & LB & " #2= " & samRecord(26)
                            sa = sa & LB & "R18" & LB & sWork
                            salPage.Add(sa)
                            sWork = ""
                            sa = ""
                            iX = iX + 1
                        End If
                    End If
                    If iX > 0 Then salPage.Add(" ")
                End If


            Next
            ModForm.qsubPBar(dcHits + 1, 0, " ")
        End If
        If Deleted.Count > 0 Then
            bmChanged = True
            salPage.Add("")
            salPage.Add("The following records in the " & sOldFileName & " do not exist in the " & sNewFileName & ".")
            salPage.Add("This could be due to:")
            salPage.Add("     - Having been deleted.")
            ' The disposed-record reason is added only when samCompanies(0, 1) is "fxq".
            If samCompanies(0, 1) = "fxq" Then
                salPage.Add("     - Having been disposed.  In " & sNewFileName & ", the record's " & saFName(21) & " contains a date.")
            End If
            salPage.Add("     - If Filters were used, records in the " & sNewFileName & " may not meet the same Filter values.")
            salPage.Add("          (You might want to run the Audit Report again, without Filters)")
            If bmImport Or bmEditUsing Then
                salPage.Add("     - ID numbers having been changed outside of this system by Importing from or Editing records using a spreadsheet.")
            End If
            salPage.Add("These records will be labeled (-Gone) and included on a Trial Balance about to be produced.")
            dcPBar = 0
            dcHits = Deleted.Count
            ModForm.qsubPBar(-1, dcHits, "Adding (-Gone) records to list")
            ' Walking backwards undoes Deleted's reverse filling, so records print in their
            ' original order.
            For i = dcHits - 1 To 0 Step -1
                dcPBar = dcPBar + 1
                If dcPBar Mod 25 = 0 Then
                    ModForm.qsubPBar(dcPBar, 0, " ")
                    If bmCancelPBar Then Exit Sub
                End If

                modUnpack(Deleted(i))
                ' The amount is field 4 with the GL sign rule applied. A blank field 4 makes CDec
                ' throw, because the helper returns the blank or a lone "-".
                Dim sWork As String = pfunmodauditnegativeamount()
                ' dcTotalAmt sums the signed amounts for the "#1 Total" line written after the
                ' loop.
                dcTotalAmt = dcTotalAmt + CDec(sWork)
                sa = "L17" & LB & "ID " & samRecord(30)
                sa = sa & LB & "L80" & LB & saFName(3) & ": " & samRecord(3) & " " & Trim(samRecord(1))
                If Trim(samRecord(2)) <> "" Then sa = sa & "\" & Trim(samRecord(2))
                sa = sa & LB & "R32" & LB & Trim(modFieldRight(CDec(sWork), 18)) & " " & saFName(4)
                salPage.Add(sa)
                'adjust the record to be added into file 4
                sa = samRecord(1)
                ' The "(-Gone)" prefix on field 1 marks this record in almRecords as present only
                ' in file #1.
                samRecord(1) = "(-Gone) " & sa
                almRecords.Add(modPack())
            Next
            sa = "L12" & LB & " "
            sa = sa & LB & "L85" & LB & " "
            sa = sa & LB & "R32" & LB & "#1 Total: " & Trim(modFieldRight(dcTotalAmt, 18)) & " " & saFName(4)
            salPage.Add(sa)
            salPage.Add(" ")
            salPage.Add(" ")
            ModForm.qsubPBar(dcHits + 1, 0, " ")
        End If
        ' This section mirrors the -Gone section, with totals in dcTotalBMT and the "(+New)" label
        ' for records only in file #2.
        If NewRecords.Count > 0 Then
            bmChanged = True
            salPage.Add("")
            salPage.Add("The following records in the " & sNewFileName & " do not exist in the " & sOldFileName & ".")
            salPage.Add("This could be due to:")
            salPage.Add("     - Having been added since then.")
            salPage.Add("     - If Filters were used, records in the " & sOldFileName & " may not meet the same Filter values.")
            salPage.Add("          (You might want to run the Audit Report again, without Filters)")
            If bmImport Or bmEditUsing Then
                salPage.Add("     - ID numbers having been changed outside of this system by Importing from or Editing records using a spreadsheet.")

            End If
            salPage.Add("These records will be labeled (+New) and included on a Trial Balance about to be produced.")
            dcPBar = 0
            dcHits = NewRecords.Count
            ModForm.qsubPBar(-1, dcHits, "Adding (+New) records to list")
            For i = dcHits - 1 To 0 Step -1
                dcPBar = dcPBar + 1
                If dcPBar Mod 25 = 0 Then
                    ModForm.qsubPBar(dcPBar, 0, " ")
                    If bmCancelPBar Then Exit Sub
                End If

                modUnpack(NewRecords(i))
                Dim sWork As String = pfunmodauditnegativeamount()
                ' As above, a blank field 4 makes CDec throw.
                dcTotalBMT = dcTotalBMT + CDec(sWork)
                sa = "L17" & LB & "ID " & samRecord(30)
                sa = sa & LB & "L80" & LB & saFName(3) & ": " & samRecord(3) & " " & Trim(samRecord(1))
                If Trim(samRecord(2)) <> "" Then sa = sa & "\" & Trim(samRecord(2))
                sa = sa & LB & "R32" & LB & Trim(modFieldRight(CDec(sWork), 18)) & " " & saFName(4)
                salPage.Add(sa)
                'adjust the record to be added into file 4
                sa = samRecord(1)
                samRecord(1) = "(+New) " & sa
                almRecords.Add(modPack())
            Next
            sa = "L12" & LB & " "
            sa = sa & LB & "L85" & LB & " "
            sa = sa & LB & "R32" & LB & "#2 Total: " & Trim(modFieldRight(dcTotalBMT, 18)) & " " & saFName(4)
            salPage.Add(sa)
            ModForm.qsubPBar(dcHits + 1, 0, " ")
            salPage.Add(" ")
            salPage.Add(" ")
        End If

        ' The identical message needs no deletions, no additions and no differing field in any
        ' shared record.
        If Deleted.Count = 0 And NewRecords.Count = 0 And lErrLine = 0 Then
            salPage.Add("No changes to field values occurred.  The " & sOldFileName & " and the " & sNewFileName & " are identical.")
        End If

    End Sub
    ''' <summary>
    ''' Returns the signed change from the old to the new amount. An amount is negated when its GL
    ''' (field 9) ends in "-". The old GL comes from sOldGL, the new one from samRecord(9), so
    ''' samRecord must hold the new record. Example: old 4.00 under a GL ending in "-" and new 5.00
    ''' under a GL without it gives 5 - (-4) = +9. A blank amount counts as zero; a non-numeric
    ''' one throws.
    ''' </summary>
    Friend Function pfunModAuditMoney(ByVal sOldAmt As String, ByVal sOldGL As String, ByVal sNewAmt As String) As String
        pfunModAuditMoney = ""
        ' A blank old amount becomes 0 before CDec, so it does not throw.
        Dim dcAdjAmt As Decimal = If(Trim(sOldAmt) = "", 0D, CDec(sOldAmt))
        Dim ilen As Integer = Len(sOldGL)
        ' The length check keeps Substring from getting -1 on an empty GL. The negation happens
        ' only when both nested conditions hold.
        If ilen > 0 Then If sOldGL.Substring(ilen - 1, 1) = "-" Then dcAdjAmt = dcAdjAmt * -1

        Dim dcOAmt As Decimal = If(Trim(sNewAmt) = "", 0D, CDec(sNewAmt))
        ' The new GL comes from samRecord, not from a parameter, so the result depends on which
        ' record was unpacked last.
        ilen = Len(samRecord(9))
        If ilen > 0 Then If samRecord(9).Substring(ilen - 1, 1) = "-" Then dcOAmt = dcOAmt * -1
        dcOAmt = dcOAmt - dcAdjAmt
        pfunModAuditMoney = ""
        ' Only a positive difference gets a "+"; a zero difference gets no sign prefix.
        If dcOAmt > 0 Then
            pfunModAuditMoney = pfunModAuditMoney & "+"
        End If
        pfunModAuditMoney = pfunModAuditMoney & Trim(modFieldRight(dcOAmt, 18))
    End Function
    ''' <summary>
    ''' Returns field 4 as text, with its sign flipped when field 9 ends in "-", so "4.00" becomes
    ''' "-4.00" and "-4.00" becomes "4.00". Reads samRecord, so call it after modUnpack.
    ''' </summary>
    Friend Function pfunmodauditnegativeamount() As String
        pfunmodauditnegativeamount = samRecord(4)
        Dim ilen As Integer = Len(samRecord(9))
        If ilen > 0 Then
            If samRecord(9).Substring(ilen - 1, 1) = "-" Then
                ' A leading minus is removed from the trimmed value, but a minus is added in front
                ' of the untrimmed value. When field 9 does not end in "-", field 4 is returned
                ' untrimmed.
                If Trim(samRecord(4)).StartsWith("-") Then
                    pfunmodauditnegativeamount = Trim(samRecord(4)).Substring(1)
                Else
                    pfunmodauditnegativeamount = "-" & samRecord(4)
                End If
            End If
        End If
    End Function
    Private sOldFileName As String
    Private sNewFileName As String
    ''' <summary>
    ''' These lists are module state, reset at the start of each compare and read only by
    ''' ModAuditCompareTheFiles.
    ''' </summary>
    Private OldKeys As ArrayList
    Private NewKeys As ArrayList
    Private Deleted As ArrayList
    Private NewRecords As ArrayList
    ''' <summary>
    ''' Set at the start of each compare and read only by modAuditSubMessage to show each file's
    ''' last-write time.
    ''' </summary>
    Private sAuditPath1 As String = ""
    Private sAuditPath2 As String = ""

    ''' <summary>
    ''' Called at most once per compare, when lErrLine reaches 1. The wording uses saFName and
    ''' modAmoType, so the labels follow the field names currently loaded.
    ''' </summary>
    Friend Sub modAuditSubMessage()
        salPage.Add("Records with the same ID number in both files were compared to each other.")
        salPage.Add("ID Records in which field values have changed are listed in ascending ID number.  Each field change has a code.")
        salPage.Add("     Change codes:")
        salPage.Add("         (B) = most likely impacted a record's " & saFName(26) & " and other calculation results if full " & modAmoType & " has not been recognized.")
        salPage.Add("         (G) = impacted General Ledger subtotals on the Trial Balance.  The records are no longer grouped within the same account(s).")
        salPage.Add("         (R) = impacted reports that group and subtotal on that field, such as would happen on the " & saFName(13) & " Report if a value changed.")
        salPage.Add("         (N) = not a significant change.  Any MyReports using these fields could be affected.")
        salPage.Add(" ")
        salPage.Add("For records with (B) and/or (G) codes:")
        salPage.Add("   After closing this screen, the system will sort these records from BOTH files and display a General Ledger Trial Balance.")
        salPage.Add("   The same ID number will appear on the Trial twice, usually in consecutive order.  The respective file # will precede each of the two Descriptions.")
        salPage.Add("        (B) code: If " & modAmoType & " is still occurring, " & saFName(26) & " for each record might likely be different.")
        salPage.Add("             It is also possible that " & saFName(26) & " for both is the same even though " & saFName(4) & " has changed.")
        salPage.Add("        (G) code: The two ID numbers will not appear consecutively.")
        salPage.Add("             A general ledger account number has changed between file updates which, if not also recorded to the general ledger,")
        salPage.Add("                  would cause this system's regular Trial Balance Report to be out of agreement with the general ledger.")
        salPage.Add("   The Audit Report's Trial Balance Sub and Grand Totals will represent the NET change between File #1 and File #2 activity:")
        salPage.Add("         (-#1) " & saFName(4) & " and other amounts for a record in this file are considered old, multiplied by -1 to make them negative and thus reduce NET.")
        salPage.Add("              These old amounts will be ""backed out"".")
        salPage.Add("         (+#2) " & saFName(4) & " and other amounts to the same record in this file are considered new and added to NET.")
        salPage.Add("              Example: A record with an old " & saFName(4) & " of 4.00 (becomes -4.00) with new 5.00 yields a NET change to " & saFName(4) & " of 1.00, a reconciliation item.")
        salPage.Add("   At SubTotal levels, the Trial will attempt to mimic New, Delete and Change activity (non-" & modAmoType & ") to the general ledger.")
        salPage.Add(" ")
        salPage.Add("A record found in either file but not the other file is considered a change and the record will be included on the Trial Balance.")
        salPage.Add("   The record will appear on the Trial only once, though, labeled (-Gone) if only in file #1 or (+New) if only in file #2.")
        salPage.Add("         (-Gone) and (+New) amounts will be included within NET Sub and Grand Totals as per their sign.")
        salPage.Add("         They will be grouped together on this report and labeled accordingly, including further information about them.")
        salPage.Add(" ")
        Try
            ' If either timestamp lookup throws, for example on an empty or invalid path, the
            ' exception is swallowed and the whole timestamp line is left out.
            Dim shw As String = "#1 " & sOldFileName & " last update: " & System.IO.File.GetLastWriteTime(sAuditPath1).ToString
            shw = shw & "          #2 " & sNewFileName & " last update: " & System.IO.File.GetLastWriteTime(sAuditPath2).ToString
            salPage.Add(shw)
        Catch ex As Exception
        End Try
        salPage.Add(" ")
        salPage.Add("You may want to print this report for subsequent reference.")
        salPage.Add(" ")
    End Sub
End Module
