' Builds a report display. It writes a heading into a RichTextBox, then fills a ListView with
' columns and colored rows taken from the module's string lists MLV and MLVColumns.
' modListViewStepTwoNEW reads the column spec in MLVColumns(0), splits each MLV row on cmChar and
' reads the color markers in each row. It then resolves color codes through modfunListViewGetColor
' and reports progress through psubmodLVUpdatePbar. The caller must fill MLV, MLVColumns, MLVText
' and the flag and format fields before calling, and the cell-only color flag is cleared after
' each successful fill.
Partial Module ModListView
    ''' <summary>
    ''' Report rows, one delimited string per ListView item; the cancel path replaces this list with
    ''' an empty one.
    ''' </summary>
    Friend MLV As ArrayList
    ''' <summary>
    ''' Only element 0 is read here: the LB-separated column header spec.
    ''' </summary>
    Friend MLVColumns As ArrayList
    ''' <summary>
    ''' Turns on per-cell color markers (cmCellOnly) for the next fill only; modListViewStepTwoNEW
    ''' resets it after the rows are added.
    ''' </summary>
    Friend bmSetOneCellToAColorInFormReportView As Boolean
    ''' <summary>
    ''' When True, the progress bar opens with -1 as its first argument instead of 0.
    ''' </summary>
    Friend bmAllowPBarToCancel As Boolean

    ''' <summary>
    ''' When this list is empty, progress goes to the main form bar; otherwise elements 0 and 1
    ''' select another bar and the list is cleared when that bar closes.
    ''' </summary>
    Friend alProgressBar As New ArrayList
    ''' <summary>
    ''' When empty, the fill also resets the ListView back color; when set, the back color is left
    ''' as it is.
    ''' </summary>
    Friend smFormReportViewSortStuff As String
    ''' <summary>
    ''' Any non-blank value makes the fill append a totals line after the rows.
    ''' </summary>
    Friend smFormReportViewTotals As String
    ''' <summary>
    ''' Heading text split on smFeed; every line except the last is copied to the RichTextBox.
    ''' </summary>
    Friend MLVText As String
    ''' <summary>
    ''' The ListView is rebuilt from scratch between BeginUpdate and EndUpdate. Every exit path ends
    ''' the update and closes the progress bar, including cancel and the error handler. Errors are
    ''' shown in a message box and set imodPrinterError to 104 and bmCancelPBar, so the display may
    ''' be left only partly filled.
    ''' </summary>
    Friend Sub modListViewStepTwoNEW(ModRTB As RichTextBox, ModLV As ListView, GBox As GroupBox, gBAr As ProgressBar)

        Dim bhalflinespec As Boolean = False
        Dim bFullLinespec As Boolean = False

        Dim scolorme As String
        Dim scolorwht As String
        ' Colors are compared as ARGB integer strings so that a named White and an equal ARGB
        ' white still match.
        scolorme = ModColor.FColors.ListViewNorm.BackColor.ToArgb.ToString
        scolorwht = Color.White.ToArgb.ToString

        If smFormReportViewSortStuff = "" Then
            ' ModColorLV replaces the normal back color only when that color is white and color
            ' mode is on.
            If scolorme = scolorwht Then
                If bModUseColors Then
                    ModLV.BackColor = ModColorLV
                Else
                    ModLV.BackColor = ModColor.FColors.ListViewNorm.BackColor
                End If
            Else
                ModLV.BackColor = ModColor.FColors.ListViewNorm.BackColor
            End If
        End If

        Dim bUpdateBegun As Boolean = False
        Dim bPbarOpen As Boolean = False
        Try '4/24/2006
            ' Per-column lists indexed by column number: saColors holds a back-color code and
            ' saColorFormats holds a number format code; an index past the end means no rule for
            ' that column.
            Dim saColors() As String = Split(smPopulateExcelWithColumnColors, ",", , CompareMethod.Text)
            Dim saColorFormats() As String = Split(smPopulateExcelWithColorColumnFormats, ",", , CompareMethod.Text)
            ModRTB.Text = samCompanies(0, 4) & "     " & Trim(moddata.modfunTodayTime) & smFeed
            ' This local array shadows the module field, so the field is reached by its qualified
            ' name; the array is reused later for header parts and row cells.
            Dim MLVText() As String = Split(ModListView.MLVText, smFeed, , CompareMethod.Text)
            Dim sLineForReportTextMI As String
            Dim sLineforThisRowMLITEM As String
            Dim lvTLine As ListViewItem

            Dim ipercent As Decimal
            Dim iROW As Integer
            'START FORMATTING THE TOP OF THE REPORT
            If UBound(MLVText) >= 0 Then
                ' Stopping at UBound-1 leaves out the piece after the last smFeed, so for example
                ' "A" & smFeed & "B" copies only "A".
                For iROW = 0 To UBound(MLVText) - 1
                    ModRTB.Text &= MLVText(iROW) & smFeed
                Next
            End If
            ipercent = 0
            Dim sline As String
            ModLV.BeginUpdate()
            bUpdateBegun = True
            ModLV.Columns.Clear()
            ModLV.Items.Clear()
            modLVStart()
            'CONTAINS THE NAMES OF THE COLUMN HEADERS R2345 PMVALUE
            '[r1  qdetails    200] OR REGULAR LIST VIEW JUST PMVALUE OR BLANK ONE
            MLVText = Split(MLVColumns(0), LB)
            Dim lastcolumn As Integer = UBound(MLVText)
            Dim acolumn As Integer = 0
            Dim thecol() As String
            Dim cwidth As Integer
            Dim iExtraSpaceNote As Integer = 50
            'Prepare the column headers
            'Also allow room for notes
            For iROW = 0 To lastcolumn - 1 Step 2
                ' Rejoining with cmChar and splitting again gives thecol(0) as the alignment
                ' letter, thecol(1) as the width in characters and thecol(2) as the trimmed name.
                thecol = Split(MLVText(iROW).Substring(0, 1) & cmChar & MLVText(iROW).Substring(1) & cmChar & Trim(MLVText(iROW + 1)), cmChar)
                'format one is  the width of the fields
                'two is the column name
                cwidth = CInt(thecol(1)) * 8
                If cwidth < 17 Then cwidth = 20 ' 8/09/2006
                If cwidth > 250 Then cwidth = 250
                If bmmodIDNotesIsOpen Then
                    If UCase(thecol(2)) = "NOTES" Then
                        ' With the notes view open, a NOTES column keeps its unclamped width and
                        ' the spare trailing column grows to 150.
                        cwidth = CInt(thecol(1)) * 8
                        iExtraSpaceNote = 150
                    End If
                Else 'the only time there's a problem with a width of 20 instead of 8 is in mailing
                    ' labels, because they need more width to display the names
                End If
                acolumn = acolumn + cwidth
                If UCase(thecol(0)) = "R" Then
                    ModLV.Columns.Add(thecol(2), cwidth, HorizontalAlignment.Right)
                Else
                    ModLV.Columns.Add(thecol(2), cwidth, HorizontalAlignment.Left)
                End If
            Next
            ' A spare blank column is added only when the summed widths exceed 750 pixels.
            If acolumn > 750 Then
                ModInvokeDelegates.ModInvokeListViewAddColumn(ModLV, " ", iExtraSpaceNote, HorizontalAlignment.Left)
            End If

            ' The maximum is Count-1, while the counter below runs from 1 to Count.
            psubmodLVUpdatePbar(1, "Formatting Report display for " & Format(MLV.Count, "#,##0") & " rows", 0, MLV.Count - 1)
            bPbarOpen = True
            Dim sline3 As String

            Dim mycol As Integer
            For iROW = 0 To MLV.Count - 1
                ipercent = ipercent + 1
                ' The bar is updated only on every qfunBumpPbar-th row, counting rows from 1.
                If ipercent Mod (moddata.ModForm.qfunBumpPbar(MLV.Count)) = 0 Then

                    ' Cancel is checked only while GBox is hidden; when it is shown, the bar just
                    ' advances.
                    If Not GBox.Visible Then
                        psubmodLVUpdatePbar(2, "", CInt(ipercent), 0)
                        If bmCancelPBar Then
                            ' Cancel clears the source lists, kills the display and leaves a
                            ' single "canceled" item, then ends the update and closes the bar
                            ' before leaving.
                            MLV = New ArrayList
                            MLVColumns = New ArrayList
                            ModRTB.Text = "Report Display canceled"
                            modLVKill()
                            ModInvokeDelegates.ModInvokeListViewItemsClear(ModLV)

                            lvTLine = New ListViewItem("Report Display canceled")
                            salPage = New ArrayList
                            salPage.Add("Report Display canceled")
                            ModInvokeDelegates.ModInvokeListViewAddItem(ModLV, lvTLine)
                            ModLV.EndUpdate()
                            psubmodLVUpdatePbar(3, "", 0, 0)
                            Exit Sub
                        End If
                    Else
                        psubmodLVUpdatePbar(2, "", CInt(ipercent), 0)
                    End If
                End If
                Dim ihalflinespeccolor As Integer = 0
                bhalflinespec = False
                bFullLinespec = False
                Dim ihalflinespec As Integer = 0
                sLineForReportTextMI = MLV(iROW)
                sLineforThisRowMLITEM = sLineForReportTextMI
                Dim bSetOneCellToAColor As Boolean = False
                If bmSetOneCellToAColorInFormReportView Then
                    If InStr(sLineForReportTextMI, cmCellOnly) > 0 Then
                        bSetOneCellToAColor = True
                    End If
                End If

                ' The half-row marker is checked before the full-row marker, so a row holding both
                ' is treated as a half row. Digits before the marker are a color code, and a
                ' prefix that is not a number gives 0.
                If InStr(sLineForReportTextMI, cmHalfRow) > 0 Then
                    bhalflinespec = True
                    ihalflinespec = InStr(sLineForReportTextMI, cmHalfRow)
                    If ihalflinespec > 1 Then
                        Try
                            ' InStr is 1-based, so for "3" & cmHalfRow & "x..." p is 2, the prefix
                            ' is Substring(0, 1) = "3", and the code is 3.
                            ihalflinespeccolor = CInt(sLineForReportTextMI.Substring(0, ihalflinespec - 1))
                        Catch
                            ihalflinespeccolor = 0
                        End Try

                    End If
                    ' A marker at the very end leaves a single space so the row still gets an
                    ' item.
                    If ihalflinespec = Len(sLineForReportTextMI) Then
                        sLineforThisRowMLITEM = " "
                    Else
                        ' Substring(p) keeps the text after the first p characters, which are the
                        ' prefix and the marker's first character.
                        sLineforThisRowMLITEM = sLineForReportTextMI.Substring(ihalflinespec)
                    End If

                ElseIf InStr(sLineForReportTextMI, cmfullRow) > 0 Then
                    bFullLinespec = True
                    ihalflinespec = InStr(sLineForReportTextMI, cmfullRow)
                    If ihalflinespec > 1 Then
                        Try
                            ihalflinespeccolor = CInt(sLineForReportTextMI.Substring(0, ihalflinespec - 1))
                        Catch
                            ihalflinespeccolor = 0
                        End Try

                    End If
                    If ihalflinespec = Len(sLineForReportTextMI) Then
                        sLineforThisRowMLITEM = " "
                    Else
                        sLineforThisRowMLITEM = sLineForReportTextMI.Substring(ihalflinespec)
                    End If
                ElseIf bmmodIDNotesWereSentToReportView Then
                    ' we have notes that have reurn feeds, they cannot
                    ' be displayed in reportview, so, remove them
                    ' and replace with a space.  Usually doesn't show anyway
                    ' except the one at the top which will show only one note
                    ' we can live with that
                    sLineforThisRowMLITEM = sLineForReportTextMI.Replace(smFeed, " ")
                End If

                MLVText = Split(sLineforThisRowMLITEM, cmChar)
                Dim filler As ListViewItem
                Dim SubFillerItem As ListViewItem.ListViewSubItem
                Dim colorit As System.Drawing.Color
                If UBound(MLVText) >= 0 Then
                    'LIKE IVMISC6 TO RVMISC6 the first one
                    filler = pfunLVNewWHITEFiller(MLVText(0))
                    ' Only the first cell's colors are set here. With the item style still in use,
                    ' a full row shows that color across every cell, while a half row turns the
                    ' item style off so that only the first cell carries it.
                    If bhalflinespec Or bFullLinespec Then
                        ' Codes 2 to 6 and 9 use the fixed subtotal colors whatever bModUseColors
                        ' is. Any other code, including 0 when there is no prefix, is looked up
                        ' only in color mode.
                        Select Case ihalflinespeccolor
                            Case 2
                                If bModUseColors Then
                                    filler.SubItems(0).BackColor = ModColorST2
                                    filler.SubItems(0).ForeColor = ModColorST2Font
                                Else
                                    filler.SubItems(0).BackColor = ModColorST2
                                    filler.SubItems(0).ForeColor = ModColorST2Font
                                End If
                            Case 3
                                If bModUseColors Then
                                    filler.SubItems(0).BackColor = ModColorST3
                                    filler.SubItems(0).ForeColor = ModColorST3Font
                                Else
                                    filler.SubItems(0).BackColor = ModColorST3
                                    filler.SubItems(0).ForeColor = ModColorST3Font
                                End If
                            Case 4
                                filler.SubItems(0).BackColor = ModColorST4
                                filler.SubItems(0).ForeColor = ModColorSt4Font
                            Case 5
                                filler.SubItems(0).BackColor = ModColorST5
                                filler.SubItems(0).ForeColor = ModColorST5Font
                                ' Code 5 also takes the subtotal-five label's font.
                                filler.SubItems(0).Font = FColors.LabelSubtotalFive.Font
                            Case 6
                                filler.SubItems(0).BackColor = ModColorST6
                                filler.SubItems(0).ForeColor = ModColorST6Font
                            Case 9
                                filler.SubItems(0).BackColor = ModColorST9
                                filler.SubItems(0).ForeColor = ModColorST9Font
                            Case Else
                                If bModUseColors Then
                                    If bModUseColors Then
                                        filler.SubItems(0).BackColor = modfunListViewGetColor(CStr(ihalflinespeccolor))
                                        filler.SubItems(0).ForeColor = ModColorSt1Font
                                    Else
                                        filler.SubItems(0).BackColor = ModColorST1
                                        filler.SubItems(0).ForeColor = ModColorSt1Font
                                    End If
                                End If
                        End Select
                        If bhalflinespec Then
                            filler.UseItemStyleForSubItems = False
                        End If
                    End If
                    If UBound(MLVText) > 0 Then
                        For mycol = 1 To UBound(MLVText)
                            Try

                                ' for months and year and monthrow and year row that have minus , make (brackets)
                                ' and remove the minus sign and leave only the number,  prior to 2006 minus was
                                ' shown as bold font, and the customer liked that, but that font is no longer
                                ' sent in the most recent version
                                If iROW + 1 >= imPopulateExcelWithThisManyHeaderRows Then
                                    '4/24/2006
                                    If UBound(saColorFormats) >= mycol Then
                                        If saColorFormats(mycol) <> "" Then
                                            Select Case saColorFormats(mycol)
                                                Case "M", "MR"
                                                    If Trim(MLVText(mycol)) <> "" Then
                                                        Dim dnum As Double = CDbl(MLVText(mycol))
                                                        If dnum < 0 Then
                                                            sline = MLVText(mycol)
                                                            ' A negative value for an "M" or "MR" column is
                                                            ' shown as its absolute value in brackets, so
                                                            ' "-1234.5" becomes "(1,234.50)".
                                                            MLVText(mycol) = Format(CDbl(dnum * -1D), "(#,##0.00)")
                                                            sline3 = MLVText(mycol)
                                                        End If
                                                    End If
                                            End Select
                                        End If

                                    End If
                                End If
                            Catch MyERror As Exception
                                ' Text that CDbl can't parse is caught here and left unchanged in
                                ' the cell.
                                sline = MLVText(mycol)
                                MyERror.ToString()
                            End Try


                            If bSetOneCellToAColor Then
                                Try
                                    ' A cell written as code & cmCellOnly & text gets that color
                                    ' on its own cell only; with no text after the marker the cell
                                    ' is left empty.
                                    If InStr(MLVText(mycol), cmCellOnly) > 0 Then

                                        Dim ssplitted() As String = Split(MLVText(mycol), cmCellOnly, , CompareMethod.Text)
                                        If UBound(ssplitted) > 0 Then
                                            MLVText(mycol) = ssplitted(1)
                                        Else
                                            MLVText(mycol) = ""
                                        End If
                                        Dim scolor As String = ssplitted(0)
                                        colorit = modfunListViewGetColor(scolor)
                                        filler.SubItems.Add(MLVText(mycol))
                                        filler.UseItemStyleForSubItems = False
                                        ' Because cells are added strictly in column order,
                                        ' SubItems(mycol) is the cell just added.
                                        SubFillerItem = filler.SubItems(mycol)
                                        SubFillerItem.BackColor = colorit
                                    Else
                                        filler.SubItems.Add(MLVText(mycol))

                                    End If
                                Catch ex As Exception
                                    ex.ToString()
                                End Try
                            Else
                                filler.SubItems.Add(MLVText(mycol))
                                ' Column colors are applied only when a column format string is
                                ' set, and not in cell-only rows. A full row copies its first-cell
                                ' color into each cell so the row stays uniform even after another
                                ' step turns off the item style.
                                If smPopulateExcelWithColorColumnFormats <> "" Then
                                    If bFullLinespec Then
                                        filler.SubItems(mycol).BackColor = filler.SubItems(0).BackColor
                                    Else
                                        Try
                                            If UBound(saColors) >= mycol Then
                                                If saColors(mycol) <> "" Then
                                                    ' These codes match the first four cases of
                                                    ' modfunListViewGetColor and are applied only to
                                                    ' rows without a full-row marker.
                                                    Select Case UCase(saColors(mycol))
                                                        Case "GRAY", "G"
                                                            filler.UseItemStyleForSubItems = False
                                                            SubFillerItem = filler.SubItems(mycol)
                                                            SubFillerItem.BackColor = Color.LightGray
                                                        Case "LG"
                                                            filler.UseItemStyleForSubItems = False
                                                            SubFillerItem = filler.SubItems(mycol)
                                                            SubFillerItem.BackColor = FColors.LabelSubtotalFour.BackColor
                                                        Case "YELLOW", "Y"
                                                            filler.UseItemStyleForSubItems = False
                                                            SubFillerItem = filler.SubItems(mycol)
                                                            SubFillerItem.BackColor = Color.Yellow
                                                        Case "GREEN"
                                                            filler.UseItemStyleForSubItems = False
                                                            filler.SubItems(mycol).BackColor = Color.LightGreen
                                                    End Select
                                                End If
                                            End If
                                        Catch
                                        End Try
                                    End If
                                End If
                            End If ' bsetonecelltoacolor


                        Next
                    End If
                    modLVAdd(ModLV, filler)
                End If
            Next
            ' Reset here so the cell-only marking never carries over to a later fill.
            bmSetOneCellToAColorInFormReportView = False

            modLVDone(ModLV)
            ModLV.EndUpdate()
            bUpdateBegun = False
            ' With more than one header row, the first item is reset to a single header color and
            ' the normal font, which overrides any per-cell colors set on it above.
            If imPopulateExcelWithThisManyHeaderRows > 1 Then
                ModLV.Items(0).UseItemStyleForSubItems = True
                ModLV.Items(0).BackColor = FColors.LabelPopulateExcelColumnColor.BackColor
                ModLV.Items(0).Font = FColors.ListViewNorm.Font
            End If
            psubmodLVUpdatePbar(3, "", 0, 0)
            bPbarOpen = False
            If Trim(smFormReportViewTotals) <> "" Then
                psubmodLVAddTotalsLine(ModLV)
            End If
        Catch ex As Exception ' 4/20/2006
            moddata.ModForm.qfunMsgBox("Line formatting error.  ModListViewStepTwoNEW" & smFeed & _
                       "Can't justify the line." & smFeed & _
                       "Display may not be complete." & smFeed, _
                       "Printer format error", "K", "K", "1")

            imodPrinterError = 104
            bmCancelPBar = True
            If bUpdateBegun Then
                ModLV.EndUpdate()
            End If
            If bPbarOpen Then
                psubmodLVUpdatePbar(3, "", 0, 0)
            End If

        End Try
    End Sub


    ''' <summary>
    ''' Colors the whole row: with the item style in use, every cell takes the item's back color. An
    ''' empty code leaves the row as it is.
    ''' </summary>
    Friend Sub psubmodListViewGetRoWColorForFiller(ByRef filler As ListViewItem, scolor As String)

        Dim colorit As Color = Color.White

        If scolor <> "" Then
            colorit = modfunListViewGetColor(scolor)
            Try
                filler.UseItemStyleForSubItems = True
                filler.BackColor = colorit
            Catch ex As Exception
                ex.ToString()
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Same as the whole-row version, but with the item style turned off, so the color shows only
    ''' in the first cell.
    ''' </summary>
    Friend Sub psubmodListViewGetHalfRoWColorForFiller(ByRef filler As ListViewItem, scolor As String)

        Dim colorit As Color = Color.White

        If scolor <> "" Then
            colorit = modfunListViewGetColor(scolor)
            Try
                filler.UseItemStyleForSubItems = False
                filler.BackColor = colorit
            Catch ex As Exception
                ex.ToString()
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Colors one given cell. The item style is turned off so that this cell's color is not
    ''' overridden by the row's color.
    ''' </summary>
    Friend Sub psubmodListViewGetRoWColorForFillerSubItem(ByRef fillerSubitem As ListViewItem.ListViewSubItem, ByRef filler As ListViewItem, scolor As String)

        Dim colorit As Color = Color.White

        If scolor <> "" Then
            colorit = modfunListViewGetColor(scolor)
            Try
                filler.UseItemStyleForSubItems = False
                fillerSubitem.BackColor = colorit
            Catch ex As Exception
                ex.ToString()
            End Try

        End If


    End Sub

    ''' <summary>
    ''' Maps a color code, matched case-insensitively, to a fixed or theme color. A code matching no
    ''' case, such as "0", "6" or "", returns an unset Color.
    ''' </summary>
    Friend Function modfunListViewGetColor(scolor As String) As System.Drawing.Color

        Dim colorit As Color

        Select Case UCase(scolor)
            Case "GRAY", "G"
                colorit = Color.LightGray
            Case "LG"
                colorit = FColors.LabelSubtotalFour.BackColor
            Case "YELLOW", "Y"
                colorit = Color.Yellow
            Case "GREEN"
                colorit = Color.LightGreen
            Case "P"
                colorit = Color.PeachPuff
            Case "1"
                colorit = ModColorST1
            Case "2"
                colorit = ModColorST2
            Case "3"
                colorit = ModColorST3
            Case "4"
                colorit = ModColorST4 ' 080131 changed 5 to 4
            Case "5"
                colorit = ModColorST5
            Case "9"
                colorit = FColors.LblError.BackColor
            Case "10"
                colorit = FColors.LabelPopulateExcelColumnColor.BackColor
            Case "11"
                colorit = FColors.Label20230817.BackColor
            Case "12"
                colorit = FColors.Label20230819.BackColor
            Case "13"
                colorit = FColors.lblBlue.BackColor
            Case "14"
                colorit = FColors.LabelSubtotalThree.BackColor
            Case "15"
                colorit = FColors.LabelST22019Sep1.BackColor
            Case "16"
                colorit = FColors.LabelViolet.BackColor
        End Select

        Return colorit

    End Function

    ''' <summary>
    ''' iReason 1 opens the bar with imax as the limit and stext as the caption, 2 advances it to
    ''' icount, and 3 finishes it. Any error raised while updating the bar is swallowed.
    ''' </summary>
    Friend Sub psubmodLVUpdatePbar(iReason As Integer, stext As String, icount As Integer, imax As Integer)

        If alProgressBar.Count = 0 Then
            Try
                Select Case iReason
                    Case 1
                        If bmAllowPBarToCancel Then
                            ' The -1 first argument is used when cancel is allowed and 0
                            ' otherwise.
                            moddata.ModForm.qsubPBar(-1, imax, stext)
                        Else
                            moddata.ModForm.qsubPBar(0, imax, stext)
                        End If
                    Case 2
                        ' A count of zero or less is not sent to the bar.
                        If icount > 0 Then
                            moddata.ModForm.qsubPBar(icount, 0, "")
                        End If
                    Case 3
                        ' Finishing fills the bar to imModInvokePbarMaxActual rather than to the
                        ' imax passed in.
                        moddata.ModForm.qsubPBar(imModInvokePbarMaxActual, 0, "")
                End Select
            Catch
            End Try
        ElseIf alProgressBar.Count > 0 Then
            Try
                Select Case iReason
                    Case 1
                        ' The bar chosen by the first two stored elements gets the same reason
                        ' code, text and counts.
                        moddata.ModForm.qsubDoingPBar(alProgressBar(0), alProgressBar(1), 1, stext, icount, imax)
                    Case 2
                        moddata.ModForm.qsubDoingPBar(alProgressBar(0), alProgressBar(1), 2, stext, icount, imax)
                    Case 3
                        moddata.ModForm.qsubDoingPBar(alProgressBar(0), alProgressBar(1), 3, stext, icount, imax)
                        ' Clearing the list after closing sends later progress calls back to the
                        ' main form bar.
                        alProgressBar = New ArrayList
                End Select
            Catch
            End Try
        End If

    End Sub

End Module
