' Produces three outputs from the schedule in ListView1: a printed or on-screen report, a data set
' for the graph input screen, and a clipboard copy. The print routine turns the column headers and
' rows into page lines in salPage, using a format code per column in ModListView.RF and the cell
' text in ModListView.RD, then passes them to the printer or to the REPORTVIEW form. The graph
' routine builds ModListView.alGraph from the unpacked records in moddata.almRecords, shows
' FormGraphInput, and then restores a snapshot of alGraph. The print and copy routines both finish
' by leaving salPage as a new empty list.
Partial Public Class FormVALREREL13
    Inherits MasterForm

    ''' <summary>
    ''' Set by psubCopyListView to True when the copied list had more than 30 rows, and to False
    ''' otherwise.
    ''' </summary>
    Private bLVwasCopied As Boolean
    ''' <summary>
    ''' Hidden by psubF11 when restoring the graph list after the graph dialog fails.
    ''' </summary>
    Friend WithEvents LabelF6 As System.Windows.Forms.Label

    ''' <summary>
    ''' Formats every row of ListView1 for printing. salPage receives a first line, the title with a
    ''' page-number marker, an underline marker, the joined column headers, and one joined line per
    ''' row. Cancelling the progress bar jumps straight to the cleanup at ExitSub, so nothing is
    ''' printed.
    ''' </summary>
    Private Sub psubPrintListViewThread()
        Dim I As Integer
        Dim iRows As Integer
        iRows = ListView1.Items.Count
        qsubPBar(-1, iRows, "Formatting " & iRows & " rows ....")
        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ModListView.MLVText = modfunUSCname(ModDocVALREREL.smUSCchoice) & moddata.smFeed
        ModListView.MLVText = ModListView.MLVText & "Calculation, Accumulated and Balances as of " & ListView1.Columns(3).Text & moddata.smFeed
        salPage = New ArrayList
        salPage.Add(cmLineOne)
        salPage.Add(modfunUSCname(ModDocVALREREL.smUSCchoice) & cmPageNumber)
        ' The four title lines are cmLineOne, the title, the underline marker and the column
        ' header line added below.
        moddata.imTitleLines = 4
        salPage.Add("<Underline>")
        Try
            ' Sized for the 12 schedule columns. RF holds one format code per column, and RD holds
            ' the text of each column for the line being joined; both are filled before each
            ' modfunListViewJoin call.
            ReDim modListView.RF(11)
            ReDim modListView.RD(11)
            modListView.RF(0) = "L17" : modListView.RF(1) = "R07" : modListView.RF(2) = "R13"
            modListView.RF(3) = "R13" : modListView.RF(4) = "R13" : modListView.RF(5) = "R13"
            modListView.RF(6) = "R14" : modListView.RF(7) = "R14" : modListView.RF(8) = "R08"
            modListView.RF(9) = "R08" : modListView.RF(10) = "R07" : modListView.RF(11) = "R02"
            ' Built as the 12 format codes, each followed by cmChar, with the sort column list
            ' from sSort appended at the end.
            ModListView.smFormReportViewSortStuff = ""
            For k As Integer = 0 To 11
                modListView.RD(k) = Trim(ListView1.Columns(k).Text)
                ModListView.smFormReportViewSortStuff = ModListView.smFormReportViewSortStuff & ModListView.RF(k) & cmChar
            Next k
            ' Headers are joined with "C"; the data rows below are joined with "Y".
            salPage.Add(modfunListViewJoin("C")) 'Join = Var 007

            Dim sSort As String = "9,4,5,8,24,25,26,27,3,22,29,10"
            ModListView.smFormReportViewSortStuff = ModListView.smFormReportViewSortStuff & sSort
            ModListView.smFormReportViewTotals = sScheduleTotalLines
            For I = 0 To ListView1.Items.Count - 1
                ' Only every 25th row updates the progress bar and checks the cancel flag, e.g. I
                ' = 24, 49 and 74 report rows 25, 50 and 75.
                If (I + 1) Mod 25 = 0 Then
                    qsubPBar(I + 1, 0, " ")  'from qsubPBarDoing
                    If bmCancelPBar = True Then GoTo ExitSub
                End If
                For k As Integer = 0 To ListView1.Items(I).SubItems.Count - 1
                    modListView.RD(k) = Trim(ListView1.Items(I).SubItems(k).Text)
                Next k
                salPage.Add(modfunListViewJoin("Y"))
            Next I

            Try
                ' Drops the last iAmScheduleTotalLines entries from ModListView.MLV, but only when
                ' MLV holds more entries than that. For example, with 3 total lines and 40
                ' entries, 37 remain. Any error here is swallowed so printing still goes ahead.
                If iAmScheduleTotalLines > 0 Then
                    If ModListView.MLV.Count > iAmScheduleTotalLines Then
                        For I = 0 To iAmScheduleTotalLines - 1
                            ModListView.MLV.RemoveAt(ModListView.MLV.Count - 1)
                        Next I
                    End If
                End If
            Catch
            End Try

            ' Forces landscape on the normal printer for this report. The Finally restores the
            ' caller's printer and orientation settings even if printing throws.
            Dim bStoreBackReportPrinter As Boolean = bmReportPrinter
            Dim bStoreLand As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            Try
                If bUseReportView = False Then
                    qsubPrintDocument(moddata.imTitleLines, "Schedule", bmReportPrinter)
                Else
                    ' The width number is 10 only while REPORTVIEW is open and is set back to 1
                    ' afterwards. The cancel flag is cleared so the next progress bar starts
                    ' uncancelled.
                    ModListView.imRVWidthReportNumber = 10
                    qfunOpenAForm(moddata.FPBarForm, "REPORTVIEW")
                    ModListView.imRVWidthReportNumber = 1
                    bmCancelPBar = False
                End If
            Finally
                bmReportPrinter = bStoreBackReportPrinter
                bmLandscape = bStoreLand
            End Try

        Catch ex As Exception
            ' Shows both Err.Description and the full exception text, followed by padding that
            ' widens the message box.
            Dim smError As String = Err.Description & moddata.smFeed & moddata.smFeed & CStr(ex.ToString) & moddata.smFeed
            qsubOK(smError & qfunPadForBiggerMsgBox(200), "An error occurred")
        End Try
ExitSub:
        ' Reached after a normal finish, a cancel or a caught error, so the shared report strings
        ' and lists are cleared on every path.
        ModListView.smFormReportViewSortStuff = ""
        ModListView.smFormReportViewTotals = ""

        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ' Passing iRows + 1 moves the progress bar past the last row so it completes.
        qsubPBar(iRows + 1, 0, " ")  'from qsubPBarDoing
        ModListView.alMLVColumnNames = New ArrayList
        ModListView.MLVColumns = New ArrayList
        ModListView.MLV = New ArrayList
        ModListView.MLVText = ModListView.MLVText & ""
        salPage = New ArrayList
    End Sub

    ''' <summary>
    ''' Opens the graph input screen for this schedule. ModListView.alGraph is built from
    ''' moddata.almRecords only when it is empty, and only for USC choices 13 and 40. A snapshot
    ''' taken before FormGraphInput opens is put back afterwards, so later calls reuse the same data
    ''' without rebuilding it.
    ''' </summary>
    Private Sub psubF11()
        'copied from FormModerConditions
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim I As Integer = 0
        'make sure # of columns that will be in Graph ListView are set before psubInitializealProgressBar
        psubInitializealProgressBar()

        ModListView.imGraphInputLV2Highlight = 4

        If ModListView.alGraph.Count = 0 Then
            'need to initialize Graph ListView
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, moddata.almRecords.Count)
            Dim smText As String = ""
            Select Case ModDocVALREREL.smUSCchoice
                ' The header line starts with "C". Its sections are separated by cmChar, and the
                ' 16 grouping fields in the first section are separated by "\". Each data line
                ' built below must follow the same layout.
                Case "13", "40" : smText = "C"
                    smText = smText & cmChar & "Maturity Month"                               'FULLDATE = 2
                    smText = smText & "\" & "Begin Month"                                        'FULLDATE = 3
                    smText = smText & "\" & "D/P codes"                                       '4 bug fixed 50709: "O/P codes"
                    smText = smText & "\" & "GL Income Account"                               '5
                    smText = smText & "\" & "GL Expense Account"                              '6
                    smText = smText & "\" & "Net Income/Expense"                               '7
                    smText = smText & "\" & "GL Liability Account"                           '8
                    smText = smText & "\" & "GL Asset Account"                           '9
                    smText = smText & "\" & "Net Liability/Asset"                           '10
                    smText = smText & "\" & "ID Record"                               '12 not changing this one.
                    smText = smText & "\" & "Coupon Rate"                                       ' KEY VALUE, SET IN PROCESSING
                    smText = smText & "\" & "Effective (EIR) Rate"
                    smText = smText & "\" & "Coupon Rate, rounded .25"                   '   KEY VALUE, SET IN PROCESSING
                    smText = smText & "\" & "Effective (EIR) Rate, rounded .25"
                    smText = smText & "\" & "RH-Row Headger Group"
                    smText = smText & "\" & "Group"
                    smText = smText & cmChar & "Desc" & cmChar & "Count"
                    smText = smText & cmChar & ListView1.Columns(2).Text           'FULLDATE = 2

                    ' Holds the first six characters of the column 3 heading, used as the prefix
                    ' of several value headings.
                    Dim smDate As String = ListView1.Columns(3).Text.Substring(0, 6)
                    ' When iSecondPeriodMonths is above 1, the full column 3 heading is used;
                    ' otherwise the heading is smDate followed by " Inc/Exp".
                    If iSecondPeriodMonths > 1 Then
                        'quarterly, semi, annual rpt
                        smText = smText & cmChar & ListView1.Columns(3).Text       ' new as of 100326
                    Else
                        smText = smText & cmChar & smDate & " Inc/Exp"
                    End If
                    smText = smText & cmChar & smDate & " Accumulated"       '5
                    smText = smText & cmChar & smDate & " Deferral Balance"       '5
                    smText = smText & cmChar & ListView1.Columns(6).Text       ' new as of 100326
                    smText = smText & cmChar & smDate & " Carrying Amount"       'FULLDATE = 2

                    smText = smText & cmChar & "$Weighted Coupon Rate"       'FULLDATE = 2
                    smText = smText & cmChar & "$Weighted EIR"       'FULLDATE = 2
                    ModListView.alGraph.Add(smText)

                    ' Total(1) to Total(8) hold running totals for the eight value headings above.
                    ' Index 0 stays unused because both loops start at 1.
                    Dim Total(8) As Double     'make sure ReDim matches alGraph.Add(smText)

                    For I = 0 To moddata.almRecords.Count - 1
                        If (I + 1) Mod 50 = 0 Then ModListView.psubmodLVUpdatePbar(2, "", I, 1)
                        Call moddata.modUnpack(CStr(moddata.almRecords.Item(I)))

                        ' Every data line starts with the summary level "1".
                        smText = "1"
                        'field 1 is the GraphSummaryLevel set to 1 = Funds/Grp/Acct, 2 = Accounts
                        'fields audited 5-20-10:
                        smDate = moddata.samRecord(22)  'IT'S A DATE
                        ' The maturity date comes from field 31 when it is not blank, and from
                        ' field 22 otherwise.
                        If Trim(moddata.samRecord(31)) <> "" Then smDate = Trim(moddata.samRecord(31))
                        If smDate <> "" Then
                            ' Takes characters 7-10, then 1-2, so a value laid out as MM/DD/YYYY
                            ' becomes YYYY-MM followed by a space and the modFunGetAlphaMonth
                            ' result; this makes the text sort by year, then month. The value must
                            ' be at least 10 characters long.
                            smDate = smDate.Substring(6, 4) & "-" & smDate.Substring(0, 2) & " " & moddata.modFunGetAlphaMonth(smDate) 'This does the resorting to YYYYMM
                        Else
                            smDate = "<blank value>"
                        End If
                        smText = smText & cmChar & smDate     'FULLDATE = 2

                        smDate = moddata.samRecord(3)       'It's a date
                        If smDate <> "" Then
                            smDate = smDate.Substring(6, 4) & "-" & smDate.Substring(0, 2) & " " & modFunGetAlphaMonth(smDate) 'This does the resorting to YYYYMM
                        Else
                            smDate = "<blank value>"
                        End If

                        smText = smText & "\" & smDate     'FULLDATE = 2
                        smText = smText & "\" & UCase(moddata.samRecord(6))
                        ' For D records, field 9 fills the income account and field 10 the
                        ' liability account, while the expense and asset accounts get SKIP. For
                        ' all other codes the roles swap. Both branches write six fields, so the
                        ' layout still matches the header.
                        If UCase(moddata.samRecord(6)) = "D" Then
                            smText = smText & "\" & moddata.samRecord(9)
                            smText = smText & "\" & "SKIP"        '   SKIP (8!)
                            smText = smText & "\" & "Net Income"
                            smText = smText & "\" & moddata.samRecord(10)
                            smText = smText & "\" & "SKIP"       '   SKIP (13!)
                            smText = smText & "\" & "Net Liability"
                        Else
                            smText = smText & "\" & "SKIP"        '   SKIP (8!)
                            smText = smText & "\" & moddata.samRecord(9)
                            smText = smText & "\" & "Net Expense"
                            smText = smText & "\" & "SKIP"       '   SKIP (13!)
                            smText = smText & "\" & moddata.samRecord(10)
                            smText = smText & "\" & "Net Asset"
                        End If
                        smText = smText & "\" & moddata.samRecord(30)
                        smText = smText & "\" & moddata.samRecord(1)
                        smText = smText & "\" & moddata.samRecord(16)
                        ' These two empty fields take the header positions of the two rounded-rate
                        ' groupings.
                        smText = smText & "\"
                        smText = smText & "\"
                        smText = smText & "\" & moddata.samRecord(32)
                        smText = smText & "\" & moddata.samRecord(41)

                        ' An empty Desc section and a Count of 1 per record follow the grouping
                        ' fields.
                        smText = smText & cmChar
                        smText = smText & cmChar & "1"      'NEW METHOD: No longer fake an account total
                        'the REST of the fields need to go in Total() to be totalled:
                        'note that Total() values are totals of (0 - 13) record fields
                        Dim decIneME As Decimal = 1
                        If UCase(moddata.samRecord(6)) = "D" Then decIneME = -1 'Liability and income are reversed
                        Dim k As Integer = 0
                        Dim iTotal As Integer = 0
                        ' Maps each total slot to a record field: 1→8, 2→24, 3→25, 4→26, 5→2,
                        ' 6→29, 7→1, 8→16. Slots 5, 7 and 8 are never sign-flipped. For example, a
                        ' D record with 100 in field 8 writes -100.00 and lowers Total(1) by 100,
                        ' while its field 2 is added to Total(5) unchanged.
                        For k = 1 To UBound(Total)
                            Dim bUseZeroDecimalPlaces As Boolean = True
                            Select Case k
                                Case 1 : iTotal = 8
                                Case 2 : iTotal = 24
                                Case 3 : iTotal = 25
                                Case 4 : iTotal = 26
                                Case 5 : iTotal = 2 : bUseZeroDecimalPlaces = False
                                Case 6 : iTotal = 29
                                Case 7 : iTotal = 1 : bUseZeroDecimalPlaces = False
                                Case 8 : iTotal = 16 : bUseZeroDecimalPlaces = False
                            End Select
                            Select k
                                ' The coupon and EIR fields are written as raw field text and
                                ' summed through implicit conversion, without formatting.
                                Case 7, 8   'death is these 2
                                    smText = smText & cmChar & moddata.samRecord(iTotal)
                                    Total(k) = Total(k) + moddata.samRecord(iTotal)
                                Case Else
                                    If bUseZeroDecimalPlaces = True Then
                                        smText = smText & cmChar & Format(CDec(moddata.samRecord(iTotal)) * decIneME, "#,##0.00")
                                        Total(k) = Total(k) + CDec(moddata.samRecord(iTotal)) * decIneME
                                    Else
                                        smText = smText & cmChar & Format(CDec(moddata.samRecord(iTotal)), "#,##0.00")
                                        Total(k) = Total(k) + CDec(moddata.samRecord(iTotal))
                                    End If
                            End Select
                        Next k
                        ModListView.alGraph.Add(smText)
                    Next I
                    ' The total line starts with "T", leaves the grouping and Desc sections empty,
                    ' and puts the record count in the Count position, followed by the eight
                    ' totals.
                    smText = "T" & cmChar & cmChar & cmChar & CStr(moddata.almRecords.Count)
                    For I = 1 To UBound(Total)
                        Select Case I
                            Case 7, 8
                                ' Rate totals get five decimals; amount totals get two decimals
                                ' with thousands separators.
                                smText = smText & cmChar & Format(Total(I), "#0.00000")
                            Case Else
                                smText = smText & cmChar & Format(Total(I), "#,##0.00")
                        End Select
                    Next I
                    ModListView.alGraph.Add(smText)
                    ModListView.imGraphInputLV2Highlight = 4

                    ModListView.psubmodLVUpdatePbar(2, "", moddata.almRecords.Count, 1)
            End Select
        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)

        ' alGraph is copied before the graph form opens, so the Finally can restore it whatever
        ' the form does to it.
        Dim alGraphStore As New ArrayList
        alGraphStore.AddRange(ModListView.alGraph)
        ' These flags hold these values only while the dialog is open. The Finally sets
        ' bmGraphisFASBBondsLoans back to False and bmGraphIsTHRIFTYPstuff to True.
        ModListView.bmGraphIsTHRIFTYPstuff = False  'this form IS NOT customer data
        ModListView.bmGraphisFASBBondsLoans = True
        ModListView.bmGraphCountIsZero = False
        Dim fg As New FormGraphInput
        Try
            fg.ShowDialog(Me)
        Catch ex As Exception
            Dim icount As Integer = ModListView.alGraph.Count
            Dim smEr = ex.ToString & moddata.smFeed
            qsubOK(smEr & qfunPadForBiggerMsgBox(200), "An error occurred")
            ' The Finally still runs before the jump to KeepGoing, so the form is disposed and
            ' alGraph is restored on error too.
            GoTo KeepGoing
        Finally
            fg.Dispose() : fg = Nothing
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            ModListView.bmGraphisFASBBondsLoans = False         'back to normal

            ModListView.bmGraphIsTHRIFTYPstuff = True
            Try
                ' A new list is filled from the snapshot; if this fails, LabelF6 is hidden
                ' instead.
                ModListView.alGraph = New ArrayList
                ModListView.alGraph.AddRange(alGraphStore)  'Restore ModListView.alGraph for CUSTOMER GRAPH(S)
            Catch
                Me.LabelF6.Visible = False
            End Try
            moddata.smHelpDescription = ""
            moddata.imError = 0
        End Try

KeepGoing:
        Try    'bug fix for rare error: iCallerList could be 0
            ModListView.psubmodLVUpdatePbar(3, "", 0, 0)
            ModListView.alProgressBar = New ArrayList
        Catch
        End Try

        ' Restores the shared width number, fonts and cursor, whether or not the dialog failed.
        ModListView.imRVWidthReportNumber = 1
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies ListView1 to the clipboard through a file. The user picks Yes for the current layout
    ''' or No to swap rows and columns; Cancel jumps straight to CheckAgain without copying.
    ''' </summary>
    Private Sub psubCopyListView()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Dim smHowmsg As String = "The report can be copied in its current format" & _
            " or columns and rows can be switched." & moddata.smFeed
        smHowmsg = smHowmsg & moddata.smFeed
        smHowmsg = smHowmsg & "Yes = Current format" & moddata.smFeed
        smHowmsg = smHowmsg & "No  = Switch columns and rows" & moddata.smFeed
        smHowmsg = smHowmsg & moddata.smFeed
        Dim smWhichOne As String = qfunMsgBox(smHowmsg & qfunPadForBiggerMsgBox(200), "Output format?", "YNC", "Y", "")
        Me.Refresh()
        If smWhichOne = "C" Then GoTo CheckAgain
        qsubDoing(True, "Copying schedule")
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        salPage = New ArrayList
        If smWhichOne = "Y" Then
            salPage = modfunListViewCopyRegular(ListView1, False)
        Else
            salPage = modfunListViewCopySwitch(ListView1, 2, False)
        End If
        ' True only above 30 rows: 31 rows sets it, 30 rows clears it.
        If ListView1.Items.Count > 30 Then bLVwasCopied = True Else bLVwasCopied = False
        Try
            ' The lines are saved to smUSCcopyfile first, and the clipboard is then set from that
            ' file, so both hold the same text. The reported row count is salPage.Count.
            Call ModDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
            Call qsubSetDataObjectFromAFile(smUSCcopyfile)
            Dim iother As Integer = salPage.Count
            smHowmsg = iother & modfunPlural(iother, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & moddata.smFeed
            smHowmsg = smHowmsg & moddata.smFeed
            smHowmsg = smHowmsg & "The same data was also saved in this tab delimited file:" & moddata.smFeed
            smHowmsg = smHowmsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & moddata.smFeed
            smHowmsg = smHowmsg & moddata.smFeed
            smHowmsg = smHowmsg & moddata.smFeed
            qsubOK(smHowmsg & qfunPadForBiggerMsgBox(300), "Copy complete")
        Catch ex As Exception
            Dim smError As String = Err.Description & moddata.smFeed & moddata.smFeed & CStr(ex.ToString) & moddata.smFeed
            qsubOK(smError & qfunPadForBiggerMsgBox(300), "An error occurred")
        End Try

        qsubDoing(False, "")

CheckAgain:
        ' Reached after both a finished copy and a cancel, so the page buffer is emptied either
        ' way.
        salPage = New ArrayList
        ' The list takes the keyboard back from the copy's question and note, so F8 and F3 are heard again.
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
