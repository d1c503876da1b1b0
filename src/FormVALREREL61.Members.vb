' Runs the import screen's actions: F6 pastes worksheet records from the clipboard and F7 imports
' a file, and both hand the rows to psubF6, which fills the list on a worker thread. The F8
' journal, records and subtotal reports all read the shared almRecords, unpack each entry into
' samRecord with modUnpack, and use only rows whose status field samRecord(1) is exactly "OK".
' Report output goes through shared module state (salPage, smFormReportViewSortStuff, MLV lists
' and the imRVWidthReportNumber, bmReportPrinter and bmLandscape flags), which is set before
' REPORTVIEW opens and reset or restored afterwards. Callers set bTheyPasted or
' bTheFileWasImported before calling psubF6, because pfunPasteData decides from
' bTheFileWasImported whether to read the clipboard.
Partial Class FormVALREREL61

    ''' <summary>
    ''' Prints the deferred income reports: trial balance with the SD/SC accounts, journal voucher
    ''' and posting file, on the journal-voucher thread.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' The new thread goes into the shared oThread field before the progress-bar call, which
        ' receives only the form and a title.
        smReportViewBigTitle = ""
        oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
        qsubPBarStartoThread(Me, "Journal Voucher")
        ' After the progress call returns, the width number goes back to 1 and the error and
        ' cancel flags are cleared for the next action.
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds the records report from the first set of column formats, one heading row and one row
    ''' per "OK" record, lays out the list columns with psubDoNewListFormat, then opens REPORTVIEW
    ''' with width report number 10.
    ''' </summary>
    Private Sub psubRecordsReport()
        Dim X As Integer
        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Assembling ....", 1, almRecords.Count)
        Dim numcolumns As Integer
        Dim s38, s56 As String
        Dim iGoodCount As Integer = 0
        ' The loop runs exactly once, so the whole build sits inside one Try, and the cleanup
        ' after Next X still runs when an error is shown.
        For X = 1 To 1
            numcolumns = 9 - 1
            Try
                ' RF and RD each get nine entries (0 to 8): RF holds the column format codes and
                ' RD holds the texts of the row being joined.
                ReDim RF(8), RD(8)
                RF(0) = "L06"  '--- L06 or L11'
                RF(1) = "L31"  '--- L31 or L30'
                RF(2) = "R09"  '--- R09 or R07'
                RF(3) = "R18"  '--- R18 or R16'
                RF(4) = "R06"  '--- R06 or R05'
                RF(5) = "R16"  '--- R16 or R15'
                RF(6) = "R16"  '--- R16 or R15'
                RF(7) = "R16"  '--- R16 or R15'
                RF(8) = "R09"
                ' No record has been unpacked in this method yet, so the "3" choice reads whatever
                ' record samRecord already holds.
                s56 = samRecord(6)
                Select Case s56
                    Case "3"
                        RF(1) = "L27"
                        RF(4) = "R11"
                        RF(8) = "R06"
                End Select


                RD(0) = "Row"
                RD(1) = "Description"  'instead of 1st quest text'
                Dim ii, iib As Integer
                iib = 1        'start column at number 1'
                ' With iib = 1 this fills RD(2) to RD(8) from list columns 1 to 7, and RD(4) is
                ' forced to "Term" on every pass. Column 7's text in RD(8) is then replaced just
                ' below.
                For ii = iib To iib + 6
                    '-----1234567890123456
                    RD(ii + 1) = Trim(ListView1.Columns(ii).Text)
                    RD(4) = "Term"
                Next
                If samRecord(6) = "3" Then
                    RD(8) = saFName(7)
                Else
                    RD(8) = saFName(12)
                End If

                ' The heading row is added while RD holds the headings, so it comes before every
                ' data row in salPage.
                salPage.Add(modfunListViewJoin("C"))
                smFormReportViewSortStuff = ""
                ' The formats are joined with cmChar and closed with one more cmChar, for example
                ' "L06" & cmChar & "L31" & cmChar ... "R09" & cmChar.
                smFormReportViewSalPageStuff = Join(RF, cmChar)
                smFormReportViewSalPageStuff &= cmChar
                For igo = 0 To almRecords.Count - 1
                    ' The progress bar updates on igo = 0, 25, 50 and so on, not on every record.
                    If (igo Mod 25 = 0) Then
                        qsubDoingPBar(qBoxGraph, QBoxPB, 2, "", igo + 1, 1)
                    End If

                    Dim bGood As Boolean = True
                    modUnpack(almRecords(igo))
                    ' Every status listed here is also rejected by the "OK" test below, so only
                    ' exact "OK" rows are reported.
                    Select Case UCase(samRecord(1))
                        Case "ST", "GT", "SC", "SD", "LD", "SKIP", "ERROR", "NOCALC", "BLANK"
                            bGood = False
                    End Select
                    If samRecord(1) <> "OK" Then bGood = False
                    If bGood Then
                        iGoodCount += 1
                        RD(0) = samRecord(16)       '16
                        RD(1) = samRecord(2)       '0-2 QUESTION TEXT 1
                        RD(2) = ShowAnyDate(samRecord(3))       ''3-4 QUESTION DUE DATE 1
                        RD(3) = samRecord(4) ''4-5 QUESTION TYPE 1
                        ' Type "3" records swap two columns: the date from field 12 goes in column
                        ' 4 and field 7 goes in column 8. Other records get the reverse.
                        If samRecord(6) = "3" Then
                            RD(4) = ShowAnyDate(samRecord(12))
                        Else
                            RD(4) = samRecord(7)        '--- here ----
                        End If
                        RD(5) = samRecord(24)       '24
                        RD(6) = samRecord(25)       '1-2 INSTR 1
                        RD(7) = samRecord(26)       '2-3 HELP 1'
                        If samRecord(6) = "3" Then
                            RD(8) = samRecord(7)  '--- There ---
                        Else
                            RD(8) = ShowAnyDate(samRecord(12))       '---15-16 LAST UPDATE TIMESTAMP'
                        End If

                        salPage.Add(modfunListViewJoin("Y"))
                    End If
                Next
                '*********************************************'
                RF(0) = "L05"   '--- L05 or L04'
                ' RF is filled again after the rows are added. smFormReportViewSalPageStuff was
                ' already joined from the first set, so these values do not change it.
                RF(1) = "L25"   '--- L25 or L24'
                RF(2) = "R10"   '--- R10 or R09'
                RF(3) = "R12"   '--- R12 or R11'
                RF(4) = "R05"   '--- R05 or R04'
                RF(5) = "R12"   '--- R12 or R11'
                RF(6) = "R12"   '--- R12 or R11' LAST UPDATE
                RF(7) = "R12"   '--- R12 or R11'
                RF(8) = "R05"   '--- R05 or R04' TO GO

                ' The loop above unpacked every record, so this test reads the last entry of
                ' almRecords, whatever its status.
                Select Case samRecord(6)
                    Case "3"
                        RF(1) = "L21"
                        RF(4) = "R09"
                End Select

                MLVColumns = New ArrayList
                RD(0) = "Row"
                RD(1) = "Description"  'instead of 1st quest text'
                ' Fills RD(2) to RD(8) from list columns 1 to 7 (numcolumns is 8), then RD(8) is
                ' renamed "ToGo".
                For ii = 1 To numcolumns - 1
                    '-----1234567890123456
                    RD(ii + 1) = Trim(ListView1.Columns(ii).Text)
                Next
                RD(8) = "ToGo"
                s38 = modfunListViewJoin("C")
                ' psubDoNewListFormat rebuilds MLVColumns and MLV and overwrites
                ' smFormReportViewSortStuff with its own formats and sort types.
                psubDoNewListFormat()
                Dim icount = salPage.Count
                ' The printer flag is switched off only while the viewer is open, and its earlier
                ' value is restored when the viewer closes. The width number likewise goes to 10
                ' and back to 1.
                Dim bReportPrinter As Boolean = bmReportPrinter
                bmReportPrinter = False
                imRVWidthReportNumber = 10
                bmAllowPBarToCancel = True
                Call qfunOpenAForm(Me, "REPORTVIEW")
                imRVWidthReportNumber = 1
                bmReportPrinter = bReportPrinter
            Catch ex As Exception
                ' The Catch is inside the single pass, so after this message the shared report
                ' state is still reset below.
                qsubOK(Err.Description & smFeed & smFeed & ex.ToString & smFeed & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try
        Next X
        ' These resets run whether or not the build failed, and font sizes are reapplied to
        ' ListView1 as at load.
        bmAllowPBarToCancel = False
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        smFormReportViewSalPageStuff = ""
        smFormReportViewSortStuff = ""
        ' This stage 3 call follows the stage 1 call at the top and the stage 2 updates inside the
        ' loop.
        qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 1)
    End Sub

    ''' <summary>
    ''' Builds a subtotal report on the progress thread. Field 13 of each "OK" record is rewritten
    ''' to the grouping value chosen by ibSTnumber, the records are sorted by fields 3 and 13, and
    ''' REPORTVIEW opens in landscape with width number 18.
    ''' </summary>
    Private Sub psubSTReportThreadDoit()
        Dim TempALM As New ArrayList()
        qsubPBar(-1, almRecords.Count, "Building report records ....")
        ' Field 13 defaults to text of length 40. Choices 7 and 8 switch its type to "N" because
        ' they copy fields 7 and 28.
        saFType(13) = "A"
        iaFLen(13) = 40

        Dim l, iST, ixST As Integer
        Dim sSortString, sTypes As String
        iST = ibSTnumber
        ' A choice outside 1 to 10 leaves the name of field 13 unchanged, and the Select below
        ' then matches nothing, so field 13 keeps its packed value.
        Select Case iST
            Case 1, 2, 3, 4
                saFName(13) = sCodeColumnNames(ibSTnumber)
            Case 5
                saFName(13) = saFName(3) & " Year"
            Case 6
                saFName(13) = saFName(3) & " Year-Month"
            Case 7
                saFName(13) = saFName(7)
                saFType(13) = "N"
            Case 8
                saFName(13) = saFName(28)
                saFType(13) = "N"
            Case 9
                saFName(13) = saFName(12) & " Year"
            Case 10
                saFName(13) = saFName(12) & " Year-Month"
        End Select
        saFName(2) = "Description"  'instead of QuestionText'

        Dim iGoodCount As Integer = 0
        ' ixST is zero-based: choices 1 to 4 become 0 to 3, which index straight into the
        ' backslash-separated code list.
        ixST = iST - 1
        For l = 0 To almRecords.Count - 1
            ' Progress and the cancel check happen only on every 25th record (l = 24, 49, ...), so
            ' a cancel stops the build at the next such record.
            If (l + 1) Mod 25 = 0 Then
                qsubPBar(l + 1, 0, " ")
                If bmCancelPBar Then Exit For
            End If
            modUnpack(almRecords(l))
            Dim bGood As Boolean = True
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "SKIP", "ERROR", "NOCALC"
                    bGood = False
            End Select
            If samRecord(1) <> "OK" Then bGood = False
            If bGood Then
                iGoodCount += 1
                Select Case ixST
                    Case 0, 1, 2, 3
                        Try
                            ' For example, with field 13 "North\East" and ixST = 1 the value
                            ' becomes "East". With ixST = 2 there is no such part, so it becomes
                            ' "".
                            Dim cut() As String = Split(samRecord(13), "\", -1, CompareMethod.Text)
                            If UBound(cut) >= ixST Then
                                samRecord(13) = cut(ixST)
                            Else
                                samRecord(13) = ""
                            End If
                        Catch
                            samRecord(13) = ""
                        End Try
                    ' Choice 5 keeps the text of field 3 from the seventh character on, and choice
                    ' 6 adds "-" and the first two characters. For month/day/year text this gives
                    ' the year and the year-month. Shorter text makes Substring throw, and the
                    ' Catch leaves "".
                    Case 4, 5
                        Dim s37 As String = ""
                        Try
                            If ixST = 4 Then
                                s37 = samRecord(3).Substring(6)
                            End If
                            If ixST = 5 Then
                                s37 = samRecord(3).Substring(6) & "-" & _
                                    samRecord(3).Substring(0, 2)
                            End If
                        Catch
                            s37 = ""
                        End Try
                        samRecord(13) = s37
                    Case 6, 7
                        Dim s As String = ""
                        Try
                            If ixST = 6 Then
                                s = samRecord(7)
                            End If
                            If ixST = 7 Then
                                s = samRecord(28)
                            End If
                        Catch
                            s = ""
                        End Try
                        samRecord(13) = s
                    ' Same cuts as choices 5 and 6, but applied to field 12.
                    Case 8, 9
                        Dim s As String = ""
                        Try
                            If ixST = 8 Then
                                s = samRecord(12).Substring(6)
                            End If
                            If ixST = 9 Then
                                s = samRecord(12).Substring(6) & "-" & _
                                    samRecord(12).Substring(0, 2)
                            End If
                        Catch
                            s = ""
                        End Try
                        samRecord(13) = s
                End Select
                ' Only the repacked copy goes into TempALM, so almRecords itself keeps the
                ' original field 13.
                TempALM.Add(modPack())
            End If
        Next
        qsubPBar(almRecords.Count + 1, 0, " ")
        '------------DOC REPORT
        If iGoodCount = 0 Then bmCancelPBar = True
        ' Sort keys are field 3, then field 13. For the Year-Month choice (ixST 5) field 7 is
        ' added as a third key and also to the type list.
        sSortString = "3,13"
        sTypes = "13"
        If ixST = 5 Then
            sSortString &= ",7"
            sTypes &= ",7"
        End If

        If Not bmCancelPBar Then
            bmAllowPBarToCancel = True
            bmMoreReportsAreComing = False
            modReportingSortWork(TempALM, sSortString, sTypes, "VALREREL1520CODES", bRecordsAndSubTotals, ListView1.Columns(4).Text, sExtraReportTitle)
        End If

        ' Cancel is checked again after sorting, which ran with cancelling allowed, so the viewer
        ' opens only if nothing was cancelled in the meantime.
        If Not bmCancelPBar Then
            Dim bRP As Boolean
            Dim bL As Boolean
            bRP = bmReportPrinter
            bL = bmLandscape
            ' Landscape and the printer flag are saved, forced for this viewer, and restored
            ' afterwards. The viewer is opened from FPBarForm because this code runs on the
            ' progress thread.
            bmLandscape = True
            bmReportPrinter = False
            imRVWidthReportNumber = 18
            Call qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bRP
            bmLandscape = bL
        End If

        bmAllowPBarToCancel = False
        modReportingClear()

    End Sub

    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF7()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF2PrintAReport()
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubCopyListView()
    End Sub

    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

    Private Sub SetJVChoice_Click(sender As Object, e As EventArgs)
        psubAskJVOption()
    End Sub

    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The copy row is the saved input, read back by psubRefreshInput.
        samRecord(2) = TboxCopyRow.Text
        ' The whole current samRecord is packed, so its other fields are saved as they stand. The
        ' menu refresh item is enabled because a saved input now exists.
        Dim alSave As New System.Collections.ArrayList
        alSave.Add(modPack)
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", alSave, True)
        mMenuRefresh.Enabled = True
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim obj As New FormMarketingRTB
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        obj.ShowDialog(Me)
        obj.Dispose()
    End Sub

    Private Sub btnf6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' F6 takes the records from the clipboard.
        bTheyPasted = True
        ' Clearing the import flag makes pfunPasteData read the clipboard instead of a previously
        ' imported alPastedArray.
        bTheFileWasImported = False
        psubF6()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    ' A function key acts only while its label is visible, as on its twin FormVALREREL59.
    Private Sub FormVALREREL61_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' The key code is stored as its numeric text and compared with CStr of each Keys value.
        ' Escape and F1 act even when their labels are hidden.
        smKeyDown = e.KeyCode
        Select Case smKeyDown
            Case CStr(Keys.Escape) : psubEscape()
            Case CStr(Keys.F1) : psubF1()
            Case CStr(Keys.F2) : If LabelF2.Visible Then btnf2_Click(sender, New System.EventArgs)
            Case CStr(Keys.F3) : If LabelF3.Visible Then btnf3_Click(sender, New System.EventArgs)
            Case CStr(Keys.F4) : If LabelF4.Visible Then psubEscape()
            Case CStr(Keys.F6) : If LabelF6.Visible Then btnf6_Click(sender, New System.EventArgs)
            Case CStr(Keys.F7) : If LabelF7.Visible Then btnf7_Click(sender, New System.EventArgs)
        End Select
    End Sub

    ' A function label does what its key does.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF6.MouseUp, LabelF7.MouseUp
        ' Mid from the sixth character turns the label name into a key name, for example "LabelF2"
        ' into "F2", which is parsed to Keys.F2 and handled as that key press.
        If e.Button = MouseButtons.Left Then FormVALREREL61_KeyDown(sender, New KeyEventArgs([Enum].Parse(GetType(Keys), Mid(sender.Name, 6))))
    End Sub

    Private Sub psubF6()
        bFirstRowPastedOkay = False
        almRecords = New ArrayList
        alSTarray = New ArrayList
        ' alReDoArray is cleared only for a new paste or import.
        If bTheyPasted OrElse bTheFileWasImported Then alReDoArray = New ArrayList
        Me.Cursor = Cursors.WaitCursor
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        RTB2.Clear()
        ' The column names are set before any data arrives, so the worker thread fills a list
        ' whose columns are already in place.
        psubSetLV1ColumnNames()
        ' The worker thread starts only when pfunPasteData found records. Otherwise it has already
        ' shown its own message.
        If pfunPasteData() Then
            oThread = New System.Threading.Thread(AddressOf psubF6ThreadForPPQ)
            qsubPBarStartoThread(Me, "Importing a file")
        End If
        ' Reports and Copy are offered once the import has results, as their menu items are.
        LabelF2.Visible = mMenuF2.Enabled
        LabelF3.Visible = mMenuF3.Enabled
        ' Under Mono the list does not get the keyboard back from a closed dialog by itself, so
        ' F2 and F3 would go unheard; it is given focus again.
        ListView1.Focus()
        ' Both source flags are cleared, so the next call must set one again.
        bTheyPasted = False
        bTheFileWasImported = False
        Me.Cursor = Cursors.Default
    End Sub

    Private Function pfunRTB2TextOnOpening() As String
        Return modfunVALRERELCopyFromRowText()
    End Function

    ''' <summary>
    ''' Help text shown by F1 through qsubQuickHelp. The cm codes set bold, colour, italic and font
    ''' size for the text that follows them.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim str As String = cmBold & cmGreen & "File import screen for " & modfunUSCname(smUSCchoice) & smFeed
        str = str & cmItalic & cmFont08 & "(click F1 to enlarge this area)" & smFeed & smFeed
        str = str & cmBold & "Calculate month" & smFeed
        str = str & "Set to the month for which recognition, accumulated and balances should be calculated." & smFeed
        str = str & "     After importing, the date can be changed and records are recalculated for the newly selected month, or for several months (Months to Calculate)." & smFeed & smFeed
        str = str & cmBold & "File, Open Excel" & smFeed
        str = str & "Browse for a worksheet or a tab-delimited text file and import its records." & smFeed & smFeed
        str = str & cmBold & "PasteExcel, Paste worksheet records" & smFeed
        str = str & "     Highlight and copy worksheet records, then paste them here to populate the listing." & smFeed & smFeed
        str = str & cmBold & "File, Reports" & smFeed
        str = str & "     Trial Balance, Journal Voucher and the general ledger posting file." & smFeed & smFeed
        str = str & cmBold & "File, Copy schedule" & smFeed
        str = str & "     Copies the listing for pasting elsewhere, such as Excel." & smFeed & smFeed
        str = str & cmBold & "Double click a record" & smFeed
        str = str & "     Opens the calculator with that record and its full recognition schedule." & smFeed
        Return str
    End Function


    ''' <summary>
    ''' Describes the list to psubmodListViewCreateICorD in three kinds of call: "I" once with
    ''' column formats, "C" once with headings, and "D" once per "OK" record. Each call carries 14
    ''' base columns plus one per code column.
    ''' </summary>
    Private Sub psubDoNewListFormat()

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Assembling columns ....", 1, almRecords.Count)

        MLVColumns = New ArrayList()
        MLV = New ArrayList()
        smFormReportViewSortStuff = ""
        Dim MLVData As New ArrayList()
        ' numcolumns is 14, so formats 0 to 13 are added. With iCodeColumns = 2 there are 16
        ' formats, 16 headings and 16 values per row.
        Dim numcolumns As Integer = 15 - 1

        Dim H, I As Integer
        For I = 0 To numcolumns - 1
            Select Case I
                Case 0
                    MLVData.Add("L05")
                Case 1
                    MLVData.Add("L15")
                Case 2, 4, 9
                    MLVData.Add("R10")
                Case 12, 13
                    MLVData.Add("L15")
                Case Else
                    MLVData.Add("R15")
            End Select
            ' Each format is appended with a trailing cmChar. The sort-type digits that follow
            ' later are therefore in the same string after the formats.
            smFormReportViewSortStuff &= MLVData(MLVData.Count - 1) & cmChar
        Next
        If iCodeColumns > 0 Then
            For I = 1 To iCodeColumns
                MLVData.Add("L09")
                smFormReportViewSortStuff &= MLVData(MLVData.Count - 1) & cmChar

            Next
        End If
        psubmodListViewCreateICorD(MLVData, "I")
        MLVData = New ArrayList()
        With MLVData
            .Add("Row")
            .Add("Description")  'instead of 1st quest text'
            For I = 1 To 6
                .Add(Trim(ListView1.Columns(I).Text))
            Next
            If smUSCchoice = "16" Then
                .Add(saFName(7))
            Else
                .Add(saFName(12))
            End If
            .Add(saFName(27))
            .Add(saFName(28))
            .Add(saFName(29))
            .Add(saFName(9))
            .Add(saFName(10))
        End With

        If iCodeColumns > 0 Then
            For I = 1 To iCodeColumns
                MLVData.Add(sCodeColumnNames(I))
            Next
        End If
        psubmodListViewCreateICorD(MLVData, "C")

        ' The sort-type list has 14 entries, one per base column. Two entries switch places with
        ' smUSCchoice, as the heading at index 8 switches between fields 7 and 12. One ",2" is
        ' then added per code column.
        smFormReportViewSortStuff &= "4,2,3,4,"
        If smUSCchoice = "16" Then
            smFormReportViewSortStuff &= "3,"
        Else
            smFormReportViewSortStuff &= "7,"
        End If
        smFormReportViewSortStuff &= "4,4,4,"
        If smUSCchoice = "16" Then
            smFormReportViewSortStuff &= "7,"
        Else
            smFormReportViewSortStuff &= "3,"
        End If
        smFormReportViewSortStuff &= "4,4,4,2,2"
        If iCodeColumns > 0 Then
            For I = 1 To iCodeColumns
                smFormReportViewSortStuff &= ",2"
            Next
        End If

        For I = 0 To almRecords.Count - 1
            If (I Mod 25 = 0) Then
                qsubDoingPBar(qBoxGraph, QBoxPB, 2, "", I + 1, 1)
            End If

            Dim bGood As Boolean = True
            modUnpack(almRecords(I))
            Select Case UCase(samRecord(1))
                Case "ST", "GT", "SC", "SD", "LD", "SKIP", "ERROR", "NOCALC", "BLANK"
                    bGood = False
            End Select
            If samRecord(1) <> "OK" Then bGood = False
            If bGood Then
                MLVData = New ArrayList
                With MLVData
                    .Add(samRecord(16))       '16
                    .Add(samRecord(2))       '0-2 QUESTION TEXT 1
                    .Add(ShowAnyDate(samRecord(3)))       ''3-4 QUESTION DUE DATE 1
                    .Add(samRecord(4)) ''4-5 QUESTION TYPE 1
                    ' Data columns follow samRecord(6) of each record, as in psubRecordsReport.
                    ' The heading at index 8 follows smUSCchoice instead.
                    If samRecord(6) = "3" Then
                        .Add(ShowAnyDate(samRecord(12)))       '--- There ---
                    Else
                        .Add(samRecord(7))        '--- here ----
                    End If
                    .Add(samRecord(24))       '24
                    .Add(samRecord(25))       '1-2 INSTR 1
                    .Add(samRecord(26))       '2-3 HELP 1'
                    If samRecord(6) = "3" Then
                        .Add(samRecord(7))  '--- There ---
                    Else
                        .Add(ShowAnyDate(samRecord(12)))       '---15-16 LAST UPDATE TIMESTAMP'
                    End If
                    .Add(samRecord(27)) 'TO GO
                    .Add(samRecord(28)) 'STERAND
                    .Add(samRecord(29)) 'CTERAND
                End With
                ' Only the text before the first smdot is kept. For example, "12" & smdot & "5"
                ' shows as "12".
                Dim tmpcut = Split(samRecord(9), smdot, -1, CompareMethod.Text)
                MLVData.Add(tmpcut(0))      '41,42,43,44,45-1 CODE, GROUP NUMBER, PARENT GROUP NUMBER TO FIX DOTTED'
                tmpcut = Split(samRecord(10), smdot, -1, CompareMethod.Text)
                MLVData.Add(tmpcut(0))       '42,43,44,45-NUMBER TO GO and to fix the dot'
                If iCodeColumns > 0 Then
                    ' Code values are backslash-separated. A record with fewer values than
                    ' iCodeColumns gets "" for each missing column, so every row has the same
                    ' width.
                    Dim ibuMydata = Split(samRecord(13), "\", -1, CompareMethod.Text)
                    For H = 0 To iCodeColumns - 1
                        If H <= UBound(ibuMydata) Then
                            MLVData.Add(ibuMydata(H))  '13-1 Data: FORMAT STATEMENT 1'
                        Else
                            MLVData.Add("")
                        End If
                    Next
                End If
                psubmodListViewCreateICorD(MLVData, "D")
            End If
        Next I

        MLVData = New ArrayList()
    End Sub

    Private Sub psubF7()
        Dim OpenFileDialog1 As New OpenFileDialog
        bTheFileWasImported = False
        bTheyPasted = False
        ' When importing is not allowed, the chosen file is only opened with qsubShell, and no
        ' records are read.
        If Not bmOkayToOpenAndImportAFile Then
            Dim fol As New ClassOpenAFile2012Dec
            OpenFileDialog1.Filter = fol.ClassOpenAFileBrowseFilters(2)
            OpenFileDialog1.Title = "Open a file to import records"
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Me.Cursor = Cursors.AppStarting
                Me.Refresh()
                qsubShell(OpenFileDialog1.FileName, "", False)
            End If
        Else
            Dim sFileName As String = ""
            ' The import fills alPastedArray. psubF6 then runs with bTheFileWasImported set, so
            ' pfunPasteData uses these rows and does not read the clipboard.
            alPastedArray = qfunOpenImport(Me, "", OpenFileDialog1, sFileName, True, "", 0)
            If alPastedArray.Count > 0 Then
                bTheFileWasImported = True
                psubF6()
            End If
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the heading row and then each list row, each as one line of cells joined by cmChar,
    ''' and passes them to qsubCopyToClipboard together with smUSCcopyfile.
    ''' </summary>
    Private Sub psubCopyListView()
        Dim alCopy As New ArrayList
        Dim s As String = ""
        For iCol As Integer = 0 To ListView1.Columns.Count - 1
            If iCol > 0 Then s &= cmChar
            s &= ListView1.Columns(iCol).Text
        Next
        alCopy.Add(s)
        For Each lvi As ListViewItem In ListView1.Items
            s = ""
            For iCol As Integer = 0 To lvi.SubItems.Count - 1
                If iCol > 0 Then s &= cmChar
                s &= lvi.SubItems(iCol).Text
            Next
            alCopy.Add(s)
        Next
        qsubCopyToClipboard(alCopy, True, smUSCcopyfile)
        bLVwasCopied = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubEscape()
        Me.Close()
    End Sub

    Private Sub psubF1()
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text())
        Me.Cursor = Cursors.Default
    End Sub

    Private Function pfunPasteData() As Boolean
        ' An imported file needs no clipboard work: the result is simply whether it produced any
        ' rows.
        If bTheFileWasImported Then Return alPastedArray.Count > 0
        alPastedArray = New ArrayList
        Dim smsg As String = ""
        Try
            Dim iData As IDataObject = Clipboard.GetDataObject
            ' The clipboard can only be read when it holds text, for example not when it holds
            ' only an image. An exception's message is reported the same way.
            If iData Is Nothing OrElse iData.GetDataPresent(DataFormats.Text) = False Then
                smsg = "Clipboard contains other than text data." & smFeed & "(one Clipboard serves ALL copy functions)" & smFeed
            End If
        Catch ex As Exception
            smsg = ex.Message & smFeed
        End Try
        ' The clipboard is first saved to smUSCcopyfile, and the records are read back from that
        ' file.
        If smsg = "" AndAlso modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile) Then
            alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
        End If
        ' With no rows, the clipboard message (or a generic one) is shown with paste instructions,
        ' and False stops psubF6 from starting its thread.
        If alPastedArray.Count = 0 Then
            If smsg = "" Then smsg = "No worksheet records were found on the clipboard." & smFeed
            qsubOK(smsg & modDocfunHowToPaste(), "Nothing to import")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Thread body for the import: it opens the progress bar, clears the error and cancel flags,
    ''' fills the list, then closes the progress bar. imError is cleared again on both paths.
    ''' </summary>
    Private Sub psubF6ThreadForPPQ()
        ' Exceptions are reported through qsubThreadExError instead of escaping the worker thread.
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubFillListViewForPPQ()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
    End Sub

    ''' <summary>
    ''' Thread body for the journal. On an exception it also sets cancel, so any later cancel check
    ''' sees the failure.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub


    ''' <summary>
    ''' Makes the journal voucher and then the posting file. The voucher is shown in REPORTVIEW, and
    ''' the posting file is saved and copied to the clipboard. Each step runs only while
    ''' bmCancelPBar is still False.
    ''' </summary>
    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        ' The working lists start as new lists holding the kept entries, so adding to them leaves
        ' alKeepJV1 and alkeepJV2 unchanged.
        If alKeepJV1.Count > 0 Then
            almJVLineAmounts.AddRange(alKeepJV1)
            almJVArray.AddRange(alkeepJV2)
        End If
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        ' Each allocation step runs only while imError is 0. imError is cleared right after, so an
        ' allocation error does not stop the voucher.
        If bmAllocate Then
            modAllocateReadMasterMethods()
            If imError = 0 Then modAllocateReadCostCenters()
            If imError = 0 Then
                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
            End If
        End If
        imError = 0
        salPage = New ArrayList
        If Not bmCancelPBar Then
            modJVCreateALittleJournalVoucher("")
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If
        ' List and report state is cleared after the voucher viewer, so building the upload file
        ' starts from empty shared lists.
        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""
        If Not bmCancelPBar Then
            salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If Not bmCancelPBar AndAlso salPage.Count > 0 Then
                ' The posting file overwrites smUSCcopyfile, the same file the paste and copy
                ' actions use. The clipboard copy has smFeed removed from each line.
                modDatasubSaveAnyFile(smUSCcopyfile, "Posting file", salPage, False)
                Dim ta As New ArrayList
                For i As Integer = 0 To salPage.Count - 1
                    ta.Add(CStr(salPage(i)).Replace(smFeed, ""))
                Next
                qsubCopyToClipboard(ta, True, smUSCcopyfile)
            End If
        End If
        salPage = New ArrayList
    End Sub

    ' A double click on a record row opens the calculator with that record and its full schedule, as
    ' 015's does: 061's straight line in 30-day months, less salvage, is the calculator's code 7.
    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        ' SD and SC rows are kept in almRecords but not listed, so the record is found by its row text.
        Dim bFound As Boolean = False
        For Each sRecord As String In almRecords
            modUnpack(sRecord)
            ' A record matches when field 30 equals the selected row's first text and its status
            ' is "OK". The first match wins.
            bFound = samRecord(30) = ListView1.SelectedItems(0).Text AndAlso UCase(samRecord(1)) = "OK"
            If bFound Then Exit For
        Next
        If Not bFound Then Exit Sub
        ' The choice, short count and graph list are saved first. alGraph is copied into a new
        ' list, so the calculator cannot change the kept copy.
        Dim sOldVALRERELChoice As String = smUSCchoice
        Dim iShortCount As Integer = ibShortCount
        Dim alKeepGraph As New ArrayList(alGraph)
        ' Choice "7" and its working file names are set only while the calculator is open, with
        ' the cross-app flag on during that call.
        smUSCchoice = "7"
        modsetVALRERELWorkingFileNames(smUSCchoice)
        bmUSCcrossapp = True
        qfunOpenAForm(Me, "VALREREL")
        bmUSCcrossapp = False
        ' The list takes the keyboard back from the closed schedule, so F2 and F3 are heard again.
        ListView1.Focus()
        ' After the calculator closes, the saved values come back, the report width number returns
        ' to 1, list fonts are reapplied, and the screen's own choice and file names are set
        ' again.
        ibShortCount = iShortCount
        alGraph = alKeepGraph
        imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList From {ListView1}
        psubModColorSetFontSizes()
        smUSCchoice = sOldVALRERELChoice
        modsetVALRERELWorkingFileNames(smUSCchoice)
    End Sub

End Class
