' Runs one import-and-calculate pass over bond deferral records and collects the results in
' moddata.almRecords. It loads the import file, or in future mode the History file named by the
' save path in its place, together with the prior History file and a General Ledger mapping table.
' Each input row is worked in the shared moddata.samRecord array, which modUnpack fills and
' modPack writes back. The row is matched by upper-cased ID to History, given GL accounts and
' checked for changed critical fields, which may add a reversal record, before ModFASBbondAmortize
' supplies its amounts. History records left unmatched are then finalized or counted and reported.
' Messages build up in ModFASB.alFASBErrors, and moddata.bmCancelPBar is checked between steps so
' a cancel from the progress dialog stops the run.
Option Strict Off
Option Explicit On

Module ModFASBbondCommon
    ''' <summary>
    ''' Shared For counter for the History, GL and import loops. It is kept at module level because
    ''' the value it holds after the import loop decides, after the While block, whether the
    ''' unmatched-History check runs.
    ''' </summary>
    Private iUnpackLoop As Integer = 0
    ''' <summary>
    ''' Set to 1 for an import file, raised to 2 when the import file name contains "XLS", and set
    ''' to 0 in future mode.
    ''' </summary>
    Private ibumper As Integer = 1

    ''' <summary>
    ''' sReadHistoryFileName is the prior History path, and its file name must begin with a
    ''' four-digit year and a two-digit month. In future mode sSaveHistoryFullPathFileName is read
    ''' as the input instead and is then cleared. fReport is handed only to the file reader.
    ''' </summary>
    Friend Sub modsubFASBbondCommon(ByVal fReport As System.Windows.Forms.Form, ByVal sSaveHistoryFullPathFileName As String, ByVal sReadHistoryFileName As String, ByVal sCalcThruDate As String, ByVal bfuture As Boolean)
        ModFASB.sFASBCalcThruDate = sCalcThruDate
        ' Module fields keep their values between calls, so both are reset before every run.
        iUnpackLoop = 0
        ibumper = 1
        ' Client parameters are loaded here and loaded again before each import record in the main
        ' loop.
        ModFASBClients.psubFASBGetClientParameters()
        Dim dMaturityDate As String = ""
        moddata.bmCancelPBar = False
        Dim bLoop As Boolean = False
        Dim alImportArrayList = New ArrayList
        Dim alImportCheckForDups = New ArrayList
        moddata.almRecords = New ArrayList
        ' alHistoryArrayList and alHistoryArrayListAcctNumbers are parallel: index n of the key
        ' list is the ID of history record n. They must always be added to and removed from
        ' together, or the lookups and the later unpacking by index go out of step.
        Dim alHistoryArrayList = New ArrayList
        Dim alHistoryArrayListAcctNumbers = New ArrayList
        ' alMatchGLtableFromArrayList holds the lookup keys and alMatchGLtableToArrayList2 the GL
        ' numbers at the same index. alMatchGLtableToArrayList1 keeps the raw table rows.
        Dim alMatchGLtableFromArrayList = New ArrayList
        Dim alMatchGLtableToArrayList1 = New ArrayList
        Dim alMatchGLtableToArrayList2 = New ArrayList
        Dim alGLarrayList = New ArrayList

        Dim imRecsProc As Decimal = 0
        Dim saHsyRecOld As String()
        Dim saGL As String()
        Dim imLoop As Integer = 0
        Dim smDebitCredit As String
        Dim smDebitCreditGL As String
        Dim imFaultyRecsTot As Decimal = 0
        Dim imFaultyRecsCount As Integer = 0
        ' Receives whole batches of output records whenever almRecords reaches its batch size, and
        ' is merged back after the loop.
        Dim alSavedCalcedRecs As New ArrayList
        Dim iFaultyRecs As Decimal = 0
        Dim iFaultyRecsCount As Decimal = 0
        Dim imZeroBalCount As Integer = 0
        Dim imZeroBalTot As Decimal = 0
        Dim sOutString As String
        Dim sDefaultGaapAmortMethod As String
        Dim dRate As Double
        Dim bEIchange As Boolean
        Dim dOldParDef As Double
        Dim bImportRecordOK As Boolean
        Dim sEIRchange As String
        Dim sEIRchangeNew As String
        Dim saAmort As String()
        Dim dFutureClosedAmortToDate As Double
        Dim ddunamort As Double
        Dim dDeferralReductionThisPeriod As Double
        Dim dFutureClosedAmort As Double
        Dim dDeferral As Double
        Dim alAmortReturned As ArrayList
        Dim sAmortBeginDate As String
        Dim alFinalZeros As New ArrayList
        Dim alAmortArr As ArrayList
        Dim sDateCurrentForAmortCalc As String
        Dim imImportedOkCount As Integer = 0

        ' The loop body runs at most once, because every path ends in Return, Exit While or bLoop
        ' = True at the bottom. The While only serves as a block that cancellation checks can
        ' leave with Exit While.
        While bLoop = False

            If bfuture = False Then
                If System.IO.File.Exists(ModFASB.sFASBImportFileName) Then
                    moddata.ModForm.qsubPBar(-1, 100, "Reading Import File ....")
                    Dim rOpenAFile As New ClassOpenAFile
                    moddata.bmCancelPBar = False
                    ' Reads the worksheet "Sheet1" of the import file. moddata.bmCancelPBar is
                    ' cleared first so that only a cancel during this read is seen.
                    alImportArrayList = rOpenAFile.ClassOpenAFileReadAFile(fReport, ModFASB.sFASBImportFileName, "", "Sheet1", False, False)

                    ' A cancelled read discards whatever was loaded. Leaving the While with
                    ' bmCancelPBar set also skips the History verification after the loop.
                    If moddata.bmCancelPBar Then
                        alImportArrayList = New ArrayList
                        bLoop = moddata.bmCancelPBar
                        If bLoop Then Exit While
                    End If
                    ' On a read error the returned list is taken as error text and copied into the
                    ' error list. Return then skips the cleanup at the end of the method.
                    If moddata.imError > 0 Then
                        ModFASB.alFASBErrors.AddRange(CType(alImportArrayList, ICollection))
                        bLoop = True
                        Return
                    End If
                    ibumper = 1
                    ' InStr on the upper-cased name matches "XLS" anywhere in the path, so ".xlsx"
                    ' counts too.
                    If InStr(UCase(ModFASB.sFASBImportFileName), "XLS") > 0 Then
                        ibumper += 1
                    End If
                    moddata.ModForm.qsubPBar(101, 0, "")
                Else
                    ModFASB.alFASBErrors.Add("ErrorCode 001: Import File " & ModFASB.sFASBImportFileName & " does not exist.")
                    Return
                End If
            Else
                ' Future mode swaps the paths so the file that would be saved becomes the input,
                ' and clears the save path. The same rows are loaded as both the import list and
                ' the History list, so each record normally finds its own entry as its History
                ' match.
                sReadHistoryFileName = sSaveHistoryFullPathFileName
                sSaveHistoryFullPathFileName = ""
                ibumper = 0
                moddata.ModForm.qsubPBar(-1, 100, "Reading History ....")
                alImportArrayList = New ArrayList
                alImportArrayList = moddata.modDataFunReadAnyFile(sReadHistoryFileName, "Prior History File")
                alHistoryArrayList = New ArrayList
                If alImportArrayList.Count > 0 Then alHistoryArrayList.AddRange(CType(alImportArrayList, ICollection))
            End If
            bLoop = moddata.bmCancelPBar
            ' The message names the import file even in future mode, where the rows came from the
            ' History file.
            If alImportArrayList.Count = 0 Then
                ModFASB.alFASBErrors.Add("ErrorCode 002: Import File " & ModFASB.sFASBImportFileName & " contains zero records.")
                Return
            End If

            If Not bfuture AndAlso Trim(sReadHistoryFileName) <> "" Then
                moddata.ModForm.qsubPBar(-1, 100, "Reading History records ....")
                alHistoryArrayList = moddata.modDataFunReadAnyFile(sReadHistoryFileName, "Prior History File")
                moddata.ModForm.qsubPBar(101, 0, "")
                bLoop = moddata.bmCancelPBar
            End If
            '
            '
            If Trim(sReadHistoryFileName) <> "" Then
                dMaturityDate = ""
                Try

                    Dim sNameArr() As String
                    Dim iUBound As Integer
                    Dim tfile As String

                    ' Only the last segment after "\" is parsed, so folder names never affect the
                    ' date.
                    sNameArr = Split(sReadHistoryFileName, "\", , CompareMethod.Text)
                    iUBound = UBound(sNameArr)
                    tfile = sNameArr(iUBound)
                    dMaturityDate = moddata.ChangeDateToMDY(moddata.modAddTime(moddata.modGetDate(tfile.Substring(4, 2) & "/01/" & tfile.Substring(0, 4), True), 1, 1))

                Catch

                    ModFASB.alFASBErrors.Add("History File has invalid date in its name: " & sReadHistoryFileName)
                    Return


                End Try
            End If
            ' Builds the ID key list that import records are matched against. History records
            ' whose type field 6 contains "R" are reversal records. They get cmChar as a
            ' placeholder key, which keeps the lists aligned and lets the verification loop skip
            ' them.
            If alHistoryArrayList.Count > 0 Then
                moddata.ModForm.qsubPBar(-1, alHistoryArrayList.Count, "Creating History Key File.")
                imRecsProc = 0
                For iUnpackLoop = 0 To alHistoryArrayList.Count - 1
                    imRecsProc = imRecsProc + 1
                    ' Progress is reported every 25 records, and a cancel seen there leaves the
                    ' While at once.
                    If imRecsProc Mod 25 = 0 Then
                        moddata.ModForm.qsubPBar(imRecsProc, 0, " ")
                        bLoop = moddata.bmCancelPBar
                        If bLoop Then Exit While
                    End If
                    moddata.modUnpack(CStr(alHistoryArrayList.Item(iUnpackLoop)))
                    If InStr(UCase(moddata.samRecord(6)), "R") = 0 Then
                        alHistoryArrayListAcctNumbers.Add(UCase(moddata.samRecord(30)))
                    Else
                        alHistoryArrayListAcctNumbers.Add(cmChar)
                    End If
                Next
                moddata.ModForm.qsubPBar(alHistoryArrayList.Count + 2, 0, "")

            End If
            bLoop = moddata.bmCancelPBar
            '
            '
            moddata.ModForm.qsubPBar(-1, 100, "Importing General Ledger Table ....")
            ' Each GL table row is split on cmChar. Field 0 is the lookup key (type code plus "D"
            ' or "C", optionally followed by a GL code), field 1 is the GL number and field 2 is
            ' its name.
            alMatchGLtableToArrayList1 = moddata.modDataFunReadAnyFile(ModFASB.sFASBGLTableName, "Import GL Numbers")
            If alMatchGLtableToArrayList1.Count > 0 Then
                moddata.ModForm.qsubPBar(30, 0, " ")
                bLoop = moddata.bmCancelPBar
                If bLoop Then Exit While

                For iUnpackLoop = 0 To alMatchGLtableToArrayList1.Count - 1

                    Try

                        saGL = Split(alMatchGLtableToArrayList1.Item(iUnpackLoop), cmChar, , CompareMethod.Text)
                        ' Rows with fewer than three fields are ignored, and so is any row whose
                        ' item cannot be split.
                        If UBound(saGL) >= 2 Then
                            alMatchGLtableFromArrayList.Add(saGL(0))
                            alMatchGLtableToArrayList2.Add(saGL(1))
                            alGLarrayList.Add(saGL(1) & cmChar & saGL(2))
                        End If
                    Catch
                        'do nothing
                    End Try

                Next

                moddata.ModForm.qsubPBar(60, 0, " ")
                bLoop = moddata.bmCancelPBar
                If alGLarrayList.Count > 0 Then
                    ' The GL number and name pairs are saved to the path held in samCompanies(0,
                    ' 9), replacing that file's contents.
                    moddata.modDatasubSaveAnyFile(samCompanies(0, 9), "General Ledger Names", alGLarrayList, True)
                End If
            End If
            moddata.ModForm.qsubPBar(102, 0, "")
            '
            '
            bLoop = moddata.bmCancelPBar
            imRecsProc = 0
            sOutString = "Calculating"

            '1.Read all input records and remove all existing History records from 
            ' input records

            '2.Create amortization table using prior History file as input
            '   If no History is input then use Import file as input

            '3.Compare History records to same prior History record.  Use prior History record.
            '   If changes are found then generate a General Ledger reversal record,
            '   mark previous similar record as "Reversed", set New Amort amt = 0.00, state reversal,

            '4.Generate a record for all input records otherwise use History records.
            If alHistoryArrayListAcctNumbers.Count > 0 Then
                ' Builds a progress caption such as "Calculating and comparing history for 120
                ' records".
                sOutString &= " and comparing history for"
            End If
            sOutString = sOutString & " " & CStr(alImportArrayList.Count) & " records"
            moddata.ModForm.qsubPBar(-1, alImportArrayList.Count + 2, sOutString)
            '
            '
            bLoop = moddata.bmCancelPBar
            If bLoop Then Exit While
            bEIchange = False
            If Not bfuture Then
                ' The raw import rows are replaced by what ModFASBbondImportTable returns.
                ' Future-mode input is already in History record form and skips this step.
                alImportArrayList = ModFASBbondImportTable.modFASBbondImportTableCreate(alImportArrayList)
            End If
            bLoop = moddata.bmCancelPBar
            ' An empty result from the import table step ends the run with no message of its own.
            If alImportArrayList.Count = 0 Then bLoop = True
            If bLoop Then Exit While
            sOutString = "Calculating."
            If ModCustomer.bEOM Then
                sOutString = sOutString & " A delay may occur while opening Excel plus Analysis Pak ...."
            End If
            moddata.ModForm.qsubPBar(-1, alImportArrayList.Count, sOutString)

            ' Main loop: each input row produces at most one calculated output record, plus a
            ' reversal record when its critical fields changed.
            For iUnpackLoop = 0 To alImportArrayList.Count - 1

                psubFASBGetClientParameters()

                ' bEIchange ends up True only when the record was written out, or when a
                ' future-mode reversal record was deliberately skipped. If it is still False after
                ' the one-pass loop, the record was rejected and its amounts go into the faulty
                ' totals.
                bEIchange = False
                Dim iRecPass As Integer = 0
                ' This loop runs exactly once. It exists so that Exit For can abandon the current
                ' record and move on to the next one.
                For iRecPass = 1 To 1
                    imRecsProc = imRecsProc + 1
                    If imRecsProc Mod 5 = 0 Then
                        moddata.ModForm.qsubPBar(imRecsProc, 0, " ")
                        bLoop = moddata.bmCancelPBar
                        If bLoop Then Exit While
                    End If

                    If Not bfuture Then
                        moddata.modUnpack(CStr(alImportArrayList.Item(iUnpackLoop)))
                    Else
                        moddata.modUnpack(CStr(alImportArrayList.Item(iUnpackLoop)))
                        ' Reversal records already in History are not carried into a future run.
                        ' They are marked as handled so they are not counted as faulty.
                        If InStr(UCase(moddata.samRecord(6)), "R") <> 0 Then
                            bEIchange = True
                            Exit For
                        End If
                        ' The leading blank field shifts the split so that saHsyRecOld(n) lines up
                        ' with samRecord(n) in every comparison below. The extra field is stripped
                        ' again with Substring(2) when the array is rejoined.
                        saHsyRecOld = Split(" " & cmChar & CStr(alImportArrayList.Item(iUnpackLoop)), cmChar, , CompareMethod.Text)
                        samRecord(18) = ""
                    End If
                    ' Prefix used for per-record error messages.
                    sOutString = "Record:" & moddata.samRecord(30) & " "

                    ' IDs are compared upper-cased, so "ab1" and "AB1" count as duplicates. The
                    ' first occurrence is processed and each later one is only reported.
                    If ModFASB.bFASBTestforDuplicates Then
                        If alImportCheckForDups.IndexOf(UCase(moddata.samRecord(30))) >= 0 Then
                            ModFASB.alFASBErrors.Add(sOutString & "Duplicate Record ID Number.")
                            Exit For
                        End If
                        alImportCheckForDups.Add(UCase(moddata.samRecord(30)))
                    End If
                    bImportRecordOK = False
                    Dim imHistKey As Integer = -1
                    If alHistoryArrayListAcctNumbers.Count > 0 Then
                        ' IndexOf returns the first History entry with the same upper-cased ID.
                        imHistKey = alHistoryArrayListAcctNumbers.IndexOf(UCase(moddata.samRecord(30)))

                    End If
                    If imHistKey < 0 Then
                    Else
                        ' The matched History entry is removed from both parallel lists so it
                        ' cannot match again. Whatever remains after the main loop is History that
                        ' was absent from the import.
                        saHsyRecOld = Split(" " & cmChar & CStr(alHistoryArrayList.Item(imHistKey)), cmChar, , CompareMethod.Text)
                        alHistoryArrayListAcctNumbers.RemoveAt(imHistKey)
                        alHistoryArrayList.RemoveAt(imHistKey)
                        bImportRecordOK = True
                        ' Let EIR with 2 or more changes fall into that area
                        If Trim(samRecord(15)) = "Y" Then
                            samRecord(16) = saHsyRecOld(16)
                        End If
                        samRecord(7) = saHsyRecOld(7)
                        samRecord(29) = saHsyRecOld(29)
                    End If

                    sAmortBeginDate = samRecord(14)
                    ModFASB.iFASBOddMonths = 0
                    dOldParDef = 0
                    dFutureClosedAmortToDate = 0
                    dDeferral = CDbl(samRecord(8))
                    ' This Period's New Deferral = This month's prior Deferral
                    ' Deferral balance - this period's Accumulated.
                    dOldParDef = dDeferral
                    ' Defaults for this-period amount (24), accumulated (25) and remaining
                    ' deferral (26). The amortization step below overwrites all three for every
                    ' record that reaches it.
                    samRecord(26) = samRecord(8)
                    samRecord(24) = "0.00"
                    samRecord(25) = "0.00"

                    ' A zero deferral is skipped only when the record has no History match and
                    ' ModFASB.bFASBImportAllLoans is off. Such records add their par (field 19) to
                    ' the zero-balance totals. Matched records go on even with a zero deferral.
                    If dDeferral = 0 AndAlso Not ModFASB.bFASBImportAllLoans Then
                        Dim bZeroBalance As Boolean = False
                        If Not bImportRecordOK Then
                            bZeroBalance = True
                        End If
                        If bZeroBalance Then
                            imZeroBalCount = imZeroBalCount + 1
                            imZeroBalTot = imZeroBalTot + CDec(samRecord(19))
                            Exit For
                        End If
                    End If
                    '
                    If alMatchGLtableFromArrayList.Count > 0 And samRecord(6) <> "Z" Then
                        For imLoop = 0 To 1
                            smDebitCredit = samRecord(6)
                            If imLoop = 0 Then
                                smDebitCredit = smDebitCredit & "D"
                            Else
                                smDebitCredit = smDebitCredit & "C"
                            End If
                            smDebitCreditGL = smDebitCredit & samRecord(13)
                            imHistKey = alMatchGLtableFromArrayList.IndexOf(Trim(smDebitCreditGL))
                            If imHistKey >= 0 Then
                                samRecord(imLoop + 9) = CStr(alMatchGLtableToArrayList2.Item(imHistKey))
                            Else
                                imHistKey = alMatchGLtableFromArrayList.IndexOf(Trim(smDebitCredit))
                                If imHistKey >= 0 Then
                                    samRecord(imLoop + 9) = CStr(alMatchGLtableToArrayList2.Item(imHistKey))
                                End If
                            End If
                        Next
                    End If
                    ' If import record is a debit and the entire effect is to credit income
                    ' then the debit record is an effective income maturity in total.
                    If samRecord(6) = "I" Then
                        Dim sGlMark As String = samRecord(9)
                        Dim sGmDeb As String = samRecord(10)
                        samRecord(9) = sGmDeb
                        samRecord(10) = sGlMark
                    End If

                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    ' This routine sets up checks that either changes to History
                    ' records are valid, imported records are present in the prior
                    ' History file and are not to be calculated or no changes are made 
                    ' to prior Histor records yet need recalcuation.
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    If Not bfuture Then '###
                        If bImportRecordOK = True Then
                            ' The critical fields 2, 3, 6, 8, 14, 15, 20, 21, 22, 27 and 28 are
                            ' trimmed and concatenated for both the History and the import record.
                            ' Any difference makes the record count as changed, so it is
                            ' recalculated from its start as if it were new.
                            sEIRchange = Trim(saHsyRecOld(2)) & Trim(saHsyRecOld(3)) & Trim(saHsyRecOld(6)) & Trim(saHsyRecOld(8)) & Trim(saHsyRecOld(14)) & Trim(saHsyRecOld(15)) & Trim(saHsyRecOld(20)) & Trim(saHsyRecOld(21)) & Trim(saHsyRecOld(22)) & Trim(saHsyRecOld(27)) & Trim(saHsyRecOld(28))
                            sEIRchangeNew = Trim(samRecord(2)) & Trim(samRecord(3)) & Trim(samRecord(6)) & Trim(samRecord(8)) & Trim(samRecord(14)) & Trim(samRecord(15)) & Trim(samRecord(20)) & Trim(samRecord(21)) & Trim(samRecord(22)) & Trim(samRecord(27)) & Trim(samRecord(28))
                            If sEIRchange <> sEIRchangeNew Then
                                bImportRecordOK = False
                                dFutureClosedAmortToDate = CDbl(saHsyRecOld(25))

                                ' A reversal is produced only when History has accumulated
                                ' amortization (field 25). The copy of the History record is given
                                ' type suffix "R" and a this-period amount equal to minus that
                                ' amount, so an accumulated 1,250.00 becomes "-1,250.00". The
                                ' other amount fields are zeroed, and the copy is added before the
                                ' recalculated record.
                                If dFutureClosedAmortToDate <> 0 Then
                                    saHsyRecOld(6) &= "R"
                                    ' Added to reverse History on the GL and on the History file
                                    saHsyRecOld(24) = Format(dFutureClosedAmortToDate * -1, "#,##0.00")
                                    samRecord(18) = "Reversal: An " & saHsyRecOld(6) & " general ledger reversal record was created to undo History Accumulated of " & saHsyRecOld(25) & " due to a change in critical value(s)."
                                    saHsyRecOld(18) = samRecord(18).Replace(" An ", " This ")
                                    ' The tag is appended straight after the sentence with no
                                    ' separator.
                                    samRecord(18) &= "EIRCHANGE"

                                    dFutureClosedAmortToDate = 0
                                    saHsyRecOld(1) = "0.00000"
                                    ' Zero rate to reverse accumulated amortization
                                    saHsyRecOld(2) = "0.00"
                                    ' Zero par
                                    saHsyRecOld(4) = "0.00"
                                    ' Zero qlfy deposits amd make neg dep and blank dep qty
                                    saHsyRecOld(5) = "0.00"
                                    saHsyRecOld(7) = "0"
                                    saHsyRecOld(8) = "0.00"
                                    ' Prior Gaap Method
                                    saHsyRecOld(16) = "0.00000"
                                    ' Zero fees
                                    saHsyRecOld(23) = "0.00\0.00"
                                    saHsyRecOld(25) = "0.00"
                                    saHsyRecOld(26) = "0.00"
                                    saHsyRecOld(27) = "0.00"
                                    saHsyRecOld(28) = "0.00000"
                                    saHsyRecOld(29) = "0.00"
                                    ' Substring(2) removes the leading blank field and its
                                    ' separator that were added when the History record was split.
                                    moddata.almRecords.Add(Join(saHsyRecOld, cmChar).Substring(2))
                                    ' Remove the ^^
                                    saHsyRecOld(26) = samRecord(8)
                                End If
                            End If
                            ' An unchanged record whose field 1 differs from History enters this
                            ' block. A rate is worked out for type E or I: with par 100,000 and
                            ' History field 26 of 2,000, type E gives (100,000 + 2,000) / 100,000
                            ' = 1.02, stored as "102.00000". Fields 3 and 28 are restored
                            ' afterwards, so only the "EIRCHANGE" tag in field 18 lasts.
                            If bImportRecordOK Then
                                If Trim(samRecord(1)) = Trim(saHsyRecOld(1)) Then
                                Else
                                    Dim sOldHsyAmortDate As String = samRecord(3)
                                    Dim sRateOnHistory As String = samRecord(28)

                                    Try
                                        ' Change of EIR causes an increase to History Amortized amount for 1 Month,
                                        ' dividing the prior  accumulated amortized amount by the prior rate * new rate.
                                        If samRecord(6) = "E" Or samRecord(6) = "I" Then
                                            dRate = CDbl(samRecord(2))
                                            ' Divide the increased Amortized by the prior amort rate +/- new rate to decrease History
                                            If samRecord(6) = "E" Then
                                                dRate += CDbl(saHsyRecOld(26))
                                            Else
                                                dRate -= CDbl(saHsyRecOld(26))
                                            End If
                                            dRate /= CDbl(samRecord(2))
                                            ' Set ppor amort rate to the prior period of the rate change
                                            ' to get the Accumulated amortized balance to the prior period.
                                            samRecord(28) = Format(dRate * 100, "#0.00000")
                                            If modDateYYMM(samRecord(3)) < modDateYYMM(dMaturityDate) Then samRecord(3) = dMaturityDate
                                            samRecord(18) &= "EIRCHANGE"
                                        End If
                                    Catch
                                        'Do nothing
                                    End Try
                                    samRecord(3) = sOldHsyAmortDate
                                    samRecord(28) = sRateOnHistory
                                End If
                            End If
                        Else
                            ' Records with no History match are tagged so they can be told apart
                            ' from recalculated History records.
                            samRecord(18) &= "NEWRECORD"
                        End If
                    End If
                    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                    alFinalZeros = New ArrayList
                    ' Unchanged History records are amortized from the later of dMaturityDate and
                    ' the History date in field 3, both compared as year-month values. The History
                    ' method (field 29) and the History accumulated amount are passed in.
                    If bImportRecordOK Then
                        ' Used to calculate Amortization from the prior contract date
                        sDefaultGaapAmortMethod = samRecord(29)
                        sDateCurrentForAmortCalc = dMaturityDate
                        ' Calculate from this history date
                        If modDateYYMM(samRecord(3)) >= modDateYYMM(dMaturityDate) Then
                            sDateCurrentForAmortCalc = samRecord(3)
                        End If
                        'CALC
                        alAmortArr = ModFASBbondAmortize.modfunFASBBondAmortize(sDateCurrentForAmortCalc, samRecord(22), samRecord(2), sDefaultGaapAmortMethod, samRecord(1), samRecord(16), samRecord(21), sCalcThruDate, samRecord(20), False, saHsyRecOld(25), samRecord(8))

                        ' Only the last row of the returned amortization list is used. Its field 3
                        ' is the accumulated amortization through the calculation date.
                        saAmort = Split(CStr(alAmortArr.Item(alAmortArr.Count - 1)), cmChar, , CompareMethod.Text)
                        dFutureClosedAmort = CDbl(saAmort(3))
                        ' Take Calulated Amortization for Amort. record based
                        ' on EIR and subtract prior accumulated History to get
                        ' the unamortized dDeposit for the current month.
                        dDeferralReductionThisPeriod = CDbl(samRecord(8)) - dFutureClosedAmort
                        ddunamort = dFutureClosedAmort - CDbl(saHsyRecOld(25))

                        ' Get the new balance due to any amortization changes.
                        samRecord(24) = Format(ddunamort, "#,##0.00")
                        ' Increase/decrease accumulated amortization amount
                        samRecord(25) = Format(dFutureClosedAmort, "#,##0.00")
                        samRecord(26) = Format(dDeferralReductionThisPeriod, "#,##0.00")
                        samRecord(23) = saAmort(5) & "\" & saAmort(6)
                        samRecord(29) = saAmort(7)
                        ' An effective rate of 0 was solved by the amortization; it is kept.
                        If CDbl(samRecord(16)) = 0 Then samRecord(16) = saAmort(2)
                    Else ' Calculate the amortization and return the amortization data.
                        ' New or changed records are amortized from their own date in field 3,
                        ' with the method in field 27 and a prior accumulated amount of "0.00".
                        ' The whole accumulated amount therefore falls in this period, which is
                        ' why fields 24 and 25 get the same value.
                        alAmortReturned = ModFASBbondAmortize.modfunFASBBondAmortize(samRecord(3), samRecord(22), samRecord(2), samRecord(27), samRecord(1), samRecord(16), samRecord(21), sCalcThruDate, samRecord(20), False, "0.00", samRecord(8))
                        saAmort = Split(CStr(alAmortReturned.Item(alAmortReturned.Count - 1)), cmChar, , CompareMethod.Text)
                        samRecord(24) = saAmort(3)
                        samRecord(25) = saAmort(3)
                        samRecord(26) = saAmort(4)
                        samRecord(7) = saAmort(8)
                        samRecord(23) = saAmort(5) & "\" & saAmort(6)
                        samRecord(29) = saAmort(7)
                        ' An effective rate of 0 was solved by the amortization; it is kept.
                        If CDbl(samRecord(16)) = 0 Then samRecord(16) = saAmort(2)
                    End If
                    '
                    '
                    samRecord(0) = " "
                    moddata.almRecords.Add(moddata.modPack())
                    imImportedOkCount += 1
                    bEIchange = True
                    '
                    '
                    If moddata.almRecords.Count = 20000000 Then
                        alSavedCalcedRecs.AddRange(CType(moddata.almRecords, ICollection))
                        moddata.almRecords = New ArrayList
                    End If
                    '

                Next
                'Get the totals for outputing to the error file.
                If bEIchange = False Then
                    If Not bIAmEmptyLine Then
                        Try
                            imFaultyRecsTot += CDec(samRecord(19))
                            imFaultyRecsCount += 1
                            iFaultyRecs = iFaultyRecs + CDec(samRecord(4))
                            iFaultyRecsCount = iFaultyRecsCount + CDec(samRecord(5))
                            '
                        Catch
                        End Try
                    End If
                End If
                ' With ModCustomer.bShortFile set, the import stops once almRecords holds 20 or
                ' more records, reversal records included.
                If ModCustomer.bShortFile = True Then
                    If moddata.almRecords.Count > 19 Then
                        ModFASB.alFASBErrors.Add("Demo maximum count of import records has been reached.")
                        Exit For
                    End If
                End If
            Next
            '
            moddata.ModForm.qsubPBar(alImportArrayList.Count + 3, 0, "")
            bLoop = moddata.bmCancelPBar
            ' Only the record count of the faulty totals is reported, as an "Errors" heading line.
            If imFaultyRecsCount > 0 Then
                Dim s1 As String = "Errors"
                ModFASB.alFASBErrors.Add(" ")
                ModFASB.alFASBErrors.Add(s1)
            End If
            If moddata.almRecords.Count = 0 Then
                ModFASB.alFASBErrors.Add("NO records were imported from the Import file.  No History file was created.")
            End If
            bLoop = True
        End While

        ' Appends the records still in almRecords behind the saved batches, then moves everything
        ' back into almRecords so the output keeps the order in which it was produced.
        If alSavedCalcedRecs.Count > 0 Then
            If moddata.almRecords.Count > 0 Then
                alSavedCalcedRecs.AddRange(CType(moddata.almRecords, ICollection))
                moddata.almRecords = New ArrayList
            End If

            moddata.almRecords.AddRange(CType(alSavedCalcedRecs, ICollection))
            alSavedCalcedRecs = New ArrayList
        End If

        ' The check of unmatched History runs only for a non-future run that was not cancelled.
        ' iUnpackLoop must also have reached the end of the import list: a completed For leaves it
        ' at the list count, while an early Exit For leaves it at the index where it stopped.
        If Not moddata.bmCancelPBar AndAlso bfuture = False AndAlso iUnpackLoop >= alImportArrayList.Count - 1 Then
            ' The entries still in the key list are History records that no import record matched.
            If alHistoryArrayListAcctNumbers.Count > 0 Then
                Dim imFinalizations As Integer = 0
                Dim imNonFinalized As Integer = 0
                Dim dShriekNoDefAccum As Decimal = 0
                Dim dShriekNoImport As Decimal = 0
                Dim imShortFin As Integer = 0
                Dim dShriekNoDef As Decimal = 0
                moddata.ModForm.qsubPBar(-1, alHistoryArrayListAcctNumbers.Count, "Verifying History status")
                For imLoop = 0 To alHistoryArrayListAcctNumbers.Count - 1
                    ' Placeholder keys mark reversal records, which are neither finalized nor
                    ' counted.
                    If CStr(alHistoryArrayListAcctNumbers(imLoop)) = cmChar Then GoTo eBothImportAndHistory

                    If (imLoop + 1) Mod 25 = 0 Then
                        moddata.ModForm.qsubPBar(imLoop, 0, " ")
                    End If
                    If moddata.bmCancelPBar Then Exit For
                    ' The key list and the record list are still aligned, so the same index
                    ' unpacks the matching record.
                    moddata.modUnpack(CStr(alHistoryArrayList.Item(imLoop)))
                    ' Records already finalized in an earlier run are not carried into the output
                    ' again.
                    If InStr(UCase(samRecord(18)), "FINALIZED") <> 0 Then
                        Continue For
                    End If

                    '''''
                    ' If History is FInalized by at least 1 month then move on.
                    '''''

                    If CDec(samRecord(26)) <> 0 Then
                        imFinalizations += 1
                        samRecord(24) = samRecord(26)
                        samRecord(26) = "0.00"
                        samRecord(25) = samRecord(8)
                        samRecord(18) = "Finalized by system."
                        samRecord(27) = "0.00"
                        moddata.almRecords.Add(moddata.modPack())
                    ElseIf CDec(samRecord(8)) <> 0 Then
                        imNonFinalized += 1
                        dShriekNoDefAccum = dShriekNoDefAccum + CDec(samRecord(8))
                        dShriekNoImport += CDec(samRecord(19))

                    Else
                        imShortFin += 1
                        dShriekNoDef += CDec(samRecord(19))

                    End If
eBothImportAndHistory:

                Next
                moddata.ModForm.qsubPBar(alHistoryArrayListAcctNumbers.Count + 1, 0, "")
                If Not moddata.bmCancelPBar Then
                    Dim sMsg1 As String = ""
                    ' Notes are built only for the categories that actually occurred, and each is
                    ' shown in the message box and copied into the error list.
                    If imNonFinalized > 0 Then
                        sMsg1 = "     " & imNonFinalized & moddata.modfunPlural(imNonFinalized, " record ", " records ") & "with History Par of " & Format(dShriekNoImport, "#,##0.00") & ", Original Deferral of " & Format(dShriekNoDefAccum, "#,##0.00") & " and Deferral balance of 0.00 were in History file, not in import file and not Finalized."
                    End If
                    Dim sMsg2 As String = ""
                    If imShortFin > 0 Then
                        sMsg2 = "     " & imShortFin & moddata.modfunPlural(imShortFin, " record ", " records ") & "with History Par of " & Format(dShriekNoDef, "#,##0.00") & " and Original Deferral of zero were in History file, not in import file and not Finalized."
                    End If
                    Dim sMsg As String = ""
                    If imFinalizations > 0 Then
                        sMsg &= imFinalizations & moddata.modfunPlural(imFinalizations, " record was ", " records were ") & " found in the History file with a Deferral balance yet not included in the import file." & moddata.smFeed
                        sMsg &= "Under these circumstances, the system assumes a record matured and will recognize its complete Deferral balance for ThisPeriod." & moddata.smFeed
                        sMsg &= "     The History record will be added to imported records." & moddata.smFeed
                        sMsg &= "     On the Trial Balance, a record's EI code will include ""f"", for Finalized." & moddata.smFeed
                        sMsg &= "     Run the Exception Report to display Finalized and other exception records only." & moddata.smFeed
                        sMsg &= "     For more information, see Help Topics, Finalized." & moddata.smFeed
                        sMsg &= moddata.smFeed
                        sMsg &= moddata.cmBold & "Note:" & moddata.smFeed
                        sMsg &= "     If records were inadvertently omitted from the import file, click Cancel, create a new file and repeat the import process." & moddata.smFeed
                        sMsg &= moddata.smFeed
                    End If
                    If imNonFinalized > 0 Then
                        sMsg &= "Note: (you may need the following Original Deferral in order to balance)" & moddata.smFeed
                        sMsg &= sMsg1 & moddata.smFeed
                        sMsg &= moddata.smFeed
                    End If
                    If imShortFin > 0 Then
                        sMsg &= "Note:" & moddata.smFeed
                        sMsg &= sMsg2 & moddata.smFeed
                        sMsg &= moddata.smFeed
                    End If
                    If Trim(sMsg) <> "" Then
                        sMsg &= moddata.smFeed
                        ' A "C" answer from the OK/Cancel box is taken as a cancel. It sets
                        ' bmCancelPBar, and that stops the notes below from being written to the
                        ' error list.
                        If moddata.ModForm.qfunMsgBox(sMsg & moddata.ModForm.qfunPadForBiggerMsgBox(300), "Import file does not contain all records", "OC", "C", "1") = "C" Then
                            moddata.bmCancelPBar = True
                        End If
                    End If
                    If Not (moddata.bmCancelPBar) Then

                        If imFinalizations > 0 Then
                            ModFASB.alFASBErrors.Add(" ")
                            ModFASB.alFASBErrors.Add(" ")
                            ModFASB.alFASBErrors.Add("Finalized count: " & imFinalizations & "   EI code on Trial Balance will have ""f"".")
                        End If
                        If imNonFinalized > 0 Then
                            ModFASB.alFASBErrors.Add(" ")
                            ModFASB.alFASBErrors.Add(" ")
                            ModFASB.alFASBErrors.Add("Balancing Note: The following Original Deferral may be required in order to balance.")
                            ModFASB.alFASBErrors.Add(sMsg1)
                        End If
                        If imShortFin > 0 Then
                            ModFASB.alFASBErrors.Add(" ")
                            ModFASB.alFASBErrors.Add("Record count Note:")
                            ModFASB.alFASBErrors.Add(sMsg2)
                        End If

                    End If
                End If
            End If
            ' The row counts are added only when the error list holds more than one line. The
            ' not-imported count is the input row count minus the records written: 100 rows with
            ' 95 written gives 5. Reversal records and finalized History records are not counted
            ' as written.
            If ModFASB.alFASBErrors.Count > 1 Then
                ModFASB.alFASBErrors.Add(" ")

                ModFASB.alFASBErrors.Add("Import file row count: " & alImportArrayList.Count)
                ModFASB.alFASBErrors.Add("Records imported okay count: " & imImportedOkCount)
                ModFASB.alFASBErrors.Add("Records/rows not imported count: " & alImportArrayList.Count - imImportedOkCount)
                ModFASB.alFASBErrors.Add(" ")
            End If
            '
        End If
        ' Clears the working lists and three ModFASB lists at the end of a run. The Return paths
        ' inside the While block leave before this point.
        alImportArrayList = Nothing
        alMatchGLtableToArrayList1 = Nothing
        alMatchGLtableFromArrayList = Nothing
        alMatchGLtableToArrayList2 = Nothing
        alGLarrayList = Nothing
        alHistoryArrayListAcctNumbers = Nothing
        alImportCheckForDups = Nothing
        alHistoryArrayList = Nothing
        ModFASB.alFASBOther = Nothing
        ModFASB.alFASBOtherKey = Nothing
        ModFASB.alFASBOtherData = Nothing
    End Sub

End Module
