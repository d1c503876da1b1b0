' Adds quarter and annual total rows to a schedule list view, opens a graph input dialog while
' keeping the shared graph settings, clears the optional input fields, prints or copies the
' schedule, and saves the inputs and quarter choices to files. Printing and copying both build
' their output as lines in the shared salPage list and replace it with a new empty list when done.
' Graphing, printing and copying end by calling qsubMoveCursor with alMoveCursorArray. Saving
' hides the F5 label, disables the F5 menu item and enables Refresh.
Imports RENLAVO.ModDocVALREREL
Imports System.IO
Imports Utilities

Partial Public Class FormVALREREL70
    Inherits MasterForm

    ''' <summary>
    ''' When this is False and quarterly totals are not active, psubQuarterlyTotals adds no rows and
    ''' returns False.
    ''' </summary>
    Private bShowAnnualTotals As Boolean
    ''' <summary>
    ''' Last month of the fiscal year, 1 to 12. psubSaveInputData writes it as the second line of
    ''' the quarter settings file.
    ''' </summary>
    Private iEndingFiscalMonth As Integer
    ''' <summary>
    ''' Gates only the quarter row in psubQuarterlyTotals. The annual row is added whatever this
    ''' holds.
    ''' </summary>
    Private bShowQuarterlyTotals As Boolean
    ''' <summary>
    ''' File that psubSaveInputData writes the T/A/F choice and the ending fiscal month to.
    ''' </summary>
    Private sQuarterFile As String
    ''' <summary>
    ''' When True, psubPrintListView puts the underline after list row 2 instead of row 1.
    ''' </summary>
    Private bIWasCalledByReports As Boolean

    Private mMenuF5 As MenuItem
    ''' <summary>
    ''' Set by psubCopyListView: True only when the copied list view had more than 30 items.
    ''' </summary>
    Private bLVwasCopied As Boolean
    ''' <summary>
    ''' Passed to qsubMoveCursor at the end of graphing, printing and copying.
    ''' </summary>
    Private alMoveCursorArray As ArrayList

    ''' <summary>
    ''' Enabled by psubSaveInputData, together with disabling mMenuF5.
    ''' </summary>
    Private mMenuRefresh As MenuItem

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents LabelF5 As System.Windows.Forms.Label

    ''' <summary>
    ''' Returns True once the guards pass and either a quarter ends at sThisMonth or bIsLVdone is
    ''' set, whether or not a row was added. Each row is a label column, seven amounts formatted
    ''' "#,##0.00" and three blank columns. Quarter rows show DQ1 to DQ7 and annual rows show DA1 to
    ''' DA7.
    ''' </summary>
    Private Function psubQuarterlyTotals(bQuarterlyIsActive As Boolean, MyLV As ListView, bIsLVdone As Boolean, iFiscalMonth As Integer, sThisMonth As String, _
        DQ1 As Decimal, DQ2 As Decimal, DQ3 As Decimal, DQ4 As Decimal, DQ5 As Decimal, DQ6 As Decimal, DQ7 As Decimal, _
        DA1 As Decimal, DA2 As Decimal, DA3 As Decimal, DA4 As Decimal, DA5 As Decimal, DA6 As Decimal, DA7 As Decimal) As Boolean

        'Return True if it added a Q or A total row.

        If Not bQuarterlyIsActive And Not bShowAnnualTotals Then Return False
        ' A fiscal month outside 1 to 12 stops the function before any quarter is looked up.
        If iFiscalMonth < 1 Or iFiscalMonth > 12 Then Return False
        ' Only the first three quarter amounts are checked. If DQ1, DQ2 and DQ3 are all zero, no
        ' row is added, even when DQ4 to DQ7 or the annual amounts are not zero.
        If DQ1 = mdZero And DQ2 = mdZero And DQ3 = mdZero Then Return False


        Dim bItIsTimeForAQtotal As Boolean = False

        ' The month comes from characters 0 to 1 and the year from characters 6 to 9, so
        ' sThisMonth must be shaped like MM/DD/YYYY. A shorter string makes Substring throw here
        ' or below.
        Dim iThisMonth As Integer = CInt(sThisMonth.Substring(0, 2))
        Dim sTempDateLabel As String = ""
        If iFiscalMonth = 12 Then
            sTempDateLabel = sThisMonth.Substring(6, 4) & " "
        End If
        sTempDateLabel = sTempDateLabel & "Annual Total"

        ' A positive quarter number means sThisMonth closes a fiscal quarter. Any other result
        ' leaves the decision to bIsLVdone.
        Dim iQuarter As Integer = modfunGetaFiscalQuarter(iThisMonth, iFiscalMonth)
        If iQuarter > 0 Then
            bItIsTimeForAQtotal = True
        End If

        Dim sStringForQ As String = ""
        ' If no quarter ends this month but the list is finished, the partial quarter still gets a
        ' row, labeled "Final".
        If bItIsTimeForAQtotal = False Then
            If bIsLVdone = True Then
                bItIsTimeForAQtotal = True
                sStringForQ = "Final"
            End If
        Else
            ' "1st" is the default for any positive quarter other than 2, 3 or 4.
            sStringForQ = "1st"
            Select Case iQuarter
                Case 2
                    sStringForQ = "2nd"
                Case 3
                    sStringForQ = "3rd"
                Case 4
                    sStringForQ = "4th"
            End Select
        End If

        ' Neither a quarter end nor the end of the list was reached, so nothing is added.
        If bItIsTimeForAQtotal = False Then Return False

        Dim LV As New ListViewItem("")
        If bShowQuarterlyTotals = True Then
            sStringForQ = sStringForQ & " Quarter total"

            LV = New ListViewItem(sStringForQ)
            ' Without this, the item's own style would override the per-column BackColor settings
            ' below.
            LV.UseItemStyleForSubItems = False
            With LV
                .SubItems.Add(Format(DQ1, "#,##0.00"))
                .SubItems.Add(Format(DQ2, "#,##0.00"))
                .SubItems.Add(Format(DQ3, "#,##0.00"))
                .SubItems.Add(Format(DQ4, "#,##0.00"))
                .SubItems.Add(Format(DQ5, "#,##0.00"))
                .SubItems.Add(Format(DQ6, "#,##0.00"))
                .SubItems.Add(Format(DQ7, "#,##0.00"))
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")

                ' Columns 0 to 7 (the label and the first seven amounts) get the quarter shade.
                ' The three blank columns keep the default color.
                .SubItems(0).BackColor = ModColor.ModColorST1
                .SubItems(1).BackColor = ModColor.ModColorST1
                .SubItems(2).BackColor = ModColor.ModColorST1
                .SubItems(3).BackColor = ModColor.ModColorST1
                .SubItems(4).BackColor = ModColor.ModColorST1
                .SubItems(5).BackColor = ModColor.ModColorST1
                .SubItems(6).BackColor = ModColor.ModColorST1
                .SubItems(7).BackColor = ModColor.ModColorST1

            End With
            With LV
                Try
                    ' Column 3 holds DQ3, since column 0 is the label. A negative DQ3 gets the
                    ' error label's background instead of the quarter shade.
                    If DQ3 < 0 Then
                        .UseItemStyleForSubItems = False
                        .SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                    End If
                Catch
                End Try
            End With
            ' The row is added through ModInvokeDelegates instead of calling MyLV.Items.Add
            ' directly.
            ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, LV)

        End If

        ' The annual row comes when the month equals the fiscal year end, or when the list is
        ' done. For example, with iFiscalMonth 6 and month 6 of a year, the label is the
        ' alphabetic month, the year and "Annual Total". A fiscal month of 12 drops the month
        ' name.
        If iThisMonth = iFiscalMonth Or bIsLVdone Then

            Dim sTempA As String = ""
            If iFiscalMonth = 12 Then
                sTempA = sThisMonth.Substring(6, 4) & " " & "Annual Total"
            Else
                sTempA = modFunGetAlphaMonth(sThisMonth) & " " & sThisMonth.Substring(6, 4) & " " & "Annual Total"
            End If

            LV = New ListViewItem(sTempA)
            LV.UseItemStyleForSubItems = False
            With LV
                .SubItems.Add(Format(DA1, "#,##0.00"))
                .SubItems.Add(Format(DA2, "#,##0.00"))
                .SubItems.Add(Format(DA3, "#,##0.00"))
                .SubItems.Add(Format(DA4, "#,##0.00"))
                .SubItems.Add(Format(DA5, "#,##0.00"))
                .SubItems.Add(Format(DA6, "#,##0.00"))
                .SubItems.Add(Format(DA7, "#,##0.00"))
                .SubItems.Add("")
                .SubItems.Add("")
                .SubItems.Add("")

                ' ModColorST2 sets annual rows apart from quarter rows, which use ModColorST1.
                .SubItems(0).BackColor = ModColor.ModColorST2
                .SubItems(1).BackColor = ModColor.ModColorST2
                .SubItems(2).BackColor = ModColor.ModColorST2
                .SubItems(3).BackColor = ModColor.ModColorST2
                .SubItems(4).BackColor = ModColor.ModColorST2
                .SubItems(5).BackColor = ModColor.ModColorST2
                .SubItems(6).BackColor = ModColor.ModColorST2
                .SubItems(7).BackColor = ModColor.ModColorST2
            End With
            With LV
                Try
                    ' Same rule as the quarter row: a negative DA3 in column 3 is shown in the
                    ' error color.
                    If DA3 < 0 Then .SubItems(3).BackColor = ModColor.FColors.LblError.BackColor
                Catch
                End Try
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(MyLV, LV)


        End If
        Return True

    End Function

    ''' <summary>
    ''' Runs only while LabelF6 is shown. It snapshots ModListView.alGraph and the highlight index,
    ''' opens FormGraphInput modally, then restores both in Finally. Nothing the dialog changes in
    ''' that shared graph state outlasts it.
    ''' </summary>
    Private Sub psubf6()

        'Bring up the Graphing input form and choose the values you want to graph. 
        'Then click Graph and a new form opens. Your Graph Input is not changed
        'by what you enter in that Form and you can make adjustments there.

        If Not LabelF6.Visible = True Then Return

        ' Resets the shared graph flags before the dialog reads them.
        ModListView.smCalculateGraphDate = ""
        ModListView.bmGraphRecordsHaveNotBeenCalculated = False
        ModListView.bmGraphDidNegativeAmountsExist = False
        ModListView.imGraphMultipleMonths = 0
        Dim alSaveGraphArray As New ArrayList
        alSaveGraphArray.AddRange(ModListView.alGraph)
        Dim iSaveGraphHighlight As Integer = ModListView.imGraphInputLV2Highlight

        ' Mode 1 shows the graph progress box. The mode 3 call in Finally is its counterpart,
        ' after which qBoxGraph is hidden.
        qsubDoingPBar(Me.qBoxGraph, Me.QBoxPB, 1, "Creating Graph Input", 1, 100)

        Me.psubInitializealProgressBar()

        Dim objGraphInput As New FormGraphInput
        Try

            'This form has Graph button, but does not show.
            objGraphInput.ShowDialog(Me)

        Catch excpt As Exception
            Dim iNumberOfEntriesInAlCategoryDates As Integer = ModListView.alGraph.Count


            moddata.modomsgForDebug(excpt.ToString & moddata.smFeed)

            ' After a dialog failure the F6 option is hidden for the rest of the form's life.
            LabelF6.Visible = False

        Finally
            ' Dispose runs in Finally, so the dialog is released whether ShowDialog returned or
            ' threw.
            objGraphInput.Dispose()

            qsubDoingPBar(Me.qBoxGraph, Me.QBoxPB, 3, "", 1, 100)

            Me.qBoxGraph.Visible = False
            Try
                ' A new list is assigned instead of clearing the old one, then filled from the
                ' saved copy. If the restore fails, F6 is hidden.
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alSaveGraphArray)
                ModListView.imGraphInputLV2Highlight = iSaveGraphHighlight
            Catch
                Me.LabelF6.Visible = False
            End Try

            ' Clears the shared help text and error code the dialog may have set.
            moddata.smHelpDescription = ""
            moddata.imError = 0

        End Try

        'This formats output differently. Right now it prints on landscape at Normal size.
        ModListView.imRVWidthReportNumber = 1

        ' Replaces the shared list of controls to restyle so that psubModColorSetFontSizes touches
        ' only ListView1.
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(Me.ListView1)

        ModColor.psubModColorSetFontSizes()

        Me.Cursor = Cursors.Default

        '===================================

        qsubMoveCursor(alMoveCursorArray)

    End Sub

    ''' <summary>
    ''' Hides the desired-price panel, puts the discount label back to "Discount", and empties the
    ''' desired, new call and convertible text boxes. TBoxCallDate is left as it is.
    ''' </summary>
    Private Sub psubSetDesiredBlank()

        PanelDesired.Visible = False
        LabelDDiscount.Text = "Discount"
        TBoxDesiredPriceDollars.Text = ""
        TBoxDesiredPricePercent.Text = ""
        TBoxDesiredDiscount.Text = ""

        TboxNewCallDate.Text = ""
        TboxNewCallPrice.Text = ""

        TBoxConvertibleDate.Text = ""
        TBoxConvertibleRate.Text = ""


    End Sub

    ''' <summary>
    ''' Builds salPage in this order: three header lines, three input summary lines, the column
    ''' header line, then one line per list item. It then hands the page to qsubPrintDocument with
    ''' imTitleLines marking where the title block ends.
    ''' </summary>
    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor
        qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(moddata.cmLineOne)
        salPage.Add(modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.cmPageNumber)
        ' The range line uses the texts of TboxTerm and TboxIncome.
        salPage.Add("From " & TboxTerm.Text & " TO " & TboxIncome.Text)

        Try
            ' Eight slots, indices 0 to 7, to match the eight columns read by the loops below.
            ReDim RF(7)
            ReDim RD(7)

            RF(0) = "L25"
            RF(1) = "L25"
            RF(2) = "L25"
            RF(3) = "L25"
            RF(4) = "L5"
            RF(5) = "L5"
            RF(6) = "L5"
            RF(7) = "L15"

            ' Index of the list row after which "<Underline>" is inserted. It is 1, or 2 when
            ' called from Reports.
            Dim iLineThatGetsUnderline As Integer = 1
            If bIWasCalledByReports = True Then
                iLineThatGetsUnderline = iLineThatGetsUnderline + 1
            End If


            Dim I As Integer
            For I = 0 To 7 : RD(I) = "" : Next I
            ' Three summary lines, each pairing a label's text with its box's text. In pass 1 slot
            ' 3 stays empty from the clearing loop; pass 2 fills it and pass 3 empties it again.
            For I = 1 To 3
                Select Case I
                    Case 1
                        RD(0) = LabelPrincipal.Text & ":  " & TboxPrincipal.Text
                        RD(1) = LabelRate.Text & ":  " & TboxRate.Text
                        RD(2) = LabelPayment.Text & ":  " & TboxPayment.Text
                    Case 2
                        RD(0) = LabelTerm.Text & ":  " & TboxTerm.Text
                        RD(1) = LabelIncome.Text & ":  " & TboxIncome.Text
                        RD(2) = LblNewCallDate.Text & ":  " & TboxNewCallDate.Text
                        RD(3) = LblNewCallPrice.Text & ":  " & TboxNewCallPrice.Text
                    Case 3
                        RD(0) = LabelConvertibleDate.Text & ":  " & TBoxConvertibleDate.Text
                        RD(1) = LabelConvertibleRate.Text & ":  " & TBoxConvertibleRate.Text
                        RD(2) = LabelCallDate.Text & ":  " & TBoxCallDate.Text
                        RD(3) = ""

                End Select
                salPage.Add(modfunListViewJoin("N"))
            Next I
            RF(0) = "L14"
            RF(1) = "R17"
            RF(2) = "R17"
            RF(3) = "R16"
            RF(4) = "R17"
            RF(5) = "R17"
            RF(6) = "R16"
            RF(7) = "R18"
            ' Column header line built from the first eight column titles.
            For I = 0 To 7 : RD(I) = Trim(ListView1.Columns(I).Text) : Next I
            salPage.Add(modfunListViewJoin("N"))

            Dim J As Integer
            ' Only subitems 0 to 7 are printed, so the three trailing blank columns of total rows
            ' are dropped.
            For I = 0 To ListView1.Items.Count - 1
                For J = 0 To 7 : RD(J) = Trim(ListView1.Items(I).SubItems(J).Text) : Next
                salPage.Add(modfunListViewJoin("N"))
                Try
                    ' A row whose first column contains "#" and whose second column is empty is
                    ' re-emitted as a fixed-space join of its first six values, replacing the line
                    ' just added.
                    If RD(0) <> "" Then
                        If InStr(RD(0), "#") > 0 Then
                            If Trim(RD(1)) = "" Then
                                salPage.RemoveAt(salPage.Count - 1)
                                salPage.Add(RD(0) & "              " & _
                                    RD(1) & "    " & _
                                    RD(2) & "   " & _
                                    RD(3) & "   " & _
                                    RD(4) & "   " & _
                                    RD(5))
                            End If
                        End If
                    End If
                Catch
                End Try

                ' imTitleLines is set to one past the current line count, so the title block ends
                ' after the underline.
                If I = iLineThatGetsUnderline Then
                    salPage.Add("<Underline>")
                    imTitleLines = salPage.Count + 1
                End If

                ' Each annual total row is followed by a blank line, found by "Annual" in its
                ' label.
                If InStr(RD(0), "Annual") > 0 Then
                    salPage.Add("")
                End If
            Next I

            ' Printing always uses the non-report printer setting. The caller's setting is
            ' restored afterwards, even when printing fails.
            Dim bSaveprinter As Boolean = bmReportPrinter
            bmReportPrinter = False
            Try
                qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            Finally
                bmReportPrinter = bSaveprinter
            End Try

        Catch excpt As System.Exception
            ' Shows both Err.Description and the exception text. The cleanup below still runs
            ' afterwards.
            Dim sMsg As String = Err.Description & smFeed & smFeed & excpt.ToString & smFeed
            qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        ' Empties the shared page list so the next print or copy starts fresh.
        salPage = New ArrayList


        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default



    End Sub

    ''' <summary>
    ''' Asks Yes, No or Cancel. "C" skips all output and only restores the cursor. Otherwise, ten
    ''' input lines plus the list view are written to smUSCcopyfile and loaded onto the Clipboard
    ''' from that file.
    ''' </summary>
    Private Sub psubCopyListView()


        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed

        ' "Y" is the default answer, the current format.
        Dim S As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")

        Me.Refresh()

        If S <> "C" Then

            qsubDoing(True, "Copying schedule")


            Me.Cursor = Cursors.WaitCursor
            salPage = New ArrayList

            ReDim RF(7)
            ReDim RD(7)
            RF(0) = "L14"
            RF(1) = "R17"
            RF(2) = "R17"
            RF(3) = "R16"
            RF(4) = "R17"
            RF(5) = "R17"
            RF(6) = "R16"
            RF(7) = "R18"

            Dim I As Integer
            For I = 0 To 7 : RD(I) = "" : Next I
            ' Each of the ten input lines is the label text and box text joined by cmChar.
            For I = 1 To 10
                Select Case I
                    Case 1
                        RD(0) = LabelPrincipal.Text : RD(1) = TboxPrincipal.Text
                    Case 2
                        RD(0) = LabelRate.Text : RD(1) = TboxRate.Text
                    Case 3
                        RD(0) = LabelPayment.Text : RD(1) = TboxPayment.Text
                    Case 4
                        RD(0) = LabelTerm.Text : RD(1) = TboxTerm.Text
                    Case 5
                        RD(0) = LabelIncome.Text : RD(1) = TboxIncome.Text
                    Case 6
                        RD(0) = LblNewCallDate.Text : RD(1) = TboxNewCallDate.Text
                    Case 7
                        RD(0) = LblNewCallPrice.Text : RD(1) = TboxNewCallPrice.Text
                    Case 8
                        RD(0) = LabelConvertibleDate.Text : RD(1) = TBoxConvertibleDate.Text
                    Case 9
                        RD(0) = LabelConvertibleRate.Text : RD(1) = TBoxConvertibleRate.Text
                    Case 10
                        RD(0) = LabelCallDate.Text : RD(1) = TBoxCallDate.Text

                End Select
                salPage.Add(RD(0) & cmChar & RD(1))
            Next I
            ' Yes copies the list as shown. No passes ListView1 and 5 to the switch routine, which
            ' turns columns into rows.
            If S = "Y" Then
                salPage.AddRange(modfunListViewCopyRegular(ListView1, False))
            Else
                salPage.AddRange(modfunListViewCopySwitch(ListView1, 5, False))
            End If

            ' Exactly 30 items counts as not copied.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                ' The file is written first, then the Clipboard is loaded from that file. A
                ' failure in either shows the error message instead of the success message.
                moddata.modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)

                ' The count includes the ten input lines added above, not only list rows.
                Dim I2 As Integer = salPage.Count
                sMsg = I2 & modfunPlural(I2, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & moddata.ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed & smFeed

                qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")

            Catch excpt As System.Exception
                Dim sMsg2 As String = Err.Description & smFeed & smFeed & excpt.ToString & smFeed
                qsubOK(sMsg2 & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try

            qsubDoing(False, "")
        End If
        ' Cleared on both the cancel and the copy path.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default


    End Sub

    ''' <summary>
    ''' Fills the record through psubSetSamRecord, then saves its packed form as the single line of
    ''' the presets file. It then writes a two-line quarter settings file.
    ''' </summary>
    Private Sub psubSaveInputData()
        psubSetSamRecord()

        Dim al As New ArrayList
        al.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", al, True)

        al = New ArrayList

        ' CB1 is checked first, so if both boxes are checked the flag is "T". For example, only
        ' CB2 checked with fiscal month 6 writes "A" and then "6".
        If Me.CB1.Checked Then
            al.Add("T")
        ElseIf CB2.Checked Then
            al.Add("A")
        Else
            al.Add("F")
        End If

        al.Add(CStr(iEndingFiscalMonth))

        modDatasubSaveAnyFileNew(sQuarterFile, "Input Data", al, True)
        ' After a save, the F5 label is hidden and its menu item disabled until something turns
        ' them back on.
        Me.LabelF5.Visible = False
        mMenuF5.Enabled = False

        mMenuRefresh.Enabled = True    'Both F4 and Refresh have changed 
    End Sub

End Class
