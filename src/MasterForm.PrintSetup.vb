' Configures PrintDocument1 and its printer, shows the print or page-range dialogs, and then
' either sends the document straight to the printer or opens a maximized print preview.
' qsubPrintDocument is the main path: it calls qsubSetThePrinter to reset the page and error
' counters, and sets the page orientation. In report-printer mode it asks for a printer only for
' the first report, keeps the result in modPrintDocSettings and applies it again to later reports.
' qsubDisplayReport chooses between a report view form and qsubPrintDocument, then empties the
' shared MLV buffers. Helpers wait on the progress form, choose the print font, measure text width
' and switch to the system default printer, and several of them set bmCancelPBar to signal
' cancellation.
Imports System.Data.SqlClient
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The count selects the action: a positive count only moves the bar, zero sets up a new run
    ''' with a wait cursor and a hidden cancel button, and a negative count puts the form in its
    ''' finished state with the cursor, cancel button and control box back.
    ''' </summary>
    Friend Sub oldestqsubPBar(ByVal imPBarCount As Integer, ByVal imPBarMax As Integer, ByVal sMessage As String)
        ' uses old PBarForm
        Try
            ' Positive counts skip the reset below and go straight to the clamping step, so the
            ' range and message from the last reset stay in force.
            If imPBarCount > 0 Then
                ' just increment pbar
            Else
                ' 0 = Initialize pbar
                If imPBarCount < 0 Then
                    ' -1 = close pbar
                    If bmCancelPBar Then
                        ' Once the run has been cancelled, a close request leaves the form exactly
                        ' as it is.
                        Exit Sub
                    End If
                End If

                ' Update the gboxprogression with a new sMessage
                Dim sMsg As String
                ' Longer messages are cut to their first 100 characters, so a 130-character
                ' message shows only the first 100.
                If Len(sMessage) > 100 Then
                    sMsg = sMessage.Substring(0, 100)
                Else
                    sMsg = sMessage
                End If
                ModInvokeDelegates.ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, sMsg)
                If imPBarCount < 0 Then
                    FPBarForm.Cursor = Cursors.Default
                    FPBarForm.btnCancel.Visible = True
                    FPBarForm.btnCancel.Refresh()
                    FPBarForm.ControlBox = True
                    FPBarForm.Refresh()
                    ' Resetting the negative close code to zero lets the assignment below set
                    ' Value to 0; a ProgressBar rejects a Value below its Minimum.
                    imPBarCount = 0
                Else
                    FPBarForm.Cursor = Cursors.WaitCursor
                    FPBarForm.btnCancel.Visible = False
                    FPBarForm.btnCancel.Refresh()
                    FPBarForm.ControlBox = False
                    FPBarForm.Refresh()
                End If

                ' Value is zeroed before the new Maximum is applied, so every reset starts the bar
                ' empty.
                FPBarForm.PbarProgress.Minimum = 0
                FPBarForm.PbarProgress.Value = 0
                FPBarForm.PbarProgress.Maximum = imPBarMax
            End If
            ' Set the count
            If imPBarCount > FPBarForm.PbarProgress.Maximum Then
                ' Counts past the end are clamped: with Maximum 50, a count of 60 shows 50.
                FPBarForm.PbarProgress.Value = FPBarForm.PbarProgress.Maximum
            Else
                FPBarForm.PbarProgress.Value = imPBarCount
            End If
            ' The label shows the clamped value, not the raw count passed in.
            FPBarForm.lblCount.Text = "Count: " & FPBarForm.PbarProgress.Value

        Catch ex As Exception
            ' Any failure during the update is caught here, so a progress call never raises to its
            ' caller.
            ex.ToString()
        End Try
    End Sub

    ''' <summary>
    ''' Waits until FPBarForm.Tag reads "Open". It sleeps 50 ms between checks while the thread
    ''' reports alive and returns once it does not. Errors reading Tag, such as a Nothing Tag, are
    ''' caught and the check repeats.
    ''' </summary>
    Friend Sub qsubxxxPBarBeginThread()
        'new PBarForm3 and prior
        bmThreadError = False
        ' The error, cancel and close flags are cleared before the wait, so flags left over from
        ' the last run cannot end this one.
        smThreadErrorMessage = ""
        bmCancelPBar = False
        bmClosePBar = False
        bmThreadError = False
        Dim iTempCtr As Integer


        Dim iIsOpen As Integer = 1
        While iIsOpen = 1
            Try
                While FPBarForm.Tag.ToString <> "Open"
                    If qfunIs2014NthreadAlive() Then
                        System.Threading.Thread.Sleep(50)
                    Else
                        Exit Sub
                    End If
                End While
            Catch ex As Exception
            End Try

            ' After the polling loop, Tag is read again after trimming; the outer loop ends when
            ' it reads "Open" or the thread is gone, and otherwise starts polling again.
            Try
                If Trim(FPBarForm.Tag) = "Open" Then
                    iIsOpen = 0
                ElseIf Not qfunIs2014NthreadAlive() Then
                    iIsOpen = 0
                End If
            Catch ex As Exception
                ' A failed read, for example while Tag is still Nothing, pauses 25 ms before the
                ' next attempt, but only while the thread is alive.
                If qfunIs2014NthreadAlive() Then
                    Threading.Thread.Sleep(25)
                End If
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Waits until the progress form is the active form. If ActiveForm is Nothing or the progress
    ''' thread is no longer alive, the wait ends. Once the wait ends, it is marked
    ''' closed and hidden while it stays active.
    ''' </summary>
    Friend Sub qsubPBarxxxEndThread()
        'new PBarForm3 and prior
        Dim iTempCtr As Integer
        'no matter what, end once this bit is set

        Dim iIsClosing As Integer = 1
        ' iIsClosing is an Integer used as the loop condition, where any nonzero value counts as
        ' True.
        While iIsClosing
            Try
                ' The wait ends on any of three cases: no active form, the progress form being
                ' active (names compared after trimming), or the progress thread having stopped.
                If ActiveForm Is Nothing OrElse Trim(ActiveForm.Name) = FPBarForm.Name OrElse Not qfunIs2014NthreadAlive() Then
                    iIsClosing = 0
                Else
                    System.Threading.Thread.Sleep(25)
                End If
            Catch ex As Exception
            End Try
        End While

        ' Both the close flag and DialogResult are set after the wait; setting DialogResult on a
        ' form shown with ShowDialog ends its modal loop.
        bmClosePBar = True
        FPBarForm.DialogResult = DialogResult.OK
        Try
            If ActiveForm Is Nothing Then
                Exit Try
            End If
            ' The progress form is hidden again for as long as it is still reported as the active
            ' form; the Nothing check above keeps the Name read from failing.
            While ActiveForm.Name = FPBarForm.Name
                FPBarForm.Visible = False
            End While
        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Starts from an estimate of 7 pixels per character and replaces it with the measured width
    ''' when a Graphics can be created; the Single width is rounded to an Integer. With 5 pixels of
    ''' padding added at the end, "Total" comes to 40 if measuring fails.
    ''' </summary>
    Friend Function qmodHowWideIsThis(ByVal st As String, ByVal myfont As Font) As Integer
        qmodHowWideIsThis = Len(st) * 7
        Try
            Dim grfx As System.Drawing.Graphics
            grfx = Me.CreateGraphics
            qmodHowWideIsThis = grfx.MeasureString(st, myfont).Width
            grfx.Dispose()
        Catch ex As Exception
        End Try
        qmodHowWideIsThis = qmodHowWideIsThis + 5
    End Function


    ''' <summary>
    ''' When there are report columns and report view is enabled, the report opens in the REPORTVIEW
    ''' form; otherwise report-printer mode is turned off and the report goes to print preview.
    ''' </summary>
    Friend Sub qsubDisplayReport(ByVal fAnchorForm As Form, ByVal sPrintFileName As String)

        If MLVColumns.Count > 0 And bmUseReportView Then
            qfunOpenAForm(fAnchorForm, "REPORTVIEW")
            salPage = New ArrayList
        Else
            bmReportPrinter = False
            qsubPrintDocument(imTitleLines, sPrintFileName, False)
        End If

        ' The buffers are emptied on both paths, so each report must be built into fresh MLV
        ' lists.
        MLVText = ""
        MLV = New ArrayList
        MLVColumns = New ArrayList
    End Sub

    ''' <summary>
    ''' Without the font dialog, builds a regular font of modFontSize pixels in a fixed family; with
    ''' it, passes the chosen family and style code 1 to modColorFunSetPrinterFont.
    ''' </summary>
    Friend Sub qsubFontNormal()
        Dim printFontString As String
        If bUseFontDialog = False Then
            ' vbFixedFont.  
            ' vbVariableFont, vbProportionalFont is a different default
            Dim myFont = "microsoft sans serif"
            printFontString = myFont
            Try
                ' A failing Font constructor, for example with a size of zero or less, is caught
                ' and PrintFont keeps its previous value.
                PrintFont = New Font(printFontString, modFontSize, FontStyle.Regular, GraphicsUnit.Pixel)
            Catch ex As Exception
                ' invalid font configuration
            End Try
        Else
            PrintFont = modColorFunSetPrinterFont(FontPrinterFont.Name.ToString(), 1)
        End If

    End Sub

    ''' <summary>
    ''' Underlined counterpart of qsubFontNormal, using style code 2 on the font-dialog path.
    ''' </summary>
    Friend Sub qsubFontUnderline()
        Dim printFontString As String
        If bUseFontDialog = False Then
            ' vbFixedFont.  
            ' vbVariableFont, vbProportionalFont is a different default
            Dim myFont = "microsoft sans serif"
            printFontString = myFont
            Try
                ' Unlike qsubFontNormal, only ArithmeticException is caught here, so other
                ' exceptions from the Font constructor reach the caller.
                PrintFont = New Font(printFontString, modFontSize, FontStyle.Underline, GraphicsUnit.Pixel)
            Catch ex As ArithmeticException
                ' invalid font configuration
            End Try
        Else
            PrintFont = modColorFunSetPrinterFont(FontPrinterFont.Name.ToString(), 2)

        End If
    End Sub

    ''' <summary>
    ''' Asks for a page range and copy count only when pages exist and report-printer mode is off;
    ''' the result goes to iPageBegin and iPageEnd, and an iPageBegin of 0 means no printing.
    ''' </summary>
    Friend Sub psubAskAboutPrinter()
        If imodTotalPagesPrinted <= 0 Then
            'do nothing no pages to print.
        Else
            If bmReportPrinter = True Then

            Else
                ' following dialog only in standard mode - no print of individual pages.
                Try
                    Dim dlg As New PrintDialog()
                    dlg.Document = PrintDocument1
                    dlg.AllowSomePages = True
                    dlg.AllowSelection = False
                    dlg.AllowPrintToFile = False

                    ' Zero means no range has been set yet, so the dialog opens on the whole
                    ' document; with 12 pages it offers 1 to 12.
                    If imodPageBegin = 0 Then
                        imodPageBegin = 1
                    End If
                    If imodPageEnd = 0 Then
                        imodPageEnd = imodTotalPagesPrinted
                    End If

                    With dlg.PrinterSettings
                        .FromPage = imodPageBegin
                        .MinimumPage = 1
                        .ToPage = imodPageEnd
                        .MaximumPage = imodTotalPagesPrinted
                    End With
                    ' Orientation is recorded before the dialog so a change made inside it can be
                    ' detected.
                    Dim PortraitOrLandscape As String = dlg.PrinterSettings.DefaultPageSettings.Landscape.ToString
                    If (dlg.ShowDialog() = DialogResult.OK) Then
                        If dlg.PrinterSettings.PrintRange = Printing.PrintRange.AllPages Then
                            ' JAN 20 2013 bug fix Printing "All Pages" in portrait always printed just first page.
                            iPageBegin = 1
                            ' JAN 4 2013 #Bug Fix when pressing the print toolbar ToolStripID = 97 or printing an open GRRID DOC FROM GRdddocX.Vb
                            If dlg.PrinterSettings.DefaultPageSettings.Landscape.ToString <> PortraitOrLandscape Then
                                ' If the orientation changed, the page count from the earlier
                                ' layout no longer applies, so the limit is raised to 9999 and the
                                ' end page is not cut short.
                                imodTotalPagesPrinted = 9999
                            End If
                            iPageEnd = imodTotalPagesPrinted
                        Else
                            iPageBegin = dlg.PrinterSettings.FromPage
                            iPageEnd = dlg.PrinterSettings.ToPage
                        End If
                        Dim iPrinterChoice As String = dlg.PrinterSettings.PrinterName
                        ' The range is clamped into 1..total with the end never before the start:
                        ' with 12 pages, 0 to 20 becomes 1 to 12, and 8 to 5 becomes 8 to 8.
                        If iPageBegin < 1 Then
                            iPageBegin = 1
                        End If
                        If iPageEnd > imodTotalPagesPrinted Then
                            iPageEnd = imodTotalPagesPrinted
                        End If
                        If iPageEnd < iPageBegin Then
                            iPageEnd = iPageBegin
                        End If
                        ' The clamped range is stored back, so the next dialog opens on the range
                        ' chosen this time.
                        imodPageBegin = iPageBegin
                        imodPageEnd = iPageEnd
                        ' Copies are kept between 1 and the printer's MaximumCopies before being
                        ' applied to PrintDocument1.
                        Dim iCopiesChoice As Short = dlg.PrinterSettings.Copies
                        If iCopiesChoice < 1 Then
                            iCopiesChoice = 1
                        End If
                        Dim iMaximumCopies As Integer = PrintDocument1.PrinterSettings.MaximumCopies
                        If iCopiesChoice > CShort(iMaximumCopies) Then
                            iCopiesChoice = CShort(iMaximumCopies)
                        End If
                        PrintDocument1.PrinterSettings.Copies = iCopiesChoice
                    Else
                        ' A cancelled dialog sets the start page to 0, and the error path below
                        ' does the same.
                        iPageBegin = 0
                    End If
                Catch ex As Exception
                    Dim MsgString As String = Err.Description & smFeed
                    MsgString = MsgString & ex.ToString()

                    Call qsubQuickError("MASTERFORM01", "Printer Dialog error.", MsgString)
                    iPageBegin = 0
                End Try
            End If
        End If
    End Sub


    Private Sub psubTestDocument()
        imodPrinterError = 0
        Dim docTest As New PrintDocument
        ' docTest is pointed at PrintDocument1, so both checks below apply to the printer actually
        ' in use.
        docTest = PrintDocument1
        Dim sngRight As Single = docTest.DefaultPageSettings.Bounds.Bottom
        Dim sngBottom As Single = docTest.DefaultPageSettings.Bounds.Right
        Dim sPrinterName As String = docTest.DefaultPageSettings.PrinterSettings.PrinterName
        ' A printer whose name contains "GENERIC", in any case, is refused with error 102; an
        ' invalid printer gets 103. Both switch to the default printer and set the cancel flag,
        ' and imodPrinterError stays 0 only when both checks pass.
        If InStr(UCase(sPrinterName), "GENERIC", CompareMethod.Text) > 0 Then
            imodPrinterError = 102
            Dim MsgString As String = "Printer = " & sPrinterName & "   " & smFeed
            MsgString = MsgString & "Generic printer selected." & smFeed
            MsgString = MsgString & "Graphics printer required." & smFeed
            qfunMsgBox(MsgString, "Printer problem", "K", "K", "1")
            qsubSetDefaultPrinter()
            bmCancelPBar = True
            Return
        End If
        If docTest.DefaultPageSettings.PrinterSettings.IsValid = False Then
            imodPrinterError = 103
            Dim MsgString As String = "Printer = " & sPrinterName & "   " & smFeed
            MsgString = MsgString & "Is not a valid printer." & smFeed
            MsgBox(MsgString, MsgBoxStyle.Information, "Printer problem:")
            qsubSetDefaultPrinter()
            bmCancelPBar = True
            Return
        End If

        ' program should continue ok
    End Sub

    ''' <summary>
    ''' A new PrintDocument starts on the system default printer, so copying its printer name moves
    ''' PrintDocument1 to that printer.
    ''' </summary>
    Friend Sub qsubSetDefaultPrinter()
        Dim docTest As New PrintDocument
        Dim standardController As New System.Drawing.Printing.StandardPrintController
        docTest.PrintController = standardController
        PrintDocument1.PrinterSettings.PrinterName = docTest.PrinterSettings.PrinterName

    End Sub

    ''' <summary>
    ''' Resets the counters and page range before each print job and selects
    ''' StandardPrintController, which prints without the page-status dialog.
    ''' </summary>
    Friend Sub qsubSetThePrinter(ByVal sDoc As String)
        bmCancelPBar = False
        imodPrinterError = 0
        imodTotalPagesPrinted = 0
        imodPageBegin = 0
        imodPageEnd = 0

        Dim standardController As New System.Drawing.Printing.StandardPrintController
        PrintDocument1.PrintController = standardController

        With PrintDocument1.PrinterSettings
            .Copies = 1         'Or however many copies you want
            .FromPage = 1       'The print pages to print from
            .ToPage = 99999    'The Print pages to print to
        End With


        'new underlined print statement
        PrintDocument1.DocumentName = "BELTERA-" & sDoc
        imError = 0
        ' The working range starts at 1 to 999999, so every page qualifies until a dialog narrows
        ' it.
        iPageBegin = 1
        iPageEnd = 999999
        iReportCopies = 1
    End Sub

    ''' <summary>
    ''' Sets up the orientation and printer, then prints directly when bJustPrint is set or
    ''' report-printer mode is on, and otherwise shows a print preview.
    ''' </summary>
    Friend Sub qsubPrintDocument(ByVal iTemp As Integer, ByVal sReportName As String, ByVal bJustPrint As Boolean)
        bmPrintOnCRT = False
        imTitleLines = iTemp
        qsubSetThePrinter(sReportName)
        If bmReportPrinter Then
            bJustPrint = True
        End If

        ' The page line list always starts with one empty entry.
        alPageSalPrintLines = New ArrayList                 'end testprint lines
        alPageSalPrintLines.Add("")
        ' Equivalent to "Not bJustPrint Or imodPrintedReports = 0": previews and the first direct
        ' print take the default orientation from a fresh dialog's settings, and bmLandscape then
        ' forces landscape.
        If Not bJustPrint Or (bJustPrint And imodPrintedReports = 0) Then

            'Some printers return default as horizontal when the default is portrait. Why?
            Dim pdPrint As New System.Windows.Forms.PrintDialog
            Dim pdoPrint As New System.Drawing.Printing.PrintDocument
            pdPrint.Document = pdoPrint
            If pdPrint.PrinterSettings.DefaultPageSettings.Landscape = True Then
                PrintDocument1.DefaultPageSettings.Landscape = True
            Else
                PrintDocument1.DefaultPageSettings.Landscape = False
            End If
            If bmLandscape Then
                Try
                    PrintDocument1.DefaultPageSettings.Landscape = True
                Catch ex As Exception

                End Try
            End If
        End If

        If bmReportPrinter Then

            ' Only the first report in report-printer mode asks for a printer, unless
            ' bmAlwaysUseDefaultPrinter is set; the chosen settings are saved and reapplied to
            ' every later report.
            If imodPrintedReports = 0 Then

                'Some printers return default as horizontal when the default is portrait. Why?
                'The one good way to get around this is to simply set up a print dialog box and show that.
                If bmAlwaysUseDefaultPrinter = False Then
                    ' JAN 20 2018 'BUG on screen change to low contrast does not change.
                    Dim bRestartThread2014 As Boolean = False
                    ' A running progress thread is ended before the modal printer dialog and
                    ' restarted afterwards, but only when the dialog was not cancelled.
                    If qfunIs2014NthreadAlive() Then
                        qsubPBarEndThread2014()
                        bRestartThread2014 = True
                    End If


                    If lblDark.Visible Then
                        Try
                            lblDark.Cursor = Cursors.Default
                        Catch
                        End Try
                    End If

                    ' Wait cursors on the active form and the dark overlay are switched to the
                    ' default cursor while the dialog is open, then restored.
                    Dim bActiveFormWasWaitCursor As Boolean = False
                    Try
                        If qfunGetActiveForm.Cursor = Cursors.WaitCursor Then
                            qfunGetActiveForm.Cursor = Cursors.Default
                            bActiveFormWasWaitCursor = True
                        End If
                    Catch ex As Exception
                    End Try

                    ' JAN 20 2018   CHANGED IT FROM fanchorform to ActiveForm
                    Dim PrintDlg As New System.Windows.Forms.PrintDialog
                    PrintDlg.Document = PrintDocument1
                    PrintDlg.AllowSomePages = False
                    PrintDlg.AllowSelection = False
                    PrintDlg.AllowPrintToFile = False

                    Dim dlgrResult As DialogResult
                    dlgrResult = New DialogResult

                    dlgrResult = PrintDlg.ShowDialog(qfunGetActiveForm)


                    Try
                        If bActiveFormWasWaitCursor Then
                            qfunGetActiveForm.Cursor = Cursors.WaitCursor
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        If lblDark.Visible Then
                            lblDark.Cursor = Cursors.WaitCursor
                        End If
                    Catch
                    End Try

                    ' On cancel the method returns without printing or counting the report, so the
                    ' next call asks for a printer again.
                    If dlgrResult = DialogResult.Cancel Then
                        bmCancelPBar = True
                        Exit Sub
                    Else
                        If bRestartThread2014 Then
                            qsubRestartThread2014()
                        End If
                    End If
                    ' NOV 5 STORE THIS AWAY
                    modPrintDocSettings = PrintDocument1.DefaultPageSettings
                Else
                    ' store it away
                    modPrintDocSettings = PrintDocument1.DefaultPageSettings

                End If
            End If

            imodPrintedReports += 1
            ' Previously recalled here
            PrintDocument1.DefaultPageSettings = modPrintDocSettings

        End If


        If bJustPrint Then
            qsubPrintDoc1()
        Else
            bmPrintOnCRT = True
            Try
                ' objects
                Dim pv As New PrintPreviewDialog
                pv.Document = PrintDocument1
                pv.WindowState = FormWindowState.Maximized
                With pv
                    ' added 8 2 2020
                    If smProgram = "WebPPQ.exe" Then
                        pv.FormBorderStyle = FormBorderStyle.Sizable
                    Else
                        pv.FormBorderStyle = FormBorderStyle.FixedSingle
                    End If
                    ' replace fixed single with sizeable if we want to be able to enlarge/maximize it
                    .Text = smReportTitle
                    .PrintPreviewControl.Zoom = 1
                    .ShowInTaskbar = False
                    .Icon = ModForm.Icon
                    .StartPosition = FormStartPosition.CenterScreen
                    .UseAntiAlias = False
                End With
                bInitializePrint = True

                Try

                    If bmMultipleScreens Then
                        Try
                            Me.Cursor = Cursors.WaitCursor
                            Try
                                pv.ShowDialog(qfunGetActiveForm)
                                pv.Close()
                                ' Only on the multiple-screen path, closing the preview before
                                ' printing has finished marks the run as cancelled and empties
                                ' salPage.
                                If bPrintingIsDone = False Then
                                    bmCancelPBar = True
                                End If
                                salPage = New ArrayList
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                        Me.Cursor = Cursors.Default
                    Else
                        Try

                            pv.ShowDialog(qfunGetActiveForm)
                            pv.Close()
                        Catch ex As Exception
                        End Try
                    End If
                Catch ex As Exception
                End Try
                pv.Dispose()
            Catch ex As Exception
                Dim MsgString As String = Err.Description & smFeed
                MsgString = MsgString & ex.ToString()

                Call qsubQuickError("MASTERFORM01", "Print Preview (print to screen) error.", MsgString)
            End Try


        End If
        bmPrintOnCRT = False                            'back to printer
        alPageSalPrintLines = New ArrayList
    End Sub


    ''' <summary>
    ''' PrintDocument.Print runs the whole job before returning. A failure is reported, and imError
    ''' is set to 102; bPrintingIsDone ends True either way.
    ''' </summary>
    Private Sub qsubPrintDoc1()
        bInitializePrint = True
        Try

            PrintDocument1.Print()
        Catch ex As Exception
            Dim MsgString As String = Err.Description & smFeed
            MsgString = MsgString & ex.ToString()

            Call qsubQuickError("MASTERFORM01", "General Printing error.", MsgString)

            imError = 102
            bPrintingIsDone = True
        End Try
        bPrintingIsDone = True
    End Sub

End Class
