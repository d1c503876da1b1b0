Imports System.IO

Partial Public Class FormSystem
    Inherits MasterForm

    Private bIsSystemInitialized As Boolean = False
    Private smApplicationName As String = ""
    ''' <summary>
    ''' Title (0) and tasks (1) of report 99, the export of records (the "Export" line of the
    ''' Reports file).
    ''' </summary>
    Private smExportReportStuff(1) As String
    Private bmViewOutFile As Boolean = False
    Private bFASBisforKen As Boolean = False
    Private bALFA As Boolean = False
    Private smALFAFileName As String = ""
    Private smALFAFullFileName As String = ""
    Private bmUseSmallerPbar As Boolean = False
    Private bmShowDemoOptionsInTaskbar As Boolean = False
    Private smjvlineCredits As String = ""

    ''' <summary>
    ''' Lists the companies of System.txt (name and record type) and shows the current one,
    ''' company 1 at the start.
    ''' </summary>
    Private Sub psubFillCompaniesBox()
        Dim i As Integer
        ListView1.Items.Clear()
        For i = 1 To imCompanyCount
            Dim lItem As New ListViewItem(samCompanies(i, 4))
            lItem.SubItems.Add(samCompanies(i, 2))
            ListView1.Items.Add(lItem)
        Next i
        If imCompanyCount < 1 Then Exit Sub

        If imCompanyNumber < 1 Or imCompanyNumber > imCompanyCount Then imCompanyNumber = 1
        bCompanyOkay = True
        ' The selection handler sees the same company number and leaves the display to the call
        ' below.
        ListView1.Items(imCompanyNumber - 1).Selected = True
        ListView1.Items(imCompanyNumber - 1).EnsureVisible()
        psubDisplayCompany()
    End Sub

    ''' <summary>
    ''' Fills the reports list from the company's Reports file (samCompanies(0, 14)): one report a
    ''' line, TAB-separated title (with its [tags]), tasks and a note. The line titled "Export"
    ''' is report 99, the export of records, and is not listed.
    ''' </summary>
    Private Sub psubFillReportsBox()
        Dim r As Integer = 0
        ListView2.Items.Clear()
        iAmReport = -1
        smExportReportStuff(0) = ""
        smExportReportStuff(1) = ""
        ReDim samReports(0, 2)
        If Not bDisplayReportList Then Exit Sub

        Dim alReports As ArrayList = modDataFunReadAnyFile(samCompanies(0, 14), "Reports")
        ReDim samReports(alReports.Count, 2)
        For Each sLine As String In alReports
            If Trim(sLine) = "" Then Continue For
            Dim saLine() As String = Split(sLine, cmChar)
            ReDim Preserve saLine(2)
            If UCase(Trim(saLine(0))) = "EXPORT" Then
                smExportReportStuff(0) = "Export records"
                smExportReportStuff(1) = saLine(1)
                Continue For
            End If
            r += 1
            samReports(r, 1) = saLine(0)
            samReports(r, 2) = saLine(1)
            Dim lItem As New ListViewItem(saLine(0))
            lItem.SubItems.Add(saLine(2))
            ListView2.Items.Add(lItem)
        Next
    End Sub

    ''' <summary>
    ''' Adds a screen label under the last control of the Screens panel, 6 pixels apart (2 within
    ''' the description group).
    ''' </summary>
    Private Sub psubAddLabel(ByVal L As Label)
        Dim iTop As Integer = 4
        If PanelScreens.Controls.Count > 0 Then
            Dim cLast As Control = PanelScreens.Controls(PanelScreens.Controls.Count - 1)
            If bDescriptionLabel Then
                iTop = cLast.Top + cLast.Height + 2
            Else
                iTop = cLast.Top + cLast.Height + 6
            End If
        End If
        L.Top = iTop
        L.Left = 0
        modLabelEnable(L, True)
        L.Visible = True
        PanelScreens.Controls.Add(L)
    End Sub

    Private Sub psubFocus()
        Try
            If bDisplayReportList AndAlso ListView2.Items.Count > 0 Then
                ListView2.Focus()
            Else
                tboxFocus.Focus()
            End If
        Catch
            Focus()
        End Try
    End Sub

    ''' <summary>
    ''' The title shows while a screen opened from here is working; False puts it back.
    ''' </summary>
    Private Sub psubSetMyText(ByVal bScreenIsOpen As Boolean)
        If bScreenIsOpen Then
            sMeOldText = Text
            Text = sMeOldText & "   -   working ...."
        ElseIf sMeOldText <> "" Then
            Text = sMeOldText
        End If
        Refresh()
    End Sub

    ''' <summary>
    ''' The screens and system links take the list font's family at their own size.
    ''' </summary>
    Private Sub psubSetFonts()
        If FontLVFont Is Nothing Then Exit Sub
        For Each cControl As Control In PanelScreens.Controls
            cControl.Font = New Font(FontLVFont.FontFamily, cControl.Font.SizeInPoints, cControl.Font.Style)
        Next
        For Each cControl As Control In PanelSystem.Controls
            cControl.Font = New Font(FontLVFont.FontFamily, cControl.Font.SizeInPoints, cControl.Font.Style)
        Next
    End Sub

    Private Sub qsubDouseListViewIndex(ByVal lv As ListView)
        lv.SelectedItems.Clear()
    End Sub

    ''' <summary>
    ''' F1: the System Menu information in the larger help view.
    ''' </summary>
    Private Sub psubF1()
        Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp("S00")
        qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub WBarHelpFiles_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' File, Exit (and the end of a single utility company): the program ends, as psubGoto("29")
    ''' does, once the notes file is closed.
    ''' </summary>
    Private Sub psubEnd()
        If bmmodIDNotesIsOpen Then modIDNotesCloseNotes()
        End
    End Sub

    ''' <summary>
    ''' Opens the spreadsheet import or edit screen (bmSSAddNew tells which) on the master file
    ''' under the "M" lock. True when the screen could not be opened.
    ''' </summary>
    Private Function pfunOpenSpreadsheet(ByVal lLabel As Label) As Boolean
        Dim bError As Boolean = False
        qsubLock("M")
        If imError <> 0 Then Return True

        psubLabelProgress(True, Trim(lLabel.Text), lLabel)
        almRecords = modDataFunReadAnyFile(sqFileMaster, "Master File")
        imodOriginalRecordCount = almRecords.Count
        psubLabelProgress(False, "", Nothing)

        Dim myform As Form = New FormSpreadSheet
        Try
            myform.ShowDialog(Me)
        Catch ex As Exception
            Dim ErrDescription As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubInternalError("An error occurred trying to open (or while operating within) module: " & myform.Name & smFeed, ErrDescription)
            bError = True
        Finally
            myform.Dispose()
            Try
                Refresh() : qsubUnLock("M")
            Catch
            End Try
        End Try
        Return bError
    End Function

    ''' <summary>
    ''' View a record (PPQ, FXQ, DEQ, ACR): the master file is read under the "M" lock and shown.
    ''' </summary>
    Private Sub psubSRQView()
        qsubLock("M")
        If imError = 0 Then
            qsubDoing(True, "Reading Master file")
            almRecords = modDataFunReadAnyFile(sqFileMaster, "Master File")
            qsubDoing(False, "")
            If almRecords.Count < 2 Then
                ModForm.qfunMsgBox("The Master File has no records.", "No records", "O", "O", "1")
            Else
                Dim myform As Form = New FormViewPPQ
                Try
                    myform.ShowDialog(Me)
                Catch ex As Exception
                    Dim ErrDescription As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                    qsubInternalError("An error occurred trying to open (or while operating within) module: " & myform.Name & smFeed, ErrDescription)
                Finally
                    myform.Dispose()
                End Try
            End If
            almRecords = New ArrayList
            qsubUnLock("M")
        End If
        imError = 0
        psubFocus()
    End Sub

    ''' <summary>
    ''' After the accounting period screen: the company is shown again with its period settings.
    ''' </summary>
    Private Sub psubGetCurrentAccountingPeriodDates()
        psubDisplayCompany()
    End Sub

End Class
