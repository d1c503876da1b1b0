' Prints, graphs, copies and imports the bond schedule shown in ListView1 on FormVALREREL12. The
' routines share module-level state in ModListView, ModCustomer and ModDocVALREREL instead of
' passing values to each other. Printing turns every ListView row into page lines in
' ModCustomer.salPage, adds format and sort codes, hands them to the print or report view routine,
' and clears the shared lists afterward. The graph path builds ModListView.alGraph once from
' almRecords, opens FormGraphInput modally, and then restores the list it held before the dialog.
' Copying writes the schedule to a tab delimited file and fills the Clipboard from it, while
' pasting resets import state and runs psubF6ThreadForBonds on oThread.
Imports System.Threading

Partial Public Class FormVALREREL12
    Inherits MasterForm

    ''' <summary>
    ''' Set once the import demo note has been shown, so psubF6 shows that note at most once for
    ''' each instance of the form.
    ''' </summary>
    Dim bIShowedDemoMessage As Boolean
    ''' <summary>
    ''' psubF6 copies sExcelReportFileNameOpened into sExcelReportFileName only after a paste that
    ''' left mMenuF2 enabled.
    ''' </summary>
    Dim sExcelReportFileName, sExcelReportFileNameOpened As String
    ''' <summary>
    ''' Reset to zero at the start of every paste in psubF6.
    ''' </summary>
    Dim iModCalcCounter As Integer

    ''' <summary>
    ''' bTheyPasted starts True, so psubF6 also resets issuance cost, redo, period and interest
    ''' state. bLVwasCopied is set by psubCopyListView and is True only when the list held more than
    ''' 30 rows.
    ''' </summary>
    Dim bTheyPasted As Boolean = True, bLVwasCopied As Boolean

    ''' <summary>
    ''' psubF6 hides these F-key labels at the start of a paste and shows them again only if mMenuF2
    ''' was enabled again. LabelF8 stays hidden while bmVALREREL53IsActive is True.
    ''' </summary>
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label

    ''' <summary>
    ''' Builds the page lines from ListView1 into salPage, prints them, then clears the shared lists
    ''' at ThreadExit whether it finished, was canceled or failed.
    ''' </summary>
    Private Sub psubPrintListViewThread()
        'Format and print From the ListView instead of excel to avoid the user having to add the excel file.
        'Print total lines are from the sum function at the bottom of the Lifetime schedule.
        Dim k As Integer
        Dim intc As Integer
        ' iMax is used in the progress text, and iMax plus one is used to close the progress bar
        ' at ThreadExit.
        Dim iMax As Integer = ListView1.Items.Count

        ' The bar is called with -1 and the row count before any row is done; later calls pass the
        ' number of rows done so far.
        qsubPBar(-1, iMax, "Formatting " & iMax & " rows ....")

        ' These lists are replaced here and again at ThreadExit, so no rows from an earlier print
        ' carry over.
        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList

        ' MLVText holds the report heading: the choice name, then the as-of text taken from the
        ' header of column 2.
        ModListView.MLVText = modfunUSCname(ModDocVALREREL.smUSCchoice) & smFeed
        ModListView.MLVText = ModListView.MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(2).Text & smFeed
        ModCustomer.salPage = New ArrayList

        ' salPage starts with three heading entries, followed by the column header row and one
        ' entry per ListView row. imTitleLines is the count passed to qsubPrintDocument.
        ModCustomer.salPage.Add(cmLineOne)
        ModCustomer.salPage.Add(modfunUSCname(ModDocVALREREL.smUSCchoice) & cmPageNumber)
        imTitleLines = 4
        ModCustomer.salPage.Add("<Underline>")

        'Formatting
        Try
            ' RF and RD each hold 11 slots, indexes 0 to 10, one per schedule column. ListView1
            ' needs at least 11 columns for the loop below, and each row can have at most 11
            ' sub-items.
            ReDim ModListView.RF(10)
            ReDim ModListView.RD(10)

            ModListView.RF(0) = "L16"
            ModListView.RF(1) = "R13"
            ModListView.RF(2) = "R13"
            ModListView.RF(3) = "R13"
            ModListView.RF(4) = "R13"
            ModListView.RF(5) = "R16"
            ModListView.RF(6) = "R16"
            ModListView.RF(7) = "R09"
            ModListView.RF(8) = "R09"
            ModListView.RF(9) = "R09"
            ModListView.RF(10) = "R03"

            smFormReportViewSortStuff = ""

            ' Each header text goes into RD, and each format code is added to the string followed
            ' by cmChar. After this loop the string holds 11 codes.
            For k = 0 To 10
                ModListView.RD(k) = Trim(ListView1.Columns(k).Text)
                smFormReportViewSortStuff = smFormReportViewSortStuff & ModListView.RF(k) & cmChar
            Next

            ' The header row is joined with "C", while the data rows below are joined with "Y".
            ModCustomer.salPage.Add(modfunListViewJoin("C"))

            'Control the sort and total the numeric fields in reports
            '  C = Sort, Y = no sort, 9 is a header group only but gets a "D" or "C" assigned whether or not used.
            '  Numeric fields are totalled after a sort and when sort is the same as the column where the total occurs
            '      position  1 to column count. 4, 5, 6, and 8 are the sortable columns.  
            Dim str As String = "9,4,24,25,26,4,19,3,12,4,10"
            ' After the 11 format codes come 11 comma-separated sort and total entries, one per
            ' column in the same order.
            smFormReportViewSortStuff = smFormReportViewSortStuff & str
            smFormReportViewTotals = sScheduleTotalLines

            For k = 0 To ListView1.Items.Count - 1
                ' Progress is reported every 25 rows; for example, k = 24 reports 25. Cancel is
                ' checked only there, and a cancel jumps to ThreadExit, which skips printing but
                ' still clears the shared state.
                If ((k + 1) Mod 25) = 0 Then
                    qsubPBar(k + 1, 0, " ")
                    If bmCancelPBar Then GoTo ThreadExit
                End If
                ' Each sub-item overwrites RD at its own index. A row with fewer sub-items keeps
                ' the trailing RD values left by the row before it.
                For intc = 0 To ListView1.Items(k).SubItems.Count - 1
                    ModListView.RD(intc) = Trim(ListView1.Items(k).SubItems(intc).Text)
                Next
                ModCustomer.salPage.Add(modfunListViewJoin("Y"))
            Next k

            Try
                'Don't let totals line as part of the MLV
                If iAmScheduleTotalLines > 0 Then
                    ' With 3 total lines and 50 MLV entries, the last 3 entries are removed,
                    ' leaving 47. If MLV holds 3 or fewer entries, nothing is removed. Any error
                    ' here is ignored by the empty Catch.
                    If ModListView.MLV.Count > iAmScheduleTotalLines Then
                        For k = 0 To iAmScheduleTotalLines - 1
                            ModListView.MLV.RemoveAt(ModListView.MLV.Count - 1)
                        Next
                    End If
                End If
            Catch
            End Try


            ' Printing is forced to landscape with the report printer flag off. The Finally block
            ' puts both saved flags back even when printing throws.
            Dim bSavePrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False

            Try
                ' When bUseReportView is False, the pages go to qsubPrintDocument; otherwise the
                ' REPORTVIEW form is opened.
                If bUseReportView = False Then
                    'needs to be the screen print
                    qsubPrintDocument(imTitleLines, "Schedule", ModCustomer.bmReportPrinter)
                Else
                    ' The width report number is 10 only while the report view is opened and
                    ' returns to 1 afterward, the same value psubF11 leaves. bmCancelPBar is
                    ' cleared so a cancel set during the view does not stay set.
                    ModListView.imRVWidthReportNumber = 10
                    qfunOpenAForm(FPBarForm, "REPORTVIEW")
                    ModListView.imRVWidthReportNumber = 1
                    bmCancelPBar = False
                End If

            Finally
                bmReportPrinter = bSavePrinter
                bmLandscape = bSaveLandscape
            End Try

        Catch ex As Exception
            ' The message shows Err.Description and the full exception text.
            Dim s As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubOK(s & qfunPadForBiggerMsgBox(200), "An error occurred")
        End Try

' Reached both at the normal end and by the cancel jump, so the sort and total strings are always
' emptied.
ThreadExit:
        smFormReportViewSortStuff = ""
        smFormReportViewTotals = ""

        ' Passing iMax + 1 moves the bar past the last row count.
        qsubPBar(iMax + 1, 0, " ")

        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ModListView.MLVText = ModListView.MLVText & ""
        ModCustomer.salPage = New ArrayList

    End Sub
    ''' <summary>
    ''' Fills the graph input rows if they are not built yet, shows FormGraphInput, then restores
    ''' the graph list, flags, progress bar, fonts and cursor.
    ''' </summary>
    Private Sub psubF11()
        Me.Cursor = Cursors.WaitCursor

        Dim k As Integer
        Dim s As String
        psubInitializealProgressBar()

        ModListView.imGraphInputLV2Highlight = 4

        ' The rows are built only while alGraph is empty, so later calls reuse them. Rows are
        ' added only when smUSCchoice is "12".
        If ModListView.alGraph.Count = 0 Then

            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)

            s = ""

            Select Case ModDocVALREREL.smUSCchoice
                Case "12"
                    ' The header row is "C", then one field of 14 group names joined by "\", then
                    ' Desc, Count and seven value column names, all separated by cmChar.
                    s = "C"
                    s = s & cmChar & "Maturity Month"
                    s = s & "\Begin Month"
                    s = s & "\D/P codes"
                    s = s & "\GL Income Account"
                    s = s & "\GL Expense Account"
                    s = s & "\Net Income/Expense"
                    s = s & "\GL Liability Account"
                    s = s & "\GL Asset Account"
                    s = s & "\Net Liability/Asset"
                    s = s & "\ID Record"
                    s = s & "\Coupon Rate"
                    s = s & "\Coupon Rate, rounded .25"
                    s = s & "\RH-Row Headger Group"
                    s = s & "\Group"
                    s = s & cmChar & "Desc" & cmChar & "Count"
                    s = s & cmChar & "Deferral"
                    ' sMonth is the first six characters of the column 2 header, so that header
                    ' needs at least six characters. With more than one period month, the full
                    ' header becomes the income or expense label.
                    Dim sMonth As String = ListView1.Columns(2).Text.Substring(0, 6)
                    If iSecondPeriodMonths > 1 Then
                        s = s & cmChar & ListView1.Columns(2).Text
                    Else
                        s = s & cmChar & sMonth & " Inc/Exp"
                    End If
                    s = s & cmChar & sMonth & " Accumulated"
                    s = s & cmChar & sMonth & " Deferral Balance"
                    s = s & cmChar & "Par"
                    s = s & cmChar & sMonth & " Book Value"
                    s = s & cmChar & "$Weighted Coupon Rate"

                    ModListView.alGraph.Add(s)

                    ' Group(1) to Group(7) hold the column totals for the "T" row. Index 0 is
                    ' unused, and indexes 8 to 10 are skipped.
                    Dim Group(10) As Double
                    Dim intc, intFirstLoopPos As Integer
                    Dim bMultiple As Boolean
                    For k = 0 To almRecords.Count - 1
                        ' Progress is updated every 50 records; for example, k = 49 reports record
                        ' 49.
                        If ((k + 1) Mod 50) = 0 Then psubmodLVUpdatePbar(2, "", k, 1)

                        ' modUnpack fills samRecord for record k before its fields are read.
                        modUnpack(almRecords(k))

                        s = "1"
                        sMonth = samRecord(12) 'data, change date
                        ' The first group field uses samRecord(31) when it is not blank, otherwise
                        ' samRecord(12).
                        If Trim(samRecord(31)) <> "" Then sMonth = Trim(samRecord(31))

                        If sMonth <> "" Then
                            ' The value must have at least ten characters. Characters 7 to 10, a
                            ' dash, then the first two characters, then the month name, so the
                            ' values sort by year and then month as text. A blank value becomes
                            ' "<blank value>".
                            sMonth = sMonth.Substring(6, 4) & "-" & sMonth.Substring(0, 2) & " " & modFunGetAlphaMonth(sMonth)
                        Else
                            sMonth = "<blank value>"
                        End If
                        s = s & cmChar & sMonth

                        sMonth = samRecord(3) 'maturity
                        If sMonth <> "" Then
                            sMonth = sMonth.Substring(6, 4) & "-" & sMonth.Substring(0, 2) & " " & modFunGetAlphaMonth(sMonth)
                        Else
                            sMonth = "<blank value>"
                        End If

                        s = s & "\" & sMonth

                        ' The uppercased type code decides both the slot layout below and the sign
                        ' of the amounts.
                        s = s & "\" & UCase(samRecord(11)) 'loan/bond type "P" or "D" "L", "S"

                        ' For "D", the accounts go into the income and liability slots with "SKIP"
                        ' in the expense and asset slots. Other types are the reverse, so each
                        ' record fills one slot of each pair, and the net label names its side.
                        If UCase(samRecord(11)) = "D" Then
                            'bonds, etc
                            s = s & "\" & samRecord(9) 'GL Income
                            s = s & "\SKIP"
                            s = s & "\Net Income"

                            s = s & "\" & samRecord(10) 'GL Liab
                            s = s & "\SKIP"
                            s = s & "\Net Liability"
                        Else
                            'loans and premiums
                            s = s & "\SKIP"
                            s = s & "\" & samRecord(9) 'GL Expense
                            s = s & "\Net Expense"

                            s = s & "\SKIP"
                            s = s & "\" & samRecord(10) 'GL Asset
                            s = s & "\Net Asset"
                        End If
                        s = s & "\" & samRecord(30) 'ID Record
                        s = s & "\" & samRecord(15) 'Coupon rate
                        ' The rounded coupon slot is left empty, keeping the 14 group fields in
                        ' line with the 14 header names.
                        s = s & "\" 'Coupon rate by .25%
                        s = s & "\" & samRecord(32) 'group
                        s = s & "\" & samRecord(41)

                        ' Desc is empty, and Count is 1 for each record.
                        s = s & cmChar & cmChar & "1"

                        Dim iPMinus As Decimal = 1
                        ' iPMinus is -1 for type "D", so the signed amounts below are negated for
                        ' those records.
                        If UCase(samRecord(11)) = "D" Then iPMinus = -1

                        intFirstLoopPos = 0

                        ' intc maps to fields: 1 to 4, 2 to 24, 3 to 25, 4 to 26, 5 to 14, 6 to
                        ' 17, 7 to 15. Fields 14 and 15 keep their sign. For example, a "D" record
                        ' with samRecord(24) = "250" gives "-250.00" and lowers Group(2) by 250.
                        For intc = 1 To UBound(Group)
                            bMultiple = True 'multiplies by Weight
                            Select Case intc
                                Case 1 : intFirstLoopPos = 4
                                Case 2 : intFirstLoopPos = 24
                                Case 3 : intFirstLoopPos = 25
                                Case 4 : intFirstLoopPos = 26
                                Case 5 : intFirstLoopPos = 14
                                    bMultiple = False
                                Case 6 : intFirstLoopPos = 17
                                Case 7 : intFirstLoopPos = 15
                                    bMultiple = False
                                Case 8 'As of
                            End Select

                            Select Case intc
                                ' Indexes 8 to 10 add nothing, so each row carries seven values,
                                ' matching the seven value headers.
                                Case 8, 9, 10 : Continue For
                                Case 7 'original face
                                    ' The coupon rate is stored as its text unchanged, and its
                                    ' text is added to Group(7) by implicit conversion. The total
                                    ' row shows it with five decimals.
                                    s = s & cmChar & samRecord(intFirstLoopPos) 'Must be saved without change
                                    Group(intc) += samRecord(intFirstLoopPos)
                                Case Else
                                    If bMultiple Then
                                        ' CDec needs numeric text in these fields. The format adds
                                        ' group separators and two decimals.
                                        s = s & cmChar & Format(CDec(samRecord(intFirstLoopPos)) * iPMinus, "#,##0.00")
                                        Group(intc) += CDec(samRecord(intFirstLoopPos)) * iPMinus
                                    Else
                                        s = s & cmChar & Format(CDec(samRecord(intFirstLoopPos)), "#,##0.00")
                                        Group(intc) += CDec(samRecord(intFirstLoopPos))
                                    End If
                            End Select

                        Next intc

                        ModListView.alGraph.Add(s)

                    Next k

                    ' The total row is "T", an empty group field, an empty Desc, Count as the
                    ' record count, then the seven sums. For example, 120 records give a Count of
                    ' 120.
                    s = "T" & cmChar & cmChar & cmChar & almRecords.Count
                    For k = 1 To UBound(Group)
                        Select Case k
                            Case 7 'original face
                                s = s & cmChar & Format(Group(k), "#0.00000")
                            Case 8, 9, 10
                                Continue For
                            Case Else
                                s = s & cmChar & Format(Group(k), "#,##0.00")
                        End Select
                    Next k
                    ModListView.alGraph.Add(s)
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)
            End Select
        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' al copies the rows before the dialog, so the Finally block can rebuild alGraph from it.
        Dim al As New ArrayList
        al.AddRange(ModListView.alGraph)
        ' These flags are set only for the dialog and are swapped back in the Finally block.
        ModListView.bmGraphIsTHRIFTYPstuff = False
        ModListView.bmGraphisFASBBondsLoans = True
        ModListView.bmGraphCountIsZero = False

        Dim ChildForm As Form = New FormGraphInput

        Try
            ' The dialog is modal; any exception it raises is shown in a message.
            ChildForm.ShowDialog(Me)
        Catch ex As Exception
            Dim kk As Integer = ModListView.alGraph.Count
            s = ex.ToString & smFeed
            qsubOK(s & qfunPadForBiggerMsgBox(200), "An error occurred")
        Finally
            'Run these next lines if things screw up
            '   Fix screen and call me back if needed
            ChildForm.Dispose()
            ' The graph progress box is closed and hidden even when the dialog failed.
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            ModListView.bmGraphisFASBBondsLoans = False
            ModListView.bmGraphIsTHRIFTYPstuff = True
            Try
                ' alGraph is rebuilt from the copy, so the next F11 reuses the same rows even if
                ' the dialog changed the list.
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(al)
            Catch
                LabelF6.Visible = False
            End Try
            ' The help description and imError are cleared after the dialog in every case.
            smHelpDescription = ""
            imError = 0
        End Try

        Try
            ' The progress bar is closed and its list replaced; any error here is ignored.
            psubmodLVUpdatePbar(3, "", 0, 0)
            ModListView.alProgressBar = New ArrayList
        Catch

        End Try

        ModListView.imRVWidthReportNumber = 1

        ' Font sizes are applied again, for ListView1 only.
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()

        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Asks for the layout, copies ListView1 into salPage, saves it to a file and places it on the
    ''' Clipboard, then clears salPage and returns focus.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The report can be copied in its current format or columns and rows can be switched." & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed


        ' The answer is Y, N or C, with Y as the default. C skips all copying.
        Dim s As String = qfunMsgBox(sMsg & qfunPadForBiggerMsgBox(200), "Output format?", "YNC", "Y", "")

        Me.Refresh()

        If s <> "C" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor

            ModCustomer.salPage = New ArrayList
            ' Y copies the current layout; any other answer that reaches here (N) switches columns
            ' and rows, with 2 as the argument.
            If s = "Y" Then
                'normal layout
                ModCustomer.salPage = ModListView.modfunListViewCopyRegular(ListView1, False)
            Else
                'switch colums and rows
                ModCustomer.salPage = ModListView.modfunListViewCopySwitch(ListView1, 2, False)
            End If


            If ListView1.Items.Count > 30 Then bLVwasCopied = True Else bLVwasCopied = False

            Try

                ' The file is written first, and the Clipboard is then filled from that file, so
                ' both hold the same content.
                modDatasubSaveAnyFileNew(ModDocVALREREL.smUSCcopyfile, "Schedule", ModCustomer.salPage, True)
                qsubSetDataObjectFromAFile(ModDocVALREREL.smUSCcopyfile)

                ' The count is of salPage entries, which can differ from the number of ListView
                ' rows.
                Dim MLVrecords As Integer = ModCustomer.salPage.Count

                sMsg = MLVrecords & modfunPlural(MLVrecords, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(ModDocVALREREL.smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed

                qsubOK(sMsg & qfunPadForBiggerMsgBox(300), "Copy complete")

            Catch ex As Exception
                Dim s2 As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(s2 & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try

            qsubDoing(False, "")
        End If

        ' salPage is cleared on every path, including cancel and error.
        ModCustomer.salPage = New ArrayList

        ' The list takes the keyboard back from the copy's question and note, so F8 and F3 are heard again.
        ListView1.Focus()
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Resets import state, pastes and imports the records on a thread, then sets the labels and
    ''' shows the cancel, demo and maturity notes.
    ''' </summary>
    Private Sub psubF6() 'Take the text that was pasted into the clipboard by the user and fill listview
        alIDindex = New ArrayList

        iModCalcCounter = 0
        bFirstRowPastedOkay = False

        almRecords = New ArrayList

        sImportHeader = ""
        iMatured = 0 : iMaturedEarly = 0
        ' bIAmLoaded is False while CBFontSize.Text and iSecondPeriodMonths are reset, and is set
        ' True again afterward.
        If bTheyPasted Then 'did not get clipboard
            bDoingIssueCosts = False
            alReDoArray = New ArrayList

            bIAmLoaded = False

            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0

            alPass1Interest = New ArrayList
            bIAmLoaded = True

        End If

        Label1.Visible = False

        Me.Cursor = Cursors.WaitCursor

        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        ' mMenuF2 is disabled here, so finding it enabled later means the import turned it back
        ' on.
        mMenuF2.Enabled = False  'paste
        mMenuF3.Enabled = False  'Copy
        LabelF11.Visible = False
        CBFontSize.Visible = False

        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        LabelMonthsToCalculate.Visible = False

        Dim s As String = ""
        Dim sa As String = ""
        Dim bCancel As Boolean = False
        ' Nothing is imported unless pfunPasteData returns True.
        If pfunPasteData() Then

            'make sure there is an issuance cost
            Dim bContinue As Boolean = False
            Dim str() As String

            bmCancelPBar = False 'must be false to get to the end of the CBInterestCalc_SelectedIndexChanged sub

            ' The issuance cost check runs only when 53 is not active, bTheyPasted is True and
            ' more than one row was pasted.
            If bmVALREREL53IsActive = False Then
                If bTheyPasted Then 'did not get clipboard
                    If alPastedArray.Count > 1 Then
                        Try
                            'check for 53 type amounts
                            str = Split(alPastedArray(0), cmChar, -1, CompareMethod.Text)
                            ' The first row must have a non-blank 15th field (index 14); after
                            ' that, data rows are scanned from index 1.
                            If str.GetUpperBound(0) > 13 AndAlso Trim(str(14)) <> "" Then
                                Try
                                    'see if the amounts in column P is not zero
                                    For ic As Integer = 1 To alPastedArray.Count - 1
                                        str = Split(alPastedArray(ic), cmChar, -1, CompareMethod.Text)
                                        If str.GetUpperBound(0) > 13 AndAlso str(14) <> "" Then
                                            Try
                                                ' In the If, CDbl's result is converted to Boolean,
                                                ' so any nonzero amount counts. For example, "12.5"
                                                ' sets bContinue, while "0" does not. Text that is
                                                ' not a number throws, and that row is skipped.
                                                If CDbl(str(14)) Then
                                                    bContinue = True
                                                    Exit For
                                                End If
                                            Catch
                                            End Try
                                        End If
                                    Next

                                Catch
                                    'assume pasters did not select issuance cash amount
                                    bContinue = False
                                    bDoingIssueCosts = False
                                End Try
                            End If
                        Catch
                            'assume pasters did not select issuance cash amount
                            bContinue = False
                            bDoingIssueCosts = False
                        End Try
                    End If
                End If

                ' C cancels, and bCancel records that the cancel came from this question. N
                ' amortizes issuance costs. Any other answer turns issuance costs off.
                If bContinue Then
                    s = ModDocVALREREL.pfunModDocFASBPasteCost()

                    sa = qfunMsgBox(s & qfunPadForBiggerMsgBox(200), "Amortize which?", "YNC-P-O", "Y", "")
                    Me.Refresh()

                    If sa = "C" Then
                        'cancel
                        bmCancelPBar = True
                        bCancel = True
                    ElseIf sa = "N" Then
                        bDoingIssueCosts = True
                    Else
                        bDoingIssueCosts = False
                    End If

                End If

            End If

            'exits if bmCancelPBar control is true
            If bmCancelPBar = False Then
                ' The thread starts only when nothing canceled; psubF6ThreadForBonds does the
                ' import.
                oThread = New Thread(AddressOf psubF6ThreadForBonds)
                qsubPBarStartoThread(Me, "Importing")
            End If

        End If


        ListView1.Refresh()
        Me.Refresh()


        If mMenuF2.Enabled Then 'this was a paste
            LabelF8.Visible = True
            LabelF3.Visible = True
            CBFontSize.Visible = True
            LabelMonthsToCalculate.Visible = True

            ' The graph label is shown only when more than one record was imported.
            If almRecords.Count > 1 Then

                LabelF11.Visible = True
            Else
                LabelF11.Visible = False
            End If
            sExcelReportFileName = sExcelReportFileNameOpened
        End If

        ' GroupBox2 is visible only for choice "12", without issuance costs, and while 53 is not
        ' active.
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            Select Case ModDocVALREREL.smUSCchoice
                Case "12"
                    If bmVALREREL53IsActive = False Then GroupBox2.Visible = True Else GroupBox2.Visible = False
                Case Else
                    GroupBox2.Visible = False
            End Select
        End If

        ' Report and graph labels stay hidden while bmVALREREL53IsActive is True.
        If ModDocVALREREL.bmVALREREL53IsActive Then 'map excel, not renlavo
            LabelF8.Visible = False
            LabelF11.Visible = False
        End If

        alPastedArray = New ArrayList

        Try
            ' Empty RTB2 text makes the start -1 and throws; the Catch ignores it, and the Finally
            ' block gives focus to ListView1 either way.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1
            RTB2.ScrollToCaret()
            RTB2.Focus()
            RTB2.SelectionLength = 0
        Catch
        Finally
            ListView1.Focus()
        End Try

        ' The flag is reset here. The canceled note appears only for a cancel from the progress
        ' bar, not for C on the amortize question.
        If bmCancelPBar Then
            bmCancelPBar = False
            If bCancel = False Then qsubOK("All records may not be accounted for.", "Operation canceled")
        Else

            If bFirstRowPastedOkay Then
                qsubOK(modfunVALRERELFirstPastedRow(), "First row appears to be a record")
            End If

            'if not a real start
            If Label1.Visible AndAlso bShortFile AndAlso Not bIShowedDemoMessage Then
                s = ""
                s = "Demo note" & smFeed
                s = s & "The system has:" & smFeed
                s = s & "     Imported bond records" & smFeed
                s = s & "     Calculated recognition and balances for the selected calendar month" & smFeed
                s = s & smFeed

                s = s & "You can now" & smFeed
                s = s & "Double click a row to view lifetime recognition for a bond." & smFeed
                s = s & "Change the calendar date and calculate ""as of"" a different month." & smFeed
                s = s & "     Set to the end of your fiscal year for a projection." & smFeed
                If bmVALREREL53IsActive = False Then
                    s = s & "Click """ & Trim(LabelF8.Text) & """ and generate reports." & smFeed
                    If GroupBox2.Visible Then
                        s = s & "     First verify the correct """ & Trim(GroupBox2.Text) & """ Income or Expense button is selected." & smFeed
                        s = s & "     (located above the schedule, to the right)" & smFeed
                    End If
                End If
                s = s & "Set ""Number of months to calculate"" (to the right of the yellow label) to span multiple months (a period)." & smFeed
                s = s & "Export screen contents:" & smFeed
                s = s & "     Click """ & Trim(LabelF3.Text) & """ and paste the calculated file elsewhere." & smFeed
                s = s & smFeed

                s = s & "To calculate a quarter or an entire year:" & smFeed
                s = s & "     Set calendar date to beginning of the period." & smFeed
                s = s & "     Set ""Number of months to calculate"" to 3 or 12." & smFeed

                s = s & smFeed

                sa = qfunMsgBox(s & qfunPadForBiggerMsgBox(600), "Done with import", "O", "O", "")
                Me.Refresh()

                bIShowedDemoMessage = True
            End If

            ' Appears when the import counted matured or early matured records and showed Label1.
            If Label1.Visible AndAlso (iMatured > 0 Or iMaturedEarly > 0) Then
                s = "Note:  Based on the selected Calendar Month," & smFeed
                If iMatured > 0 Then
                    s = s & "     " & iMatured & modfunPlural(iMatured, " record has", " records have") & " reached or exceeded Column D Maturity date." & smFeed
                End If
                If iMaturedEarly > 0 Then
                    s = s & "     " & iMaturedEarly & modfunPlural(iMaturedEarly, " record has", " records have") & " reached or exceeded Column R Early Maturity date." & smFeed
                    s = s & "          Full Amortization will be recognized ""as of"" the Early Maturity month." & smFeed
                End If
                If ModDocVALREREL.bmVALREREL53IsActive = False Then s = s & "          Interest accruals will be ""TO"" this date and thereafter cease." & smFeed
                s = s & "          Matured records will not be included in $Weighted rate calculations." & smFeed
                s = s & "Records meeting the above condition have been flagged with ""*"" in column " & ListView1.Columns(0).Text & "." & smFeed
                s = s & smFeed

                ' For a period of more than one month, only padding is added. Otherwise the
                ' year-month of amCF(1) is compared with smDate: a later value adds padding, and
                ' any other value appends the matured text.
                If iSecondPeriodMonths > 1 Then
                    'no message possible, set for a range of dates
                    s = s & qfunPadForBiggerMsgBox(200)
                Else
                    If modDateYYMM(amCF(1)) > modDateYYMM(smDate) Then
                        'All is well, the user selected a month end prior to maturity
                        s = s & qfunPadForBiggerMsgBox(200)
                    Else
                        'month end >= maturity
                        s = s & ModDocVALREREL.pfunModDocFASBBondHasMatured()
                    End If
                End If
                qsubOK(s, "Maturity notification")
                Me.Refresh()
            End If
        End If

        ' The list takes the keyboard back from the import's notes, so F8 and F3 are heard.
        ListView1.Focus()
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Runs on oThread: starts the bar, clears imError and the cancel flag, and fills the list. On
    ''' an exception, qsubPBarEndoThread is not reached and the error goes to qsubThreadExError.
    ''' imError is reset to 0 after either outcome.
    ''' </summary>
    Private Sub psubF6ThreadForBonds()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False

            psubFillListViewForBondStraightLine()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)

        End Try
        imError = 0

    End Sub

End Class
