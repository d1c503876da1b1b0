' Renders a list of report rows into a multi-page A3 landscape PDF with PdfSharp, saves it to the
' user folder and opens it. It returns an empty string on success, or the exception text if
' anything throws. Each pass of the outer loop adds one page: the first iTitleLines rows are
' reprinted at its top as titles, then body rows are read from the cursor iPageLine until the
' vertical position passes the page bottom. Inline markers in a row draw boxes, rules, bars, page
' numbers or gaps, and LB-separated rows are laid out as left- or right-aligned columns over a
' 132-unit width. Wrapped text and feed-split pieces are inserted back into salpagein, so the
' caller's list is changed in place, and iPageLine, iPageNumber and bInitializePrint persist
' outside the method between pages and calls.
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An exception anywhere in the body ends the work at once and its text plus smFeed is
    ''' returned; otherwise the result stays "" even when printing was cancelled.
    ''' </summary>
    Friend Function pfunCreatePDF(ByVal salpagein As ArrayList) As String
        Dim smError As String = "", jj As Integer
        Try
            Dim imPgnullCount As Integer
            ' The font resolver is set before any XFont is built, and qsubFontNormal sets
            ' PrintFont, whose family and GDI+ line height become the PDF font's family and em
            ' size.
            ModPDFsubSetFontResolver()
            qsubFontNormal()

            Dim dFontHeight As Double = PrintFont.GetHeight()
            Dim font As New PdfSharp.Drawing.XFont(PrintFont.FontFamily.Name, dFontHeight, PdfSharp.Drawing.XFontStyleEx.Regular)

            ' Index n-1 holds the first body row of page n as a string; index 0 is a blank
            ' placeholder because page 1 always starts right after the title rows.
            alPageSalPrintLines = New ArrayList
            alPageSalPrintLines.Add("")

            Dim pdf As New PdfSharp.Pdf.PdfDocument
            pdf.Info.Author = "BELTERA"
            pdf.Info.Keywords = "Report"
            Dim mypage As PdfSharp.Pdf.PdfPage
            Dim gg As PdfSharp.Drawing.XGraphics
            Dim rect As PdfSharp.Drawing.XRect
            ' -1 is True in VB, so this runs until an Exit While, a Continue While or the GoTo to
            ' SavePdf; each pass adds exactly one page to the document.
            While -1
                Dim smPageNumber As String = Format(iPageNumber + 1, "#0")
                qsubDoing(True, "Creating the pdf file: Page " & smPageNumber)

                mypage = pdf.AddPage
                Dim omPDFFormat As String = "L"
                ' Both branches set the same A3 landscape size, so omPDFFormat is "L" for every
                ' page.
                If bmLandscape Then
                    mypage.Orientation = PdfSharp.PageOrientation.Landscape
                    omPDFFormat = "L"
                    mypage.Size = PdfSharp.PageSize.A3
                Else
                    mypage.Orientation = PdfSharp.PageOrientation.Landscape
                    omPDFFormat = "L"
                    mypage.Size = PdfSharp.PageSize.A3

                End If

                gg = PdfSharp.Drawing.XGraphics.FromPdfPage(mypage)
                rect = New PdfSharp.Drawing.XRect(0, 0, CInt(mypage.Width), CInt(mypage.Height))


                imError = 0

                ' Print report on landscape
                If bInitializePrint Then
                    ' Only on a fresh run: the cursor and page counter restart, iPageNumber
                    ' becomes 1 just below, and iPageLine then falls back to iTitleLines.
                    iPageLine = 0
                    iPageNumber = 0
                    bPrintingIsDone = False
                    bInitializePrint = False
                    iTitleLines = imTitleLines
                End If

                Dim smPrintLine As String = Nothing

                Dim printBrush As PdfSharp.Drawing.XBrush = PdfSharp.Drawing.XBrushes.Black
                Dim printPen As New PdfSharp.Drawing.XPen(PdfSharp.Drawing.XColors.Black, 1)

                ' The base pen width is kept so the pen can be restored after a thick underline
                ' widens it.
                Dim iPenWidth As Single = CInt(printPen.Width)
                ' Column widths in LB layouts are units out of 132, so "L100" followed by "R32"
                ' spans the whole usable line.
                Dim imLeftSetting As Integer = 132

                iPageNumber += 1

                'At first page, set iPageLine to iTitleLines=imTitleLines.

                If iPageLine = 0 Then iPageLine = iTitleLines


                'Make an array of the start page line of each page to reprint from that pagenumber.
                If alPageSalPrintLines.Count < iPageNumber Then
                    ' The first time page n is reached the list holds n-1 items, so the current
                    ' cursor is stored at index n-1 as that page's starting row; e.g. on page 2
                    ' the count 1 is below 2 and index 1 receives iPageLine.
                    alPageSalPrintLines.Add(CStr(iPageLine))

                ElseIf iPageNumber < iPageBegin Then
                    ' When a start page iPageBegin is set and its starting row is already known,
                    ' the cursor and page number jump to it; a bad stored value is ignored by the
                    ' empty Catch.
                    If iPageBegin <= alPageSalPrintLines.Count Then
                        If iPageBegin > 1 Then
                            Try
                                ' Set the iPageline to the start of the PageBegin page iline.
                                Dim iline As Integer = alPageSalPrintLines(iPageBegin - 1)
                                iPageLine = iline
                                iPageNumber = iPageBegin
                            Catch ex As Exception

                            End Try
                        End If
                    End If
                End If

                Dim imLineCount As Integer = 0
                Dim imTextLine As Integer = 0
                Dim bmUnderLine As Boolean = False
                Dim bmThickLine As Boolean = False
                imPgnullCount = 0
                Dim imUnderlineSelect As Integer = 0
                Dim xx As Single = 20
                Dim imTopline As Single = 10
                Dim imRightEdge As Single = 850
                Dim ss As Single = 0
                If omPDFFormat = "L" Then
                    imRightEdge = 1100
                    xx = 30
                End If
                Dim pageHeight As Single = mypage.Height
                ' The right edge comes from the real page width less 55 points; A3 landscape is
                ' about 1191 points wide, giving an edge near 1136.
                imRightEdge = mypage.Width
                imRightEdge -= 50

                If omPDFFormat = "L" Then
                    imRightEdge -= 5
                End If

                Dim imLeft As Single, imLeftMargin As Single, iBoxIndent As Integer, imNewPageLine As Single
                Dim imMaxLine As Decimal = 0.0
                imLeft = xx
                ' Despite its name, imLeftMargin keeps the full right edge, which every row
                ' restores because boxes pull imRightEdge in.
                imLeftMargin = imRightEdge
                iBoxIndent = 0
                ' Rows stop once imTopline reaches this line; for an A3 landscape height of about
                ' 842 points it sits near 822.
                imNewPageLine = pageHeight - (imTopline * 2)

                If salpagein.Count > 0 Then
                    qsubFontNormal()

                    font = New PdfSharp.Drawing.XFont(PrintFont.FontFamily.Name, dFontHeight, PdfSharp.Drawing.XFontStyleEx.Regular)
                    Dim iLineHeight As Single = font.Height
                    ' A line is at least 9 points plus imPixels; e.g. 822 usable points at 12 per
                    ' line gives Int(68.5) - 3 = 65 for imMaxLine.
                    If iLineHeight < 9 Then iLineHeight = 9
                    iLineHeight += imPixels
                    Dim DocumentHeight As Single = CInt(mypage.Height)
                    DocumentHeight -= imTopline + imTopline
                    imMaxLine = Int(DocumentHeight / iLineHeight) - 3
                    Dim imdd As Decimal
                    ' The Try absorbs a division by a zero imMaxLine.
                    Try
                        imdd = (salpagein.Count / imMaxLine) + 1

                    Catch ex As Exception


                    End Try
                Else
                    ' With no rows, the single blank page already added is saved, after
                    ' bInitializePrint and bPrintingIsDone are reset.
                    GoTo SavePdf
                End If

                Dim objFormat As New StringFormat
                objFormat.Trimming = StringTrimming.Word

                Dim imStringMaxWidth As Integer = 0
                Dim imLineSize As New SizeF(imRightEdge - 30, font.Height)
                ' jj first walks the title rows 0 to iTitleLines-1 on every page, then jumps to
                ' iPageLine; e.g. with 3 titles and iPageLine 40 it reads rows 0, 1, 2, then 40,
                ' 41 and on until the page fills.
                For jj = 0 To 999999
                    If jj = iTitleLines Then
                        jj = iPageLine
                        ' ss is zero at each page start and only a box row sets it, so a non-zero
                        ' value here means the titles contained a box.
                        If ss <> 0 Then
                            If bmPrintBlankLineAfterBoxedTitle Then
                                imTopline += font.Height

                            End If

                        End If
                    End If

                    ' ----------- Insert Box

                    xx = imLeft
                    ' Each row starts from the left edge and the full right edge; while a box is
                    ' still open its right side is pulled in by one point.
                    imRightEdge = imLeftMargin
                    If iBoxIndent > 0 Then imRightEdge -= 1
                    If jj < salpagein.Count Then
                        ' A single-pass loop, so each Exit For ends the current row early but
                        ' still runs the box countdown and the page-full check below.
                        For j = 1 To 1
                            ' Print Data

                            smPrintLine = salpagein(jj)

                            ' The imTitleLines rows after the marker become the new titles and the
                            ' cursor moves past them, then a fresh page starts; e.g. with 2 titles
                            ' and the marker at row 50, rows 51 and 52 move to slots 0 and 1 and
                            ' the next page resumes at 53.
                            If UCase(smPrintLine) = "JUMP TO NEW DOCUMENT" Then
                                For iTitle = 1 To imTitleLines
                                    salpagein(iTitle - 1) = salpagein(iPageLine + iTitle)
                                Next
                                iPageLine += 1
                                iPageLine += imTitleLines  'Skip the header.  These are freestyle title lines.
                                Continue While

                            End If
                            ' Only body rows advance the cursor, so iPageLine always names the
                            ' next unread body row and is where the next page resumes.
                            If jj >= iTitleLines Then iPageLine += 1


                            ' A box row splits on cmBox into a height in rows, the text to print,
                            ' and an optional percentage to trim from the right side.
                            If InStr(smPrintLine, cmBox) > 0 Then 'Start a new box
                                Dim SalBox As String() = Split(smPrintLine, cmBox, -1, CompareMethod.Text)
                                Try
                                    ' ss becomes the inset of the last right-aligned column from
                                    ' the edge (3 when modFontSize is below 11) and also marks
                                    ' that a box was drawn.
                                    ss = 1
                                    If modFontSize < 11 Then ss += 2

                                    imRightEdge -= 1
                                    ' A blank or non-numeric height counts as one row.
                                    If Trim(SalBox(0)) = "" Then
                                        iBoxIndent = 1
                                    Else
                                        Try
                                            iBoxIndent = CInt(SalBox(0))
                                        Catch
                                            iBoxIndent = 1
                                        End Try
                                    End If
                                    ' Once a body line has printed, a taller box that would cross
                                    ' the page bottom is pushed to the next page: the cursor steps
                                    ' back so this row is read again, and imTopline is set past
                                    ' the break.
                                    If iBoxIndent > 1 AndAlso imTextLine > imLineCount Then
                                        If imTopline + (iBoxIndent * font.Height) >= imNewPageLine Then
                                            iPageLine -= 1
                                            iBoxIndent = 0
                                            imTopline = imNewPageLine + 1
                                            Exit For
                                        End If

                                    End If

                                    ' Get the extra % size for the box.

                                    Dim imRightOutside As Single = 0
                                    ' Field 2 is a percentage of the line width; e.g. with imLeft
                                    ' 30, a right edge of 1135 and 10 the box ends 110.5 points
                                    ' short.
                                    If UBound(SalBox) > 1 Then
                                        Try
                                            imRightOutside = CSng(SalBox(2))
                                            imRightOutside = (imRightEdge - imLeft) * (imRightOutside / 100)
                                        Catch
                                            imRightOutside = 0
                                        End Try
                                    End If
                                    ' The height covers iBoxIndent text lines plus imPixels
                                    ' between them; e.g. a font height of 12, 3 rows and 2 pixels
                                    ' give 36 + 4 + 1 = 41 points.
                                    Dim BoxLine As New PdfSharp.Drawing.XRect(CInt(imLeft - 1),
                                                                              CInt(imTopline),
                                                                              CInt(imRightEdge - (imLeft + imRightOutside)),
                                                                              CInt(font.Height * iBoxIndent) + ((iBoxIndent - 1) * imPixels) + 1)
                                    gg.DrawRectangle(printPen, BoxLine)
                                    ' A marker with no text field draws only the box; adding one
                                    ' offsets the countdown below, so the box spans the next
                                    ' iBoxIndent rows.
                                    If UBound(SalBox) > 0 Then
                                        smPrintLine = SalBox(1)
                                    Else
                                        iBoxIndent += 1
                                        Exit For
                                    End If
                                Catch
                                    ' On any failure the box is skipped and the row prints as
                                    ' plain text.
                                    GoTo NotBoxed
                                End Try
                            End If
NotBoxed:
                            ' The marker is replaced by two columns filling the full 132 units:
                            ' the company name left over 100 and the current time right over 32.
                            If InStr(UCase(smPrintLine), "<LINE1", CompareMethod.Text) > 0 Or InStr(smPrintLine, cmLineOne, CompareMethod.Text) > 0 Then
                                smPrintLine = "L100" & LB & samCompanies(0, 4) & LB & "R32" & LB & Trim(ModData.modfunTodayTime)

                            End If

                            'check for the inclusion of a feed return (only return one line.
                            If InStr(smPrintLine, smFeed) > 0 Then
                                ' Only the first feed-separated piece stays on this row; each
                                ' later piece is inserted as its own row right after it and is
                                ' read on a later pass.
                                Dim saR As String() = Split(smPrintLine, smFeed, -1, CompareMethod.Text)
                                salpagein(jj) = CStr(salpagein(jj)).Replace(smPrintLine, saR(0))
                                smPrintLine = saR(0)
                                If UBound(saR) > 0 Then
                                    For i = 1 To UBound(saR)
                                        'Insert the feed returns next to this line
                                        salpagein.Insert(jj + i, saR(i))
                                    Next
                                End If
                            End If
                            'Skip a line

                            If Trim(smPrintLine) = "" Then
                                ' Blank rows are dropped until a body line has printed on the
                                ' page, unless there are no titles, so a page never starts with a
                                ' gap under its titles; otherwise they advance one line height.
                                If Not (imTextLine > imLineCount Or iTitleLines = 0) Then Exit For

                                'Note the page line stays the same, except, for the up front titles, then a titled line will only read
                                ' as one page line is read.
                                imTopline += font.Height
                                Exit For

                            ElseIf InStr(UCase(smPrintLine), "<STPIXELS>", CompareMethod.Text) > 0 Then
                                If Not (imTextLine > imLineCount Or iTitleLines = 0) Then Exit For

                                ' Works like a blank row but moves down by imSTPixels instead of a
                                ' full line.
                                imTopline += imSTPixels
                                Exit For

                            ElseIf InStr(UCase(smPrintLine), "<TOP>", CompareMethod.Text) > 0 Then
                                ' 99999 is past any page-break line, so the page ends after this
                                ' row.
                                imTopline = 99999
                                Exit For ' For y = 1 To 1
                            End If
                            ' InStr gives the 1-based position of the page marker, or 0 when
                            ' absent.
                            imPgnullCount = InStr(UCase(smPrintLine), "<PAGE", CompareMethod.Text)

                            If imPgnullCount = 0 Then imPgnullCount = InStr(smPrintLine, cmPageNumber, CompareMethod.Text)

                            If imPgnullCount > 0 Then
                                Dim savemstring As String = ""
                                ' Text before the marker is kept when at least two characters
                                ' precede it; e.g. "Sales <PAGE>" has the marker at 7, so
                                ' Substring(0, 6) keeps "Sales ".
                                If imPgnullCount > 2 Then
                                    savemstring = smPrintLine.Substring(0, imPgnullCount - 1)
                                End If
                                ' Becomes a 120-unit left column and a 12-unit right column
                                ' reading "Page n", again 132 units in all.
                                smPrintLine = "L120" & LB & savemstring & LB & "R12" & LB & "Page " & iPageNumber
                            End If


                            ' The marker row prints nothing and takes no space; bmUnderLine makes
                            ' the next row that reaches the drawing step below get a full-width
                            ' rule under it. On the last row of the list the marker is ignored.
                            If InStr(UCase(smPrintLine), "<UNDERLINE>", CompareMethod.Text) > 0 Then
                                If jj + 1 < salpagein.Count Then
                                    bmUnderLine = True
                                    If InStr(UCase(smPrintLine), "<THICKLINE>", CompareMethod.Text) > 0 Then bmThickLine = True
                                Else
                                    ' Don't print partially - the next page prints the full line

                                End If
                                Exit For ' For y = 1 To 1

                            ElseIf InStr(UCase(smPrintLine), "<UNDERPARTIAL>", CompareMethod.Text) > 0 Then
                                ' Switches to an underlined font so only the text of the next
                                ' printed row is underlined; state 1 marks the marker row itself.
                                If jj + 1 < salpagein.Count Then

                                    qsubFontUnderline()

                                    font = New PdfSharp.Drawing.XFont(PrintFont.FontFamily.Name, dFontHeight, PdfSharp.Drawing.XFontStyleEx.Underline)

                                    imUnderlineSelect = 1
                                End If
                            End If
                            ' State 1 means the current row is the UNDERPARTIAL marker, which is
                            ' not printed.
                            If imUnderlineSelect <> 1 Then

                                ' ------------------------ CLEAN SAVE
                                If InStr(smPrintLine, LB, CompareMethod.Binary) = 0 Then
                                    ' A row without LB is drawn as one plain left-aligned line.
                                    Try
                                        Dim sizeDeclaration As PdfSharp.Drawing.XSize = gg.MeasureString(smPrintLine, font)
                                        ' The rounded measured width in points serves as the
                                        ' character limit when deciding whether to wrap.
                                        imStringMaxWidth = CInt(sizeDeclaration.Width)

                                        ' Words are packed until the next would pass the limit;
                                        ' e.g. with a limit of 10, "alpha beta gamma" keeps "alpha
                                        ' " and inserts "beta gamma " as the next row.
                                        If Len(smPrintLine) > imStringMaxWidth Then
                                            Dim sar1() As String = Split(smPrintLine, Chr(32), -1, CompareMethod.Text)
                                            If UBound(sar1) >= 0 Then
                                                Dim added As Integer = 0
                                                Dim imi As Integer = 0
                                                smPrintLine = ""
                                                For imi = 0 To UBound(sar1)
                                                    If Len(smPrintLine) + (Len(sar1(imi)) + 1) > imStringMaxWidth Then

                                                        ' Only a first word longer than the limit is cut;
                                                        ' its remainder is inserted as the next row and
                                                        ' counted in added.
                                                        If imi > 0 Then Exit For  ' add this to smPrintLine

                                                        ' This part of the string is too long, break it right then and there
                                                        Dim smss As String = sar1(imi).Substring(0, imStringMaxWidth)
                                                        Dim smssrest As String = ""
                                                        If Len(sar1(imi)) > Len(smss) Then smssrest = sar1(imi).Substring(imStringMaxWidth)
                                                        sar1(imi) = smss
                                                        If Trim(smssrest) <> "" Then
                                                            salpagein.Insert(jj + 1, smssrest)
                                                            added += 1
                                                        End If
                                                    End If
                                                    smPrintLine = smPrintLine & sar1(imi) & Chr(32)
                                                Next
                                                salpagein(jj) = smPrintLine
                                                ' imi stopped early, so the unused words go into one
                                                ' row placed after any cut-off remainder.
                                                If imi <= UBound(sar1) Then ' Didnt end up using backup string
                                                    Dim smBackup As String = ""
                                                    For ii = imi To UBound(sar1)
                                                        smBackup = smBackup & sar1(ii) & Chr(32)
                                                    Next
                                                    salpagein.Insert(jj + 1 + added, smBackup)
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception

                                    End Try

                                    ' A cmRed marker anywhere turns the whole line red and is
                                    ' stripped before drawing.
                                    Try
                                        'Print the line
                                        If InStr(smPrintLine, cmRed, CompareMethod.Binary) > 0 Then
                                            printBrush = PdfSharp.Drawing.XBrushes.Red
                                        Else
                                            printBrush = PdfSharp.Drawing.XBrushes.Black
                                        End If
                                        ' A 1-point-wide rect with CenterLeft anchors the text
                                        ' start at xx and centres it vertically in one line
                                        ' height.
                                        rect = New PdfSharp.Drawing.XRect(xx, imTopline, 1, font.Height)
                                        gg.DrawString(smPrintLine.Replace(cmRed, ""), font, printBrush, rect, PdfSharp.Drawing.XStringFormats.CenterLeft)
                                        ' Counting printed title rows lets imTextLine >
                                        ' imLineCount mean that a body line is on the page.
                                        If jj < iTitleLines Then imLineCount += 1

                                        GoTo EndOfThisLine

                                    Catch ex As Exception
                                        ' A drawing error stops the whole job: the error code and
                                        ' cancel flag are set and imTopline ends the page, so
                                        ' later checks end the loops and skip saving.
                                        qfunMsgBox("Printing a non-formatted line error." & smFeed & ex.Message & smFeed & smFeed & ex.ToString, "Line error: Non formatted", "K", "K", "1")
                                        imodPrinterError = 104
                                        bmCancelPBar = True
                                        imTopline = 99999
                                        GoTo EndOfThisLine
                                    End Try
                                End If
                                ' get the position to justify the line
                                Dim imLastLeftEdge As Single
                                imLastLeftEdge = xx
                                ' Fields alternate: even indexes are column specs such as "L100"
                                ' or "R32", odd indexes the text for that column, so a valid row
                                ' has an even field count and an odd UBound.
                                Dim saBuild() As String = Split(smPrintLine, LB)
                                Dim imSaMax As Integer = UBound(saBuild)
                                Dim imCharCount As Decimal = 0.0
                                'Figure out pixel spacing
                                If Not imSaMax Mod 2 = 0 Then


                                    For kk = 1 To imSaMax Step 2
                                        Dim narfield As PointF = New PointF
                                        Dim sm As String = saBuild(kk - 1)
                                        Dim k As Decimal = sm.Substring(1)
                                        ' A column's share of 132 is scaled to the edge less 2
                                        ' points per gap, then reduced by 1 and rounded; e.g. with
                                        ' edge 1136 and UBound 3, L100 gives 100/132 * 1132, about
                                        ' 857.6, then 857.
                                        Dim imXs As Single = Convert.ToSingle(k / imLeftSetting) * (imRightEdge - ((imSaMax - 1) * 2))
                                        imXs = Format(CSng(imXs - 1), "###")

                                        xx += imXs
                                        imCharCount += k
                                        ' The last column always ends at the right edge, inset by
                                        ' ss when a box was drawn, so rounding never leaves a
                                        ' ragged right side.
                                        If kk = imSaMax Then
                                            xx = imRightEdge - ss
                                        End If
                                        narfield.X = xx
                                        narfield.Y = imTopline

                                        ' Determine to print the string right or left formatted.
                                        Dim strajust As New StringFormat
                                        ' "R" columns end at xx and are drawn right-aligned; any
                                        ' other letter starts at the previous column's end.
                                        If UCase(sm.Substring(0, 1)) = "R" Then
                                            strajust.Alignment = StringAlignment.Far

                                        Else
                                            strajust.Alignment = StringAlignment.Near
                                            narfield.X = imLastLeftEdge

                                            Dim SmDOITHERE As String = saBuild(kk)
                                            Dim sizeDeclaration As PdfSharp.Drawing.XSize = gg.MeasureString(SmDOITHERE, font)
                                            Dim italic As Single
                                            italic = CInt(sizeDeclaration.Width)

                                            ' imjj is extra slack allowed past the column width,
                                            ' chosen by font size and page format; other sizes
                                            ' leave it at 0.
                                            Dim fontSize As Single = modFontSize - 3
                                            Dim imjj As Integer
                                            If fontSize = 6 Then  ' Book font
                                                If omPDFFormat = "P" Then
                                                    imjj = 8
                                                Else
                                                    imjj = 20
                                                End If
                                            ElseIf fontSize = 7 Then '13 pitch font
                                                If omPDFFormat = "P" Then imjj = -8 Else imjj = 12
                                            ElseIf fontSize = 8 Then '16 pitch font
                                                imjj = 4
                                            ElseIf fontSize = 9 Or fontSize = 10 Then  '7 pitch font
                                                If omPDFFormat = "P" Then imjj = -16 Else imjj = 4
                                            End If

                                            'Try to cut off the readback
                                            While italic >= xx - imLastLeftEdge + imjj

                                                ' Left text is trimmed one character at a time until
                                                ' it fits the column plus slack; strings under 2
                                                ' characters or holding colour or image markers are
                                                ' left whole.
                                                If Len(SmDOITHERE) < 2 Then Exit While
                                                If InStr(SmDOITHERE, cmRed) > 0 Then Exit While
                                                If InStr(SmDOITHERE, cmImage) > 0 Then Exit While
                                                'Reduce string by 1 char and try again
                                                SmDOITHERE = Trim(SmDOITHERE.Substring(0, Len(SmDOITHERE) - 1))

                                                sizeDeclaration = gg.MeasureString(SmDOITHERE, font)
                                                italic = CInt(sizeDeclaration.Width)
                                            End While

                                            italic = narfield.X
                                            saBuild(kk) = SmDOITHERE

                                        End If

                                        Try
                                            ' print the line--------------------------------
                                            printBrush = PdfSharp.Drawing.XBrushes.Black
                                            ' Text holding cmRed is either a bar, when it also
                                            ' holds cmImage, or two-tone text.
                                            If InStr(saBuild(kk), cmRed, CompareMethod.Binary) > 0 Then
                                                If InStr(saBuild(kk), cmImage) > 0 Then
                                                    ' After cmImage the text reads key\percent, where
                                                    ' the key picks the colour and the percent sets the
                                                    ' bar length.
                                                    Dim saj As String() = Split(saBuild(kk), cmImage, -1, CompareMethod.Text)
                                                    Dim saz As String() = Split(saj(1), "\", -1, CompareMethod.Text)
                                                    Dim dbl As Decimal = CDec(saz(1))
                                                    If dbl > 0 Then
                                                        Dim dOrginalWidth As Single = CInt(printPen.Width)
                                                        ' The pen is one line height thick, so the bar reads
                                                        ' as a filled band.
                                                        printPen.Width = font.Height  'thick width
                                                        Dim smFile As String = UCase(saz(0))
                                                        Select Case smFile
                                                            Case "ST1"
                                                                printPen.Color = PdfSharp.Drawing.XColor.FromArgb(ModColorST1.ToArgb())

                                                            Case "ST2"
                                                                printPen.Color = PdfSharp.Drawing.XColor.FromArgb(ModColorST2.ToArgb())

                                                            Case "ST3"
                                                                printPen.Color = PdfSharp.Drawing.XColor.FromArgb(ModColorST3.ToArgb())

                                                            Case "ST4"
                                                                printPen.Color = PdfSharp.Drawing.XColor.FromArgb(ModColorST4.ToArgb())

                                                            Case "ST5"

                                                                printPen.Color = PdfSharp.Drawing.XColor.FromArgb(ModColorST5.ToArgb())
                                                            Case "ST6"

                                                                printPen.Color = PdfSharp.Drawing.XColor.FromArgb(ModColorST6.ToArgb())

                                                            Case "RED"
                                                                printPen.Color = PdfSharp.Drawing.XColors.Red

                                                            Case Else
                                                                printPen.Color = PdfSharp.Drawing.XColors.Blue
                                                        End Select
                                                        ' The bar length is that percent of the column
                                                        ' width; e.g. 50 with a column of 200 points draws
                                                        ' 100 points.
                                                        dbl = dbl / 100
                                                        Dim imss As Single = Format(dbl * CDec(imXs), "#0")
                                                        gg.DrawLine(printPen, narfield.X, narfield.Y + printPen.Width - 5, narfield.X + imss, imTopline + printPen.Width - 5)

                                                        ' Both pen width and colour are reset because the
                                                        ' same pen draws boxes and rules later.
                                                        printPen.Width = dOrginalWidth : printPen.Color = PdfSharp.Drawing.XColors.Black
                                                    End If

                                                Else
                                                    ' The part before cmRed is drawn in black and the
                                                    ' first part after it in red, starting where the
                                                    ' black text ends.
                                                    Dim sar() As String = Split(saBuild(kk), cmRed, -1, CompareMethod.Text)
                                                    If UBound(sar) > 0 Then

                                                        rect = New PdfSharp.Drawing.XRect(CInt(narfield.X),
                                                                                      CInt(narfield.Y),
                                                                                      CInt(mypage.Width),
                                                                                      CInt(mypage.Height))

                                                        gg.DrawString(sar(0), font, printBrush, rect, PdfSharp.Drawing.XStringFormats.CenterLeft)
                                                        narfield.X += CInt(gg.MeasureString(sar(0), font).Width)
                                                        sar(0) = sar(1)
                                                    End If
                                                    rect = New PdfSharp.Drawing.XRect(CInt(narfield.X),
                                                                                      CInt(narfield.Y),
                                                                                      CInt(mypage.Width),
                                                                                      CInt(mypage.Height))

                                                    gg.DrawString(sar(0), font, PdfSharp.Drawing.XBrushes.Red, rect, PdfSharp.Drawing.XStringFormats.CenterLeft)
                                                    printBrush = PdfSharp.Drawing.XBrushes.Black
                                                End If

                                            Else '-------Print the line
                                                ' Plain columns use a 1-point anchor rect:
                                                ' CenterRight makes the text end at xx and
                                                ' CenterLeft makes it start there.
                                                rect = New PdfSharp.Drawing.XRect(CInt(narfield.X),
                                                                                  CInt(narfield.Y),
                                                                                  1,
                                                                                  font.Height)
                                                If strajust.Alignment = StringAlignment.Far Then

                                                    gg.DrawString(saBuild(kk).Replace(cmRed, ""), font, printBrush, rect, PdfSharp.Drawing.XStringFormats.CenterRight)
                                                Else
                                                    gg.DrawString(saBuild(kk).Replace(cmRed, ""), font, printBrush, rect, PdfSharp.Drawing.XStringFormats.CenterLeft)

                                                End If

                                            End If
                                        Catch ex As Exception
                                            qfunMsgBox("Printing a non-formatted line error." & smFeed & ex.Message & smFeed & smFeed & ex.ToString, "Line error: Non formatted", "K", "K", "1")
                                            imodPrinterError = 104
                                            bmCancelPBar = True
                                            imTopline = 99999
                                        End Try
                                        ' Each column leaves a 4-point gap, and the next
                                        ' left-aligned column starts after it.
                                        xx += 4
                                        imLastLeftEdge = xx
                                    Next kk
                                    If jj < iTitleLines Then imLineCount += 1


                                Else
                                    ' An odd number of fields cannot be paired into spec and text,
                                    ' so the job is cancelled like a drawing error.
                                    qfunMsgBox("Line formatting error." & smFeed & "Can't justify the line." & smFeed, "Printer format error", "K", "K", "1")
                                    imodPrinterError = 104
                                    bmCancelPBar = True
                                    imTopline = 99999
                                    GoTo EndOfThisLine


                                End If

EndOfThisLine:
                                ' Every drawn row, including those reaching here after an error,
                                ' moves down one line and counts as a printed line.
                                imTopline += font.Height

                                imTextLine += 1
                            End If

                            ' State 2 means the underlined row has now been handled, so the normal
                            ' font returns.
                            If imUnderlineSelect = 2 Then
                                qsubFontNormal()

                                font = New PdfSharp.Drawing.XFont(PrintFont.FontFamily.Name, dFontHeight, PdfSharp.Drawing.XFontStyleEx.Regular)
                                imUnderlineSelect = 0
                            End If
                            If imUnderlineSelect = 1 Then imUnderlineSelect = 2

                            ' The rule lies at the new imTopline, just under the row drawn above,
                            ' and is followed by one blank line height.
                            If bmUnderLine = True Then
                                bmUnderLine = False
                                If bmThickLine = True Then
                                    printPen.Width += 2

                                    bmThickLine = False
                                End If
                                Try
                                    gg.DrawLine(printPen, imLeft, imTopline, imRightEdge, imTopline)

                                Catch ex As Exception
                                    qfunMsgBox("Print underlining error." & smFeed & ex.Message & smFeed & ex.ToString, "Printer underline error", "K", "K", "1")

                                    imodPrinterError = 104
                                    bmCancelPBar = True
                                    imTopline = 99999
                                    printPen.Width = iPenWidth
                                End Try
                                imTopline += font.Height 'Make a blank line
                                printPen.Width = iPenWidth
                                Exit For ' j = 1 To 1

                            End If
                        Next

                        'See if page full.
                        iBoxIndent -= 1

                        ' Each row counts one box row down, and the page ends once the next line
                        ' would start at or past the break line.
                        If imTopline >= imNewPageLine Then
                            Exit For
                        End If
                    End If
                    If bmCancelPBar Then
                        ' Cancelling marks every row as read so the outer loop also stops.
                        iPageLine = salpagein.Count
                        Exit For
                    End If
                Next

                ' imodTotalPagesPrinted keeps the highest page number produced by any run.
                If iPageNumber > imodTotalPagesPrinted Then imodTotalPagesPrinted = iPageNumber
                If imodPrinterError > 0 Then iPageLine = salpagein.Count
                If imodPrinterError = 0 Then
                    ' Pages before iPageBegin skip the end-of-rows test below and go straight on
                    ' to the next page.
                    If iPageNumber < iPageBegin Then
                        'Get the next page.
                        Continue While
                    End If
                End If

                ' The document ends once the cursor has passed the last row, whether by normal
                ' reading, a cancel or an error.
                If iPageLine >= salpagein.Count Then Exit While

            End While
SavePdf:
            ' Setting bInitializePrint means the next call starts again from page 1 with a fresh
            ' cursor.
            bInitializePrint = True
            bPrintingIsDone = True
            ' A cancelled job is neither saved nor opened.
            If Not bmCancelPBar Then
                qsubDoing(True, "Saving the pdf file")
                ' The file goes to the user folder under smPDFfilename, replacing any file with
                ' that name.
                Dim filnam As String = modfungetVALRERELUserFolderpath() & smPDFfilename
                pdf.Save(filnam)

                psubShowPopulateMessage()


                qsubDoing(True, "Opening the pdf file")

                ModForm.qsubShell(filnam, "", False)

            End If

        Catch ex As Exception
            ' smError then carries the full exception text for the caller to show.
            smError = ex.ToString & smFeed
        End Try
        Return smError


    End Function



End Class
