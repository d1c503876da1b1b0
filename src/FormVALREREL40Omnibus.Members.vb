Partial Class FormVALREREL40Omnibus

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf11_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' F11 does nothing while LabelF11 is hidden.
        If LabelF11.Visible = False Then Exit Sub
        psubF11()
        ListView1.Focus()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim alScreenGraph As New ArrayList
        ' alGraph holds this screen's graph; it is kept aside while the report runs and put back.
        If alGraph.Count > 0 Then
            alScreenGraph.AddRange(alGraph)
            alGraph = New ArrayList
        End If
        psubPrintListView(True)
        imRVWidthReportNumber = 1
        alGraph = New ArrayList
        If alScreenGraph.Count > 0 Then alGraph.AddRange(alScreenGraph)
        ' As after Reports: the list takes the keyboard back from the closed view.
        ListView1.Focus()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As New FormMarketingRTB
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub


    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub btnSetRow2Only_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubSetRow2Only()
    End Sub

    ''' <summary>
    ''' Asks for the number of blank rows (0 through 9) the schedule inserts after each month's
    ''' activity; an entry out of range is refused and asked again, a cancel keeps the old value.
    ''' </summary>
    Private Sub iSkiprows_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sInvalid As String = ""
        Dim iOld As Integer = iSkipRows
        Do
            If sInvalid <> "" Then qsubSoundError("1")
            smHelpDescription = sInvalid & "Enter a value of 0 through 9 for the number of blank rows the schedule should insert following each month's activity." & smFeed
            smHelpDescription &= "(a change takes place the next time a record is imported)" & smFeed & smFeed & cmChar & "value" & smdot & iSkipRows
            Dim bOpened As Boolean = qfunOpenAForm(Me, "GETONEVALUE")
            Me.Refresh()
            If bOpened And modDialogResult = Windows.Forms.DialogResult.OK And smHelpDescription <> smsquare Then
                Try
                    iSkipRows = CType(Trim(smHelpDescription), Integer)
                Catch
                    iSkipRows = iOld
                End Try
            End If
            sInvalid = ""
            If iSkipRows < 0 Or iSkipRows > 9 Then
                sInvalid = "Invalid" & smFeed
                iSkipRows = iOld
            End If
        Loop While sInvalid <> ""
        smHelpDescription = ""
    End Sub

    ''' <summary>
    ''' A row of the schedule with sTitle in its first column and the other columns blank.
    ''' </summary>
    Private Sub psubBlankLine(ByVal sTitle As String)
        RD(0) = sTitle
        For iCol As Integer = 1 To UBound(RD)
            RD(iCol) = " "
        Next
        salPage.Add(modfunListViewJoin("Y"))
    End Sub

    ''' <summary>
    ''' The blank rows (iSkipRows) that separate one month's activity from the next.
    ''' </summary>
    Private Sub psubSkiprows()
        For iRow As Integer = 1 To iSkipRows
            psubBlankLine("")
        Next
    End Sub

    ''' <summary>
    ''' The column letters (A to G) over the schedule's amount columns, repeated before the recap
    ''' (iBlock 1) and before each year of the monthly schedule (iBlock 2), with the deferral type
    ''' sDType; in the report view the row carries the sFuture format of the captions.
    ''' </summary>
    Private Sub psubColumnLetters(ByVal sFuture As String, ByVal iBlock As Integer, ByVal sDType As String)
        If iBlock = 1 Then
            RD(0) = "Recap: " & sDType
        Else
            RD(0) = "Schedule: " & sDType
        End If
        For iCol As Integer = 1 To 7
            If iCol <= UBound(RD) Then RD(iCol) = Chr(Asc("A") + iCol - 1)
        Next
        salPage.Add(modfunListViewJoin("Y"))
        If sFuture <> "" Then
            RD(0) = sFuture & RD(0)
            MLV(MLV.Count - 1) = Join(RD, cmChar)
        End If
    End Sub


    ''' <summary>
    ''' Premium or discount of a package: a carrying amount (plus dAdjustment) above par is a
    ''' premium (P), below par a discount (D), equal to it neither (N). Field 6 takes the type now;
    ''' field 19 keeps the type the package first had. True when the type has switched since; with
    ''' bReport the switch is listed for row iRow.
    ''' </summary>
    Private Function modfunFASBTestIfPDswitched(ByVal dPar As Double, ByVal dCarrying As Double, ByVal dAdjustment As Double, ByVal iRow As Integer, ByVal bReport As Boolean) As Boolean
        Dim dDifference As Double = Math.Round(dCarrying + dAdjustment - dPar, 2)
        If dDifference > 0 Then
            samRecord(6) = "P"
        ElseIf dDifference < 0 Then
            samRecord(6) = "D"
        Else
            samRecord(6) = "N"
        End If
        If Trim(samRecord(19)) = "" Then samRecord(19) = samRecord(6)
        Dim bSwitched As Boolean = (samRecord(6) <> "N" AndAlso samRecord(19) <> "N" AndAlso samRecord(6) <> samRecord(19))
        If bSwitched AndAlso bReport Then
            alFASBErrors.Add("Row " & iRow & ": " & samRecord(30) & " is now a " & IIf(samRecord(6) = "D", "Discount", "Premium").ToString & ".")
        End If
        Return bSwitched
    End Function


    ' The function keys act as on the twin screen FormVALREREL59, each only while its label is
    ' shown; the form previews the keys, so they reach it while the list has the focus.
    Private Sub FormVALREREL40Omnibus_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        smKeyDown = CType(e.KeyCode, String)
        Select Case e.KeyCode
            Case Keys.Escape : psubEscape()
            Case Keys.F1 : psubF1()
            Case Keys.F2 : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case Keys.F3 : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            Case Keys.F4 : If LabelF4.Visible Then psubEscape()
            Case Keys.F6 : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case Keys.F7 : btnf7_Click(sender, New System.EventArgs)
            Case Keys.F8 : If LabelF8.Visible Then btnf8_Click(sender, New System.EventArgs)
            Case Keys.F11 : btnf11_Click(sender, New System.EventArgs)
            ' Populate Excel, as on the sibling screens 502 and 584, with this list's column formats.
            Case Keys.F5 : If LabelF5.Visible Then modLVfunPopulateExcel(Me, samCompanies(0, 15), ListView1, True, 0, 0, "A,R,M,M,M,M,M,M,D,D,R,A,N", lblDark)
        End Select
    End Sub

    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF5.MouseUp, LabelF11.MouseUp, LabelF4.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp, LabelF8.MouseUp
        If e.Button = MouseButtons.Left Then FormVALREREL40Omnibus_KeyDown(sender, New KeyEventArgs(CType([Enum].Parse(GetType(Keys), Mid(CType(sender, Label).Name, 6)), Keys)))
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF6()
    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    ''' <summary>
    ''' Paste worksheet records (F6), or calculate the rows of an imported file or a second pass:
    ''' the packages are verified and listed as of the calendar month by the calculation thread.
    ''' The rows stay in alPastedArray for a recalculation of another period.
    ''' </summary>
    Private Sub psubF6()
        If bTheyPasted Then
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            bIAmLoaded = True
        End If
        ' Row 2's Start month is read again on each run, for the calendar month now set.
        sStartDate = ""
        Label1.Visible = False
        Cursor = Cursors.WaitCursor
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF11.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        mmenuF8.Enabled = False
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        If pfunPasteData() Then
            qfunIsEitherThreadAlive()
            If Not bmCancelPBar Then
                oThread = New System.Threading.Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")
            End If
        End If
        ' The thread enables the Reports and New Year menus: their labels follow them.
        LabelF8.Visible = mmenuF8.Enabled
        LabelF3.Visible = mMenuF3.Enabled
        ' Full View follows its menu; Populate Excel and Graph follow New Year as on 502 and 584
        ' (Graph only where its menu is built, choices 13 and 40).
        LabelF2.Visible = mMenuF2.Enabled
        ' Full View stands on the form, over the list as Label1 does.
        LabelF2.BringToFront()
        LabelF5.Visible = LabelF3.Visible
        LabelF11.Visible = LabelF3.Visible AndAlso mmenuF11 IsNot Nothing
        If mmenuF11 IsNot Nothing Then mmenuF11.Enabled = LabelF11.Visible
        If bmCancelPBar Then
            bmCancelPBar = False
            qsubOK("All records may not be accounted for.", "Operation canceled")
        End If
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The calculation thread of psubF6: the packages verified and listed.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForBonds()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Recalculates the pasted packages for the months-to-calculate period.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        bThisIsSecondPass = True
        bTheyPasted = False
        psubF6()
        bTheyPasted = True
        bThisIsSecondPass = False
    End Sub

    ' The worksheet columns this screen reads (A to BZ: twelve month groups and the delay column).
    Private Const iMaxImportColumns As Integer = 78
    Private sExcelReportFileNameOpened As String = ""

    ''' <summary>
    ''' Open Excel (F7): browse for the worksheet; it is imported and calculated (or, without import
    ''' rights, only opened in its own program).
    ''' </summary>
    Private Sub psubF7()
        If LabelF7.Visible = False Then Exit Sub
        bTheFileWasImported = False
        Try
            If bmOkayToOpenAndImportAFile = False Then
                Dim OpenAFile As New ClassOpenAFile
                OpenFileDialog1.Filter = OpenAFile.ClassOpenAFileBrowseFilters(2)
                OpenFileDialog1.Title = "Open a file to launch Excel.exe"
                If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    sExcelReportFileNameOpened = OpenFileDialog1.FileName
                    Me.Refresh()
                    qsubShell(OpenFileDialog1.FileName, "", False)
                End If
            Else
                Dim bFirstRowHasNames As Boolean = True
                Dim sUseSheet As String = ""
                alPastedArray = qfunOpenImport(Me, "", OpenFileDialog1, sExcelReportFileNameOpened, bFirstRowHasNames, sUseSheet, iMaxImportColumns)
                If alPastedArray.Count > 0 Then
                    ' pfunPasteData keeps these rows instead of reading the clipboard.
                    bTheFileWasImported = True
                    psubF6()
                End If
            End If
        Catch
            Me.Refresh()
            qsubOK("Could not import the file.", "Error")
        Finally
            bTheFileWasImported = False
        End Try
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ' A double click on a package row shows its schedule; the rows follow almRecords, the totals
    ' rows after them have no record.
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        qsubGetListViewIndex(ListView1)
        If qIndex < 0 OrElse qIndex >= almRecords.Count Then Exit Sub
        modUnpack(CStr(almRecords(qIndex)))
        psubDisplayASchedule()
    End Sub

End Class
