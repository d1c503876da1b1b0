Imports System.Drawing.Printing

Partial Public Class MasterForm
    Inherits Form

    ''' <summary>
    ''' Each call draws one page. Title lines (the first iTitleLines entries of salPage) are redrawn
    ''' at the top of every page, then body lines resume at iPageLine. Lines are drawn as salPage is
    ''' read, so markers and inserted lines change salPage in place.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        '----------------------------------------------------------------------------
        imError = 0

LoopBack:
        'if coming back from printing page 1, reset some values
        If bInitializePrint Then
            iPageLine = 0
            iPageNumber = 0
            bPrintingIsDone = False
            bInitializePrint = False
            iTitleLines = imTitleLines
        End If

        'variables for box - one variable has to be public because ByVal
        Dim sOneLine As String = Nothing
        Dim brushx As Brush = Brushes.Black ' used to draw a character for printing has no public prop
        Dim myPen As New Pen(Color.Black) 'used to draw a char line you can set its color
        ' A zero-width GDI+ pen draws the thinnest line the device can show. fPenWidth keeps this
        ' base to restore after thick underlines.
        myPen.Width = 0 ' Set the desired pen width
        Dim fPenWidth As Single = myPen.Width
        Dim iExLeadin As Integer = 132

        iPageNumber += 1  'used for page breaks
        ' On the first page, body lines start right after the title lines.
        If iPageLine = 0 Then iPageLine = iTitleLines

        ' The first time a page number is reached, its starting body line is recorded. A later
        ' print that starts at iPageBegin can then jump straight to that page instead of laying
        ' out the earlier ones.
        If alPageSalPrintLines.Count < iPageNumber Then
            alPageSalPrintLines.Add(CStr(iPageLine)) ' SalPrintLines is array of lines for previous pages
        ElseIf iPageNumber < iPageBegin AndAlso iPageBegin <= alPageSalPrintLines.Count AndAlso iPageBegin > 1 Then
            Try
                'reset counters for advance to first page
                Dim iNewPageLine As Integer = CInt(alPageSalPrintLines(iPageBegin - 1))
                iPageLine = iNewPageLine
                iPageNumber = iPageBegin
            Catch
            End Try
        End If

        Dim iTpagelines, iLineCount, iChangeFont, iFirstColumn, iunderlinepartial As Integer
        iTpagelines = 0
        iChangeFont = 0
        iFirstColumn = 0
        iunderlinepartial = 0
        Dim blnunderline, blnthickline As Boolean
        blnunderline = False : blnthickline = False

        Dim fLeadingMargin As Single = 20 'left
        Dim fYposition As Single = 40 'top wherever the next line with be drawn

        ' In portrait, fPageHeight becomes the right edge for text and fPageWidth the vertical
        ' limit; landscape swaps them. Portrait: right edge 850-50=800, fPageBottom 1100-80=1020.
        ' Landscape: right edge 1100-50-5=1045, fPageBottom 850-80=770.
        Dim fPageWidth As Single = 1100 ' (width = 1100 hunths of an inch)
        Dim fPageHeight As Single = 850 '   paper is 11 X 8.5 inches default is portrait - hunths of an inch
        Dim fLineindent As Single = 0 'used to indent from the right end
        If e.PageSettings.Landscape Then fPageWidth = 850 : fPageHeight = 1100 : fLeadingMargin = 30  'if landscape going left to right 
        fPageHeight -= 50 'leading or trailing empty space so as to not go off the page
        If e.PageSettings.Landscape Then fPageHeight -= 5
        Dim fStableLeadingMargin As Single = fLeadingMargin
        Dim fStableTrailingMargin As Single = fPageHeight
        Dim iBoxLines As Integer = 0
        Dim fPageBottom As Single = fPageWidth - (fYposition * 2)
        Dim decPageLen As Decimal = 0 'number of rows that can be written on

        If salPage.Count > 0 Then ' there is something in the salPage arraylist to print

            'We can set the font here or in each print loop.
            qsubFontNormal()

            'Get how many lines fit on page
            Dim fFontLineHeight As Single = PrintFont.Height
            ' Line height has a floor of 9 before the extra spacing is added.
            If fFontLineHeight < 9 Then fFontLineHeight = 9
            fFontLineHeight += imPixels ' extra space between lines

            Dim fPageLen As Single = e.PageBounds.Height
            fPageLen -= (fYposition + fYposition) 'leading space at top and trailing space at bottom
            ' Only the progress bar estimate uses this. Example: page height 1100 minus 80 leaves
            ' 1020. With line height 16 that gives Int(63.75)-3 = 60 rows.
            decPageLen = Int(fPageLen / fFontLineHeight) - 3 'cause page goes off were slightly too long

            'make a progress bar if 2014N thread is alive
            If iPageNumber = 1 AndAlso qfunIs2014NthreadAlive() Then
                ' Example: 600 lines at 60 rows gives 11 pages.
                Dim dcNumberOfPages As Decimal = salPage.Count / decPageLen + 1
                qsubPBar(-1, dcNumberOfPages, "Sending pages to printer")
            End If

            Dim sFMT As New System.Drawing.StringFormat
            sFMT.Trimming = StringTrimming.Word
            Dim intCharCount As Integer = 0
            ' The wrap measure uses the right edge less 30 as the available width.
            Dim sizeLine As New SizeF(fPageHeight - 30, PrintFont.Height)

            Dim iOLine As Integer = 0 ' Line number in the Page line array
            Do

                ' After the title lines, reading jumps to the first body line for this page.
                If iOLine = iTitleLines Then
                    iOLine = iPageLine
                    'does the box carry over 2 pages
                    If fLineindent <> 0 AndAlso bmPrintBlankLineAfterBoxedTitle Then fYposition += PrintFont.Height ' Add addional blank line that previously existed before box was moved to top of page
                End If

                'reset variables that maybe were surrunt
                fLeadingMargin = fStableLeadingMargin : fPageHeight = fStableTrailingMargin
                ' Margins are reset for every line because column layout moves fLeadingMargin.
                If iBoxLines > 0 Then fPageHeight -= 1 ' we often lose a row because of on extra unseen row at the end of a page?

                If iOLine < salPage.Count Then

                    ' This loop runs once. It lets Exit For skip the rest of the handling for the
                    ' current line while still reaching the iBoxLines and page-bottom checks
                    ' below.
                    For iPPline As Integer = 1 To 1
                        If iOLine = 0 AndAlso qfunIs2014NthreadAlive() Then qsubPBar(iPageNumber, 0, " ")
                        sOneLine = CStr(salPage.Item(iOLine))
                        ' Only body lines advance iPageLine; title lines are reread on every page.
                        If iOLine >= iTitleLines Then iPageLine += 1

                        'is there a Box from imBoxLines to imBoxEndline
                        If InStr(sOneLine, cmBox, vbBinaryCompare) > 0 Then
                            ' A box line holds: line count, cmBox, text, cmBox, indent percent. A
                            ' blank or non-numeric count means a one-line box. The rectangle is
                            ' drawn only on the line that carries the count. iBoxLines then counts
                            ' down once per line.
                            Dim salWParts() As String = Split(sOneLine, cmBox, -1, CompareMethod.Text)
                            Dim imLastPart As Integer = UBound(salWParts)

                            Try
                                fLineindent = 1
                                If modFontSize < 11 Then fLineindent += 2 'its next to the left edge
                                fPageHeight -= 1
                                If Trim(salWParts(0)) = "" Then
                                    iBoxLines = 1 ' First item in box
                                Else
                                    Try
                                        iBoxLines = CInt(salWParts(0))
                                    Catch
                                        iBoxLines = 1
                                    End Try
                                End If

                                ' If a multi-line box would cross fPageBottom, the line is given
                                ' back to iPageLine and the page is ended. The whole box then
                                ' starts on the next page.
                                If iBoxLines > 1 AndAlso iFirstColumn > iTpagelines AndAlso (fYposition + (iBoxLines * CSng(PrintFont.Height))) >= fPageBottom Then
                                    iPageLine -= 1 ' Decrement cause this iline has not been passed on
                                    iBoxLines = 0
                                    fYposition = fPageBottom + 1
                                    Exit For
                                End If

                                Dim iBoxIndent As Single = 0
                                'Get indent of box
                                If UBound(salWParts) > 1 Then
                                    'The indent has percentage to pagelen
                                    Try
                                        iBoxIndent = CSng(salWParts(2))
                                        ' The indent is a percent of the width from the margin to
                                        ' the right edge. Example: 10 with right edge 800 and
                                        ' margin 20 gives (800-20)*0.1 = 78.
                                        iBoxIndent = (fPageHeight - fLeadingMargin) * (iBoxIndent / 100)
                                    Catch
                                        iBoxIndent = 0
                                    End Try
                                End If
                                ' The height covers every box line plus the gaps between them.
                                ' Example: font height 15, 3 lines, imPixels 2 gives 45+4+1 = 50.
                                Dim rect As New Rectangle(CInt(fLeadingMargin), CInt(fYposition), CInt(fPageHeight - (fLeadingMargin + iBoxIndent)), (PrintFont.Height * iBoxLines) + ((iBoxLines - 1) * imPixels) + 1)
                                e.Graphics.DrawRectangle(myPen, rect)

                                'Remove just Box parameters
                                If UBound(salWParts) > 0 Then sOneLine = salWParts(1) Else iBoxLines += 1 : Exit For
                            Catch
                            End Try
                        End If

                        'is this a 1 line number line
                        If InStr(UCase(sOneLine), "<LINE1", CompareMethod.Text) > 0 Or InStr(sOneLine, cmLineOne, CompareMethod.Text) > 0 Then
                            sOneLine = "L100" & LB & samCompanies(0, 4) & LB & "R32" & LB & Trim(modfunTodayTime())
                        End If

                        'is it time to feed paper
                        If InStr(sOneLine, smFeed, vbBinaryCompare) > 0 Then
                            ' Pieces after each smFeed are inserted into salPage right after the
                            ' current line, so they print as the following lines.
                            Dim alFlines() As String = Split(sOneLine, smFeed, -1, CompareMethod.Text)
                            salPage.Item(iOLine) = CStr(salPage.Item(iOLine)).Replace(sOneLine, alFlines(0))
                            sOneLine = alFlines(0)

                            'add more data to printer page
                            If UBound(alFlines) > 0 Then
                                Dim iFline As Integer
                                For iFline = 1 To UBound(alFlines)
                                    salPage.Insert(iOLine + iFline, alFlines(iFline))
                                Next
                            End If
                        End If

                        'Stop when there are to many lines
                        If Trim(sOneLine) = "" Then
                            ' A blank line adds space only after a body line has printed on this
                            ' page, or when there are no title lines. Blank lines right after the
                            ' titles are dropped.
                            If iFirstColumn > iTpagelines Or iTitleLines = 0 Then
                                fYposition += PrintFont.Height
                            End If
                            Exit For
                        End If

                        'test for additional vertical space
                        'plotter does not support partial pixels (5 pixels by default)
                        If InStr(UCase(sOneLine), "<STPIXELS>", CompareMethod.Text) > 0 Then
                            If iFirstColumn > iTpagelines Or iTitleLines = 0 Then
                                fYposition += imSTPixels
                            End If
                            Exit For
                        End If

                        'find "<Top>" and print on next line, on the next page
                        If InStr(UCase(sOneLine), "<TOP>", CompareMethod.Text) > 0 Then
                            ' Any value past fPageBottom ends the page. The line count already
                            ' includes this marker, so the next page starts after it.
                            fYposition = 99999
                            Exit For
                        End If

                        'test to find "<page>" and print the page number - does not change the output
                        iChangeFont = InStr(UCase(sOneLine), "<PAGE", CompareMethod.Text)
                        If iChangeFont = 0 Then iChangeFont = InStr(sOneLine, cmPageNumber, CompareMethod.Text)
                        If iChangeFont > 0 Then 'there is a <page>
                            'if stuff before print here , and continue printing rest on the next line
                            Dim sOstuffUp2PageNumer As String = ""
                            ' Text before the marker is kept only when the marker starts at
                            ' position 3 or later. It goes in a left column and "Page n" in a
                            ' right one.
                            If iChangeFont > 2 Then sOstuffUp2PageNumer = sOneLine.Substring(0, iChangeFont - 1)
                            sOneLine = "L120" & LB & sOstuffUp2PageNumer & LB & "R12" & LB & "Page " & iPageNumber
                        End If

                        ' is there an <underline> or <underpartial> command
                        If InStr(UCase(sOneLine), "<UNDERLINE>", CompareMethod.Text) > 0 Then
                            'these two lines go together
                            If iOLine + 1 >= salPage.Count Then Exit For
                            blnunderline = True
                            If InStr(UCase(sOneLine), "<THICKLINE>", CompareMethod.Text) > 0 Then blnthickline = True
                            Exit For
                        ElseIf InStr(UCase(sOneLine), "<UNDERPARTIAL>", CompareMethod.Text) > 0 AndAlso iOLine + 1 < salPage.Count Then
                            'If this is a partial underline, backup a line and underline it
                            qsubFontUnderline()
                            ' The marker line itself is skipped and the next line is printed in
                            ' the underlined font. The step-to-2 must follow the reset-at-2 below,
                            ' or the font would revert before the next line.
                            iunderlinepartial = 1
                        End If

                        If iunderlinepartial <> 1 Then
                            'Time to print the line
                            'handle lines longer than a line, fold them. We only do it here and not in the modal one
                            If InStr(sOneLine, LB, vbBinaryCompare) = 0 Then
                                Try
                                    'First find out where far a line can be written
                                    '69-70 CHARS
                                    '12345678911234567892123456789312345678941234567895123456789612345678971234567898123456789912345678901234567891234567892
                                    e.Graphics.MeasureString(sOneLine, PrintFont, sizeLine, sFMT, intCharCount, iLineCount)
                                    If Len(sOneLine) > intCharCount Then
                                        Dim alWList() As String
                                        Dim iLineIndex, iSplitIndex As Integer
                                        Dim sTail As String
                                        alWList = Split(sOneLine, " ", -1, CompareMethod.Text) 'add a word
                                        If UBound(alWList) >= 0 Then
                                            Dim iTailLineAdd As Integer = 0
                                            iSplitIndex = 0
                                            sOneLine = ""
                                            iLineCount = UBound(alWList)
                                            iLineIndex = 0
                                            Do While iLineIndex <= iLineCount 'adding a word would make it to long
                                                ' Words are added while they fit. A first word
                                                ' longer than the line is cut to intCharCount, and
                                                ' its remainder is inserted as the next line.
                                                If (Len(sOneLine) + (Len(alWList(iLineIndex)) + 1)) > intCharCount Then
                                                    'if the first word is longer than can be printed - cut it
                                                    If iLineIndex > 0 Then Exit Do
                                                    sTail = alWList(iLineIndex).Substring(0, intCharCount)
                                                    Dim sFrontOflong As String = ""
                                                    'If word longer than line Insert the rest on the next line
                                                    If Len(alWList(iLineIndex)) > Len(sTail) Then
                                                        sFrontOflong = alWList(iLineIndex).Substring(intCharCount)
                                                    End If
                                                    alWList(iLineIndex) = sTail
                                                    If Trim(sFrontOflong) <> "" Then
                                                        salPage.Insert(iOLine + 1, sFrontOflong)
                                                        iTailLineAdd += 1
                                                    End If
                                                End If
                                                sOneLine &= alWList(iLineIndex) & " "
                                                iLineIndex += 1
                                            Loop
                                            ' When resplitting change this item in salPage with the new line up to the blank space just before too long

                                            salPage.Item(iOLine) = sOneLine
                                            ' If the loop did not reach the end of the possible split (alWlist cause it died on len )
                                            ' replace the rest on the new next line (the insert will bubble down the rest of the line rows
                                            If iLineIndex <= UBound(alWList) Then
                                                Dim sRest As String = ""
                                                For iSplitIndex = iLineIndex To UBound(alWList)
                                                    sRest &= alWList(iSplitIndex) & " "
                                                Next
                                                ' Words that did not fit go after any remainder
                                                ' inserted above, keeping the original word order.
                                                salPage.Insert(iOLine + 1 + iTailLineAdd, sRest)
                                            End If

                                        End If
                                    End If
                                Catch
                                End Try

                                Try

                                    If InStr(sOneLine, cmRed, CompareMethod.Binary) > 0 Then
                                        brushx = Brushes.Red
                                    Else
                                        brushx = Brushes.Black
                                    End If

                                    ' A red marker anywhere makes the whole free-text line red.
                                    ' The marker itself is not printed.
                                    e.Graphics.DrawString(sOneLine.Replace(cmRed, ""), PrintFont, brushx, fLeadingMargin, fYposition)
                                    If iOLine < iTitleLines Then iTpagelines += 1

                                Catch ex As Exception
                                    qfunMsgBox("Printing a non-formatted line error." & smFeed & ex.Message & smFeed & smFeed & ex.ToString, "Line error: Non formatted", "K", "K", "1")
                                    imodPrinterError = 104 : bmCancelPBar = True : fYposition = 99999
                                End Try

                            Else ' Display stuff and spaces and fill the line

                                Dim fLeftMargin As Single = fLeadingMargin

                                'The line with the lb in it if any
                                Dim salWParts() As String = Split(sOneLine, LB, -1, CompareMethod.Binary)
                                Dim imLastPart As Integer = UBound(salWParts)
                                ' A column line is pairs of position code and text split by LB, so
                                ' the last index must be odd. Each code is L or R followed by a
                                ' number, read as a share of iExLeadin (132) of the usable width.
                                If imLastPart Mod 2 <> 0 Then 'handles space jobs ok
                                    'There are multiple parts to this line like before start after end type lines
                                    Dim decFullLength As Decimal = 0, ipart As Integer
                                    For ipart = 1 To imLastPart Step 2
                                        Dim sLeftIn, sWordPart As String
                                        Dim decLeftIn As Decimal
                                        Dim fleft As Single, ptf As New PointF
                                        sLeftIn = salWParts(ipart - 1)
                                        decLeftIn = CDec(sLeftIn.Substring(1))
                                        ' Example: L100 with right edge 800 and two pairs
                                        ' (imLastPart 3) gives 100/132*(800-4) ≈ 603. After
                                        ' subtracting 1 and rounding this is 602, added to the
                                        ' running margin. The last column is always put against
                                        ' the right edge.
                                        fleft = (decLeftIn / iExLeadin) * (fPageHeight - ((imLastPart - 1) * 2))
                                        'Initial figuring on what can always be adjusted to be good
                                        fleft = CSng(Format(fleft - 1, "###"))
                                        fLeadingMargin += fleft
                                        decFullLength += decLeftIn
                                        If ipart = imLastPart Then fLeadingMargin = fPageHeight - fLineindent

                                        'Build ptf record and printf
                                        ptf.X = fLeadingMargin : ptf.Y = fYposition
                                        Dim Right As New System.Drawing.StringFormat
                                        ' R text is right-aligned, so ptf.X is its right end. L
                                        ' text starts where the previous column ended and is
                                        ' trimmed one character at a time until it fits before the
                                        ' next position.
                                        If UCase(sLeftIn.Substring(0, 1)) = "R" Then
                                            Right.Alignment = StringAlignment.Far ' Center, Near, Far
                                        Else '"L start at position
                                            Right.Alignment = StringAlignment.Near
                                            ptf.X = fLeftMargin
                                            sWordPart = salWParts(ipart)
                                            'is this line too long
                                            Dim sz As SizeF = e.Graphics.MeasureString(sWordPart, PrintFont)
                                            Dim fLenOfWord As Single = sz.Width
                                            Dim increment As Integer
                                            ' The extra allowance depends on font size (9, 10, 11,
                                            ' 12-13) and orientation. Other sizes get no
                                            ' allowance.
                                            Select Case modFontSize - 3
                                                Case 6
                                                    If Not e.PageSettings.Landscape Then increment = 8 'portrait
                                                    If e.PageSettings.Landscape Then increment = 20 'landscape
                                                Case 7
                                                    If Not e.PageSettings.Landscape Then increment = -8  'portrait
                                                    If e.PageSettings.Landscape Then increment = 12 'landscape
                                                Case 8
                                                    increment = 4
                                                Case 9, 10
                                                    If Not e.PageSettings.Landscape Then increment = -16  'portrait
                                                    If e.PageSettings.Landscape Then increment = 4 'landscape
                                            End Select

                                            If modFontSize > 11.5 And modFontSize < 12.5 And Not e.PageSettings.Landscape Then increment += 2

                                            'there has got to be a much better way to do this properly
                                            Do While fLenOfWord >= fLeadingMargin - fLeftMargin + increment
                                                ' Text containing a red or image marker is never
                                                ' trimmed, so the markers are never cut apart.
                                                ' Trimming also stops at one character.
                                                If Len(sWordPart) < 2 OrElse Not ((InStr(sWordPart, cmRed, CompareMethod.Binary) = 0) And (InStr(sWordPart, cmImage, CompareMethod.Binary) = 0)) Then
                                                    Exit Do
                                                Else
                                                    sWordPart = Trim(sWordPart.Substring(0, Len(sWordPart) - 1))
                                                    sz = e.Graphics.MeasureString(sWordPart, PrintFont)
                                                    fLenOfWord = sz.Width
                                                End If
                                            Loop
                                            salWParts(ipart) = sWordPart
                                        End If
                                        Try
                                            brushx = Brushes.Black
                                            If InStr(salWParts(ipart), cmRed, CompareMethod.Binary) > 0 Then
                                                'This is a pmdot3 String like <ST1>300<RED>
                                                Dim sRedpart As String = salWParts(ipart)
                                                If InStr(salWParts(ipart), cmImage) > 0 Then
                                                    ' An image part reads "code\percent" after cmImage.
                                                    ' The bar length is that percent of the column
                                                    ' offset fleft. Example: 50 with fleft 602 gives
                                                    ' 301. The pen is widened to the font height for the
                                                    ' bar and restored afterwards.
                                                    Dim sRedparts() As String = Split(Split(salWParts(ipart), cmImage, -1, CompareMethod.Text)(1), "\", -1, CompareMethod.Text)
                                                    Dim decWordOrImage As Decimal = CDec(sRedparts(1))
                                                    If decWordOrImage > 0 Then
                                                        'Draw the graduated bar
                                                        Dim iPwidth As Single = myPen.Width
                                                        myPen.Width = PrintFont.Height 'NOT vertical text
                                                        Select Case UCase(sRedparts(0))
                                                            Case "ST1" : myPen.Color = ModColorST1
                                                            Case "ST2" : myPen.Color = ModColorST2
                                                            Case "ST3" : myPen.Color = ModColorST3
                                                            Case "ST4" : myPen.Color = ModColorST4
                                                            Case "ST5" : myPen.Color = ModColorST5
                                                            Case "ST6" : myPen.Color = ModColorST6
                                                            Case "RED" : myPen.Color = Color.Red ' User Control pen Code 
                                                            Case Else : myPen.Color = Color.Blue
                                                        End Select
                                                        decWordOrImage = decWordOrImage / 100
                                                        Dim fBarlength As Single = CSng(Format(decWordOrImage * CDec(fleft), "#0"))
                                                        e.Graphics.DrawLine(myPen, ptf.X, ptf.Y + myPen.Width - 5, ptf.X + fBarlength, fYposition + myPen.Width - 5) 'draw the line
                                                        myPen.Width = iPwidth : myPen.Color = Color.Black ' set it back
                                                    End If
                                                Else
                                                    ' Text before cmRed is drawn black and text after it
                                                    ' red. With no text before the marker the whole part
                                                    ' is red.
                                                    Dim salRedparts() As String = Split(salWParts(ipart), cmRed, -1, CompareMethod.Text)
                                                    If UBound(salRedparts) > 0 Then
                                                        If Right.Alignment = StringAlignment.Far Then ptf.X -= e.Graphics.MeasureString(salRedparts(1), PrintFont).Width
                                                        e.Graphics.DrawString(salRedparts(0), PrintFont, brushx, ptf, Right)
                                                        If Right.Alignment = StringAlignment.Far Then ptf.X += e.Graphics.MeasureString(salRedparts(1), PrintFont).Width Else ptf.X += e.Graphics.MeasureString(salRedparts(0), PrintFont).Width
                                                        salRedparts(0) = salRedparts(1)
                                                    End If
                                                    brushx = Brushes.Red
                                                    e.Graphics.DrawString(salRedparts(0), PrintFont, brushx, ptf, Right)
                                                    brushx = Brushes.Black
                                                End If
                                            Else
                                                e.Graphics.DrawString(salWParts(ipart).Replace(cmRed, ""), PrintFont, brushx, ptf, Right)
                                            End If
                                        Catch ex As Exception
                                            qfunMsgBox("Printing a non-formatted line error." & smFeed & ex.Message & smFeed & smFeed & ex.ToString, "Line error: Non formatted", "K", "K", "1")
                                            imodPrinterError = 104 : bmCancelPBar = True : fYposition = 99999
                                        End Try
                                        fLeadingMargin += 4 '4 extra space between the "columns"
                                        fLeftMargin = fLeadingMargin
                                    Next
                                    If iOLine < iTitleLines Then iTpagelines += 1
                                Else 'Its a long line what should we do?
                                    ' An odd number of parts cannot be paired into columns, so
                                    ' printing is cancelled.
                                    qfunMsgBox("Line formatting error." & smFeed & "Can't justify the line." & smFeed, "Printer format error", "K", "K", "1") : imodPrinterError = 104 : bmCancelPBar = True : fYposition = 99999
                                End If

                            End If
                            fYposition += (PrintFont.Height + imPixels) ' Add space from top of next line
                            iFirstColumn += 1 'just only increment the column measure on regular lines
                        End If 'end underline-partial wasn't called

                        'back to normal
                        If iunderlinepartial = 2 Then qsubFontNormal() : iunderlinepartial = 0
                        If iunderlinepartial = 1 Then iunderlinepartial = 2

                        If blnunderline Then
                            blnunderline = False
                            If blnthickline Then myPen.Width += 2 : blnthickline = False
                            Try
                                ' The underline is drawn at the current y, just below the line
                                ' printed above. A thick line adds 2 to the pen and to the
                                ' advance.
                                e.Graphics.DrawLine(myPen, fStableLeadingMargin, fYposition, fPageHeight, fYposition)
                            Catch ex As Exception
                                qfunMsgBox("Print underlining error." & smFeed & ex.Message & smFeed & ex.ToString, "Printer underline error", "K", "K", "1")
                                imodPrinterError = 104 : bmCancelPBar = True : fYposition = 99999 : myPen.Width = CSng(fPenWidth)
                            End Try
                            fYposition += (5 + CInt(myPen.Width - fPenWidth)) ' Do this if the line had underline
                            myPen.Width = CSng(fPenWidth)
                            Exit For
                        End If
                    Next

                    ' Runs once per salPage entry handled, counting down the box lines still to
                    ' come.
                    iBoxLines -= 1
                    If fYposition >= fPageBottom Then Exit Do
                End If

                ' Setting iPageLine to the end makes the page code below report no more pages.
                If bmCancelPBar Then iPageLine = salPage.Count : Exit Do
                iOLine += 1

            Loop While iOLine <= 999999  'when at end of sal array or ran out of room to print a line

            If iPageNumber > imodTotalPagesPrinted Then imodTotalPagesPrinted = iPageNumber
            ' On error, e.Cancel stops the job and iPageLine at the end stops further pages.
            If imodPrinterError > 0 Then e.Cancel = True : iPageLine = salPage.Count 'kick you out of this loop and the page loop
            If imodPrinterError = 0 Then
                ' Pages before iPageBegin are laid out so the counters advance, then wiped and the
                ' handler starts again. The printer only receives pages from iPageBegin on.
                If iPageNumber < iPageBegin Then e.Graphics.Clear(Color.White) : myPen.Dispose() : GoTo LoopBack 'skipping ahead to max pages
                ' Pages after iPageEnd are not printed.
                If iPageNumber >= iPageEnd Then iPageLine = salPage.Count ' shortcut out
            End If

            If iPageLine < salPage.Count Then
                e.HasMorePages = True
            Else
                ' bInitializePrint makes the next print job reset the counters and title lines.
                bInitializePrint = True 'get ready to start next call
                e.HasMorePages = False  'this side finished, force a new call
                bPrintingIsDone = True
                If qfunIs2014NthreadAlive() Then qsubPBar(999999, 0, "Done")
            End If
        End If 'end salgPagePArray.count

        ' Cancel is kept in step both ways between bmCancelPBar and e.Cancel.
        If bmCancelPBar Then e.Cancel = True
        If e.Cancel Then bmCancelPBar = True
        myPen.Dispose()

    End Sub

    Private Sub PrintDocument1_BeginPrint(sender As Object, e As Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        'On Begin Print from Design tab
        'Select printer, Number of copies
        '----------------------------------------------------------------------------
        iPageBegin = 1
        'get the page position the user wants to start printing on
        psubAskAboutPrinter()
        ' psubAskAboutPrinter sets iPageBegin to 0 to cancel the job.
        If iPageBegin = 0 Then e.Cancel = True : Exit Sub

        psubTestDocument()
        If imodPrinterError > 0 Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Returns True when the PDF library is in the program folder. Otherwise it reports the result
    ''' of the install attempt. smPDFExists caches either answer.
    ''' </summary>
    Friend Function modformfunDoesPDFdllFileExist() As Boolean
        '----------------------------------------------------------------------------
        'This pdf library is needed for all PDF work 
        If IO.File.Exists(modfunGetOurFolder() & smPDFdllFileName) Then
            smPDFExists = True
            Return True
        End If

        smPDFExists = ModPDFinstall()
        Return smPDFExists

    End Function

    Friend Sub ModFormPDF(myform As Form, alpdf As ArrayList) '----------------------------------------------------------------------------
        '-------------------------------------------------------------
        'Actual form (us) is responsible for setting up array and send here
        Dim smOurPDFfilepath As String = modfungetVALRERELUserFolderpath() & smPDFfilename

        Try
            ' If the PDF file is busy, nothing is exported. If the check itself throws, the export
            ' goes ahead.
            If moddatafunIsPDFFileBusy(smOurPDFfilepath) Then
                Exit Sub
            End If
        Catch ex As Exception
            'If we here we can't get to the file for some reason - just will receate the pdf
        End Try

        Try
            myform.Cursor = Cursors.WaitCursor
            qsubDoing(True, "Exporting data to pdf")
            Dim smErrMsg As String = pfunCreatePDF(alpdf)
            If smErrMsg <> "" Then
                MsgBox("Error creating PDF document:" & smFeed & smErrMsg, MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Dim smError As String = ex.ToString & smFeed
            qsubOK("Unable to create PDF document" & smFeed & smError & smFeed, "Pdf file creation error")
        End Try
        ' The busy indicator and cursor are reset whether the export succeeded or failed.
        qsubDoing(False, "")
        myform.Cursor = Cursors.Default

    End Sub

End Class
