' Each row of the list can open a schedule form, and a change of date or month count runs
' btnf6_Click again on the rows kept in alReDoArray. The double-click unpacks the row and maps its
' type code to a schedule choice. It sets aside shared state: the choice, alGraph and
' ibShortCount. It opens VALREREL and then restores that state. The recalculation paths move
' alReDoArray into alPastedArray. They hold bTheyPasted False only while btnf6_Click runs.
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Partial Public Class FormVALREREL15
    Inherits MasterForm

    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label

    Private bDoTotalsOnly As Boolean

    ''' <summary>
    ''' True only while btnSecondPass_Click is running btnf6_Click, so code reached from there can
    ''' tell a second pass from a first one.
    ''' </summary>
    Private bThisIsSecondPass As Boolean

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs)

        ' In totals-only mode only the first row, index 0, gets past this check.
        If bDoTotalsOnly = True Then
            qsubGetListViewIndex(ListView1)
            If qIndex > 0 Then
                Exit Sub
            End If
        End If
        qsubGetListViewIndex(ListView1)
        Dim iInd = qIndex
        If iInd < 0 Then Exit Sub
        If iInd >= almRecords.Count Then Exit Sub

        Try
            Dim bLoadForm As Boolean = True
            modUnpack(almRecords.Item(iInd))
            ' Rows whose type field is a subtotal, total, skip or error marker open no form, but
            ' they still reach the cursor move below.
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "SKIP", "ERROR"
                    bLoadForm = False
            End Select

            If bLoadForm = True Then
                Dim sOldVALRERELChoice As String = smUSCchoice
                Dim bCont As Boolean = True
                ' The type code picks the schedule: "2" gives "6", "1" gives "7", and "3" or "7"
                ' gives "8" with menu "PPQ4". A code starting with "6", such as "61", also gives
                ' "7". An empty code makes Substring throw, and the Catch leaves bCont False.
                Select Case samRecord(6)
                    Case "2"
                        smUSCchoice = "6"
                    Case "1"
                        smUSCchoice = "7"
                    Case "3", "7"
                        smUSCchoice = "8"
                        sUSCcallingMenu = "PPQ4"
                    Case Else
                        bCont = False
                        Try
                            If samRecord(6).Substring(0, 1) = "6" Then
                                smUSCchoice = "7"
                                bCont = True
                            End If
                        Catch ex As Exception
                        End Try

                End Select

                If bCont = True Then
                    Try
                        samRecord(13) = ""
                        samRecord(14) = ""
                        ' Subitems 12 and 13 carry the worksheet and row. The Try keeps a short
                        ' row from stopping the form opening.
                        If ListView1.Items.Item(iInd).SubItems.Count > 12 Then
                            If Trim(ListView1.Items.Item(iInd).SubItems.Item(12).Text) <> "" Then
                                samRecord(13) = "Worksheet: " & ListView1.Items.Item(iInd).SubItems.Item(12).Text
                                samRecord(14) = "   Row: " & ListView1.Items.Item(iInd).SubItems.Item(13).Text
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    modsetVALRERELWorkingFileNames(smUSCchoice)
                    bmUSCcrossapp = True
                    ' alGraph is emptied while the opened form runs and refilled from the copy
                    ' afterwards, so the list's graph rows survive.
                    Dim alKeepGraph As New ArrayList
                    If alGraph.Count > 0 Then
                        alKeepGraph.AddRange(alGraph)
                        alGraph = New ArrayList
                    End If

                    Dim iShortCount As Integer = ibShortCount
                    bCont = qfunOpenAForm(Me, "VALREREL")
                    ' As after the import and Reports: the list takes the keyboard back from the closed
                    ' schedule, so F2 and F3 are heard again.
                    ListView1.Focus()

                    ibShortCount = iShortCount

                    sUSCcallingMenu = ""

                    If alKeepGraph.Count > 0 Then
                        alGraph = New ArrayList
                        alGraph.AddRange(alKeepGraph)
                    Else
                        alGraph = New ArrayList
                    End If
                    imRVWidthReportNumber = 1
                    alModColorChangeFontsForTheseForms = New System.Collections.ArrayList
                    alModColorChangeFontsForTheseForms.Add(ListView1)
                    psubModColorSetFontSizes()
                End If

                ' Runs whether or not the form opened, putting back the caller's choice and its
                ' file names.
                smUSCchoice = sOldVALRERELChoice
                modsetVALRERELWorkingFileNames(smUSCchoice)
            End If

            ModForm.qsubMoveCursor(alMoveCursorArray)
            Cursor = Cursors.Default
        Catch
        End Try
        ' Cleared outside the Try, so an exception cannot leave the cross-app flag set.
        bmUSCcrossapp = False
    End Sub
    Private Sub DP1_CloseUp(sender As Object, e As EventArgs)
        Refresh()
        If sWasDate = "" Then Exit Sub
        'was anything loaded?
        If alReDoArray.Count <= 0 Then Exit Sub
        Dim sNowDate As String = moddata.ChangeToMDY(DP1.Value.ToShortDateString)
        ' Recalculates only when the year-month changes. Moving from 31 March to 1 April reruns
        ' the rows, but moving within one month does nothing.
        If modDateYYMM(sWasDate) <> modDateYYMM(sNowDate) Then
            ' bIAmLoaded is False while the months box is reset, so psubCalculateMonths would
            ' return at once during the reset.
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True
            alPastedArray = New ArrayList
            alPastedArray.AddRange(alReDoArray)
            alReDoArray = New ArrayList
            bTheyPasted = False
            btnf6_Click(sender, New System.EventArgs())
            bTheyPasted = True
        End If
    End Sub
    Private Sub btnSecondPass_Click(sender As Object, e As EventArgs)
        bThisIsSecondPass = True
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        ' bTheyPasted is False only for the call, then set back to True.
        bTheyPasted = False
        btnf6_Click(sender, New System.EventArgs())
        bTheyPasted = True
        bThisIsSecondPass = False
    End Sub
    Private Sub CBFontSize_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception
        End Try
        psubCalculateMonths()
        ' The box shows the month count, or "1" when no second period is set.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub

    Private Sub psubCalculateMonths()
        If bIAmLoaded = False Then Exit Sub
        Dim [iS] As Integer
        Try
            ' SelectedIndex is zero-based, so index 2 gives 3 months. With no selection, index -1
            ' gives 0 months.
            [iS] = CBFontSize.SelectedIndex
        Catch ex As Exception
            [iS] = 1
        End Try
        ' Picking the first entry before any period is set changes nothing, so no recalculation is
        ' run.
        If iSecondPeriodMonths = 0 And [iS] = 0 Then Exit Sub

        [iS] += 1
        iSecondPeriodMonths = [iS]
        ' A new Button stands in as the sender, because btnSecondPass_Click does not read it.
        btnSecondPass_Click(New System.Windows.Forms.Button(), New System.EventArgs())

    End Sub

    Private Sub SetJVChoice_Click(sender As Object, e As EventArgs)
        psubAskJVOption()
    End Sub

    Private Sub SetTotalsOnly_Click(sender As Object, e As EventArgs)
        psubAskTotalsOnlyOption(0)
    End Sub

    Private Sub CBFontSize_VisibleChanged(sender As Object, e As EventArgs) Handles CBFontSize.VisibleChanged
        LabelMonthsToCalculate.Visible = CBFontSize.Visible
    End Sub

    ''' <summary>
    ''' LabelF5 always takes LabelF3's visibility.
    ''' </summary>
    Private Sub LabelF3_VisibleChanged(sender As Object, e As EventArgs)
        LabelF5.Visible = LabelF3.Visible
    End Sub
End Class
