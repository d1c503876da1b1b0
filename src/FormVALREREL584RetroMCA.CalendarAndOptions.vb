' Keeps a calculation form in step with its date picker (DP1), its months box (CBFontSize) and
' several menu and label options. When the picked month differs from the month recorded before,
' the form may warn that the month disagrees with the file date. It then moves the saved rows from
' alReDoArray into alPastedArray and reruns psubF6. A new month count takes the same path with
' bThisIsSecondPass set. Other handlers open another form while saving and restoring shared module
' state, export the list to PDF, and keep paired menu items enabled opposite to each other.
Imports PdfSharp.Drawing
Imports System.IO
Imports System.IO.Path
Imports System.Runtime.InteropServices

Partial Public Class FormVALREREL584RetroMCA
    Inherits RENLAVO.MasterForm

    ''' <summary>
    ''' Reads sCalendarRestrictionDate as YYYYMM and sets DP1 from it. If that month matches
    ''' smDate's month under modDateYYMM, DP1 gets smDate itself; otherwise it gets the month's last
    ''' day. Example: "202402" becomes "02/01/2024", then 29 days, then "02/29/2024". Any error is
    ''' swallowed and leaves DP1 unchanged.
    ''' </summary>
    Private Sub psubSetNewCalendarDate()
        Try
            ' Substring(4,2) is the month and Substring(0,4) is the year, giving MM/01/YYYY. A
            ' value shorter than six characters throws, and the Catch absorbs it.
            Dim sCalendarVariable As String = sCalendarRestrictionDate.Substring(4, 2) & "/" & "01" & "/" & sCalendarRestrictionDate.Substring(0, 4)
            If modDateYYMM(sCalendarVariable) = modDateYYMM(smDate) Then
                sCalendarVariable = smDate
            Else
                Dim dToday As Date = modGetDate(sCalendarVariable, True)
                Dim iLastDays As Integer = Date.DaysInMonth(dToday.Year, dToday.Month)
                ' Substring(6,4) takes the year back out of the MM/01/YYYY string built above.
                sCalendarVariable = sCalendarVariable.Substring(0, 2) & "/" & Format(iLastDays, "00") & "/" & sCalendarVariable.Substring(6, 4)
            End If
            DP1.Value = modGetDate(sCalendarVariable, True)
            DP1.Refresh()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Warns only when a restriction date is set and the picked month differs from the file month.
    ''' </summary>
    Private Sub psubCalendarRestriction()
        If sCalendarRestrictionDate <> "" Then
            Dim sTest As String = ChangeToMDY(DP1.Value.ToShortDateString)
            Dim sCalendarVariable As String = sCalendarRestrictionDate.Substring(4, 2) & "/" & "01" & "/" & sCalendarRestrictionDate.Substring(0, 4)
            If modDateYYMM(sTest) <> modDateYYMM(sCalendarVariable) Then
                ' The empty branch is the accepted case: the file month equals smDate's month and
                ' the picked month compares at or above it, so moving forward from the current
                ' file raises no caution.
                If modDateYYMM(sCalendarVariable) = modDateYYMM(smDate) And modDateYYMM(sTest) >= modDateYYMM(smDate) Then
                Else
                    Dim sMonthYear As String = modfunMonthYearDate(sCalendarVariable)
                    Dim sMessage As String = smFeed
                    sMessage = sMessage & cmRed & cmBold & "Caution:" & smFeed
                    sMessage = sMessage & smFeed
                    sMessage = sMessage & "The calendar month and year do not agree with the File YYYYMM Date: " & sMonthYear & smFeed
                    sMessage = sMessage & smFeed
                    sMessage = sMessage & "The system will calculate records ""as of"" " & " the selected calendar month, but bear in mind the results and totals may not agree with a file which may have been imported ""as of"" that date due to new records, purged records and other possible changes which could affect amortization." & smFeed
                    sMessage = sMessage & "     Once a monthly file has been imported, the system is applying any calendar month selection and ""Number of months to calculate"" to the records in that file only." & smFeed
                    sMessage = sMessage & smFeed
                    sMessage = sMessage & "It is recommended the calendar month be changed only when importing the most recently available file AND that the calendar date only be moved forward in time." & smFeed
                    sMessage = sMessage & smFeed
                    qsubOK(sMessage & qfunPadForBiggerMsgBox(400), "Calendar date does not agree with file date")
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' A rerun happens only when an earlier date was recorded, rows are saved in alReDoArray, and
    ''' the year-month actually changed. Picking another day in the same month does nothing.
    ''' </summary>
    Private Sub DP1_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles DP1.CloseUp
        Me.Refresh()
        If sWasDate <> "" Then
            If alReDoArray.Count > 0 Then
                Dim sNewDate As String = ChangeToMDY(DP1.Value.ToShortDateString)
                If modDateYYMM(sWasDate) <> modDateYYMM(sNewDate) Then
                    psubCalendarRestriction()
                    ' bIAmLoaded stays False while the month count and interest list are reset, so
                    ' psubCalculateMonths skips any rerun during that window.
                    bIAmLoaded = False
                    CBFontSize.Text = "1"
                    iSecondPeriodMonths = 0

                    alPass1Interest = New ArrayList

                    bIAmLoaded = True

                    ' The saved rows are copied before alReDoArray is replaced, so they survive
                    ' the reset and feed psubF6 as pasted input.
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList

                    ' bTheyPasted is False only while psubF6 runs and is set back to True after it
                    ' returns.
                    bTheyPasted = False
                    Dim y As EventArgs = New System.EventArgs

                    psubF6()
                    bTheyPasted = True

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same repaste sequence as a month change, with bThisIsSecondPass True only during
    ''' psubF6. Afterwards it clears ModListView.alGraph.
    ''' </summary>
    Private Sub btnSecondPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        bThisIsSecondPass = True

        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList

        bTheyPasted = False
        Dim y As EventArgs = New System.EventArgs

        psubF6()
        bTheyPasted = True
        bThisIsSecondPass = False
        ModListView.alGraph = New ArrayList
    End Sub

    ''' <summary>
    ''' Four menu commands are usable only while the F8 label is shown.
    ''' </summary>
    Private Sub LabelF8_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF8.VisibleChanged
        mmenuF8.Enabled = LabelF8.Visible
        mMenuF2.Enabled = LabelF8.Visible
        menuReportsThisScreen.Enabled = LabelF8.Visible
        menuReportsReportList.Enabled = LabelF8.Visible
    End Sub
    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception
        End Try
        psubCalculateMonths()
        ' The box then shows the month count, not the selected index, or 1 when no second period exists yet.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths
        CBFontSize.Refresh()
    End Sub
    ''' <summary>
    ''' Example: index 0 while iSecondPeriodMonths is 0 leaves everything unchanged. Index 2 stores
    ''' 3 months and reruns through btnSecondPass_Click. If reading the index fails, the count
    ''' becomes 2.
    ''' </summary>
    Private Sub psubCalculateMonths()
        If bIAmLoaded Then
            Dim iMonth As Integer
            Try
                iMonth = CBFontSize.SelectedIndex
            Catch
                iMonth = 1
            End Try
            If iSecondPeriodMonths = 0 And iMonth = 0 Then
                'DON'T RERUN, INITIALIZING THE VALUE TO ZERO THE FIRST TIME IN.
            Else
                iMonth += 1 'SO ZERO MONTHS IS ONE MONTH, NOT NO CALCULATION AT ALL.
                iSecondPeriodMonths = iMonth

                Dim e = New System.EventArgs
                Dim b = New Windows.Forms.Button
                btnSecondPass_Click(b, e)

            End If
        End If
    End Sub
    Private Sub SetTotalsOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubAskTotalsOnlyOption(0)
    End Sub
    ''' <summary>
    ''' Switches smUSCchoice to "2" and its working file names, and parks the alGraph contents so
    ''' the opened form starts with an empty list. After qfunOpenAForm returns, it restores
    ''' ibShortCount, the choice, the file names and the graph.
    ''' </summary>
    Private Sub CalculateOneLoan_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iBackIbShort As Integer = ibShortCount
        Dim sBackSmVALRERELChoice As String = smUSCchoice
        smUSCchoice = "2"
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = False
        Dim alDoThese As ArrayList = New ArrayList
        If ModListView.alGraph.Count > 0 Then
            alDoThese.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If
        qfunOpenAForm(Me, "VALREREL")

        ibShortCount = iBackIbShort
        If alDoThese.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alDoThese)
        Else
            ModListView.alGraph = New ArrayList
        End If
        smUSCchoice = sBackSmVALRERELChoice
        modsetVALRERELWorkingFileNames(smUSCchoice)
        imRVWidthReportNumber = 1 ' reset this
        ' Font sizes are reapplied for ListView1 alone, then the cursor position and shape are
        ' restored.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
        bmUSCcrossapp = False
    End Sub
    ''' <summary>
    ''' F5 and F11 are shown and hidden together with F3.
    ''' </summary>
    Private Sub LabelF3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF3.VisibleChanged
        LabelF5.Visible = LabelF3.Visible
        LabelF11.Visible = LabelF3.Visible
    End Sub
    ''' <summary>
    ''' Only a left-button release on the F11 label starts the PDF export.
    ''' </summary>
    Private Sub LabelF11_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF11.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim eve As New System.EventArgs
            pdf_Click(sender, eve)
        End If
    End Sub
    ''' <summary>
    ''' bDoingPDF is True during the print pass that fills ModCustomer.salPage. Because the reset
    ''' and the page clearing follow the Try block, they run even after a failed export.
    ''' </summary>
    Private Sub pdf_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            bDoingPDF = True
            psubPrintListView(False)
            ModFormPDF(Me, ModCustomer.salPage)
        Catch ex As Exception
            qsubOK("The PDF could not be created: " & ex.Message, "PDF export")
        End Try
        bDoingPDF = False
        ModCustomer.salPage = New ArrayList
    End Sub
    Private Sub DisplayExpenseNegative_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            bDisplayExpenseAsNegative = True
            psubIsExpenseNegative()
        Catch
        End Try
    End Sub
    Private Sub DoNotDisplayExpenseNegative_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            bDisplayExpenseAsNegative = False
            psubIsExpenseNegative()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the two menu items opposite, so only the option not currently in effect can be chosen.
    ''' </summary>
    Private Sub psubIsExpenseNegative()
        If bDisplayExpenseAsNegative Then
            mMenuDisplayExpenseAsNegative.Enabled = False
            mMenuDoNotDisplayExpenseAsNegative.Enabled = True
        Else
            mMenuDisplayExpenseAsNegative.Enabled = True
            mMenuDoNotDisplayExpenseAsNegative.Enabled = False
        End If
    End Sub
End Class
