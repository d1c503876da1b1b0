' Builds a grouped-totals report and a field export from records that modUnpack unpacks into
' samRecord, reading the shared smAPPU, saFType and saFName. psubmodLVQuickDisplayOpen sums a
' value field per distinct key and writes the results to module state: summary and data lines into
' salPage and MLVText, list rows into MLV, a column layout into MLVColumns, and the sort and
' totals strings. psubmodLVAddTotalsLine and psubmodLVRemoveTotalsLine read smFormReportViewTotals
' to append or strip the totals row of a ListView. psubmodLVQuickDisplayClose clears salPage and
' those strings, so the add and remove calls do nothing afterwards until Open runs again.
' pfunmodLVQuickIDList writes the chosen fields of almRecords to a file and hands that file to
' ModForm.qsubSetDataObjectFromAFile.
Partial Module ModListView

    'Helpers and misc

    Friend RD() As String 'ref fields to include on view

    ''' <summary>
    ''' Groups the records from ibeginrecord onward by field iCol1Field and sums field iCol2Field
    ''' per group. When bDateMMDDYY is True the raw field value is the key. When it is False a
    ''' non-blank value is reduced to a short month name, so all dates in the same month share one
    ''' group.
    ''' </summary>
    Friend Sub psubmodLVQuickDisplayOpen(ByVal sCol1 As String, _
                                         ByVal iCol1Field As Integer, _
                                         ByVal bDateMMDDYY As Boolean, _
                                         ByVal sCol2 As String, _
                                         ByVal iCol2Field As Integer, _
                                         ByVal sCol3 As String, _
                                         ByVal MyArray As ArrayList, _
                                         ByVal bMakeNeg As Boolean, _
                                         ByVal ibeginrecord As Integer, _
                                         ByVal pBox1 As System.Windows.Forms.GroupBox, _
                                         ByVal pbar2 As System.Windows.Forms.ProgressBar)

        ' Set only when this call starts the progress thread, so that the same call ends it, both
        ' on cancel and at the end.
        Dim bmThreadEnded As Boolean = False
        Try
            ' The thread starts only when the alive check passes and there are more than 1000
            ' records. Any exception leaves the flag False, so the call then runs without the
            ' thread.
            If ModForm.qfunIs2014NthreadAlive() Then
                If MyArray.Count > 1000 Then 'no thread unless lots of data to process
                    ModForm.qsubPBarBeginThread2014()
                    bmThreadEnded = True
                End If
            End If
        Catch ex As Exception
        End Try

        If bmAllowPBarToCancel Then
            ModForm.qsubPBar(-1, MyArray.Count, "Creating Totals by " & Trim$(sCol1) & " ....")
        Else
            ModForm.qsubPBar(0, MyArray.Count, "Creating Totals by " & Trim$(sCol1) & " ....")
        End If
        MLV = New ArrayList

        MLVColumns = New ArrayList

        'reset values
        Dim salTotals As New ArrayList  'col ref
        Dim samTotals As Decimal         ' positive val
        Dim samNegTotals As Decimal      ' negative val
        Dim iiTotals As Integer         ' positive count
        Dim iiNegTotals As Integer      ' negative count
        Dim iiPointer As Integer        ' count of zero values
        ' Parallel lists: alX holds the grouping key, alB the Decimal total and alC the Decimal
        ' count. salTotals holds the key as it is displayed. Index i in all four refers to the
        ' same group, because a group is only ever appended to all four at once.
        Dim alX As New ArrayList
        Dim alB As New ArrayList
        Dim alC As New ArrayList


        Dim iiCounter As Integer
        Dim bAreThereDisposed As Boolean
        Dim ilastrecord As Integer

        iiCounter = 0
        bAreThereDisposed = False
        ' Starts at the full count and drops by one for each disposed record, so the reported
        ' record count is ilastrecord - ibeginrecord. For example, 100 records, ibeginrecord 1 and
        ' 3 disposed give 100 - 3 - 1 = 96.
        ilastrecord = MyArray.Count
        ' If ibeginrecord is at or past the end, nothing is summed, salTotals stays empty and the
        ' blank-line branch near the end of the method runs.
        If MyArray.Count > ibeginrecord Then

            For iiCounter = ibeginrecord To MyArray.Count - 1

                ' Progress is updated, and cancel is checked, only every qfunBumpPbar(count)
                ' records. A cancel exits leaving MLV and MLVColumns as the new empty lists.
                If ((iiCounter + 1) Mod ModForm.qfunBumpPbar(MyArray.Count)) = 0 Then
                    psubmodLVUpdatePbar(2, "", (iiCounter + 1), MyArray.Count)
                    If bmCancelPBar Then
                        If bmThreadEnded Then
                            ModForm.qsubPBarEndThread2014()
                        End If
                        Exit Sub
                    End If
                End If

                modUnpack((MyArray.Item(iiCounter)))
                ' True means the record is counted. It turns False, and the record is left out of
                ' every total, when the disposal field is non-blank: field 21 for FXQ, field 3 for
                ' RTQ and SLQ.
                Dim bDontAddToList As Boolean = True
                Select Case smAPPU
                    Case "FXQ", "RTQ", "SLQ"
                        Dim iisera As Integer = 3
                        If smAPPU = "FXQ" Then iisera = 21
                        'above is disposal date
                        If Trim$(samRecord(iisera)) <> "" Then
                            bDontAddToList = False
                            bAreThereDisposed = True 'note disposal date
                            ilastrecord = ilastrecord - 1
                        End If
                End Select
                If bDontAddToList Then

                    ' The sum field must hold numeric text, because it is converted to Decimal
                    ' here.
                    Dim samThis As Decimal = samRecord(iCol2Field)  'sum value
                    ' A trailing "-" on field 9 flips the sign. For example, field 9 "125.00-"
                    ' with a sum of 125 gives -125, which then counts as a negative.
                    If bMakeNeg Then
                        If Len(samRecord(9)) > 0 Then
                            If CStr(samRecord(9).Substring(Len(samRecord(9)) - 1, 1)) = "-" Then
                                samThis = samThis * -1
                            End If
                        End If
                    End If
                    'probably no need to deal with -0.00
                    If samThis < 0 Then
                        samNegTotals = samNegTotals + samThis
                        iiNegTotals = iiNegTotals + 1
                    ElseIf samThis > 0 Then

                        samTotals = samTotals + samThis
                        iiTotals = iiTotals + 1
                    Else
                        iiPointer = iiPointer + 1
                    End If

                    Dim sThisKey As String = "" ' salTotals ref val


                    'find this columns ref val
                    If bDateMMDDYY Then
                        sThisKey = samRecord(iCol1Field)
                        If Trim$(sThisKey) = "" Then
                            If saFType(iCol1Field) <> "D" Then
                                sThisKey = "<blank value>"
                            Else
                                sThisKey = "<blank date>"
                            End If
                        End If

                    Else
                        ' Non-blank values are first normalised by modDateYYYY and then mapped to
                        ' a month label, so values from different days of the same month land in
                        ' one group.
                        sThisKey = samRecord(iCol1Field)
                        If Trim$(sThisKey) <> "" Then
                            sThisKey = modfunCalendarMonthShort(iCol1Field, modDateYYYY(sThisKey))
                        Else
                            If saFType(iCol1Field) <> "D" Then
                                sThisKey = "<blank value>"
                            Else
                                sThisKey = "<blank date>"
                            End If
                        End If

                    End If
                    Dim sRealCat As String 'may representate date as string eg Sep
                    Dim iiWhere As Integer
                    ' For RTQ grouped on field 4, every record's key is replaced by
                    ' smRTQGLStuff(0). This runs after the blank handling, so it overrides the
                    ' record's own value.
                    If smAPPU = "RTQ" Then
                        If iCol1Field = 4 Then
                            sThisKey = smRTQGLStuff(0)
                        End If
                    End If
                    If Trim$(sThisKey) = "" Then
                        sThisKey = "<blank value>"
                    End If
                    ' sRealCat keeps the original case for display. Non-date keys are uppercased
                    ' for matching, so "abc" and "ABC" form one group, shown with whichever
                    ' spelling came first.
                    sRealCat = sThisKey
                    If saFType(iCol1Field) <> "D" Then
                        sThisKey = UCase$(sThisKey)
                    End If

                    ' IndexOf is a linear search, so the cost grows with records times distinct
                    ' keys.
                    iiWhere = alX.IndexOf(sThisKey)
                    If iiWhere = -1 Then
                        alX.Add(sThisKey) 'ref val
                        alB.Add(samThis) 'total
                        alC.Add(1D) ' count
                        salTotals.Add(sRealCat)
                    Else
                        alB(iiWhere) = CDec(alB(iiWhere)) + samThis
                        alC(iiWhere) = CDec(alC(iiWhere)) + 1
                    End If
                End If


            Next iiCounter
        End If


        Dim bPartTitle As String = ""


        ' The summary text is built by appending phrases. A zero-value phrase comes first, when
        ' any zero sums exist, and the rest is attached to it.
        If iiPointer <> 0 Then
            bPartTitle = bPartTitle & iiPointer & modfunPlural(iiPointer, " record ", " records ") & sCol2 & " of 0.00.  "
        End If

        ' When any negative sums exist, three separate lines are written to salPage and MLVText:
        ' negatives, positives, then the record count with the net total.
        If iiNegTotals <> 0 Then
            ' The negative-amount flag is raised only when the grouping field is 9.
            If iCol1Field = 9 Then
                bmGraphDidNegativeAmountsExist = True
            End If
            bPartTitle = bPartTitle & iiNegTotals & modfunPlural(iiNegTotals, " record ", " records ") & "with Negative(Cr) " & sCol2 & " for " & Format(samNegTotals, "#,##0.00") & ".  "
            salPage.Add(bPartTitle)
            MLVText = MLVText & bPartTitle & smFeed

            bPartTitle = iiTotals & modfunPlural(iiTotals, " record ", " records ") & "with Positive(Db) " & sCol2 & " for " & Format(samTotals, "#,##0.00") & "  "
            salPage.Add(bPartTitle)
            MLVText = MLVText & bPartTitle & smFeed

            bPartTitle = "Total record count: " & ilastrecord - ibeginrecord & "  Net " & sCol2 & " Total: " & Format(samTotals + samNegTotals, "#,##0.00")
            salPage.Add(bPartTitle)
            MLVText = MLVText & bPartTitle & smFeed
        Else
            ' Without negatives a single line is written. The record count is appended only when
            ' zero-value records exist.
            bPartTitle = bPartTitle & iiTotals & modfunPlural(iiTotals, " record ", " records ") & "with " & sCol2 & " Total for " & Format(samTotals, "#,##0.00")

            If iiPointer <> 0 Then
                bPartTitle = bPartTitle & ".  Total record count: " & ilastrecord - ibeginrecord
            End If

            salPage.Add(bPartTitle)
            MLVText = MLVText & bPartTitle & smFeed
        End If


        ' The totals string is built only when there are at least two groups. Its cells are joined
        ' with cmChar, and the add and remove totals methods split it into rows on smdot and into
        ' cells on cmChar. The empty cell added when sCol3 is set keeps the count under the
        ' Records column.
        If salTotals.Count > 1 Then
            smFormReportViewTotals = "Totals for " & salTotals.Count & modfunPlural(salTotals.Count, " value", " values") & ":" & cmChar
            smFormReportViewTotals = smFormReportViewTotals & Format(samTotals + samNegTotals, "#,##0.00") & cmChar
            ' One of two fixed graph strings is chosen, depending on whether a third column is
            ' shown.
            smReportViewCreateGraph = "0" & "," & "-1" & "," & "2" & "," & "1"
            If sCol3 <> "" Then
                smFormReportViewTotals = smFormReportViewTotals & cmChar
                smReportViewCreateGraph = "0" & "," & "2" & "," & "3" & "," & "1"
            End If
            smFormReportViewTotals = smFormReportViewTotals & ilastrecord - ibeginrecord
        End If

        If bAreThereDisposed Then
            MLVText = MLVText & "Does not include Disposed records." & smFeed
        End If


        bPartTitle = ""
        ' Each column is a pair of a letter-number code and a heading, joined with LB. The page
        ' heading uses these codes, while the MLVColumns entry uses the separate codes written
        ' inline below.
        Dim sLC1 As String = "L35"
        Dim sRC2 As String = "R20"
        Dim sLC3 As String = "L65"
        Dim sRC4 As String = "R10"
        Dim sLC5 As String = "L35"
        Dim sCurListOf As String = ""
        bPartTitle = sLC1 & LB & sCol1
        sCurListOf = "L25" & LB & sCol1

        bPartTitle = bPartTitle & LB & sRC2 & LB & sCol2
        sCurListOf = sCurListOf & LB & "R15" & LB & sCol2

        If sCol3 <> "" Then
            bPartTitle = bPartTitle & LB & sLC3 & LB & sCol3
            sCurListOf = sCurListOf & LB & "L60" & LB & sCol3
        End If

        bPartTitle = bPartTitle & LB & sRC4 & LB & "Records"
        sCurListOf = sCurListOf & LB & "R08" & LB & "Records"

        bPartTitle = bPartTitle & LB & sLC5 & LB
        ' The sort string lists the page column codes, then the key and sum field numbers, then
        ' ",1" when a third column exists, then ",30".
        smFormReportViewSortStuff = sLC1 & cmChar & sRC2
        If sCol3 <> "" Then
            smFormReportViewSortStuff = smFormReportViewSortStuff & cmChar & sLC3
        End If
        smFormReportViewSortStuff = smFormReportViewSortStuff & cmChar & sRC4
        smFormReportViewSortStuff = smFormReportViewSortStuff & cmChar & iCol1Field & "," & iCol2Field
        If sCol3 <> "" Then
            smFormReportViewSortStuff = smFormReportViewSortStuff & "," & "1"
        End If
        smFormReportViewSortStuff = smFormReportViewSortStuff & ",30"
        MLVColumns.Add(sCurListOf)

        ' cmLineOne goes to the top and the underline marker and heading come last, so
        ' imTitleLines equals the index of the first data line in salPage.
        salPage.Insert(0, cmLineOne)
        salPage.Add("<Underline>")
        salPage.Add(bPartTitle)
        imTitleLines = salPage.Count


        Dim sThisGeneric As String = ""
        For iiCounter = 0 To salTotals.Count - 1

            'format and add this list lines to mlv


            'get this cat key
            Dim sThisP1 As String = ""


            ' salTotals and alX have the same length, so the fallback returns the uppercased key
            ' for the same group.
            Try   'make sure if error, still list line
                sThisP1 = salTotals(iiCounter)
            Catch
                sThisP1 = alX(iiCounter)
            End Try
            ' Only raw date keys are reformatted with ShowAnyDate. Month labels and the blank
            ' placeholder are left as they are.
            If saFType(iCol1Field) = "D" Then
                If bDateMMDDYY Then
                    If sThisP1 <> "<blank date>" Then
                        sThisP1 = ShowAnyDate(sThisP1)
                    End If
                End If
            End If

            bPartTitle = sLC1 & LB & sThisP1
            sCurListOf = sThisP1


            ' An MLV row holds key, total, an optional description and count, joined with cmChar.
            ' The salPage line uses the LB column codes instead.
            bPartTitle = bPartTitle & LB & sRC2 & LB & Format(CDec(alB(iiCounter)), "#,##0.00")
            sCurListOf = sCurListOf & cmChar & Format(CDec(alB(iiCounter)), "#,##0.00")

            ' The description is looked up with the uppercased key, and its first Len(key)+1
            ' characters are dropped. For example, key "100" with the result "100 Cash" gives
            ' Substring(4) = "Cash". A result no longer than that, or any error, gives "".
            If sCol3 <> "" Then
                Dim sThisM As String = alX(iiCounter)
                If Trim$(sThisM) <> "" Then

                    Try
                        Select Case smAPPU
                            Case "SLQ", "RTQ"
                                sThisGeneric = modfunSLQXapplicationData(iCol1Field, sThisM)
                            Case Else
                                sThisGeneric = ModForm.qfunXApp(iCol1Field, sThisM)
                        End Select
                        'first part covered when writing other stuff out
                        If Len(sThisGeneric) > Len(sThisM) + 1 Then
                            sThisGeneric = sThisGeneric.Substring(Len(sThisM) + 1)
                        Else
                            sThisGeneric = ""
                        End If
                    Catch
                        sThisGeneric = ""
                    End Try
                End If
                bPartTitle = bPartTitle & LB & sLC3 & LB & Trim$(sThisGeneric)
                sCurListOf = sCurListOf & cmChar & Trim$(sThisGeneric)
            End If
            sCurListOf = sCurListOf & cmChar & CStr(alC(iiCounter))
            bPartTitle = bPartTitle & LB & sRC4 & LB & CStr(alC(iiCounter))
            bPartTitle = bPartTitle & LB & sLC5 & LB
            MLV.Add(sCurListOf)

            salPage.Add(bPartTitle)

        Next iiCounter
        ' With no groups, one blank line goes to both salPage and MLV, and alGraph is replaced by
        ' an empty list.
        If salTotals.Count <= 0 Then
            salPage.Add(sLC1 & LB & "")
            MLV.Add("")
            alGraph = New ArrayList
        End If

        If bmThreadEnded Then
            ModForm.qsubPBarEndThread2014()
        End If

    End Sub

    ''' <summary>
    ''' Walks the totals rows from last to first, mirroring the order in which the add method
    ''' appended them. The last ListView item is removed only when its first cell text matches the
    ''' row's first cell, and never when it is the only item left. Any error stops the loop quietly.
    ''' </summary>
    Friend Sub psubmodLVRemoveTotalsLine(ByVal LVTemp As ListView)
        If Trim$(smFormReportViewTotals) <> "" Then
            Try
                Dim iiCounter As Integer
                Dim smSplit1() As String = Split(smFormReportViewTotals, smdot, , CompareMethod.Text)

                For iiCounter = UBound(smSplit1) To 0 Step -1
                    If LVTemp.Items.Count > 1 Then
                        Dim smSplit2() As String = Split(smSplit1(iiCounter), cmChar, , CompareMethod.Text)
                        If Trim(LVTemp.Items.Item(LVTemp.Items.Count - 1).SubItems(0).Text) = Trim(smSplit2(0)) Then
                            LVTemp.Items.RemoveAt(LVTemp.Items.Count - 1)
                        End If
                    End If

                Next iiCounter

            Catch
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Each row from the totals string becomes one item: its first cell is the item text and the
    ''' remaining cells are added as subitems. The background is ModColorST1, or ModColorST2 when
    ''' smUSCchoice is "44" or "49". Items are added through
    ''' ModInvokeDelegates.ModInvokeListViewAddItem.
    ''' </summary>
    Friend Sub psubmodLVAddTotalsLine(ByVal LVTemp As ListView)
        If Trim$(smFormReportViewTotals) <> "" Then
            Try
                Dim iiCounter As Integer
                Dim smSplit1() As String = Split(smFormReportViewTotals, smdot, , CompareMethod.Text)

                For iiCounter = 0 To UBound(smSplit1)
                    Dim smSplit2() As String = Split(smSplit1(iiCounter), cmChar, , CompareMethod.Text)
                    Dim LVx1 As ListViewItem = pfunLVNewWHITEFiller(smSplit2(0))
                    LVx1.BackColor = ModColorST1
                    Select Case ModDocVALREREL.smUSCchoice
                        Case "44", "49"
                            LVx1.BackColor = ModColorST2
                    End Select
                    Dim jjCounter2 As Integer
                    For jjCounter2 = 1 To UBound(smSplit2)
                        LVx1.SubItems.Add(smSplit2(jjCounter2))
                    Next jjCounter2
                    ModInvokeDelegates.ModInvokeListViewAddItem(LVTemp, LVx1)
                Next iiCounter

            Catch
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Clearing smFormReportViewTotals turns both totals-line methods into no-ops until the next
    ''' Open.
    ''' </summary>
    Friend Sub psubmodLVQuickDisplayClose()
        salPage = New ArrayList
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""
    End Sub

    ''' <summary>
    ''' Returns 0, and does nothing, unless almRecords has more than one item. Record 0 is never
    ''' exported, because the loop starts at 1. sFlds is a "\"-separated list of field numbers. The
    ''' first output row is their names joined with cmChar, and the last name becomes smbtitle.
    ''' </summary>
    Friend Function pfunmodLVQuickIDList(ByVal pbr As ProgressBar, ByVal sFlds As String, ByVal pbox As System.Windows.Forms.GroupBox) As Integer

        pfunmodLVQuickIDList = 0
        Dim sThis As String = ""

        If almRecords.Count > 1 Then

            'indicates fields to display
            RD = Split(sFlds, "\", , CompareMethod.Text)

            'if more than 1 selected use last one as title
            Dim smbtitle As String = """"
            Dim iiThis As Integer
            Dim alSub As New ArrayList

            For iiThis = 0 To UBound(RD)
                sThis = sThis & saFName(RD(iiThis))
                If iiThis < UBound(RD) Then
                    sThis = sThis & cmChar
                End If
                If iiThis = UBound(RD) Then
                    smbtitle = saFName(RD(iiThis))

                End If
            Next iiThis
            alSub.Add(sThis)

            Dim iii As Integer 'record counter, field counter
            Dim iiP As Integer 'field pointer
            Dim bContinue As Boolean 'indicates if current record is to be ignored
            ' The progress bar value is the record index itself, so the bar's maximum is expected
            ' to be near almRecords.Count.
            For iii = 1 To almRecords.Count - 1
                sThis = ""

                If ((iii + 1) Mod ModForm.qfunBumpPbar(almRecords.Count)) = 0 Then
                    pbr.Value = iii
                End If

                'get the data from this record
                modUnpack(almRecords.Item(iii))
                bContinue = True

                'if applicable, ignore this record
                Select Case smAPPU
                    ' These are the same disposal rules as in the totals view: field 21 for FXQ,
                    ' field 3 for RTQ and SLQ.
                    Case "FXQ"

                        If Trim$(samRecord(21)) <> "" Then
                            bContinue = False
                        End If

                    Case "RTQ", "SLQ"

                        If Trim$(samRecord(3)) <> "" Then
                            bContinue = False
                        End If
                End Select


                'add cols to display for this line
                If bContinue Then


                    For iiP = 0 To UBound(RD)
                        iiThis = RD(iiP)
                        ' Date fields go through ShowAnyDate. Otherwise, for field 26 in PPQ, FXQ,
                        ' DEQ and ACR, with bmNegativeOkay set, a trailing "-" on field 9 prefixes
                        ' a "-". For example, field 9 "10.00-" with field 26 "10.00" gives
                        ' "-10.00".
                        If saFType(iiThis) = "D" Then
                            sThis = sThis & ShowAnyDate(samRecord(iiThis))
                        Else
                            If bmNegativeOkay Then
                                Select Case smAPPU
                                    Case "PPQ", "FXQ", "DEQ", "ACR"
                                        If iiThis = 26 Then
                                            If InStr(samRecord(9), "-") > 0 Then
                                                If CStr(samRecord(9).Substring(Len(samRecord(9)) - 1, 1)) = "-" Then
                                                    sThis = sThis & "-"
                                                End If
                                            End If
                                        End If
                                End Select
                            End If
                            sThis = sThis & samRecord(iiThis)
                        End If

                        If iiP <> UBound(RD) Then
                            sThis = sThis & cmChar
                        End If
                    Next iiP

                    alSub.Add(sThis)
                End If

            Next iii

            Dim smtitle1 As String
            ' iiCopied is taken before the note lines are appended, so it counts only the data
            ' rows, not the header.
            Dim iiCopied As Integer = alSub.Count - 1
            If alSub.Count > 0 Then
                alSub.Add("Copied from Record Listing screen")


                Select Case smAPPU
                    Case "LSQ"

                    Case Else
                        ' The as-of note is skipped for LSQ, and for any other app when smbtitle
                        ' is empty.
                        If smbtitle <> "" Then
                            alSub.Add(smbtitle & " is as of most recent Monthly Posting")
                        End If
                End Select
                smtitle1 = ModdataFunGetOurFolderPathAndFileName(msTempFile)
                smtitle1 = modfungetVALRERELUserFolderpath() & msTempFile

                ' The return value is alSub.Count, which includes the header and the note lines as
                ' well as the data rows.
                modDatasubSaveAnyFile(smtitle1, "ID Listing", alSub, True)
                pfunmodLVQuickIDList = alSub.Count
                ModForm.qsubSetDataObjectFromAFile(smtitle1)
            End If
            ' Forced to full, because the loop only updates at intervals.
            pbr.Value = pbr.Maximum


            sThis = iiCopied & " records have been copied to the Clipboard for pasting elsewhere, such as a spreadsheet." & smFeed

            ' For these four apps the message lists the exported columns as fixed text: ID,
            ' Description, an app-specific GL account label and the last field name. This text is
            ' not derived from RD.
            Select Case smAPPU
                Case "PPQ", "DEQ", "FXQ", "ACR"
                    sThis = sThis & smFeed
                    sThis = sThis & modDocfunHowToPaste()
                    sThis = sThis & smFeed
                    sThis = sThis & "Columns consist of:" & smFeed
                    sThis = sThis & "ID" & smFeed
                    sThis = sThis & "Description" & smFeed
                    smbtitle = smbtitle & " (as of most recent Monthly posting)"
                    Select Case smAPPU
                        Case "PPQ"
                            sThis = sThis & "GL Credit Account" & smFeed
                            sThis = sThis & smbtitle & smFeed
                        Case "FXQ"
                            sThis = sThis & "GL Credit Account (Accumulated)" & smFeed
                            sThis = sThis & smbtitle & smFeed
                            sThis = sThis & "Disposed records were excluded" & smFeed
                        Case "DEQ"
                            sThis = sThis & "GL Debit Account" & smFeed
                            sThis = sThis & smbtitle & smFeed
                        Case "ACR"
                            sThis = sThis & "GL Credit Account (payable)" & smFeed
                            sThis = sThis & smbtitle & smFeed
                    End Select
            End Select

            ' Hiding the group box is best-effort, and any error is ignored.
            Try
                pbox.Visible = False
            Catch ex As Exception
            End Try
            ' The count shown is the number of records placed on the Clipboard.
            ModForm.qsubOK(sThis & ModForm.qfunPadForBiggerMsgBox(500), "Copy records")

        End If
    End Function

    ''' <summary>
    ''' Passes the text straight to pfunLVNewWHITEFiller and returns its item.
    ''' </summary>
    Friend Function modfunLVNewFiller(ByVal stext As String) As ListViewItem
        modfunLVNewFiller = pfunLVNewWHITEFiller(stext)
    End Function

End Module
