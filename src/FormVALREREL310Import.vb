' Builds graph input data from the loaded records and opens the graph input dialog (F11), copies
' the list view to the clipboard and a tab-delimited file, and imports pasted data (F6). The
' import runs in two parts. psubF6 resets state, gets the pasted data and asks about totals-only
' output. It then creates a Thread over psubF6ThreadForLoans and passes it to
' qsubPBarStartoThread. That worker fills the list, may write a period report to a file and the
' clipboard, and updates the file label through ModInvokeFormStep. The parts share form-level
' state such as almRecords, samRecord (filled by modUnpack), alGraph and bmCancelPBar.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Resources
Imports System.ComponentModel
Imports System.Threading
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


Partial Public Class FormVALREREL310
    Inherits MasterForm

    Friend WithEvents LBar2 As Label
    Friend WithEvents LabelF2 As Label
    Friend WithEvents GroupBox2 As GroupBox

#Region "mGraphs"
#End Region


#Region "F11"
    ''' <summary>
    ''' alGraph is built only when it is empty, so a second F11 reuses the rows already built. Rows
    ''' are built only for smUSCchoice "13" or "40"; for any other choice the dialog opens with
    ''' whatever alGraph already holds. The layout is one "C" header row, one "1" row per record and
    ''' one "T" totals row. Within a row, cmChar separates columns, and the first column joins its
    ''' 14 levels with backslashes.
    ''' </summary>
    Private Sub psubF11()

        Dim iFunctionKey As Integer = 0
        Me.Cursor = Cursors.WaitCursor
        psubInitializealProgressBar()
        imGraphInputLV2Highlight = 4

        If alGraph.Count = 0 Then
            ' The progress bar range runs from 0 to almRecords.Count, which matches the per-record
            ' updates in the loop below.
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Initializing Graph data ....", 0, almRecords.Count)


            Dim sRow As String = ""
            Select Case smUSCchoice
                Case "13", "40"

                    sRow = "C"

                    sRow = sRow & cmChar & "Maturity Month"
                    sRow = sRow & "\Begin Month"
                    sRow = sRow & "\D/P codes"
                    sRow = sRow & "\GL Income Account"
                    sRow = sRow & "\GL Expense Account"
                    sRow = sRow & "\Net Income/Expense"
                    sRow = sRow & "\GL Liability Account"
                    sRow = sRow & "\GL Asset Account"
                    sRow = sRow & "\Net Liability/Asset"

                    sRow = sRow & "\ID Record"
                    sRow = sRow & "\Coupon Rate"
                    sRow = sRow & "\Effective (EIR) Rate"

                    sRow = sRow & "\Coupon Rate, rounded .25"
                    sRow = sRow & "\Effective (EIR) Rate, rounded .25"

                    ' The header adds a Desc column and a Count column after the backslash group.
                    ' Each record row fills them with an empty value and "1", and the totals row
                    ' puts the record count under Count.
                    sRow = sRow & cmChar & "Desc" & cmChar & "Count"

                    sRow = sRow & cmChar & ListView1.Columns.Item(2).Text
                    ' The first six characters of the column 3 header prefix the header labels
                    ' that follow. Substring(0, 6) throws if that header is shorter than six
                    ' characters.
                    Dim sHold As String = ListView1.Columns.Item(3).Text.Substring(0, 6)

                    ' For a period longer than one month the full column 3 header is used;
                    ' otherwise the prefix plus " Inc/Exp" is used.
                    If iSecondPeriodMonths > 1 Then
                        sRow = sRow & cmChar & ListView1.Columns.Item(3).Text
                    Else
                        sRow = sRow & cmChar & sHold + " Inc/Exp"
                    End If

                    sRow = sRow & cmChar & sHold + " Accumulated"
                    sRow = sRow & cmChar & sHold + " Deferral Balance"

                    sRow = sRow & cmChar & ListView1.Columns.Item(6).Text

                    sRow = sRow & cmChar & sHold + " Book Value"
                    sRow = sRow & cmChar & "$Weighted Coupon Rate"
                    sRow = sRow & cmChar & "$Weighted EIR"

                    alGraph.Add(sRow)

                    ' Slots 1 to 8 are filled and totalled. Slot 0 is never used.
                    Dim dTotalsForGraph(8) As Double
                    For iFunctionKey = 0 To almRecords.Count - 1
                        ' Updates the progress bar on every 50th record only, at indexes 49, 99,
                        ' 149 and so on, and once more at the end of the build.
                        If (iFunctionKey + 1) Mod 50 = 0 Then
                            psubmodLVUpdatePbar(2, "", iFunctionKey, 1)
                        End If
                        ' modUnpack refills samRecord from the current record, and every field
                        ' below is read from samRecord by index.
                        modUnpack(almRecords.Item(iFunctionKey))


                        sRow = "1"

                        Dim sHoldDate As String = samRecord(22)

                        If sHoldDate <> "" Then
                            ' The date is sliced by position: characters 7 to 10 become the year
                            ' and characters 1 to 2 the month, followed by the month name. A value
                            ' shorter than 10 characters makes Substring throw.
                            sHoldDate = sHoldDate.Substring(6, 4) + "-" + sHoldDate.Substring(0, 2) + " " + modFunGetAlphaMonth(sHoldDate)
                        Else

                            sHoldDate = "<blank value>"
                        End If
                        sRow = sRow & cmChar & sHoldDate

                        sHoldDate = samRecord(3)

                        If sHoldDate <> "" Then
                            sHoldDate = sHoldDate.Substring(6, 4) + "-" + sHoldDate.Substring(0, 2) + " " + modFunGetAlphaMonth(sHoldDate)
                        Else

                            sHoldDate = "<blank value>"
                        End If
                        sRow = sRow & "\" & sHoldDate

                        sRow = sRow & "\" & UCase(samRecord(6))

                        ' "D" records fill the income and liability levels, and other records fill
                        ' the expense and asset levels. "SKIP" holds the unused level so every
                        ' record has the same 14 backslash levels as the header.
                        If UCase(samRecord(6)) = "D" Then
                            sRow = sRow & "\" & samRecord(9)
                            sRow = sRow & "\SKIP"
                            sRow = sRow & "\Net Income"

                            sRow = sRow & "\" & samRecord(10)
                            sRow = sRow & "\SKIP"
                            sRow = sRow & "\Net Liability"

                        Else
                            sRow = sRow & "\SKIP"

                            sRow = sRow & "\" & samRecord(9)
                            sRow = sRow & "\Net Expense"

                            sRow = sRow & "\SKIP"
                            sRow = sRow & "\" & samRecord(10)
                            sRow = sRow & "\Net Asset"
                        End If
                        sRow = sRow & "\" & samRecord(30)
                        sRow = sRow & "\" & samRecord(1)
                        sRow = sRow & "\" & samRecord(16)

                        ' The two rounded-rate levels are left empty. A blank Desc column and a
                        ' Count of "1" follow, so the Count column adds up to the number of
                        ' records.
                        sRow = sRow & "\" 'coupon
                        sRow = sRow & "\" 'eir
                        sRow = sRow & cmChar ''coupon
                        sRow = sRow & cmChar & "1" ''eir


                        ' For "D" records the factor -1 flips the sign of value columns 1 to 4 and
                        ' 6, which are the ones with bAppend True, in both the row and the totals.
                        ' For example, field 8 holding 100 is shown as -100.00 and subtracts 100
                        ' from slot 1. Columns 5, 7 and 8 keep their sign.
                        Dim decMultiplyByFactor As Decimal = 1
                        If UCase(samRecord(6)) = "D" Then
                            decMultiplyByFactor = -1
                        End If

                        Dim iData, iNextUnpackItem As Integer
                        ' Maps value columns 1 to 8 onto samRecord fields 8, 24, 25, 26, 2, 29, 1
                        ' and 16, in the order of the header's eight value labels.
                        For iData = 1 To UBound(dTotalsForGraph)

                            Dim bAppend As Boolean = True
                            Select Case iData
                                Case 1
                                    iNextUnpackItem = 8
                                Case 2
                                    iNextUnpackItem = 24
                                Case 3
                                    iNextUnpackItem = 25
                                Case 4
                                    iNextUnpackItem = 26
                                Case 5
                                    iNextUnpackItem = 2
                                    bAppend = False
                                Case 6
                                    iNextUnpackItem = 29
                                Case 7
                                    iNextUnpackItem = 1
                                    bAppend = False
                                Case 8
                                    iNextUnpackItem = 16
                                    bAppend = False

                            End Select

                            Select Case iData
                                ' Columns 7 and 8 are appended as the raw field text and added to
                                ' a Double by implicit conversion. That conversion throws if the
                                ' field is not numeric text.
                                Case 7, 8
                                    sRow = sRow & cmChar & samRecord(iNextUnpackItem)
                                    dTotalsForGraph(iData) += samRecord(iNextUnpackItem)

                                Case Else

                                    If bAppend Then
                                        sRow = sRow & cmChar & Format(CDec(samRecord(iNextUnpackItem)) * decMultiplyByFactor, "#,##0.00")

                                        dTotalsForGraph(iData) += CDec(samRecord(iNextUnpackItem)) * decMultiplyByFactor
                                    Else
                                        sRow = sRow & cmChar & Format(CDec(samRecord(iNextUnpackItem)), "#,##0.00")
                                        dTotalsForGraph(iData) += CDec(samRecord(iNextUnpackItem))
                                    End If
                            End Select

                        Next
                        alGraph.Add(sRow)
                    Next

                    ' The three cmChar separators leave the first column and Desc empty, so the
                    ' record count lands under Count and the eight totals line up with the value
                    ' columns.
                    sRow = "T" & cmChar & cmChar & cmChar & almRecords.Count


                    ' Totals for columns 7 and 8 use five decimals; the others use two decimals
                    ' with thousands separators.
                    For iFunctionKey = 1 To UBound(dTotalsForGraph)
                        Select Case iFunctionKey
                            Case 7, 8
                                sRow = sRow & cmChar & Format(dTotalsForGraph(iFunctionKey), "#0.00000")
                            Case Else
                                sRow = sRow & cmChar & Format(dTotalsForGraph(iFunctionKey), "#,##0.00")
                        End Select
                    Next
                    alGraph.Add(sRow)

                    imGraphInputLV2Highlight = 4
                    psubmodLVUpdatePbar(2, "", almRecords.Count, 1)

            End Select


        End If

        qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Opening Graph Input screen ....", 0, 50)
        ' Keeps a copy of the rows so that the Finally block can give alGraph the same rows after
        ' the dialog closes as before it opened.
        Dim alHold As New ArrayList
        alHold.AddRange(alGraph)
        ' These flags are set for the dialog's duration. The Finally block sets them back to fixed
        ' values (THRIFTY True, FASB False), not to the values they held before.
        bmGraphIsTHRIFTYPstuff = False

        bmGraphisFASBBondsLoans = True
        bmGraphCountIsZero = False

        Dim frmGraphInput As Form = New FormGraphInput

        Try
            frmGraphInput.ShowDialog(Me)
        Catch ex As Exception
            Dim sHold As String = ex.ToString & smFeed
            sHold = alGraph.Count
        Finally
            frmGraphInput.Dispose()
            qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
            qBoxGraph.Visible = False
            bmGraphisFASBBondsLoans = False
            bmGraphIsTHRIFTYPstuff = True
            Try

                alGraph = New ArrayList()
                alGraph.AddRange(alHold)
            Catch
            End Try
            smHelpDescription = ""
            imError = 0
        End Try
        ' Clears the progress bar and its list. Any failure here is ignored so the cursor and font
        ' restore below still run.
        Try
            psubmodLVUpdatePbar(3, "", 0, 0)
            alProgressBar = New ArrayList
        Catch
        End Try
        imRVWidthReportNumber = 1
        ' Only ListView1 is put in the font list, so psubModColorSetFontSizes reapplies font sizes
        ' to it alone.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
#End Region
#Region "Copy Clipboard"
    ''' <summary>
    ''' Asks for confirmation, and only on "Y" copies the rows. The rows go into salPage, which is
    ''' saved to smUSCcopyfile and placed on the clipboard from that file, and then the row count is
    ''' reported.
    ''' </summary>
    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        Dim sOptions As String = "Copy all rows for pasting elsewhere, such as to Excel?" & smFeed
        sOptions = sOptions & smFeed
        Dim sYes As String = "Yes = Copy rows for pasting elsewhere" & smFeed
        sOptions = sOptions & sYes & smFeed

        Dim sHold As String = qfunMsgBox(sOptions & qfunPadForBiggerMsgBox(200), "Copy rows?", "YC", "Y", "")
        Me.Refresh()
        If sHold = "Y" Then
            qsubDoing(True, "Copying schedule")
            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList

            If sHold = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 2, False)
            End If

            ' bLVwasCopied is True only when the list holds more than 30 items, and it is set
            ' before the save is attempted.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try

                modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                qsubSetDataObjectFromAFile(smUSCcopyfile)
                Dim iNext As Integer = salPage.Count

                ' The reported count comes from salPage.Count, the number of lines written to the
                ' file, not from ListView1.Items.Count.
                sOptions = iNext & modfunPlural(iNext, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed

                sOptions = sOptions & modDocfunHowToPaste()

                sOptions = sOptions & smFeed
                sOptions = sOptions & "The same data was also saved in this tab delimited file:" & smFeed
                sOptions = sOptions & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sOptions = sOptions & smFeed
                sOptions = sOptions & smFeed

                qsubOK(sOptions & qfunPadForBiggerMsgBox(300), "Copy complete")
            Catch ex As Exception
                ' A failure while saving or setting the clipboard is shown in a message box, and
                ' the "doing" indicator is still cleared afterwards.
                sOptions = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                qsubOK(sOptions & qfunPadForBiggerMsgBox(300), "An error occurred")
            End Try

            qsubDoing(False, "")
        End If

        ' salPage is emptied on every path, including when the user declines the copy.
        salPage = New ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

#End Region
#Region "F6"
    ''' <summary>
    ''' iMaturedEarly and bFirstRowPastedOkay are reset at the start of each psubF6 run.
    ''' </summary>
    Private iMaturedEarly As Integer
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Chooses between the "Loan Import file" and "Master File" label prefixes and gates the demo
    ''' message.
    ''' </summary>
    Private bImportFileIsLoanFile As Boolean
    Private sLabelFileNameText As String
    Private bThereWereErrors As Boolean
    ''' <summary>
    ''' Once True, the demo message is not shown again for this form instance.
    ''' </summary>
    Private bIShowedDemoMessage As Boolean
    Private bLVwasCopied As Boolean
    Private sExcelReportFileName As String
    Private sExcelReportFileNameOpened As String

    ''' <summary>
    ''' Hides the result labels and disables the F2/F3 menus first, and shows them again only if
    ''' mMenuF2.Enabled is True after the import step. If pfunPasteData returns False, only this
    ''' housekeeping and the later messages run.
    ''' </summary>
    Private Sub psubF6()

        iMaturedEarly = 0
        bFirstRowPastedOkay = False

        almRecords = New ArrayList
        Dim sOptions As String = ""

        ' bIAmLoaded stays False while CBFontSize.Text is set to "1" and the period and interest
        ' state is cleared, and it is set back to True afterwards.
        If bTheyPasted Then
            bDoingIssueCosts = False

            alReDoArray = New ArrayList
            bIAmLoaded = False
            CBFontSize.Text = "1"
            iSecondPeriodMonths = 0
            alPass1Interest = New ArrayList
            bIAmLoaded = True

        End If

        Label1.Visible = False
        LabelFileName.Visible = False
        Label8.Visible = False
        Me.Cursor = Cursors.WaitCursor
        LabelF2.Visible = False
        LabelF8.Visible = False
        LabelF3.Visible = False
        mMenuF2.Enabled = False
        mMenuF3.Enabled = False
        CBFontSize.Visible = False
        RTB2.Text = pfunRTB2Text()
        psubSetLV1ColumnNames()
        sOptions = ""
        Dim bSeeIfThreadIsRunning As Boolean = False

        Dim bPasted As Boolean = pfunPasteData()

        If bPasted Then 'This data was manually pasted from the clipboard

            qfunIsEitherThreadAlive()

            If bTheyPasted Then
                ' A cancel raised while reading the fee columns sets bSeeIfThreadIsRunning. That
                ' flag later suppresses the "Operation canceled" message and skips starting the
                ' import thread.
                psubGetMultipleFeeColumns()
                If bmCancelPBar Then
                    bSeeIfThreadIsRunning = True
                End If

            End If

            If bmCancelPBar = False Then 'They can cancel here in some cases

                ' Without always-totals, the totals-only option is offered only for pasted data
                ' with more rows than the threshold. With always-totals, it is offered when the
                ' count is at or below the threshold. For example, with a threshold of 1000,
                ' pasting 1500 rows asks in the first mode, and 800 rows asks in the second.
                If bAlwaysDoTotalsOnly = False Then
                    If bTheyPasted Then
                        If alPastedArray.Count > dSubtotalsOnlyThresholdCount Then
                            psubAskTotalsOnlyOption(alPastedArray.Count)
                        End If
                    End If
                Else
                    If alPastedArray.Count <= dSubtotalsOnlyThresholdCount Then
                        psubAskTotalsOnlyOption(alPastedArray.Count)
                    End If
                End If


                ' The import work runs in psubF6ThreadForLoans on oThread, which is handed to
                ' qsubPBarStartoThread together with the progress caption.
                oThread = New Thread(AddressOf psubF6ThreadForLoans)
                qsubPBarStartoThread(Me, "Importing")


            End If
        End If 'This data was manually pasted from the clipboard


        ' mMenuF2.Enabled being True again is taken as the sign that the import produced a list,
        ' so the result labels and the report file name are restored.
        If mMenuF2.Enabled Then
            LabelF8.Visible = True
            LabelF3.Visible = True
            If bmFASBLoanFeesAreInsteadPrincipal = False Then
                CBFontSize.Visible = True
                Label8.Visible = True
                Label8.BringToFront()
                Label8.Refresh()

            End If

            sExcelReportFileName = sExcelReportFileNameOpened
        End If

        bDoingIssueCosts = False
        If bDoingIssueCosts Then
            GroupBox2.Visible = False
        Else
            ' GroupBox2 is shown only for choice "13" when VALREREL53 is inactive.
            Select Case smUSCchoice
                Case "13"
                    If bmVALREREL53IsActive = False Then
                        GroupBox2.Visible = True
                    Else
                        GroupBox2.Visible = False
                    End If

                Case Else
                    GroupBox2.Visible = False
            End Select

        End If
        If bmVALREREL53IsActive Then
            LabelF8.Visible = False 'Deleted on Book 53 at customer request
        End If
        ' The pasted rows are dropped once the import step has used them.
        alPastedArray = New ArrayList
        Try
            ' Selects the last character. With errors the selection moves to the start instead of
            ' scrolling to the end. An empty RTB2 gives SelectionStart -1, which throws and is
            ' caught, and ListView1 still gets focus.
            RTB2.SelectionStart = RTB2.TextLength - 1
            RTB2.SelectionLength = 1

            If bThereWereErrors = False Then
                RTB2.ScrollToCaret()
            Else

                RTB2.SelectionStart = 0
            End If
            RTB2.Focus()

            RTB2.SelectionLength = 0

        Catch
        Finally
            ListView1.Focus()

        End Try


        ' bmCancelPBar is cleared while the message box is shown and set back to True afterwards,
        ' so the cancel state outlasts this method.
        If bmCancelPBar = True Then

            bmCancelPBar = False
            If bSeeIfThreadIsRunning = False Then
                qsubOK("All records may not be accounted for.", "Operation canceled")

            End If
            bmCancelPBar = True

        Else
            If bFirstRowPastedOkay Then
                Dim sHold As String = modfunVALRERELFirstPastedRow()
                qsubOK(sHold, "First row appears to be a record")

            End If


            If Label1.Visible Then 'There is a list and not just the buttons

                ' The purged-loan note is shown once per import because the counter is reset to 0
                ' right after the message.
                If imPurgedLoansWhichWereNotPaidOff > 0 Then
                    sOptions = smFeed
                    sOptions = sOptions & "Note:" & smFeed
                    sOptions = sOptions & imPurgedLoansWhichWereNotPaidOff & modfunPlural(imPurgedLoansWhichWereNotPaidOff, " loan was ", " loans were ") & "in the prior month Master File but not in the current Loan Import file." & smFeed
                    sOptions = sOptions & "The system assumes these loan(s) were deliberately purged and, as such, will:" & smFeed
                    sOptions = sOptions & "     Flag the loan as being paid off." & smFeed
                    sOptions = sOptions & "          The effective import date will become the loans Early Payoff Date unless the loan already has an Early Payoff Date." & smFeed
                    sOptions = sOptions & "     Recognize any remaining deferral (for which there normaly would not be any to take)." & smFeed
                    sOptions = sOptions & "     Add the loan at the bottom of the list with "" (Missing)*"" following the loan number." & smFeed
                    sOptions = sOptions & smFeed
                    sOptions = sOptions & "It is recommended you review these loans to ensure they are not missing due to other reasons." & smFeed
                    sOptions = sOptions & smFeed

                    qsubOK(sOptions & qfunPadForBiggerMsgBox(400), "Loan(s) missing from Loan Import file")
                    Me.Refresh()
                    imPurgedLoansWhichWereNotPaidOff = 0
                End If


                ' Shown only in trial demo mode, for loan files, and at most once per form. Its
                ' lines depend on bmFASBLoanFeesAreInsteadPrincipal, bAlwaysDoTotalsOnly and
                ' bmVALREREL53IsActive.
                If qfunTrialDemo() Then
                    If bIShowedDemoMessage = False Then
                        If bImportFileIsLoanFile Then
                            sOptions = smFeed
                            sOptions = sOptions & cmBold & cmGreen & "The system has:" & smFeed
                            sOptions = sOptions & "     Imported loan records (and changed the Calendar to coincide with the file import month and year (day is not relevant))." & smFeed
                            If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                sOptions = sOptions & "     Calculated an effective interest rate for each loan" & smFeed
                            End If

                            sOptions = sOptions & "     Calculated principal balances for the month" & smFeed
                            If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                sOptions = sOptions & "     Calculated fee income and expense recognition and deferral balances for the month" & smFeed
                            End If

                            sOptions = sOptions & smFeed
                            sOptions = sOptions & "If a Master File existed for the previous month, the system compared loans in the current import file to those which were imported last month, making necessary updates, such as different interest rates (for more about file comparisons, please see ""System Overview"", below)." & smFeed
                            sOptions = sOptions & smFeed


                            sOptions = sOptions & cmBold & "You can now:" & smFeed

                            If bAlwaysDoTotalsOnly = False Then
                                sOptions = sOptions & "     Double click a row and view a lifetime recognition schedule." & smFeed
                            Else
                                sOptions = sOptions & "     Double click the first row and view lifetime recognition for the first record in the file." & smFeed
                            End If


                            If bmVALREREL53IsActive = False Then
                                sOptions = sOptions & "     Click """ & Trim(LabelF8.Text) & """ and generate monthly accounting reports and create a general ledger posting file." & smFeed
                            End If

                            sOptions = sOptions & "     Export the display:" & smFeed
                            sOptions = sOptions & "          Click """ & Trim(LabelF3.Text) & """ and then paste elsewhere, such as to Excel." & smFeed

                            sOptions = sOptions & "          Click """ & Trim(LabelF5.Text) & """ and automatically populate an Excel worksheet." & smFeed


                            sOptions = sOptions & "     Import a Master File (now or any time in the future)." & smFeed
                            sOptions = sOptions & smFeed

                            sOptions = sOptions & "You can also ...." & smFeed

                            sOptions = sOptions & "Change the calendar date and calculate this file ""as of"" a different month." & smFeed
                            sOptions = sOptions & "     If this is a current file, set calendar to the end of your fiscal year for income, expense projection." & smFeed

                            If bmFASBLoanFeesAreInsteadPrincipal = False Then
                                sOptions = sOptions & "Set dropdown ""Number of months to calculate"" to span multiple months (a period)." & smFeed
                                sOptions = sOptions & "     Deferral recognition column will represent the sum of all months." & smFeed
                            End If


                            sOptions = sOptions & smFeed
                            sOptions = sOptions & smFeed
                            sOptions = sOptions & pfunVALREREL310Overview("") & smFeed

                            qfunMsgBox(sOptions & qfunPadForBiggerMsgBox(600), "Done with import", "O", "O", "")
                            bIShowedDemoMessage = True

                        End If
                    End If
                End If 'trialDemo

            End If

        End If

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs on oThread. It fills the list, then, when the graph period spans more than one month,
    ''' writes a three-section report to a file and to the clipboard. It finishes by updating the
    ''' file label. imError and bmCancelPBar are reset at the end whether or not an exception
    ''' occurred.
    ''' </summary>
    Private Sub psubF6ThreadForLoans()

        Try
            qsubPBarBeginoThread(Me)

            imError = 0
            bmCancelPBar = False

            Dim sHold As String = ""

            psubFillListViewForLoans()
            If bmCancelPBar = False Then
                If imGraphPeriodInMonths > 1 Then
                    Dim alReport As New ArrayList
                    Dim dMultiplyForNet As Double = 1
                    Dim sNetNanme As String = "Net fee income: "
                    Dim sHoldAppend2 As String = "+ " + sNetNanme
                    ' A negative net in slot 0 switches the labels to expense and makes slot 0 and
                    ' each monthly line positive. For example, a net of -500 prints as "Net fee
                    ' expense: 500.00", and a month of -40 prints as 40.00. Slot 0 itself is
                    ' overwritten with the positive value.
                    If imGraphMonthlyAmounts(0) < 0 Then
                        dMultiplyForNet = -1
                        sNetNanme = "Net fee expense: "
                        sHoldAppend2 = "- fee expense: "
                        imGraphMonthlyAmounts(0) *= dMultiplyForNet
                    End If

                    alReport.Add(cmChar & sNetNanme & Format(imGraphMonthlyAmounts(0), "#,##0.00"))
                    Dim iNext As Integer = 0
                    For iNext = 1 To imGraphPeriodInMonths
                        alReport.Add(smGraphRowDescriptions(iNext) & cmChar & Format(CDbl(imGraphMonthlyAmounts(iNext) * dMultiplyForNet), "#,##0.00"))
                    Next

                    ' dMultiplyForNet is reused from here on as a running sum; this pass adds up
                    ' the interest amounts for months 1 to imGraphPeriodInMonths to build the
                    ' section heading.
                    dMultiplyForNet = 0
                    For iNext = 1 To imGraphPeriodInMonths
                        dMultiplyForNet += imGraphMonthlyAmountsTHREE(iNext)
                    Next
                    alReport.Add(cmChar & "")
                    alReport.Add(cmChar & "Interest " & sHoldAppend2 & Format(dMultiplyForNet, "#,##0.00"))

                    For iNext = 1 To imGraphPeriodInMonths
                        alReport.Add(smGraphRowDescriptions(iNext) & cmChar & Format(imGraphMonthlyAmountsTHREE(iNext), "#,##0.00"))
                    Next

                    ' The same variable now sums the principal-and-interest cash flow for the
                    ' third section's heading.
                    dMultiplyForNet = 0
                    For iNext = 1 To imGraphPeriodInMonths
                        dMultiplyForNet += imGraphMonthlyAmountsTWO(iNext)
                    Next
                    alReport.Add(cmChar & "")
                    alReport.Add(cmChar & "Cash flow principal and interest: " & Format(dMultiplyForNet, "#,##0.00"))
                    For iNext = 1 To imGraphPeriodInMonths
                        alReport.Add(smGraphRowDescriptions(iNext) & cmChar & Format(imGraphMonthlyAmountsTWO(iNext), "#,##0.00"))
                    Next

                    ' The report file name is taken from samCompanies(0, 15). The clipboard is
                    ' then set from that saved file.
                    Dim sFileName As String = samCompanies(0, 15)
                    modDatasubSaveAnyFileNew(sFileName, "ReportView", alReport, True)

                    ModForm.qsubSetDataObjectFromAFile(sFileName)

                    sHold = moddatafunHowToCreateAGraph()

                    ModForm.qsubOK(sHold & ModForm.qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")
                    ' Ends graph accumulation and shrinks the amount and description arrays. The
                    ' next period report therefore starts from fresh arrays.
                    bmGraphAccumulateData = False
                    imGraphPeriodInMonths = 0
                    ReDim imGraphMonthlyAmounts(1)
                    ReDim smGraphRowDescriptions(1)

                End If

            End If


            qsubPBarEndoThread()

            ' Control changes are wrapped in a lambda handed to ModInvokeFormStep with the form,
            ' since WinForms controls must be changed on the thread that created them.
            ModInvokeDelegates.ModInvokeFormStep(Me, Sub()
                If Label1.Visible Then
                    If bImportFileIsLoanFile Then
                        LabelFileName.Text = "Loan Import file: " & sLabelFileNameText
                    Else

                        LabelFileName.Text = "Master File: " & sLabelFileNameText
                    End If

                    Dim sHoldDate As String = ""
                    ' sCalendarRestrictionDate is read by position: characters 1 to 4 are the year
                    ' and characters 5 to 6 the month. A parse failure is ignored, and the label
                    ' keeps its prefix without the period.
                    If Len(sCalendarRestrictionDate) >= 6 Then
                        Try
                            sHoldDate = " for " & modFunGetAlphaFullMonth(sCalendarRestrictionDate.Substring(4, 2))
                            sHoldDate = sHoldDate & ", " & sCalendarRestrictionDate.Substring(0, 4)
                            LabelFileName.Text &= sHoldDate
                        Catch
                        End Try
                    End If
                    ' The file label is made visible only when bmMarketing is False, even though
                    ' its text is set in both cases.
                    If bmMarketing = False Then
                        LabelFileName.Visible = True
                        LabelFileName.BringToFront()
                        LabelFileName.Refresh()
                    End If

                    psubListViewSetHorizontalBar(ListView1, LBar2)

                Else
                    LabelFileName.Text = ""

                End If
            End Sub)
        Catch ex As Exception
            ' Any exception from the import or the report is passed to qsubThreadExError, and the
            ' two resets below still run.
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        imError = 0
        bmCancelPBar = False

    End Sub

#End Region


End Class
