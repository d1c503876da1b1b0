' Builds the bond list view from the pasted worksheet rows. Each row is checked, shown as a detail
' line and added into one of four total buckets by its discount or premium code; recap,
' weighted-rate and error lines follow, and a status text is assembled for RTB2. Form fields carry
' the run's results to other code: the error flag, the recap lines joined into sScheduleTotalLines
' with their count, and whether the next-month Excel copy is allowed. Row checking stops on a
' cancel request, at the 99-error limit, at the import maximum or at the demo count. All adds sit
' inside one begin/end update pair, and sCalcDate and sWasDate end up set from DP1.
Imports System.Math
Imports System.Collections
Imports Microsoft.VisualBasic

Partial Public Class FormVALREREL40Omnibus
    Inherits MasterForm
    ''' <summary>
    ''' Set when a row fails its check or its list line, or when a count limit is hit; it adds the
    ''' error line at the foot of the list and blocks the next-month copy.
    ''' </summary>
    Private bThereWereErrors As Boolean
    Private sStartDateShort As String
    ''' <summary>
    ''' True only after a run with at least one good row, no errors and fewer than two period
    ''' months; otherwise it keeps the False set at the start of each run.
    ''' </summary>
    Private bCanTheyCopytoNextMonthExcel As Boolean
    ''' <summary>
    ''' When True, each accepted row has samRecord(24) overwritten from samRecord(25) and the last
    ''' packed record in almRecords replaced before the row is listed.
    ''' </summary>
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Below 2 the run renames list headers and may allow the next-month copy; above 1 the status
    ''' text notes that balances are as of the ending month.
    ''' </summary>
    Private iSecondPeriodMonths As Integer
    ''' <summary>
    ''' Every recap and weighted-rate line, with lines joined by smdot and cells by cmChar, each
    ''' starting with its first column; emptied at each run.
    ''' </summary>
    Private sScheduleTotalLines As String
    ''' <summary>
    ''' Number of lines held in sScheduleTotalLines, counted as each one is appended.
    ''' </summary>
    Private iAmScheduleTotalLines As Integer
    ''' <summary>
    ''' Status text built up through the run, then handed to RTB2 in one call at the end.
    ''' </summary>
    Private sRTB2 As String
    Private sWasDate As String
    ''' <summary>
    ''' Starts True; when False, only the progress bar wording changes to Recalculating.
    ''' </summary>
    Private bTheyPasted As Boolean = True
    Private bUseYield As Boolean
    ''' <summary>
    ''' Read before and after each row check; a rise marks that row as an import error, and above 99
    ''' the row loop stops.
    ''' </summary>
    Private iAmImportErrorCount As Integer
    ' The recap's bucket codes, premium first and discount second, as the bond screens hold them.
    Private sPD As String = "PD"
    ''' <summary>
    ''' Rebuilds the list from alPastedArray on every call, so totals, error counts and output lists
    ''' are reset before any row is read.
    ''' </summary>
    Private Sub psubFillListViewForBonds()
        Cursor = Cursors.WaitCursor
        ' Paired with the EndUpdate after the recap, so detail, recap and error lines all appear
        ' at once.
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        TboxCopyRow.Text = "1"
        ' Fresh lists each run; alExcelNextMonthOut is emptied again at the end when the run is
        ' canceled or TboxCopyRow is not 1.
        alExcelNextMonthOut = New ArrayList
        almRecords = New ArrayList
        bThereWereErrors = False
        Dim il1 As Integer = 0
        ' increment through array and check validity --------------------
        Dim s1 As String = "Verifying data and calculating "
        If bTheyPasted = False Then
            s1 = "Recalculating "
        End If
        qsubPBar(-1, alPastedArray.Count, s1 & alPastedArray.Count & " rows ....")
        alGraph = New ArrayList
        sRTB2 = ""
        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0
        bCanTheyCopytoNextMonthExcel = False
        Dim lvb1 As ListViewItem ' last balance
        ' Rows are buckets chosen per detail row (1 discount, 2 premium, 3 neither); column 0
        ' counts rows and columns 1 to 6 sum list cells, with column 5 as the base of both
        ' weighted rates.
        Dim dPeriodTotals(3, 6) As Double ' 4 rows, 7 columns Start to End
        Dim alPeriodStats As New ArrayList ' total count, accrued, amortized, discounted,premium
        ' Sum of rate times column-5 value over listed rows; divided by the column-5 total at the
        ' end to give the weighted rate.
        Dim dWeight As Double = 0.0# ' rate weight
        Dim dWeightEff As Double = 0.0# ' rate weight
        bUseYield = False ' switch for using yield of zero coupon date

        If smUSCchoice = "12" Then

        End If
        Dim iCt As Integer = 0 ' counter of good records
        Dim iSamLines As Integer
        iAmImportErrorCount = 0
        Dim sCalcDatePrevious As String = sCalcDate
        ' Two or fewer pasted rows are treated as no import and go straight to the No records
        ' message.
        If alPastedArray.Count > 2 Then
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
            sWasDate = sCalcDate
            sCalcDatePrevious = sCalcDate
            ' Column 3 holds each row's calculated amount, so its header becomes the month label
            ' of the calculation date.
            ListView1.Columns(3).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            If bThisIsSecondPass Then
            End If

            ' This local hides the PD field for the whole block, which is why the recap reaches
            ' the field through Me.
            Dim sPD As String = " "
            '-----------------------
            If bmMarketing = False Then
                ' The count here includes rows later rejected; smFeed ends each line of the status
                ' text.
                sRTB2 = "Imported Rows count: " & alPastedArray.Count & smFeed ' used & feed after last line
            Else
                sRTB2 = ""
            End If

            ' could have a disagreement with pasted date or already ran Bond ------------
            Dim iSamShift As Integer = 1  ' shift for remote bond calculations
            Try
                iSamShift = CInt(TboxCopyRow.Text)
            Catch
                iSamShift = 1
            End Try
            Dim iLocation As Integer = 0
            iSamShift = 1
            If Trim(TboxCopyRow.Text) = "1" Then
            End If
            ' Detail rows go through modLVStart, modLVAdd and modLVDone; recap and error lines
            ' after modLVDone use the invoke-delegate add instead.
            modLVStart()

            For il1 = iLocation To alPastedArray.Count - 1

                ' PROGRESS BAR ---------
                If (il1 + 1) Mod 25 = 0 Then
                    qsubPBar(il1 + 1, 0, " ")
                    If bmCancelPBar Then
                        modLVKill() ' changes to false
                        Exit For
                    End If
                End If
                ' don't assume correct record---------
                Dim iIndex As Integer = iAmImportErrorCount
                ' il1 + iSamShift is the one-based row number, since iSamShift is 1 by this point;
                ' samRecord is then read as the fields of this row.
                If pfunIsSamRecordOkayForBonds(il1 + iSamShift, CStr(alPastedArray(il1))) Then
                    ' this runs twice on MKTG then
                    If bThisIsSecondPass Then
                        ' Any failure leaves samRecord(24) and almRecords as they were, and the
                        ' row is still listed.
                        Try
                            Dim curSAM25 As Decimal = 0
                            ' curSAM25 ends equal to samRecord(25); for example 1234.5 is stored
                            ' in samRecord(24) as 1,234.50, which the amount cell and bucket
                            ' column 2 then use.
                            curSAM25 = CDec(samRecord(25)) - curSAM25
                            ' 3. recalculate a month monthly payment, amount, interesttotal, accrued

                            samRecord(24) = Format(curSAM25, "#,##0.00")
                            almRecords(almRecords.Count - 1) = modPack()
                        Catch
                        End Try
                    End If
                    Dim dSAM24 As Double = CDbl(samRecord(24))
                    Dim iY0 As Integer
                    If samRecord(6) = "P" Then
                    End If
                    Try ' to catch samples with errors
                        ' Detail line: first column samRecord(30), then twelve cells; their order
                        ' matters because the totals loop below reads cells by position.
                        Dim lvSCHED As ListViewItem = pfunLVNewWHITEFiller(samRecord(30)) ' rptgrp as first column
                        With lvSCHED
                            .SubItems.Add(samRecord(16))
                            .SubItems.Add(samRecord(8)) ' sm8 nominal int rate
                            .SubItems.Add(Format(dSAM24, "#,##0.00"))  ' calculated amount
                            .SubItems.Add(samRecord(25))
                            .SubItems.Add(samRecord(26)) ' par at start
                            .SubItems.Add(samRecord(2)) ' tran dates
                            .SubItems.Add(samRecord(29))
                            .SubItems.Add(ShowAnyDate(samRecord(43))) ' month EOM
                            .SubItems.Add(ShowAnyDate(samRecord(22)))
                            .SubItems.Add(samRecord(1))

                            ' MUST ALSO BE CAPTURING WEIGHTED RATE USING ON MONTH ENDING RECORDS
                            ' Both products are worked out before either weight is added. A bad
                            ' rate or weight passes on to the row Try, so the row is skipped
                            ' before it is listed and neither weight takes it.
                            Dim dRowWeight As Double = (CDbl(samRecord(1)) * CDbl(samRecord(2)))
                            Dim dRowWeightEff As Double = (CDbl(samRecord(16)) * CDbl(samRecord(2)))
                            dWeight += dRowWeight
                            dWeightEff += dRowWeightEff

                            ' For example, code D with value 0.75 gives discount 0.75 above
                            ' premium 0, so bucket 1 and D; code P with 0.5 gives bucket 2 and P;
                            ' any other code, or a zero value, gives bucket 3 and N.
                            Dim bt As Integer = 3 ' total accum row
                            Dim dDiscount As Double = 0 ' <= this will load the discount
                            Dim dPremium As Double = 0
                            If samRecord(6) = "D" Then dDiscount = CDbl(samRecord(8))
                            If samRecord(6) = "P" Then dPremium = CDbl(samRecord(8))
                            If dDiscount = 0 And dPremium = 0 Then
                                bt = 3
                                sPD = "N"
                            ElseIf dDiscount > dPremium Then
                                bt = 1
                                sPD = "D"
                            Else
                                bt = 2
                                sPD = "P"
                            End If
                            ' The code cell feeds no total; recap lines put their own code in this
                            ' same cell.
                            .SubItems.Add(sPD)

                            .SubItems.Add(samRecord(12))

                            ModListView.modLVAdd(ListView1, pfunLVBlue(lvSCHED, 3, "3", False))
                            ' Column 2 takes samRecord(24) directly; columns 1, 3, 4, 5 and 6
                            ' parse cells 2, 4, 5, 6 and 7, that is samRecord(8), (25), (26), (2)
                            ' and (29).
                            dPeriodTotals(bt, 0) += 1
                            For ili As Integer = 1 To 6
                                If ili = 2 Then
                                    dPeriodTotals(bt, ili) += CDbl(samRecord(24))
                                Else
                                    dPeriodTotals(bt, ili) += CDbl(lvSCHED.SubItems(ili + 1).Text)
                                End If
                            Next

                            ' Only rows that reach this point count toward the import limits and
                            ' the good-records total.
                            iCt += 1

                        End With
                    Catch ex As Exception
                        ex.ToString()
                        ' The row is left out of iCt, and the flag adds the error line after the
                        ' recap.
                        bThereWereErrors = True
                    End Try
                Else
                    ' Only a rejection that raised the error count flags the run; rejections that
                    ' add no error just move on.
                    If (iIndex < iAmImportErrorCount) Then
                        bThereWereErrors = True
                        ' At 100 logged errors the loop ends, and the recap block below is skipped
                        ' because the count is above 99, leaving this stop message as the status
                        ' text.
                        If iAmImportErrorCount > 99 Then
                            ' we reached an error limit, need to quit now this is important 

                            qsubImportErrorCountExceeded(99)
                            'this stops the routine ok
                            sRTB2 &= cmRed & cmBold & "ERROR COUNT EXCEEDED" & smFeed
                            sRTB2 &= "Please fix problem and import again." & smFeed
                            Exit For
                        End If
                    End If
                End If
                ' Checked after each row, so at most imMaxImport rows are listed; the message
                ' appears only when the sheet held more rows than the limit.
                If iCt >= imMaxImport Then
                    If (alPastedArray.Count > imMaxImport) Then
                        ' which version of primary software determines maximum records allowed
                        sRTB2 &= cmRed & "Maximum import count of " & imMaxImport & " records has been reached." & smFeed
                        bThereWereErrors = True
                    End If
                    Exit For
                End If
                ' Same stop for short files, using ibShortCount in place of imMaxImport.
                If bShortFile Then
                    If iCt >= ibShortCount Then
                        If (alPastedArray.Count > ibShortCount) Then
                            ' which version of primary software determines maximum records allowed
                            sRTB2 &= cmRed & "Demo maximum count of " & ibShortCount & " records has been reached." & smFeed
                            bThereWereErrors = True
                        End If
                        Exit For
                    End If
                End If
            Next
            ModListView.modLVDone(ListView1)

            ' RECAP OF ACCUMULATIONS BY SCHEDULE AND DISC/PREM
            If bmCancelPBar = False Then
                If iAmImportErrorCount <= 99 Then
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= smFeed
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                        ' Reset after reporting, so later checks see zero: the note about errors
                        ' above can follow, and the error-count line at the end is not repeated.
                        iAmImportErrorCount = 0
                        sRTB2 &= smFeed
                    End If

                    If bmMarketing = False Then
                        sRTB2 &= "Recap for Start" & sStartDateShort & smFeed
                    End If
                    Dim sSub As String
                    ' One recap line per non-empty bucket, in order 0 to 3; discount and premium
                    ' lines are colored and passed through pfunLVBlue like detail rows.
                    For il1 = 0 To 3
                        sSub = "None"
                        sPD = "N"
                        Select Case il1
                            Case 1
                                sSub = saShortFName(4)
                                ' The PD field holds premium first, so index 1 gives D for the
                                ' discount bucket and index 0 gives P for premium, matching the
                                ' codes set per row.
                                sPD = Me.sPD.Substring(1, 1)
                            Case 2
                                sSub = saShortFName(5)
                                sPD = Me.sPD.Substring(0, 1)
                            Case 0
                            Case 3
                        End Select
                        If dPeriodTotals(il1, 0) > 0 Then
                            Dim s2 As String = "Count: " & dPeriodTotals(il1, 0)
                            ' Recap lines keep the thirteen-cell layout of detail lines: count
                            ' text, the six sums, three blanks, the code and a blank.
                            lvb1 = pfunLVNewWHITEFiller(sSub) ' subtotal
                            If il1 = 1 Or il1 = 2 Then
                                lvb1.BackColor = ModColor.ModColorST2
                            End If
                            With lvb1
                                .SubItems.Add(s2)
                                .SubItems.Add(Format(dPeriodTotals(il1, 1), "#,##0.00"))
                                .SubItems.Add(Format(dPeriodTotals(il1, 2), "#,##0.00"))
                                .SubItems.Add(Format(dPeriodTotals(il1, 3), "#,##0.00"))
                                .SubItems.Add(Format(dPeriodTotals(il1, 4), "#,##0.00"))
                                .SubItems.Add(Format(dPeriodTotals(il1, 5), "#,##0.00"))
                                .SubItems.Add(Format(dPeriodTotals(il1, 6), "#,##0.00"))
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(sPD)
                                .SubItems.Add(" ")
                                If il1 = 1 Or il1 = 2 Then
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, pfunLVBlue(lvb1, 3, "3", False))

                                Else
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvb1)
                                End If
                                ' Each recap line is also serialized: smdot before every line
                                ' except the first, and cmChar before each cell after the first.
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvb1.SubItems(0).Text ' first column
                                iAmScheduleTotalLines += 1
                                For ili As Integer = 1 To lvb1.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvb1.SubItems.Item(ili).Text
                                Next
                            End With
                        End If
                    Next
                    ' The weighted lines need at least two good rows.
                    If iCt > 1 Then ' more than 1 record
                        ' summary totals at end row

                        Dim dPST As Double = dPeriodTotals(0, 5) + dPeriodTotals(1, 5) + dPeriodTotals(2, 5) + dPeriodTotals(3, 5)
                        Dim dPET As Double = dPeriodTotals(0, 6) + dPeriodTotals(1, 6) + dPeriodTotals(2, 6) + dPeriodTotals(3, 6)   ' 4 rows, 7 columns Start to End
                        ' Any failure here drops the remaining weighted lines without a message.
                        Try
                            ' WEIGHTED RATE AT END LINE
                            If dPST > 0 And dWeight > 0 Then
                                dWeight = dWeight / dPST
                                lvb1 = pfunLVNewWHITEFiller("$Weighted Rate:")
                                With lvb1

                                    .SubItems.Add(Format(dWeight, "#0.00000"))
                                    ' net premium difference of acquired and originated
                                    If dPeriodTotals(1, 2) <> 0 And dPeriodTotals(2, 2) <> 0 Then
                                        .SubItems.Add("Net: Disc-Prem =")
                                        .SubItems.Add(Format(dPeriodTotals(1, 2) - dPeriodTotals(2, 2), "#,##0.00"))
                                    Else
                                        .SubItems.Add("")
                                        .SubItems.Add("")
                                    End If

                                    .SubItems.Add("")
                                    .SubItems.Add("Totals:")

                                    .SubItems.Add(Format(dPST, "#,##0.00"))
                                    .SubItems.Add(Format(dPET, "#,##0.00"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvb1)
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvb1.SubItems(0).Text ' first column
                                iAmScheduleTotalLines += 1
                                For ili As Integer = 1 To lvb1.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvb1.SubItems.Item(ili).Text
                                Next
                            End If
                            ' Same weighting, using samRecord(16), the value shown in the first
                            ' detail cell.
                            If dPST > 0 And dWeightEff > 0 Then

                                dWeightEff = dWeightEff / dPST
                                lvb1 = pfunLVNewWHITEFiller("$Weighted Effective Rate:")
                                With lvb1

                                    .SubItems.Add(Format(dWeightEff, "#0.00000"))
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                    .SubItems.Add("")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvb1)
                                If sScheduleTotalLines <> "" Then
                                    sScheduleTotalLines &= smdot
                                End If
                                sScheduleTotalLines &= lvb1.SubItems(0).Text ' first column
                                iAmScheduleTotalLines += 1
                                For ili As Integer = 1 To lvb1.SubItems.Count - 1
                                    sScheduleTotalLines &= cmChar & lvb1.SubItems.Item(ili).Text
                                Next
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                    If iCt > 0 Then
                        ' Headers are renamed only for single-period runs with at least one good
                        ' row.
                        If iSecondPeriodMonths < 2 Then
                            Try
                                ListView1.Columns(0).Text = saShortFName(30) ' SeqNumber thru recalc
                                ListView1.Columns(6).Text = saShortFName(2) ' STATEMENT DATE
                                ListView1.Columns(8).Text = saShortFName(3)
                                ListView1.Columns(9).Text = saShortFName(22)
                                ListView1.Columns(10).Text = "Rate"
                            Catch

                            End Try
                        End If

                        ' A separate local, recomputed here because the earlier total exists only
                        ' inside the block for more than one row.
                        Dim dPST As Double
                        Dim iLoc As Integer
                        For iLoc = 0 To 3 ' total of beginning balances
                            dPST += dPeriodTotals(iLoc, 5) ' par at beginning
                        Next
                        sRTB2 &= "Okay records count: " & iCt & smFeed
                        sRTB2 &= saFName(2) & ": " & Format(dPST, "#,##0.00") & smFeed
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 &= "Accumulated and Balances are ""as of"" ending month." & smFeed
                        End If
                        sRTB2 &= "Double click a row record to view schedule." & smFeed
                        If bThereWereErrors And iAmImportErrorCount = 0 Then
                            sRTB2 &= cmRed & "Please note above error(s)." & smFeed
                        End If
                        ' END OF A GOOD AMORTIZATION LISTVIEW DISPLAY
                        If bThereWereErrors Then
                            ' The error line spans every column with only its first cell colored;
                            ' UseItemStyleForSubItems must be False for that cell color to take
                            ' effect.
                            lvb1 = pfunLVNewWHITEFiller("Error(s)") ' subtotal
                            For il1 = 1 To ListView1.Columns.Count - 1
                                lvb1.SubItems.Add(" ")
                            Next
                            lvb1.UseItemStyleForSubItems = False
                            lvb1.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvb1)
                        End If
                        If bmMarketing = False Then
                            Label1.Visible = True
                            Label1.BringToFront()
                            Label1.Refresh()
                        End If
                        ' All four conditions must hold for the next-month Excel copy to be
                        ' allowed.
                        If iSecondPeriodMonths < 2 AndAlso iAmImportErrorCount = 0 AndAlso iCt > 0 AndAlso bThereWereErrors = False Then
                            bCanTheyCopytoNextMonthExcel = True
                        End If

                    Else
                        sRTB2 &= "No records detected." & smFeed
                    End If
                    If iAmImportErrorCount > 0 Then
                        sRTB2 &= cmRed & "Error rows count: " & iAmImportErrorCount & smFeed
                    End If
                    ' The menus are enabled whenever the recap ran, even when no good rows were
                    ' found.
                    mMenuF2.Enabled = True
                    mMenuF3.Enabled = True
                    mMenuF5.Enabled = True
                    mmenuF8.Enabled = True
                End If
            Else
                sRTB2 &= "Process was canceled." & smFeed
            End If
        Else
            sRTB2 &= "No records were imported." & smFeed
        End If
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)

        ' Next-month output is kept only when TboxCopyRow reads 1 and the run was not canceled.
        If Trim(TboxCopyRow.Text) <> "1" Then
            alExcelNextMonthOut = New ArrayList
        End If
        If bmCancelPBar Then
            alExcelNextMonthOut = New ArrayList
        End If
        ' Marketing mode discards all the status text built above and shows fixed text instead.
        If bmMarketing Then
            sRTB2 = smFeed
            sRTB2 &= cmBold & cmGreen & "FASB 91 accounting for grouped loans ...." & smFeed
            sRTB2 &= "Maintain basic MBS, loan package data in an Excel worksheet." & smFeed
            sRTB2 &= smFeed
            sRTB2 &= "Log changes in the worksheet, such as to Par/Principal balances and the software accelerates deferral recognition proportionate to reductions in balance sheet values." & smFeed
            sRTB2 &= smFeed
            sRTB2 &= "The software automatically imports and calculates all records in a worksheet, including effective interest rates.  Complete accounting and reporting in a matter of seconds." & smFeed
            sRTB2 &= smFeed
            sRTB2 &= "Be up and running in no time" & smFeed
            sRTB2 &= "     You can even preserve current deferral balances (no adjusting journal entries)." & smFeed
        End If
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        ' Set again even when nothing was imported, so both dates match DP1 on return.
        sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        sWasDate = sCalcDate
        qsubPBar(alPastedArray.Count + 1, 0, " ")
    End Sub
    ''' <summary>
    ''' Shown and brought to the front after a run with good rows outside marketing mode.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label


End Class
