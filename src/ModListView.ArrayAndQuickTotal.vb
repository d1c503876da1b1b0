' Fills a ListView from a list of delimited text rows, and runs the Quick Totals flow in which the
' user picks a field to total and then sees a report view or a graph input form.
' pfunBuildListViewUsingArray splits each row on cmChar and adds columns as wider rows appear. It
' names columns from alMLVColumnNames or modaClipColumns and sizes them from the longest text
' seen. psubmodLVQuickTotal can read the master file into almRecords, asks for a field through an
' option box, hands the choice to psubmodLVQuickDisplayOpen and then opens REPORTVIEW, or shows
' FormGraphInput when smReportViewCreateGraph is ALLFIELDS. The Friend graph and report fields
' carry settings between these steps and the forms they open, and psubmodLVQuickTotal resets them
' all when it finishes.
Imports System.Drawing.Printing
Imports System.IO
Imports PdfSharp.Drawing
Imports System.Threading
Imports System.Threading.Thread
Imports PdfSharp.Pdf
Partial Module ModListView
    Friend alGraph As ArrayList
    ''' <summary>
    ''' Compared with smDate in Quick Totals: when the two are equal, the master file is calculated
    ''' for that date before totalling. It is cleared to "" when Quick Totals finishes.
    ''' </summary>
    Friend smCalculateGraphDate As String
    ''' <summary>
    ''' True when the master records were not calculated for the current date, either because
    ''' smCalculateGraphDate differs from smDate or because the master file was not read in this
    ''' call.
    ''' </summary>
    Friend bmGraphRecordsHaveNotBeenCalculated As Boolean
    Friend bmGraphDidNegativeAmountsExist As Boolean
    ''' <summary>
    ''' Set True just before FormGraphInput is shown from Quick Totals and set back to False when
    ''' psubmodLVQuickTotal ends.
    ''' </summary>
    Friend bmGraphWasCalledbyQuickTotals As Boolean
    ''' <summary>
    ''' When this equals ALLFIELDS, compared in upper case, the field prompt is skipped and the
    ''' graph input form is opened instead.
    ''' </summary>
    Friend smReportViewCreateGraph As String
    Friend bmDoTheGraph As Boolean 'm=modlistview
    ''' <summary>
    ''' Set to 12 just before REPORTVIEW is opened from Quick Totals and set back to 0 afterwards.
    ''' </summary>
    Friend imRVWidthReportNumber As Int32

    ''' <summary>
    ''' Entry k-1 becomes the heading of list view column k. It is used only while the list holds at
    ''' least as many entries as there are columns already.
    ''' </summary>
    Friend alMLVColumnNames As ArrayList  'Created in mlvBuild for ViewPrint or other LV


    ''' <summary>
    ''' Rebuilds LV1 in place and returns that same control. Every row of alArr becomes one item
    ''' whose first cell reads "n Of total" and whose sub-items are the row's cmChar-separated
    ''' fields. Columns are added as needed. When bOKcanCancel is set and a progress bar is running,
    ''' a cancel stops the build early and returns the partly filled list.
    ''' </summary>
    Friend Function pfunBuildListViewUsingArray(ByVal CallForm As Form, ByVal LV1 As ListView, ByVal alArr As ArrayList, ByVal bColLettersOnly As Boolean, ByVal bOKcanCancel As Boolean) As ListView 'm=listview
        Dim imColumnCount As Int32
        Dim smCurrentColumnName As String
        Dim saCol(0) As String
        ' Longest raw text length seen per column index. Field counts are capped at 99, so indices
        ' stay inside 0 to 100.
        Dim imTallyCol(100) As Int32 'Pacing array for each column width
        Dim i As Int32
        Dim LVI As ListViewItem
        Dim smTallyer As String
        Dim smRowName As String
        Dim iMaxSubCount As Int32
        Dim imMaxFields As Int32
        Dim h As Int32
        Dim iFilesCount As Int32
        Dim bDemoCountExceeded As Boolean
        Dim zalErrorMessage As ArrayList

        LV1.BeginUpdate()
        LV1.Items.Clear()
        LV1.Columns.Clear()
        'It's the first column that determines the line number
        ModInvokeDelegates.ModInvokeListViewAddColumn(LV1, "Row", 80, HorizontalAlignment.Left)
        System.Threading.Thread.Sleep(25)
        imColumnCount = 0
        imMaxFields = 0
        iFilesCount = alArr.Count

        bDemoCountExceeded = False

        If ModCustomer.bShortFile Then
        End If
        zalErrorMessage = New ArrayList

        CallForm.Cursor = Cursors.WaitCursor
        i = 0
        ' Passing -1 instead of 0 as the first progress value is how this call lets the progress
        ' bar offer cancelling.
        If bOKcanCancel Then
            'allow cancel
            i = -1
        End If
        Dim bDoPBar As Boolean
        bDoPBar = False
        ' The progress bar and the cancel check are used only when a progress thread is alive,
        ' because the loop below tests bDoPBar before either.
        If ModForm.qfunIsEitherThreadAlive Then
            ModForm.qsubPBar(i, alArr.Count, "Building display")
            bDoPBar = True
        End If

        imColumnCount = LV1.Columns.Count
        Dim ddPbar As Decimal
        ddPbar = 0
        modLVStart()
        For i = 0 To iFilesCount - 1
            If bDoPBar Then
                ddPbar += 1
                ' The bar is redrawn only on rows whose count is a multiple of the step from
                ' qfunBumpPbar, not on every row.
                If ddPbar Mod ModForm.qfunBumpPbar(iFilesCount) = 0 Then
                    ModForm.qsubPBar(ddPbar, 0, " ")
                End If
                ' bmCancelPBar is acted on only when the caller allowed cancelling. Otherwise the
                ' build runs to the end even after a cancel request.
                If bmCancelPBar Then
                    If bOKcanCancel Then
                        modLVKill()
                        ModInvokeDelegates.ModInvokeListViewEndUpdate(LV1)
                        CallForm.Cursor = Cursors.Default
                        Return LV1
                    End If
                End If
            End If
            smTallyer = Nothing
            Try
                smTallyer = alArr.Item(i)
            Catch
                smTallyer = " "
            End Try
            ' A leading blank field is prepended so that field k of the row lands at split index
            ' k. This matches list view column k, since column 0 is Row. Example: "A" & cmChar &
            ' "B" becomes " " & cmChar & "A" & cmChar & "B", so UBound is 2 and A and B fill
            ' columns 1 and 2.
            smTallyer = " " & cmChar & smTallyer


            iMaxSubCount = -1
            Try
                saCol = Split(smTallyer, cmChar, -1, CompareMethod.Text)
            Catch
            End Try
            Try
                ' When Split failed, saCol keeps the previous row's array or its initial
                ' one-element array. iMaxSubCount then comes from that array, or stays -1 if
                ' UBound itself throws.
                iMaxSubCount = UBound(saCol)
            Catch ex As Exception
                'Subscript out of range is 0 fields in date
                iMaxSubCount = -1
            End Try
            imColumnCount = LV1.Columns.Count

            ' Rows with more than 99 fields keep only the first 99, because later fields are never
            ' added as sub-items.
            If iMaxSubCount > 99 Then iMaxSubCount = 99
            If iMaxSubCount > imMaxFields Then imMaxFields = iMaxSubCount
            ' Columns are added only when a row is wider than every earlier row, so the column
            ' count follows the widest row seen so far, plus the Row column.
            If imMaxFields > LV1.Columns.Count - 1 Then
                Do While LV1.Columns.Count - 1 < imMaxFields
                    smCurrentColumnName = ""
                    'Can't use Clipboard because they paste over it going between LV names.
                    If Not alMLVColumnNames Is Nothing Then
                        If alMLVColumnNames.Count >= LV1.Columns.Count Then
                            Try
                                smCurrentColumnName = modfunGetSSColumn(LV1.Columns.Count) & ") " & alMLVColumnNames.Item(LV1.Columns.Count - 1)
                            Catch
                                smCurrentColumnName = ""
                            End Try
                        End If
                    End If
                    If Trim(smCurrentColumnName) = "" Then
                        If Not bColLettersOnly Then
                            smCurrentColumnName &= "Col " & LV1.Columns.Count
                            smCurrentColumnName &= "   [" & modfunGetSSColumn(LV1.Columns.Count) & "]"
                        Else
                            smCurrentColumnName &= modfunGetSSColumn(LV1.Columns.Count)
                        End If
                    End If
                    ' A non-blank entry in modaClipColumns at this column's index overrides any
                    ' name chosen above. It is consulted only when that array reaches at least the
                    ' current row's field count.
                    If UBound(modaClipColumns) >= iMaxSubCount Then
                        If Trim(modaClipColumns(LV1.Columns.Count)) <> "" Then
                            smCurrentColumnName = modfunGetSSColumn(LV1.Columns.Count) & ") " & modaClipColumns(LV1.Columns.Count)
                        End If
                    End If
                    ' Right alignment applies only from the second data column onward. Row and the
                    ' first data column are always left aligned.
                    If Not bmViewClipboardAlignRight Or LV1.Columns.Count < 2 Then
                        ModInvokeDelegates.ModInvokeListViewAddColumn(LV1, smCurrentColumnName, 150, HorizontalAlignment.Left)
                    Else
                        ModInvokeDelegates.ModInvokeListViewAddColumn(LV1, smCurrentColumnName, 150, HorizontalAlignment.Right)
                    End If
                    imColumnCount = LV1.Columns.Count
                Loop
                ' A blank 100-wide column follows the data columns after each growth step. A later
                ' row one field wider reuses it as a data column without adding a new one, and the
                ' final loop gives it a letter heading if still blank.
                ModInvokeDelegates.ModInvokeListViewAddColumn(LV1, " ", 100, HorizontalAlignment.Left)
            End If
            ' Example: the third of 10 rows gets the first cell "3 Of 10".
            LVI = pfunLVNewWHITEFiller(Int(i + 1) & " Of " & Int(iFilesCount)) 'Make a new filled item for insertion into LV
            ' A row whose split failed still gets one blank sub-item, so every item has at least
            ' one cell after Row.
            If iMaxSubCount >= 0 Then
                For h = 1 To iMaxSubCount
                    LVI.SubItems.Add(Trim(saCol(h))) 'Add column contents for each line that exists 
                    ' Widths are measured on the untrimmed text, although the cell shows the
                    ' trimmed value.
                    If Len(saCol(h)) > imTallyCol(h) Then
                        imTallyCol(h) = Len(saCol(h))
                    End If
                Next
            Else
                LVI.SubItems.Add(" ")
            End If
            ' Items go through modLVAdd between modLVStart and modLVDone. On cancel, modLVKill is
            ' called instead of modLVDone.
            modLVAdd(LV1, LVI)
        Next
        ' Headings and widths are set only after all rows are added, because imMaxFields and
        ' imTallyCol are known only then.
        modLVDone(LV1)
        imColumnCount = LV1.Columns.Count
        If bDemoCountExceeded Then
            LVI = New ListViewItem("Demo Maximum Of " & 6 & " exceeded")
            ModInvokeDelegates.ModInvokeListViewAddItem(LV1, LVI)
            LV1.Columns.Item(0).Width = 200
        End If

        ' The width is 7 units per character of whichever is longer, the longest cell or the
        ' heading, clamped to 80–200. Example: a 12-character value gives 84. A 40-character value
        ' gives 280, cut to 200. A 5-character value gives 35, raised to 80.
        For i = 1 To imMaxFields
            'Whether or Not Header has been entered
            If imTallyCol(i) > Len(LV1.Columns.Item(i).Text) Then
                imTallyCol(i) *= 7 'make screen resolution based - assume at least 800x600 MLV's called from only
            Else
                imTallyCol(i) = Len(LV1.Columns.Item(i).Text) * 7
            End If
            Try
                If imTallyCol(i) < 80 Then imTallyCol(i) = 80
                If imTallyCol(i) > 200 Then imTallyCol(i) = 200
                LV1.Columns.Item(i).Width = imTallyCol(i)
            Catch ex As Exception
            End Try
            ' Any data column still without a heading, including a reused blank spacer, gets its
            ' spreadsheet column letter.
            If Trim(LV1.Columns.Item(i).Text) = "" Then
                LV1.Columns.Item(i).Text = (modfunGetSSColumn(i))
            End If
        Next
        ' A value one past the row count is sent with "Done" to mark the end of the build.
        If ModForm.qfunIsEitherThreadAlive Then
            ModForm.qsubPBar(alArr.Count + 1, 0, "Done")
        End If
        imColumnCount = LV1.Columns.Count
        ModInvokeDelegates.ModInvokeListViewEndUpdate(LV1)
        CallForm.Cursor = Cursors.Default
        Return LV1
    End Function
    ''' <summary>
    ''' Runs the whole Quick Totals step inside a single-pass For loop. Every Exit For jumps to the
    ''' reset block after the loop, so shared state is cleared and the quick display closed on each
    ''' path that does not throw. Results go to REPORTVIEW, or to FormGraphInput when
    ''' smReportViewCreateGraph is ALLFIELDS.
    ''' </summary>
    Friend Sub psubmodLVQuickTotal(ByVal MyCallingForm As Form, ByVal bReadMaster As Boolean, pBox As GroupBox, pBoxBar As ProgressBar) 'm=sm

        Dim smHelpLine As String = ""
        Dim iField As Int32
        Dim smPrompt As String
        Dim smReply As String
        Dim bCreateGraph As Boolean
        Dim bNegativeExist As Boolean
        Dim iNumber As Int32
        Dim i1 As Integer


        'THis parallels whatever has been done for the form prompting is like. Change the column numbers
        'and return what would be the Set VAriables as a string that is the response.

        For i1 = 1 To 1
            ' With bReadMaster False, the caller's existing almRecords are used and marked as not
            ' calculated for the current date.
            If bReadMaster Then
                almRecords = New ArrayList
                almRecords = modDataFunReadAnyFile(sqFileMaster, "Master File For Quick Totals")
                ' Fewer than two records is treated as an empty master file, and the progress bar
                ' is closed before leaving.
                If almRecords.Count < 2 Then
                    ModForm.qfunMsgBox("The Master File has no records.", "No records", "O", "O", "1")
                    psubmodLVUpdatePbar(3, "", 1, 1)
                    Exit For
                End If
                psubmodLVUpdatePbar(1, "Reading Master file", 1, almRecords.Count)

                psubmodLVUpdatePbar(2, "", almRecords.Count, almRecords.Count)

                ' For the SLQ, RTQ and ABQ codes no calculation is done here and the calculated
                ' flag is left untouched.
                Select Case smAPPU
                    Case "SLQ", "RTQ", "ABQ"
                    Case Else
                        bmGraphRecordsHaveNotBeenCalculated = False
                        If ModCustomer.bShortFile Then
                            ' Calculation happens only for the current date. For any other graph
                            ' date, the records are flagged as not calculated for it.
                            If smCalculateGraphDate = smDate Then
                                ModForm.qsubCalculateMasterFile(smCalculateGraphDate, smCalculateGraphDate, "")
                            Else
                                moddataTestCalculateDemoFile()
                                bmGraphRecordsHaveNotBeenCalculated = True
                            End If
                        Else
                            modUnpack(almRecords.Item(0))
                            ' The first record is unpacked to check its field count. A master file
                            ' with fewer fields than imMaxFields stops Quick Totals with a
                            ' message.
                            If UBound(samRecord) < imMaxFields Then
                                ModForm.qfunMsgBox(moddatafunMasterRecordsLackFields(), "Missing field(s)", "O", "O", "1")
                                Exit For
                            End If
                            If smCalculateGraphDate = smDate Then
                                ModForm.qsubCalculateMasterFile(smCalculateGraphDate, smCalculateGraphDate, "")
                            Else
                                bmGraphRecordsHaveNotBeenCalculated = True
                            End If
                        End If
                End Select

            Else
                bmGraphRecordsHaveNotBeenCalculated = True
            End If




            ' A cancel raised while the master file was read skips both the field prompt and the
            ' graph.
            If Not bmCancelPBar Then
                iField = 0
                iNumber = 0
                bNegativeExist = False
                MLVText = ""
                salPage = New ArrayList
                alFormOptionArray = New ArrayList
                bmCancelPBar = False
                smPrompt = ""
                ' For every other setting, the user picks one field from an option list. iNumber
                ' is the field whose amounts are totalled for each value of the picked field.
                If UCase(smReportViewCreateGraph) <> "ALLFIELDS" Then
                    'For all the prompt functions, set according default value, based on current routine
                    'Then call that function with ListCall True (MLV Call) and what results is what should
                    'appear as the chosen field to send to the display
                    Select Case smAPPU
                        ' The mask has one character per field, where "1" offers that field. Here,
                        ' fields with a zero iaFLen are left out.
                        Case "LSQ", "FDS"
                            iNumber = 25
                            If smAPPU = "FDS" Then
                                iNumber = 17
                            End If
                            smPrompt = ""
                            For iField = 1 To imMaxFields
                                If iaFLen(iField) = 0 Then
                                    smPrompt &= " "
                                Else
                                    smPrompt &= "1"
                                End If
                            Next
                        Case "GLQ"
                            iNumber = 4
                            smPrompt = ""
                            For iField = 1 To imMaxFields
                                If iaFLen(iField) = 0 Then
                                    smPrompt &= " "
                                Else
                                    smPrompt &= "1"
                                End If
                            Next
                        Case "RTQ"
                            iNumber = 21
                            ' RTQ and SLQ use fixed masks, so only fields whose position holds "1"
                            ' are offered, whatever their lengths.
                            smPrompt = "1101111100011"
                        Case "SLQ"
                            iNumber = 21
                            smPrompt = "1101111111111111111"
                        Case Else
                            'Any sQuick total figure is actual fnew default to numbers.
                            iNumber = 26
                            If smAPPU = "ACR" Then
                                iNumber = 25
                            End If
                            ' Negative amounts are allowed in the display only when bmNegativeOkay
                            ' is set.
                            bNegativeExist = bmNegativeOkay

                            Dim smTotalPromptString As String
                            smTotalPromptString = "111"
                            Dim smAmountsTotalString As String
                            Dim smResultantTotals As String
                            smAmountsTotalString = "00"
                            smResultantTotals = "00"
                            Select Case smAPPU
                                Case "FXQ" 'SHOW LAST THREE FIELDS TOO IF FXQ
                                    smTotalPromptString &= "01" 'Doesn't even matter what totals for Results
                                    smAmountsTotalString = "11"
                                Case Else
                                    smTotalPromptString &= "00" 'Doesn't even matter what totals for Results
                            End Select

                            If bmAdditionalReporting = False Then
                                '04/07/09 switch to new way of thinking on what amounts total
                                smTotalPromptString = smTotalPromptString.Replace("1", "0")
                            End If

                            smPrompt = "111" & smAmountsTotalString & "1111111" & smTotalPromptString & "111" & smResultantTotals & "1110111"


                            ' smPrompt is rebuilt from the field lengths, so the offered fields
                            ' follow iaFLen as in the LSQ and GLQ cases.
                            smPrompt = ""
                            For iField = 1 To imMaxFields
                                If iaFLen(iField) = 0 Then
                                    smPrompt &= " "
                                Else
                                    smPrompt &= "1"
                                End If
                            Next

                    End Select


                    ' Mask position k, counted from 0, offers field k+1 as "number", cmChar,
                    ' "name". Example: mask "1 1" offers fields 1 and 3.
                    For iField = 0 To Len(smPrompt) - 1
                        If smPrompt.Substring(iField, 1) = "1" Then alFormOptionArray.Add((iField + 1) & cmChar & saFName(iField + 1))
                    Next
                    ' Help text ends up holding the field number and name to double-click for
                    ' balancing against the general ledger, which depends on smAPPU.
                    smHelpLine = smFeed & "Double click any field To view " & saFName(iNumber) & " totals For Each value In the field." & smFeed
                    smHelpLine &= "     Results can be sorted And sent To the printer." & smFeed
                    If bmAdditionalReporting Then
                        smHelpLine &= "     Results can also be copied For pasting elsewhere, such As a spreadsheet." & smFeed
                    End If
                    smHelpLine &= smFeed
                    MLVText = ""
                    smHelpLine &= "For quick balancing To the general ledger, Double click field "
                    Select Case smAPPU
                        Case "FDS"
                            smHelpLine &= "17" & ", " & saFName(17) & "." & smFeed
                        Case "LSQ"
                            smHelpLine &= "9" & ", " & saFName(9) & "." & smFeed
                        Case "RTQ", "SLQ", "ABQ"
                            smHelpLine &= "4" & ", " & saFName(4) & "." & smFeed
                        Case Else
                            If smAPPU = "DEQ" Then
                                smHelpLine &= "9" & ", " & saFName(9) & "." & smFeed
                            Else
                                smHelpLine &= "10" & ", " & saFName(10) & "." & smFeed
                            End If
                            smHelpLine &= "     For existing records, " & saFName(iNumber) & " will be As Of most recent Monthly Posting." & smFeed
                            smHelpLine &= "     For records added since Then, it will be initial " & saFName(4) & "." & smFeed
                            smHelpLine &= "          Totals, therefore, should agree With Each general ledger balance As Of right now." & smFeed

                            Dim smEntry As String
                            smEntry = saFName(26) & ":  As of most recent Monthly Posting for existing records or, for records added since, their " & saFName(4) & "." & smFeed
                            MLVText &= smEntry
                            salPage.Add(smEntry)
                    End Select
                    ' After the help text come cmChar-separated entries naming the option box
                    ' columns Field and Name, each followed by a number.
                    smHelpLine &= cmChar
                    smHelpLine &= "Field" & cmChar
                    smHelpLine &= "50" & cmChar
                    smHelpLine &= "Name" & cmChar
                    smHelpLine &= "10"

                    bmCancelPBar = False
                    ' "C" means the box was cancelled. For any other reply, the chosen field
                    ' number is read from smOptionBoxColumn1Value.
                    smReply = ModForm.qfunOptionBox(MyCallingForm, smHelpLine, "Field to total", "C", "C", "", True)
                    MyCallingForm.Refresh()

                    alFormOptionArray = New ArrayList
                    Select Case smReply
                        Case "C"
                            smHelpDescription = ""
                            bmCancelPBar = True
                            Exit For
                        Case Else
                            Try
                                ' A non-numeric selection ends Quick Totals without showing
                                ' anything.
                                iField = CInt(smOptionBoxColumn1Value)
                            Catch
                                smHelpDescription = ""
                                Exit For
                            End Try
                    End Select
                    smHelpDescription = ""

                    bCreateGraph = True
                    smReply = "Y"
                    ' Only date fields ask this question. Yes keeps bCreateGraph True for one
                    ' total per actual date. No sets it False, which the prompt text describes as
                    ' grouping by month within year.
                    If saFType(iField) = "D" Then
                        smHelpLine = "Date value subtotals can be grouped by Month and Year as opposed to each instance of a Month, day and Year." & smFeed
                        smHelpLine &= smFeed
                        smHelpLine &= "Yes = Actual Month, Day, Year" & smFeed
                        smHelpLine &= "No  = Group by Month within Year" & smFeed
                        smHelpLine &= smFeed
                        smReply = ModForm.qfunMsgBox(smHelpLine & ModForm.qfunPadForBiggerMsgBox(200), saFName(iField) & " is a Date field", "YNC", "Y", "")
                    End If
                    Select Case smReply
                        Case "C"
                            Exit For
                        Case "N"
                            bCreateGraph = False
                    End Select

                    smHelpLine = ""
                    ' For these fields the display gets "Description" as its extra text. Every
                    ' other field gets an empty string.
                    Select Case smAPPU
                        Case "RTQ"
                            Select Case iField
                                Case 4, 6 To 9
                                    smHelpLine = "Description"
                            End Select
                        Case "SLQ"
                            Select Case iField
                                Case 4, 6 To 11
                                    smHelpLine = "Description"
                            End Select
                        Case Else
                            If bmAdditionalReporting Then
                                Select Case iField
                                    Case 9 To 11, 13, 14, 15, 17
                                        smHelpLine = "Description"
                                End Select
                            End If
                    End Select


                    bmCancelPBar = False
                    'Field To total, then Field To display
                    psubmodLVQuickDisplayOpen(saFName(iField), iField, bCreateGraph, saFName(iNumber), iNumber, smHelpLine, almRecords, bNegativeExist, 1, pBox, pBoxBar)
                    If Not bmCancelPBar Then
                        ' REPORTVIEW is opened only if the quick display was not cancelled. The
                        ' progress thread is ended first, so the bar is gone before the form
                        ' appears.
                        imRVWidthReportNumber = 12
                        If Not bmAdditionalReporting Then
                            smReportViewCreateGraph = ""
                        End If

                        'do the endpbar and startform
                        ModForm.qsubPBarEndThread2014()
                        ModForm.qfunOpenAForm(MyCallingForm, "REPORTVIEW")
                    End If

                Else

                    ' In ALLFIELDS mode no field is prompted for; the graph input form is opened
                    ' below instead.
                    bmDoTheGraph = True
                End If
            End If

            ' A cancel at any earlier step prevents the graph form from opening.
            If bmCancelPBar Then
                bmDoTheGraph = False
            End If
            If bmDoTheGraph Then
                Try
                    MyCallingForm.Refresh()
                    ' Cancelling is disabled while the first progress update is drawn and enabled
                    ' again before the form is shown.
                    bmAllowPBarToCancel = False
                    psubmodLVUpdatePbar(1, "Opening Graph Input", 1, 50)
                    bmAllowPBarToCancel = True
                    Dim MyGraphNew As Form
                    MyGraphNew = New FormGraphInput
                    Try
                        psubmodLVUpdatePbar(2, "", 49, 50)

                        ' Set before ShowDialog so the graph form can see it was opened from Quick
                        ' Totals. The Finally block closes the bar and disposes the form even if
                        ' showing it fails.
                        bmGraphWasCalledbyQuickTotals = True
                        MyGraphNew.ShowDialog(MyCallingForm)
                    Finally
                        ModForm.qsubDoingPBar(pBox, pBoxBar, 3, "", 50, 50)
                        MyGraphNew.Dispose()
                    End Try

                Catch
                    'Oh well
                End Try
            End If

        Next
        ' Reached after every Exit For. Clears all graph and report state and closes the quick
        ' display, so the next Quick Totals call starts fresh.
        bmGraphWasCalledbyQuickTotals = False
        smCalculateGraphDate = ""
        bmGraphRecordsHaveNotBeenCalculated = False
        bmGraphDidNegativeAmountsExist = False
        smHelpDescription = ""
        bmDoTheGraph = False
        alGraph = New ArrayList
        smReportViewCreateGraph = ""
        imRVWidthReportNumber = 0
        MyCallingForm.Refresh()
        psubmodLVQuickDisplayClose()
    End Sub
End Module
