' Holds form-wide state shared with other parts of the program, such as progress bar values, print
' page counters and flags, paired code lists, mouse position and context menu data, alongside the
' designer controls and menu items. qsubCreatePDF builds a PDF in memory from a list of image
' files, one page per image sized to that image, then adds a closing text page and saves the
' document before handing it to ModForm.qsubShell. qfunExcelOpenOrImport and
' qfunOkayToShowPasteText build the explanatory texts for choosing between importing a file and
' opening it to copy and paste records. qfunExcelImportAFile imports a named file through
' qfunOpenImport with bqAskFileImportOpenQuestion switched off for that one call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections
Imports System.Data.OleDb
Imports System.IO
Imports System


Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


Imports System.Drawing.Text

Imports System.Drawing.Printing

Imports System.ComponentModel



Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form


    Private qreadFileOutArray As ArrayList 'this is the same as readfileoutarray, but Form1 is always active, so when we are enter modules, they will get this variable, not FixZipForVALREREL
    ''' <summary>
    ''' qfunExcelImportAFile sets this False just before its qfunOpenImport call and True right
    ''' after it.
    ''' </summary>
    Private bqAskFileImportOpenQuestion As Boolean
    Private qfMyImportingForm As Form


    Friend qPbarMessageWas As String
    Friend qPbarValueWas As Integer
    Friend qPbarMaximumWas As Integer

    Private alPageSalPrintLines As ArrayList

    Friend saqMouseHover() As String


    Friend bqMustEnd As Boolean

    Friend sqFullFileName As String
    Friend bqFullFileNameOkay As Boolean

    'we need these five items flexible for FinancialData, FinancialDemo, and IncomeTaxPlan
    Friend PrintFont As System.Drawing.Font

    Friend iPageNumber As Integer
    Friend iPageLine As Integer
    Friend iTitleLines As Integer
    Friend bInitializePrint As Boolean


    'we need these five items flexible for FinancialData, FinancialDemo, and IncomeTaxPlan
    Friend iPageBegin As Integer 'the first page  Allow.FromPage = 1,  Allow.ToPage = [oPrintDoc].GetPrintPageCount.  -1 means print all pages
    Friend iPageEnd As Integer 'the last page (not used right now since allow.page = allpages
    Friend iReportCopies As Integer
    Friend bPrintingIsDone As Boolean
    Friend iPrintLoop As Integer
    Friend GLNames As ArrayList
    Friend GLNames2 As ArrayList
    Friend TypeCodes As ArrayList
    Friend TypeCodes2 As ArrayList
    Friend LinksCodes As ArrayList
    Friend LinksCodes2 As ArrayList
    Friend VendorCodes As ArrayList
    Friend VendorCodes2 As ArrayList
    Friend LocationCodes As ArrayList
    Friend LocationCodes2 As ArrayList

    Friend aBreak As String() 'used for starting a shell task and not wanting to wait until the shell task is completed to continue

    Friend sShellProgramName As String

    Friend qCoordinate As Point
    Friend qX, qY As Integer 'mouse coordinates in rich text
    Friend qIndex As Integer 'index of the cursor, amount of text in richtextbox up-to-and-until the cursor, character position of the cursor in richtextbox
    Friend qMenu As ContextMenu 'for the right-clicking of the mouse
    Friend bqClipboardCopiedOK As Boolean 'this refers to copy of the clipboard now into qrttemp, not the copy file
    Friend qMenuEditItems As MenuItem
    Public WithEvents LabelProgressBarCount As System.Windows.Forms.Label
    Public WithEvents ButtonCancelProgressBar As System.Windows.Forms.Button
    Public WithEvents PanelProgressBarContainer As System.Windows.Forms.Panel
    Friend WithEvents qGroupBoxDoing As System.Windows.Forms.GroupBox
    Friend qrect As Rectangle

    'Required by the Windows Form Designer
    Friend components As System.ComponentModel.IContainer

    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents btnEscape As System.Windows.Forms.Button
    Friend WithEvents lblPanelHelp As System.Windows.Forms.Label
    Friend WithEvents PanelHelp As System.Windows.Forms.Panel
    Friend WithEvents btnF2 As System.Windows.Forms.Button
    Friend WithEvents btnF3 As System.Windows.Forms.Button
    Friend WithEvents btnF1 As System.Windows.Forms.Button
    Friend WithEvents WBarFile As System.Windows.Forms.MenuItem
    Friend WithEvents btnF4 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents BtnUndo As System.Windows.Forms.Button
    Friend WithEvents btnCut As System.Windows.Forms.Button
    Friend WithEvents BtnCopy As System.Windows.Forms.Button
    Friend WithEvents BtnPaste As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnSelectAll As System.Windows.Forms.Button
    Friend WithEvents ContextMenuq As System.Windows.Forms.ContextMenu
    Friend WithEvents BtnEditAdd As System.Windows.Forms.Button
    Friend WithEvents BtnGoToHelp As System.Windows.Forms.Button

    Friend WithEvents qPboxPrinter As System.Windows.Forms.PictureBox
    Friend WithEvents qPboxMonitor As System.Windows.Forms.PictureBox
    Friend WithEvents WEBarUndo As System.Windows.Forms.MenuItem

    Friend WithEvents WEBarCut As System.Windows.Forms.MenuItem
    Friend WithEvents WBarHelpFiles As System.Windows.Forms.MenuItem
    Friend WithEvents WBarAbout As System.Windows.Forms.MenuItem
    Friend WithEvents WBarFPrintAll As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarCopy As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarPaste As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarPasteHelp As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarDeleteAll As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarDeleteSelected As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents WBarFPrintSelected As System.Windows.Forms.MenuItem
    Friend WithEvents WBarFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents WEBarDeselect As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Expects at least two entries; with exactly two, no image pages are made and the PDF holds
    ''' only the closing text page.
    ''' </summary>
    Friend Sub qsubCreatePDF(ByVal alPastedArray As ArrayList)
        'alpastedarray is: 0== full path + filename of the file to crate
        'alpastedarray is: 1== message page will be printed from the BELTERA template
        'alpastedarray is: 2== the full path & file name of any other pages needing to be added to the pdf
        Try
            ' Runs first so it is done before any XFont further down is constructed.
            ModPDFsubSetFontResolver()
            If alPastedArray.Count < 2 Then
                MsgBox("Alex, alPastedArray has less than 2 entries", MsgBoxStyle.Information)
                Exit Sub
            End If
            'first, add folder name if not included
            'note: alpastedarray(1) was the sales pitch page, but it was removed in 2024
            Dim sIniFolder = "C:\DEVX\PDF-Marketing\"
            Dim iJ As Integer = 0
            ' Any entry other than index 1 that contains no backslash is treated as a bare file
            ' name and prefixed with sIniFolder, so "page.png" becomes sIniFolder & "page.png";
            ' index 1 is skipped because it is display text, not a path. Option Strict Off lets
            ' these Object elements be passed to InStr, and later to XImage.FromFile, as strings
            ' without casts.
            For iJ = 0 To alPastedArray.Count - 1
                If iJ <> 1 Then
                    If InStr(alPastedArray(iJ), "\") = 0 Then
                        Dim sNewFile As String = sIniFolder & alPastedArray(iJ)
                        ' The entry is rewritten in place in the caller's ArrayList, so the caller
                        ' sees the prefixed paths after this method returns.
                        alPastedArray(iJ) = sNewFile
                    End If
                End If
            Next
            ' Everything is built in memory; nothing is written to disk until pdf.Save near the
            ' end.
            Dim pdf As PdfDocument = New PdfDocument()
            Dim sString As String = "Contoso Ledger Company     www.contoso-ledger.example"
            ' Any cmCharQuote characters are stripped from the author text before it is stored in
            ' the document properties.
            pdf.Info.Author = sString.Replace(cmCharQuote, "")
            sString = "pdf Marketing File"
            pdf.Info.Title = sString
            sString = "support@contoso-ledger.example"
            pdf.Info.Keywords = sString

            Dim bLandscape As Boolean = True
            ' One page per image file from index 2 onward. After orientation and size are set,
            ' Width and Height are set from the image's pixel size plus 75, so a 1000 x 600 image
            ' gives a 1075 x 675 page.
            For iJ = 2 To alPastedArray.Count - 1
                Dim osrc_page1 As PdfPage = pdf.AddPage
                If bLandscape Then
                    osrc_page1.Orientation = PageOrientation.Landscape
                    osrc_page1.Size = PageSize.Legal
                Else
                    osrc_page1.Orientation = PageOrientation.Landscape
                    osrc_page1.Size = PageSize.A3
                End If
                Dim xImage As XImage = XImage.FromFile(alPastedArray(iJ))
                osrc_page1.Width = xImage.PixelWidth + 75
                osrc_page1.Height = xImage.PixelHeight + 75
                Dim osrc_sec As XGraphics = XGraphics.FromPdfPage(osrc_page1)
                ' The image is drawn from the top-left corner at 98% of its pixel size; the 1000 x
                ' 600 example covers 980 x 588 and leaves a blank strip on the right and bottom.
                ' The graphics object and image are disposed on each pass, so only one image is
                ' held at a time.
                osrc_sec.DrawImage(xImage, 0, 0, xImage.PixelWidth * 0.98, xImage.PixelHeight * 0.98)
                osrc_sec.Dispose()
                xImage.Dispose()
            Next

            'now add the promo sales pitch page to the pdf
            Dim opdf As PdfPage = pdf.AddPage
            Dim sPortraitLandscape As String = "L"
            If bLandscape Then
                opdf.Orientation = PageOrientation.Landscape
                sPortraitLandscape = "L"
                opdf.Size = PageSize.A3
            Else
                opdf.Orientation = PageOrientation.Landscape
                sPortraitLandscape = "L"
                opdf.Size = PageSize.A3
            End If
            Dim opdfgraphic As XGraphics
            Dim orect As XRect
            Dim osolidBrush As XBrush
            Dim oPen As XPen
            Dim fBarcodeHeight As Single
            Dim fBarcodeLeft As Single
            Dim fLineLeft As Single
            Dim fLineRight As Single
            opdfgraphic = XGraphics.FromPdfPage(opdf)
            'Create a graphic element of XGraphics  on pdf, and xbrush colors 
            orect = New XRect(0, 0, opdf.Width, opdf.Height)
            osolidBrush = XBrushes.Black
            oPen = New XPen(XColors.Black, 1)

            fBarcodeHeight = oPen.Width
            fBarcodeLeft = 20
            fLineLeft = 10
            fLineRight = 850
            If sPortraitLandscape = "L" Then
                fLineRight = 1100
                fBarcodeLeft = 30
            End If

            Dim fHeight As Single = opdf.Height
            fLineRight = opdf.Width
            fLineRight -= 50
            If sPortraitLandscape = "L" Then
                fLineRight -= 5
            End If
            ' qsubFontNormal is called before PrintFont is read; the PDF fonts take only its
            ' family name and derive their sizes from GetHeight.
            qsubFontNormal()
            Dim dFontSizing As Double
            dFontSizing = PrintFont.GetHeight()
            dFontSizing += 20
            Dim ofont As XFont
            ofont = New XFont(PrintFont.FontFamily.Name, dFontSizing, XFontStyleEx.Regular)
            ofont = New XFont(PrintFont.FontFamily.Name, dFontSizing, XFontStyleEx.Regular)
            Dim fFontHeight As Single = ofont.Height
            If fFontHeight < 9 Then fFontHeight = 9
            fFontHeight += imPixels
            Dim fPageHeight As Single = opdf.Height

            Dim sText As String = "Contoso Ledger Company"
            ' From here fBarcodeLeft serves as the X coordinate and fLineLeft as the running Y
            ' coordinate for every line on this page.
            fBarcodeLeft = 100
            fLineLeft = 100
            ofont = New XFont(PrintFont.FontFamily.Name, dFontSizing, XFontStyleEx.Bold)
            ' A width of 1 makes the rectangle only an anchor: CenterLeft starts the text at its
            ' left edge, vertically centred within one font height.
            orect = New XRect(fBarcodeLeft, fLineLeft, 1, ofont.Height)
            osolidBrush = XBrushes.DarkGreen
            opdfgraphic.DrawString(sText, ofont, osolidBrush, orect, XStringFormats.CenterLeft)

            osolidBrush = XBrushes.Black

            fLineLeft += 40
            dFontSizing = dFontSizing - 10
            ofont = New XFont(PrintFont.FontFamily.Name, dFontSizing, XFontStyleEx.Regular)
            ' Each line moves 40 down before it is drawn, and case 4 adds 100 more to set off the
            ' last two lines; starting from 140, the lines land at Y 180, 220, 260, 400 and 440,
            ' and the italic note below at 490.
            For iJ = 1 To 5
                Select Case iJ
                    Case 1
                        sText = "www.contoso-ledger.example"
                    Case 2
                        sText = "1-800-555-0100"
                    Case 3
                        sText = "support@contoso-ledger.example"
                    Case 4
                        fLineLeft += 100
                        sText = "Price page with free demo ...."
                    Case 5
                        ' Index 1 of the list is trimmed and printed as the final line, directly
                        ' under the fixed line from case 4.
                        sText = Trim(alPastedArray(1))
                End Select
                fLineLeft += 40
                orect = New XRect(fBarcodeLeft, fLineLeft, 1, ofont.Height)
                opdfgraphic.DrawString(sText, ofont, osolidBrush, orect, XStringFormats.CenterLeft)
            Next
            fLineLeft += 50
            sText = "(if your browser does not support pdf links, copy and paste a link, such as to the browser's URL window)"
            dFontSizing = dFontSizing - 5
            ofont = New XFont(PrintFont.FontFamily.Name, dFontSizing, XFontStyleEx.Italic)
            orect = New XRect(fBarcodeLeft, fLineLeft, 1, ofont.Height)
            opdfgraphic.DrawString(sText, ofont, osolidBrush, orect, XStringFormats.CenterLeft)

            ' If bmCancelPBar is True by this point, the method returns before saving, so no file
            ' is written.
            If bmCancelPBar = True Then Exit Sub
            qsubDoing(True, "Saving the pdf file")
            'now save the pdf file to disk
            Dim sFileName As String = alPastedArray(0)
            pdf.Save(sFileName)
            qsubDoing(False, "")
            ' qsubDoing is switched back with False before ModForm.qsubShell is given the saved
            ' path.
            ModForm.qsubShell(sFileName, "", False)
        Catch ex As Exception
            ' A missing or unreadable image, a save error or any other exception ends here;
            ' qsubDoing is reset with False in case the save step had begun, and the full
            ' exception text is shown in the message.
            qsubDoing(False, "")
            MsgBox("PDF creation failuer in TRY. " & smFeed & ex.ToString, MsgBoxStyle.Information)
        End Try

    End Sub

    Friend Function qfunExcelOpenOrImport() As String
        ' "C" is the result if building the text or calling qfunMsgBox throws; otherwise the
        ' result is whatever qfunMsgBox returns.
        qfunExcelOpenOrImport = "C"
        Try


            Dim sMsgText As String = "You can Import a file or Open a file." & smFeed
            sMsgText += smFeed
            sMsgText += cmBold & "Import a file" & smFeed
            sMsgText += "  The selected file will automatically be imported to the software." & smFeed
            sMsgText += "     If Excel with multiple worksheets, you'll be asked to select the worksheet to import." & smFeed
            ' The tab-delimited note and the retry hint are added only when bmMarketing is False;
            ' the interface note additionally needs qfunTrialDemo to return True.
            If bmMarketing = False Then
                sMsgText += "     If not Excel, such as a .txt text file, data must be in a Tab delimited format." & smFeed
                sMsgText += "  If you experience a problem with the import, try again using ""Open a file""." & smFeed
                If qfunTrialDemo() = True Then
                    sMsgText += cmItalic & cmFont08 & "     (About Excel:  Most Microsoft Office installations include their free OLEDB interface which allows software to import Excel files.  Some MS installations don't include the interface.  If an error should appear, have your IT department view the instructions and download the interface from MS)" & smFeed
                End If
            End If
            sMsgText += smFeed
            sMsgText += cmBold & "Open a file" & smFeed
            sMsgText += "  The selected file will be opened for viewing on the screen." & smFeed
            sMsgText += "  You can then Copy and Paste records to the software:" & smFeed
            sMsgText += "     1) Highlight records (for Excel, click upper left corner of a worksheet)." & smFeed
            sMsgText += "     2) Copy records (as if copying from one worksheet to another)." & smFeed
            sMsgText += "     3) Return to the software screen and click the Paste icon." & smFeed
            sMsgText += smFeed
            ' The text is padded by qfunPadForBiggerMsgBox(400) before display; the title, the
            ' "YNC-Import-Open" option string and "Y" are passed straight through to qfunMsgBox.
            qfunExcelOpenOrImport = qfunMsgBox(sMsgText & qfunPadForBiggerMsgBox(400), "Import or Open a file", "YNC-Import-Open", "Y", "")
            Exit Function
        Catch ex As Exception
            Return "C"
        End Try
    End Function
    ''' <summary>
    ''' fBrowse.FileName is set to sFileToRead before the call, so the dialog object and
    ''' qfunOpenImport get the same file; the ArrayList from qfunOpenImport is returned as is.
    ''' </summary>
    Friend Function qfunExcelImportAFile(ByVal mycallingform As Form, ByRef fBrowse As OpenFileDialog, ByVal sFileToRead As String) As ArrayList
        Dim inlineArray As New ArrayList
        fBrowse.FileName = sFileToRead
        ' The flag is False only while qfunOpenImport runs and is then set to True, whatever its
        ' value was before this call.
        bqAskFileImportOpenQuestion = False
        qfunExcelImportAFile = qfunOpenImport(mycallingform, "", fBrowse, sFileToRead, False, "", 999)
        bqAskFileImportOpenQuestion = True
    End Function
    Friend Function qfunOkayToShowPasteText() As String

        ' While bmVALREREL310IsActive is set, only the close-and-retry line is returned, without the
        ' copy and paste steps.
        If bmVALREREL310IsActive Then
            qfunOkayToShowPasteText = "If you have the file open, close the file and try again." & smFeed
        Else
            ' The steps are joined onto the return value with smFeed after each line and one extra
            ' smFeed at the end, leaving a blank line after the block.
            qfunOkayToShowPasteText = "If you have the file open, records can be imported using the Copy option:" & smFeed
            qfunOkayToShowPasteText += "     Highlight records" & smFeed
            qfunOkayToShowPasteText += "          For Excel, click worksheet upper left corner to highlight all records" & smFeed
            qfunOkayToShowPasteText += "     Copy all records (as if copying one worksheet to another)" & smFeed
            qfunOkayToShowPasteText += "     On the BELTERA screen, click the Paste icon" & smFeed
            qfunOkayToShowPasteText += smFeed
        End If

    End Function
End Class
