' Opens the VALREREL schedule for a clicked list row and handles the period and quick-calculation
' controls that rerun this form's calculation. A double-click unpacks the row's record, maps the
' current choice to another one, opens the schedule, and then restores the choice, the working
' file names and alGraph. Date, second-period and quick-calc changes move alReDoArray into
' alPastedArray and rerun btnf6_Click. bIAmLoaded gates the handlers that test it, so they do
' nothing until it is True.
Partial Public Class FormVALREREL44
    Inherits MasterForm
#Region " Windows Form Designer generated code "
#End Region

    'adding #11


    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        ' The row index comes back in qIndex. alIDindex maps it to a record number, or to "RH" or
        ' "Group" for heading rows, which open nothing.
        qsubGetListViewIndex(ListView1)
        Dim i As Integer = qIndex

        'adding #3 to next line
        Try
            ' The outer Try covers a row index that falls outside alIDindex. The inner Try leaves
            ' the handler when the entry is not numeric.
            If CStr(alIDindex.Item(i)) = "RH" Or CStr(alIDindex.Item(i)) = "Group" Then Exit Sub
            Try
                i = CInt(alIDindex.Item(i))
            Catch
                Exit Sub
            End Try
        Catch
            Exit Sub
        End Try

        ' Only a valid position in almRecords opens a schedule. IHadIt keeps the choice so the
        ' Catch and the end of the handler can put it back.
        If i >= 0 AndAlso i < almRecords.Count Then
            Dim IHadIt As String = smUSCchoice
            Try
                'get the next form and pass i
                modUnpack(almRecords.Item(i))
                'do all swaps here

                IHadIt = smUSCchoice

                Select Case smUSCchoice
                    ' Choices 9, 10 and 11 clear field 15 and copy field 23 into field 19 before
                    ' the choice is remapped.
                    Case "9", "10", "11" : samRecord(15) = "" : samRecord(19) = samRecord(23)

                End Select

                ' Maps the choice to the one the schedule opens with. For example, "10" becomes
                ' "2", "13" becomes "52", and an unlisted choice such as "7" becomes "1".
                Select Case smUSCchoice
                    Case "44"
                        smUSCchoice = "54"

                        'adding #11
                        If Not bmVALREREL53IsActive AndAlso bDoingIssueCosts Then samRecord(30) &= " for Column O Costs"

                    Case "13", "40" : smUSCchoice = "52"
                    Case "10" : smUSCchoice = "2"
                    Case "11" : smUSCchoice = "3"
                    Case Else : smUSCchoice = "1"
                End Select

                modsetVALRERELWorkingFileNames(smUSCchoice)
                bmUSCcrossapp = True

                ' Graph data is set aside so the opened form starts with an empty alGraph. It is
                ' restored afterwards, or left empty if there was none.
                Dim alTemp As New ArrayList
                If alGraph.Count > 0 Then
                    alTemp.AddRange(alGraph)
                    alGraph = New ArrayList
                End If
                qfunOpenAForm(Me, "VALREREL")
                ' The list takes the keyboard back from the closed schedule, so F8 and F3 are heard again.
                ListView1.Focus()
                If alTemp.Count > 0 Then
                    alGraph = New ArrayList : alGraph.AddRange(alTemp)
                Else
                    alGraph = New ArrayList
                End If

                ' Puts back the choice held before the remap, and the file names that follow from
                ' it.
                smUSCchoice = IHadIt
                modsetVALRERELWorkingFileNames(smUSCchoice)

                imRVWidthReportNumber = 1
                alModColorChangeFontsForTheseForms = New ArrayList : alModColorChangeFontsForTheseForms.Add(ListView1) 'adding #4
                psubModColorSetFontSizes()

                moduleclose.bmCloseVALREREL = False
                Me.Cursor = Cursors.Default

                ModForm.qsubMoveCursor(alMoveCursorArray)

            Catch
                ' The file names are reset only when the choice had already been changed.
                If smUSCchoice <> IHadIt Then
                    smUSCchoice = IHadIt
                    modsetVALRERELWorkingFileNames(smUSCchoice)
                End If
            End Try
            bmUSCcrossapp = False
        End If
    End Sub

    'adding #11
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        Me.Refresh()
        ' Nothing reruns without a remembered date or pending redo data. Moving within the same
        ' month and year is also ignored, because modDateYYMM reduces both dates to that pair.
        If sWasDate = "" OrElse alReDoArray.Count = 0 Then Exit Sub
        Dim sIsDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
        If modDateYYMM(sWasDate) = modDateYYMM(sIsDate) Then Exit Sub
        ' The second period drops back to none and the months box to "1". Only then are the redo
        ' rows moved into the pasted list and the calculation rerun.
        bIAmLoaded = False
        CBFontSize.Text = "1"
        iSecondPeriodMonths = 0
        alPass1Interest = New ArrayList
        bIAmLoaded = True
        alPastedArray = New ArrayList : alPastedArray.AddRange(alReDoArray) : alReDoArray = New ArrayList : bTheyPasted = False
        Dim e1 As New System.EventArgs
        btnf6_Click(sender, e1)
        bTheyPasted = True
    End Sub

    Private Sub btnSecondPass_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The second-pass flag and bTheyPasted = False hold only while btnf6_Click runs. The graph
        ' is cleared afterwards.
        bThisIsSecondPass = True
        alPastedArray = New ArrayList : alPastedArray.AddRange(alReDoArray) : alReDoArray = New ArrayList : bTheyPasted = False
        Dim e1 As New System.EventArgs
        btnf6_Click(sender, e1)
        bTheyPasted = True
        bThisIsSecondPass = False
        alGraph = New ArrayList
    End Sub

    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        ' The F8 and F11 menu items are enabled exactly while their labels are visible.
        mmenuF8.Enabled = LabelF8.Visible
    End Sub

    Private Sub LabelF11_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF11.VisibleChanged
        mmenuF11.Enabled = LabelF11.Visible
    End Sub

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try : CBFontSize.DroppedDown = False : Catch ex As Exception : End Try
        psubCalculateMonths()
        ' A first entry picked before any second period shows 1, the one month chosen.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = CStr(iSecondPeriodMonths)
        CBFontSize.Refresh()
    End Sub

    ''' <summary>
    ''' Turns the selected index into a month count, such as index 2 giving 3 months, and reruns as
    ''' a second pass. Picking the first entry when no second period exists does nothing.
    ''' </summary>
    Private Sub psubCalculateMonths()
        If Not bIAmLoaded Then Exit Sub
        Dim i As Integer
        Try
            i = CBFontSize.SelectedIndex
        Catch
            ' If the index cannot be read, it is taken as 1, which gives 2 months.
            i = 1
        End Try
        If iSecondPeriodMonths = 0 And i = 0 Then Exit Sub
        i += 1
        iSecondPeriodMonths = i
        Dim e As New System.EventArgs
        Dim s As New Button : btnSecondPass_Click(s, e)
    End Sub

    'adding #14
    Private Sub RB1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB1.CheckedChanged
        If Not bIAmLoaded Then Exit Sub
        ' Shows the discount explanation, padded for a wider box and titled with the group box's
        ' caption, whenever RB1 changes state after loading.
        Dim s2 As String = ModDocVALREREL.pfunModDocFASBDiscount()
        qsubOK(s2 & qfunPadForBiggerMsgBox(200), Trim(GroupBox2.Text))
    End Sub

    'adding #14
    Private Sub RB8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB8.CheckedChanged
        If Not bIAmLoaded Then Exit Sub
        Dim s1 As String = ModDocVALREREL.pfunModDocFASBIncludeFutureBegin()
        qsubOK(s1 & qfunPadForBiggerMsgBox(200), Trim(GroupBoxBeginDate.Text))
    End Sub

    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If Not bIAmLoaded Then Exit Sub
        Try
            Dim i As Integer
            Try : i = CBQuickCalcs.SelectedIndex : Catch ex As Exception : i = 0 : End Try
            Dim s As String = CStr(CBQuickCalcs.Items(i))
            Dim iMc As Integer = 1
            ' Quick-calc entries 1 to 4 and 6 to 9 are quarters of 3 months, and entries 5 and 10
            ' are whole years of 12 months. Entries 1 to 5 use this year and 6 to 10 use last
            ' year. For example, entry 7 gives 04/01 of last year and 3 months.
            Select Case i
                Case 1 To 4, 6 To 9
                    iMc = 3
                Case 5, 10
                    iMc = 12
                Case Else : iMc = 0
            End Select

            Dim sY As String
            Select Case i
                Case 1 To 5 : sY = sThisYearQC
                Case 6 To 10 : sY = sLastYearQC
                Case Else : sY = sThisYearQC
            End Select

            Dim sD As String
            Select Case i
                Case 1, 5, 6, 10 : sD = "01"
                Case 2, 7 : sD = "04"
                Case 3, 8 : sD = "07"
                Case 4, 9 : sD = "10"
                ' Any other entry, such as 0, uses this year, the month from the first two
                ' characters of smDate, and 1 month.
                Case Else : iMc = 1 : sD = moddata.smDate.Substring(0, 2)
            End Select
            Try
                DP1.Value = moddata.modGetDate(sD & "/01/" & sY, True)
                Dim e1 As New System.EventArgs
                Dim s1 As New DateTimePicker
                DP1_CloseUp(s1, e1)
                ' After the date rerun, the month count is written to the box and its commit
                ' handler is run as if chosen by hand. The box then reads "1" again for a single
                ' month, and the quick-calc box shows the picked entry.
                CBFontSize.Text = CStr(iMc)
                If iMc > 0 Then
                    e1 = New System.EventArgs
                    Dim s2 As New ComboBox
                    CBFontSize_SelectionChangeCommitted(s2, e1)
                    If iMc = 1 Then CBFontSize.Text = "1"
                End If
                CBQuickCalcs.Text = s
            Catch : End Try

        Catch : End Try
    End Sub
End Class
