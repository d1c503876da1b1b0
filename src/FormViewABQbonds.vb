''' <summary>
''' Lists the bond records in almRecords, one ListView row each, lets the user sort the rows by
''' clicking a column header, and builds a report for the row chosen by double click or Enter.
''' Choosing a row unpacks that record into the shared samRecord array and starts a worker thread
''' that fills the shared report buffers salPage and MLV. The thread writes the record's main
''' fields, then scans the EOM history folders month by month from the purchase month to the history
''' file's month, then projects future amortization month by month. After the progress routine
''' returns, REPORTVIEW is opened unless bmCancelPBar is set, and the buffers are then reset. Rows
''' map back to records through the ID in the first column, because sorting reorders rows but not
''' almRecords.
''' </summary>
Public Class FormViewABQbonds

    ''' <summary>
    ''' Captures the shared smFormReportViewTotals when the form is constructed, before
    ''' psubInitialize clears it. It is then read as the history file's date, with characters 6–9 as
    ''' the year, as in the MM/01/YYYY strings built by the history scan.
    ''' </summary>
    Private sHistoryFileDate As String = smFormReportViewTotals  'This form is opened from Historical file view
    Private iKeepMyFormHeight As Integer

    ''' <summary>
    ''' Holds the F1, Esc and F4 labels in that order; the Load handler sets them up with
    ''' modLabelInit and hands them to qsubMoveCursor.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean = False
    ''' <summary>
    ''' Scratch row reused by psubInitialize and psubSortListView; each use assigns a new
    ''' ListViewItem before filling it.
    ''' </summary>
    Private filler As ListViewItem
    Private alPostings As New ArrayList
    Private bWasFileSorted As Boolean = False
    Private bIsSortingAllowed As Boolean = False
    ''' <summary>
    ''' Copies of every row's texts, kept in the same order as the ListView rows after each sort, so
    ''' a row index taken from a sort key also indexes this list.
    ''' </summary>
    Private aSortFiller As ArrayList
    ''' <summary>
    ''' Comma-separated field numbers, one per column: entry N is the field shown in column N, and
    ''' the sort uses it to look up that field's type and length.
    ''' </summary>
    Private sFN As String = ""
    ''' <summary>
    ''' Holds the field number of the last sort, not the column index. Its start value of -1 makes
    ''' the first click on any column sort with "D".
    ''' </summary>
    Private iWasLastSortColumn As Integer = -1
    ''' <summary>
    ''' "D" after an ascending sort, "U" after a reversal; it flips only when the same field is
    ''' clicked again.
    ''' </summary>
    Private sWasSortUporDown As String = ""
    ''' <summary>
    ''' Highest subitem index copied per row when sorting; columns 0 to 8 carry data.
    ''' </summary>
    Private iSortColumns As Integer = 0
    ''' <summary>
    ''' Record IDs (field 30) in almRecords order, so a row's ID can be turned back into its
    ''' almRecords position after a sort has reordered the rows.
    ''' </summary>
    Private alids As ArrayList

    ''' <summary>
    ''' Builds a fresh menu and merges it into the cleared MainMenu1, so the form shows only these
    ''' entries. The first item takes its text from ModForm's first menu and holds Exit screen; Edit
    ''' has Find, View has the font items from pfunModColorGetViewMenuFonts, and Help has the shared
    ''' help and about items.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim omm As New MainMenu
        With omm.MenuItems
            .Add(ModForm.MainMenu1.MenuItems(0).Text)

            omm.MenuItems(omm.MenuItems.Count - 1).MenuItems.Add("E&xit screen", AddressOf btnEscape_Click)

            .Add("&Edit")
            With omm.MenuItems(omm.MenuItems.Count - 1).MenuItems
                ' The shared mEditFind field gets the new Find item, wired to mEditFind_click.
                mEditFind = New System.Windows.Forms.MenuItem("&Find", AddressOf mEditFind_click)
                .Add(mEditFind)
            End With

            .Add("&View")
            With omm.MenuItems(omm.MenuItems.Count - 1).MenuItems
                pfunModColorGetViewMenuFonts(omm.MenuItems(omm.MenuItems.Count - 1))
            End With

            .Add("&Help")
            With omm.MenuItems(omm.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add(WBarAbout)
            End With

        End With

        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(omm)
    End Sub

    ''' <summary>
    ''' Titles columns 0–8 from saFName in sFN order and adds the untitled column 9 that the Resize
    ''' handler widens. It then loads one row per almRecords entry by unpacking each into samRecord.
    ''' It relies on the first nine columns already existing on ListView1.
    ''' </summary>
    Private Sub psubInitialize()

        ' Cleared once its value has been copied into sHistoryFileDate; the totals-line handling
        ' in psubSortListView runs only while it is non-empty.
        smFormReportViewTotals = ""

        iSortColumns = 8

        bIsSortingAllowed = False
        sFN = "30,3,22,2,27,1,8,26,6"

        alids = New ArrayList()

        Dim i As Integer
        ' i = 9 matches no case; column 9 is created separately below.
        For i = 0 To 9
            Select Case i
                Case 0
                    ListView1.Columns(i).Text = saFName(30)
                Case 1
                    ListView1.Columns(i).Text = saFName(3)
                Case 2
                    ListView1.Columns(i).Text = saFName(22)
                Case 3
                    ListView1.Columns(i).Text = saFName(2)
                Case 4
                    ListView1.Columns(i).Text = saFName(27)
                Case 5
                    ListView1.Columns(i).Text = saFName(1)
                Case 6
                    ListView1.Columns(i).Text = saFName(8)
                Case 7
                    ListView1.Columns(i).Text = saFName(26)
                Case 8
                    ListView1.Columns(i).Text = saFName(6)
            End Select
        Next

        ' Column 9 has no title and no data.
        ModInvokeListViewAddColumn(ListView1, " ", 100, HorizontalAlignment.Left)
        ModInvokeListViewItemsClear(ListView1)

        If almRecords.Count > 0 Then
            For i = 0 To almRecords.Count - 1
                ' modUnpack loads the packed record into samRecord so that its fields can be read
                ' by number.
                modUnpack(almRecords(i))
                filler = New ListViewItem(samRecord(30))

                ' Kept parallel to almRecords so psubOkayToView can find the record for a row by
                ' its ID.
                alids.Add(samRecord(30))
                With filler.SubItems
                    ' Date fields go through ShowAnyDate for display while the other columns show
                    ' the stored text, which is why the sort rebuilds its keys from the shown text
                    ' according to each field's type.
                    .Add(ShowAnyDate(samRecord(3)))                 'Purchased
                    .Add(ShowAnyDate(samRecord(22)))                'Maturity-Expiration
                    .Add(samRecord(2))                              'Par
                    .Add(samRecord(27))                             'Purchase Price
                    .Add(samRecord(1))                              'Rate
                    .Add(samRecord(8))                              'Deferral
                    .Add(samRecord(26))                             'DeferralBalance
                    .Add(samRecord(6))                              'EI Code
                End With
                ModInvokeListViewAddItem(ListView1, filler)
            Next
        End If

        ' Precondition: sHistoryFileDate holds at least ten characters, with the year at positions
        ' 6–9. A shorter value makes Substring throw.
        LabelExplain.Text = "Double click a record from the " & modFunGetAlphaFullMonth(sHistoryFileDate) & ", " & sHistoryFileDate.Substring(6, 4) & " History file to view."

        ' Sorting needs at least two rows; with zero or one row the header stays non-clickable and
        ' the sort hint is not added.
        If ListView1.Items.Count > 1 Then
            bIsSortingAllowed = True
            ListView1.HeaderStyle = ColumnHeaderStyle.Clickable
            LabelExplain.Text &= smFeed & "Click any column header to sort on column values."
        End If
    End Sub

    ''' <summary>
    ''' Builds a key for each row from its shown text according to the type of the field behind
    ''' column icol, and appends cmChar and the row's current index. It then sorts the keys, or
    ''' reverses their current order, and re-adds rows from aSortFiller using the index taken back
    ''' out of each key. Finally it rebuilds aSortFiller in the new order so the indexes still match
    ''' on the next click.
    ''' </summary>
    Private Sub psubSortListView(ByVal icol As Integer)
        Dim ii As Integer
        Dim z As Integer

        ' Only column indices 0 to 8 pass this test; any other value leaves the list unchanged.
        If icol <= -1 Or icol >= iSortColumns + 1 Then
            'This should not happen....
            'But ... if it does ... do nothing! 
        Else
            'Divide sort field into array for calculations
            ii = 0
            z = 0

                'Get current list
                'Build print array as: SortField ( + 0000 vbCrLf ) - where string is Full Record Number
                qsubDoing(True, "Sorting list")

                Dim iFld As Integer
                Dim sFm As String
                Dim d As Integer
                ' The row texts are copied only on the first sort. Later sorts reuse aSortFiller,
                ' which is put into display order at the end of each sort.
                If Not bWasFileSorted Then
                    aSortFiller = New ArrayList

                    'add each item to filler array

                    For ii = 0 To ListView1.Items.Count - 1


                        filler = New ListViewItem(ListView1.Items(ii).SubItems.Item(0).Text)
                        For z = 1 To iSortColumns
                            filler.SubItems.Add(ListView1.Items(ii).SubItems.Item(z).Text)
                        Next z
                        aSortFiller.Add(filler)
                    Next ii
                End If

                bWasFileSorted = True

                ' Maps the clicked column to its field number; for example, column 3 gives field
                ' 2.
                iFld = Split(sFN, ",")(icol)
                Dim BuildList As New ArrayList
                If smFormReportViewTotals <> "" Then
                    'Do not sort on totals line

                    'If it is still there ... get rid of it
                    If UCase(Trim(ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text)) = "TOTALS:" Then
                        ListView1.Items.RemoveAt(ListView1.Items.Count - 1)
                    End If
                End If

                'Get Sort Values and Item indexes
                For ii = 0 To ListView1.Items.Count - 1
                    sFm = ListView1.Items(ii).SubItems.Item(icol).Text

                    ' Date columns show ShowAnyDate output, so the key is rebuilt with ChangeToMDY
                    ' and modDateYYYY instead of comparing the shown text.
                    If saFType(iFld) = "D" Then
                        sFm = modDateYYYY(ChangeToMDY(sFm))
                    Else
                        Dim sAMN As String = saFType(iFld)
                        Dim iAlen As Integer = iaFLen(iFld)
                        If iFld = 30 Then
                            'FASB ID Number is stored differently when List and Web Faceted Searches are used.
                            'This will restore the field's origianl data type for sorting
                            If sFASBIDsort = "N" Then
                                sAMN = "N"
                            Else
                                sAMN = "A"
                            End If
                        End If

                        Select Case sAMN
                            Case "N", "R"
                                ' Numeric and "R" fields are zero-filled to the field length from
                                ' iaFLen, so string order follows numeric order for keys of equal
                                ' length.
                                sFm = modZeroFill(sFm, iAlen)
                            Case "M"
                                ' "M" keys are one character longer than the field. The sign goes
                                ' first, and any minus inside the value becomes a space before
                                ' padding to the field's length. Negative keys take the lower sign
                                ' and inverted digits (as ModSort's) so larger magnitudes sort first.
                                iAlen += 1
                                ' Example: a positive value gets the key "1" plus its padded text,
                                ' and a negative value gets "0" plus its inverted key. Every
                                ' negative therefore sorts ahead of every positive in an ascending
                                ' sort.
                                Dim smthSign As String = "1"
                                If InStr(sFm, "-") > 0 Then
                                    smthSign = "0"
                                    sFm = Replace(sFm, "-", " ")
                                End If
                                sFm = modFormatRight(sFm, iAlen - 1)
                                If smthSign = "0" Then sFm = ModSort.modSortfunNegativeKey(sFm)
                                sFm = smthSign & sFm
                            Case Else
                                'Must be "A" or "U"
                                If Len(sFm) > 100 Then
                                    ' Text keys are uppercased and cut or padded to exactly 100
                                    ' characters. Comparison therefore ignores case, and text past
                                    ' the hundredth character has no effect on order.
                                    sFm = UCase(sFm.Substring(0, 100))
                                Else
                                    sFm = UCase(sFm.PadRight(100))
                                End If
                        End Select
                    End If


                    ' The row index after cmChar later picks the aSortFiller entry. This works
                    ' because aSortFiller is in the same order as the rows.
                    BuildList.Add(sFm & cmChar & ii)
                Next ii

                ' Example: clicking column 3 twice sorts ascending ("D") and then reverses ("U");
                ' clicking column 1 next starts again with "D". The test compares field numbers,
                ' not column positions.
                If iFld = iWasLastSortColumn Then
                    If sWasSortUporDown = "D" Then
                        sWasSortUporDown = "U"
                    Else
                        sWasSortUporDown = "D"
                    End If
                Else
                    sWasSortUporDown = "D"
                End If
                iWasLastSortColumn = iFld
                qsubDoing(True, "Sorting: Step 2")
                If sWasSortUporDown = "D" Then
                    BuildList.Sort()
                Else
                    ' "U" does no sort. It reverses the keys in their current display order, which
                    ' is the previous ascending order of this same field, and so gives a
                    ' descending list.
                    BuildList.Reverse()
                End If
                qsubDoing(False, "")

                qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Sorting: Step 3", 0, ListView1.Items.Count)

                ModInvokeListViewBeginUpdate(ListView1)

                ModInvokeListViewItemsClear(ListView1)

                Dim atempList As New ArrayList

                For ii = 0 To BuildList.Count - 1

                    ' The progress bar moves once every 200 rows, at ii = 199, 399 and so on, to
                    ' limit redraws.
                    If (ii + 1) Mod 200 = 0 Then
                        qsubDoingPBar(qBoxGraph, QBoxPB, 2, "", ii, ListView1.Items.Count)
                    End If
                    ' Takes the row index back out of the key. This relies on cmChar not occurring
                    ' in the key text.
                    d = Split(BuildList(ii), cmChar)(1)
                    ModInvokeListViewAddItem(ListView1, aSortFiller(d))
                    atempList.Add(aSortFiller(d))
                Next ii
                ' Rebuilt in display order so the next sort's row-based indexes still point to the
                ' right saved rows.
                aSortFiller = New ArrayList
                aSortFiller.AddRange(atempList)

                atempList = New ArrayList
                If smFormReportViewTotals <> "" Then
                    psubmodLVAddTotalsLine(ListView1)
                End If

                ModInvokeListViewEndUpdate(ListView1)

                qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", ii, ListView1.Items.Count)

                Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Builds and shows the report for the record already unpacked into samRecord, then restores
    ''' the ListView font setup and the cursor on this form.
    ''' </summary>
    Private Sub psubViewTheRecord()
        psubBuildTheView()

        '------Color
        alModColorChangeFontsForTheseForms = New ArrayList()
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub psubBuildTheView()

        Cursor = Cursors.WaitCursor

        ' The worker runs psubThreadViewABondRecordStart; qsubPBarStartoThread receives this form
        ' and the caption for the progress display.
        oThread = New Threading.Thread(AddressOf psubThreadViewABondRecordStart)
        qsubPBarStartoThread(Me, "Building")
        Try
            Refresh()
        Catch

        End Try

        ' REPORTVIEW reads salPage, MLV and the related shared buffers. It is skipped when the
        ' progress bar was cancelled.
        If Not bmCancelPBar Then qfunOpenAForm(Me, "REPORTVIEW")

        ' The cancel flag and the shared buffers are reset so the next report starts empty and not
        ' cancelled.
        bmCancelPBar = False
        smHelpDescription = ""

        salPage = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        MLVColumns = New ArrayList

    End Sub

    ''' <summary>
    ''' Thread entry point. It brackets the report build with the progress-bar begin and end calls
    ''' and passes any exception to qsubThreadExError.
    ''' </summary>
    Private Sub psubThreadViewABondRecordStart()
        Try

            'Call the tasks for the thread
            qsubPBarBeginoThread(Me)

            psubThreadViewABondRecord()

            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' Fills salPage (printable lines) and MLV (list rows) for the record in samRecord in three
    ''' parts: the record's fields, the history months from purchase to the history file date, and
    ''' future months until the carry balance reaches zero. samRecord is snapshotted with modPack
    ''' first and unpacked from that snapshot before the history scan and again before the
    ''' projection. The projection loop overwrites fields 24–26 in place.
    ''' </summary>
    Private Sub psubThreadViewABondRecord()

        Dim ii As Integer = 1
        Dim sOrigRec As String = modPack()

        Dim MFromRec As String = sOrigRec
        For ii = 1 To 1
            salPage = New ArrayList
            MLV = New ArrayList

            '   '------Add Column setup and title here

            Dim s As String
            s = "This record is from the " & modFunGetAlphaFullMonth(sHistoryFileDate) & ", " & sHistoryFileDate.Substring(6, 4) & " History file."

            MLVText = s & smFeed
            MLVColumns = New ArrayList
            ' RF holds nine column codes, each L or R plus two digits, in the same form as the
            ' codes written into salPage lines. RD is redimensioned to the same upper bound, 8.
            RF = Split("L20\L20\R12\R12\R12\R13\R13\R13\R06", "\")
            ReDim RD(UBound(RF))
            RDReformat = False

            salPage.Add(cmLineOne)
            salPage.Add(s)
            salPage.Add("<Underline>")
            imTitleLines = 4

            'Head
            RD(0) = "Field"
            RD(1) = "Value"
            RD(2) = saFName(24)
            RD(3) = saFName(25)
            RD(4) = saFName(26)
            RD(5) = "$Par*Rate%"
            RD(6) = "Prior$CBal.*EIR%"
            RD(7) = "$CarryBal."

            modfunListViewJoin("C")

            ' The Field/Value heading goes through psubDoItBonds so that salPage also receives its
            ' column header row; the last MLV entry is then dropped.
            psubDoItBonds(RD(0), RD(1), " ", " ", " ", " ", " ", " ")

            MLV.RemoveAt(MLV.Count - 1)

            psubDoItBonds(saFName(30), samRecord(30), " ", " ", " ", " ", " ", " ")

            Dim imaster As Integer
            Dim sSaveCashTaxBasis As String = saFName(9)
            Dim sSaveCashTaxBasis2 As String = saFName(10)
            ' For EI code "I", the labels of fields 9 and 10 are swapped while the fields are
            ' listed and restored right after the loop. The values stay in their own fields.
            If samRecord(6) = "I" Then
                saFName(9) = sSaveCashTaxBasis2
                saFName(10) = sSaveCashTaxBasis
            End If

            ' Only imaster 1–16 map to a field; 17–29 give ifld 0 and are skipped. Fields are
            ' therefore listed in this mapped order, not by field number; for example, imaster 2
            ' lists field 3 and imaster 3 lists field 22.
            For imaster = 1 To 29
                Dim ifld As Integer = 0
                Select Case imaster
                    Case 1
                        ifld = 1
                    Case 2
                        ifld = 3
                    Case 3
                        ifld = 22
                    Case 4
                        ifld = 2
                    Case 5
                        ifld = 27
                    Case 6
                        ifld = 28
                    Case 7
                        ifld = 6
                    Case 8
                        ifld = 8
                    Case 9
                        ifld = 7
                    Case 10
                        ifld = 14
                    Case 11
                        ifld = 21
                    Case 12
                        ifld = 20
                    Case 13
                        ifld = 15
                    Case 14
                        ifld = 16
                    Case 15
                        ifld = 9
                    Case 16
                        ifld = 10
                    Case Else
                        ifld = 0
                End Select
                If ifld <> 0 Then
                    RD(0) = saFName(ifld)
                    If ifld = 7 Then
                        RD(0) = "Term:Days/Months"
                    End If
                    If saFType(ifld) = "D" Then
                        RD(1) = ShowAnyDate(samRecord(ifld))
                    ElseIf ifld = 6 Then
                        RD(1) = samRecord(ifld)
                        If RD(1) = "E" Then RD(1) &= "=Expense"
                        If RD(1) = "I" Then RD(1) &= "=Income"
                    ElseIf ifld = 9 Or ifld = 10 Then
                        RD(1) = qfunXApp(ifld, samRecord(ifld))
                    Else
                        RD(1) = samRecord(ifld)
                    End If

                    psubDoItBonds(RD(0), RD(1), " ", " ", " ", " ", " ", " ")
                End If
            Next

            saFName(9) = sSaveCashTaxBasis
            saFName(10) = sSaveCashTaxBasis2

            ' Restores samRecord from the snapshot before the history section reads its fields.
            modUnpack(sOrigRec)

            psubDoItBonds("Date", "Activity", saFName(24), saFName(25), saFName(26), "$Par*Rate%", "Prior$CBal.*EIR%", "$CarryBal.")

            '===Write spacer line===
            Dim m As Integer = MLV.Count - 1
            Dim sPrintLine As String
            sPrintLine = "1" & cmfullRow & MLV(m)
            MLV(m) = sPrintLine

            'Write File
            amCF(1) = smDate
            amCF(2) = smDate

            Dim D1 As Integer


            '------START--to find activity records. Go back to history to find records.

            Dim mplFromRec As Integer = 0
            Dim sScanDate As String
            Dim alPrintPostings As New ArrayList
            Dim b As Boolean = False
            ' Months from the purchase date (field 3) to the history file date, raised to at least
            ' 1; the progress bar's maximum is one more than this.
            Dim d2 As Integer = modCalcTime(modGetDate(samRecord(3), True), modGetDate(sHistoryFileDate, True), 1)
            If d2 < 1 Then d2 = 1
            qsubPBar(0, d2 + 1, "Reading History Files")

            ' The history scan runs only when the purchase month is not after the history file's
            ' month and bmCreateHistory is set.
            If modDateYYMM(samRecord(3)) <= modDateYYMM(sHistoryFileDate) AndAlso bmCreateHistory Then
                'Just scrape history folders for ID to find ID, because EI code changes can cause problems
                Dim sFromRec As String
                Dim sBaseFile As String
                Dim alHRecords As New ArrayList
                Dim sBondID As String = samRecord(30)
                Dim sToRec As String
                ' Example: for a January purchase in year Y, m2 becomes 0 and wraps to 12 of Y-1.
                ' The first pass then advances to month 1 of Y, so the purchase month is the first
                ' one scanned.
                Dim iYear As Integer = samRecord(3).Substring(6, 4)
                Dim m2 As Integer = samRecord(3).Substring(0, 2)
                m2 = m2 - 1
                If m2 < 1 Then
                    m2 = 12
                    iYear = iYear - 1
                End If
                Dim imo As Integer
                ' Each pass advances one month and reads that month's history. The loop ends when
                ' the scanned month equals the history file's month, on cancel, or after 10,000
                ' passes.
                For imo = 0 To 9999 '9999=Lots of months
                    If bmCancelPBar Then Exit For
                    m2 = m2 + 1
                    If m2 > 12 Then
                        m2 = 1
                        iYear = iYear + 1
                    End If

                    sScanDate = Format(m2, "0#") & "/01/" & iYear
                    Dim smMonthHistory As String = sScanDate
                    'Get the history record
                    sScanDate = iYear & ", " & modFunGetAlphaFullMonth(sScanDate)
                    qsubPBar(imo + 1, 0, "Scanning History for " & sScanDate)

                    ' Files are looked up under the current working directory as
                    ' EOM<year>File<company number>\<year><two-digit month><samCompanies(0, 3)>.
                    sBaseFile = "EOM" & iYear & "File" & imCompanyNumber
                    sFromRec = iYear & Format(m2, "00") & samCompanies(0, 3)

                    Dim sFolder As String = System.IO.Directory.GetCurrentDirectory
                    sFolder = sFolder & "\" & sBaseFile & "\" & sFromRec
                    alHRecords = modDataFunReadAnyFile(sFolder, "History")

                    ' A month counts as having history only when more than one line was read. Once
                    ' such a month has been seen, b makes later months without one show "No
                    ' History File".
                    If alHRecords.Count > 1 Then
                        b = True
                        Dim bFound As Boolean = False
                        For D1 = 0 To alHRecords.Count - 1
                            If bmCancelPBar Then Exit For
                            'Find Matching Bond Records in History made after asset's Purchase date
                            Dim ahRec() As String = Split("0" & cmChar & alHRecords(D1), cmChar)
                            sToRec = alHRecords(D1)
                            If UCase(ahRec(30)) = UCase(sBondID) Then
                                ' Matches whose EI code contains R are printed but do not end the
                                ' month's scan; the first other match ends it.
                                If InStr(UCase(ahRec(6)), "R") = 0 Then
                                    bFound = True
                                    ' The first non-R match becomes the baseline. Each later
                                    ' month's match is compared with the previous one, and the
                                    ' differences are printed before that month's history row.
                                    mplFromRec += 1    'Find first Posting that is NOT a EOM system post (or pre) note
                                    If mplFromRec = 1 Then
                                        MFromRec = alHRecords(D1)
                                    Else
                                        ' The function returns an emptied list after printing, so
                                        ' the same changes are not printed again.
                                        alPrintPostings = pfunCompareBondRecords(sScanDate, MFromRec, alHRecords(D1), alPrintPostings)
                                        MFromRec = alHRecords(D1)
                                    End If
                                    ' Field 23 is expected to hold two backslash-separated values,
                                    ' shown in the Par*Rate and Prior CBal*EIR columns. Without a
                                    ' backslash, arr2(1) does not exist and the exception reaches
                                    ' the thread's handler.
                                    Dim arr2() As String = Split(ahRec(23), "\")
                                    psubDoItBonds(sScanDate.Substring(0, 9), "History", ahRec(24), ahRec(25), ahRec(26), arr2(0), arr2(1), ahRec(29))
                                    Exit For
                                Else
                                    'History was a post of an R code record (<- is Omitted from EOM Posting transactions)
                                    Dim arr2() As String = Split(ahRec(23), "\")
                                    psubDoItBonds(sScanDate.Substring(0, 9), "History", ahRec(24), ahRec(25), ahRec(26), arr2(0), arr2(1), ahRec(29))
                                End If
                            End If
                        Next

                        If Not bFound Then
                            'THere was no History record for the ID found
                            psubDoItBonds(sScanDate.Substring(0, 9), "ID not in History", " ", " ", " ", " ", " ", " ")
                        End If
                    Else
                        If b Then
                            ' No gap row is written for the month whose month and year equal those
                            ' of smDate (characters 0–1 and 6–9).
                            If Not (iYear = CInt(smDate.Substring(6, 4)) And m2 = CInt(smDate.Substring(0, 2))) Then
                                'No History for Posting after bonds was purchased.
                                psubDoItBonds(sScanDate.Substring(0, 9), "No History File", " ", " ", " ", " ", " ", " ")
                            End If
                        End If
                    End If
                    If modDateYYMM(smMonthHistory) = modDateYYMM(sHistoryFileDate) Then               'Stops Loop
                        Exit For
                    End If
                Next imo
            End If


            '---------------------------------- Future
            qsubPBar(d2 + 10, 0, " ")

            'NOTE: Changed from Maturity date to End of Active Contract SRQ 12859 2022.1.4
            modUnpack(sOrigRec)
            If samRecord(26) = 0 Then
                'Purchased this month, so there will be no future posting
            Else
                ' Months from the history file date to field 22, at least 1. This only sizes the
                ' progress bar; the loop runs until the carry balance is zero, an error occurs, or
                ' the user cancels.
                d2 = modCalcTime(modGetDate(sHistoryFileDate, True), modGetDate(samRecord(22), True), 1)
                If d2 < 1 Then d2 = 1
                qsubPBar(-1, d2, "Doing Future " & modAmoType)
                Dim alList As New ArrayList
                Dim ssDate As String = sHistoryFileDate     'Start with this months posting
                Dim buyeir As String = samRecord(29)
                Dim dBookValue As Double = samRecord(8)
                ' Each pass moves ssDate one month later and asks modfunFASBBondAmortize for the
                ' schedule up to that month, using the EIR returned by the previous pass.
                For imaster = 1 To 99999

                    If imaster < d2 Then
                        qsubPBar(imaster, 0, " ")
                        If bmCancelPBar Then Exit For
                    End If


                    ssDate = ChangeDateToMDY(modAddTime(modGetDate(ssDate, True), 1, 1))
                    Dim stm As String = ssDate
                    ' While ssDate is not after the purchase month, the schedule starts at the
                    ' purchase date instead of ssDate.
                    If modDateYYMM(samRecord(3)) >= modDateYYMM(ssDate) Then
                        stm = samRecord(3)
                    End If
                    alList = modfunFASBBondAmortize(stm, samRecord(22), samRecord(2), buyeir, samRecord(1), samRecord(16), samRecord(21), ssDate, samRecord(20), False, samRecord(25), samRecord(8))
                    Try
                        ' Only the last entry of the returned list is used. Its part 3 feeds field
                        ' 25, part 4 (the carry balance, per the note) feeds field 26 and the stop
                        ' test, and part 7 replaces buyeir for the next pass.
                        Dim s2() As String = Split(alList(alList.Count - 1), cmChar)
                        buyeir = s2(7)
                        Dim parc As Double = s2(3)
                        Dim DefervARG As Double
                        DefervARG = (samRecord(8) - parc)
                        DefervARG = s2(4) 'carrybal
                        Dim NewBal As Double
                        ' Field 24 gets the change from the previous pass's field 25; for example,
                        ' 125.00 after 100.00 gives 25.00. Field 25 is then overwritten, so each
                        ' pass compares against the one before.
                        NewBal = parc - samRecord(25)
                        samRecord(24) = Format(NewBal, "#,##0.00")
                        samRecord(25) = Format(parc, "#,##0.00")   'VCF IX PMT
                        samRecord(26) = Format(DefervARG, "#,##0.00")   'DEFERRAL
                        psubDoItBonds(ssDate.Substring(6, 4) & ", " & modFunGetAlphaMonth(ssDate), "Future", samRecord(24), samRecord(25), samRecord(26), s2(5), s2(6), s2(7))

                        If s2(4) = 0 Then Exit For
                    Catch ex As Exception
                        qsubThreadExError(ex.Message, ex.ToString)
                        bmCancelPBar = True
                        Exit For
                    End Try
                Next imaster

                qsubPBar(d2 + 1, 0, " ")

            End If

        Next

    End Sub

    ''' <summary>
    ''' Appends one report row to salPage and, through modfunListViewJoin("Y"), passes the RD values
    ''' on for the list view. A page header row is put in first when salPage holds 0, 80, 160… lines
    ''' or 161, 242… lines, so the report starts with a header and repeats it at 80.
    ''' </summary>
    Private Sub psubDoItBonds(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByVal s4 As String, ByVal s5 As String, ByVal s6 As String, ByVal s7 As String, ByVal s8 As String)
        'Note: OK to add header when not in history record mode

        If salPage.Count Mod 80 = 0 Or (salPage.Count + 1) Mod 81 = 0 Then
            'Add headers on top of the very frost line and every 80 lines
            RD(0) = "Date"
            RD(1) = "Activity"
            RD(2) = saFName(24)
            RD(3) = saFName(25)
            RD(4) = saFName(26)
            RD(5) = "$Par*Rate%"
            RD(6) = "Prior$CBal.*EIR%"
            RD(7) = "$CarryBal."
            salPage.Add("L18" & LB & RD(0) & " " & RD(1) & LB & "R20" & LB & RD(2) & LB & "R18" & LB & RD(3) & LB & "R19" & LB & RD(4) & LB & "R19" & LB & RD(5) & LB & "R19" & LB & RD(6) & LB & "R19" & LB & RD(7))
        End If

        RD(0) = s1
        RD(1) = s2
        RD(2) = s3
        RD(3) = s4
        RD(4) = s5
        RD(5) = s6
        RD(6) = s7
        RD(7) = s8

        modfunListViewJoin("Y")

        ' When s6 is blank, the row uses a five-part layout with an L38 Activity column. Otherwise
        ' date and activity share the first column and all eight values are written.
        If Trim(s6) = "" Then
            salPage.Add("L20" & LB & RD(0) & LB & "L38" & LB & RD(1) & LB & "R20" & LB & RD(2) & LB & "R20" & LB & RD(3) & LB & "R20" & LB & RD(4) & LB & "R05" & LB & " ")
        Else
            salPage.Add("L18" & LB & RD(0) & " " & RD(1) & LB & "R20" & LB & RD(2) & LB & "R18" & LB & RD(3) & LB & "R19" & LB & RD(4) & LB & "R19" & LB & RD(5) & LB & "R19" & LB & RD(6) & LB & "R19" & LB & RD(7))
        End If

        If Trim(s6) <> "" Then
            RD(0) = ""
            RD(1) = ""
            RD(2) = s6
            RD(3) = s7
            RD(4) = s8
        End If

    End Sub

    ''' <summary>
    ''' Compares two history records over fields 1–29 that have a length in iaFLen and appear in the
    ''' Case list, adding one "date, field number, From/To" entry per difference. It prints every
    ''' entry and returns a new empty list when anything was printed; otherwise it returns the list
    ''' passed in.
    ''' </summary>
    Private Function pfunCompareBondRecords(ByVal sdate As String, ByVal sRec1 As String, ByVal sRec2 As String, ByVal alPrintArray As ArrayList) As ArrayList
        Dim fromRec() As String = Split("0" & cmChar & sRec1, cmChar)
        Dim ToRec() As String = Split("0" & cmChar & sRec2, cmChar)
        For igo = 1 To 29
            If iaFLen(igo) = 0 Then
            Else
                Select Case igo
                    Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 13, 14, 15, 16, 20, 21, 22, 27, 28
                    Case Else
                        GoTo 1111 'Do not compare character format data
                End Select

                ' The comparison is trimmed and case-insensitive; for example, par "10,000.00"
                ' against "12,000.00" adds "From:10,000.00   To:12,000.00".
                If UCase(Trim(fromRec(igo))) <> UCase(Trim(ToRec(igo))) Then
                    '------ add the add to the list of changes as a REAL  line
                    'print as is.
                    alPrintArray.Add(sdate & cmChar & igo & cmChar & "From:" & fromRec(igo) & "   To:" & ToRec(igo))
                End If
            End If
1111:
        Next

        If alPrintArray.Count > 0 Then

            'Pull apart and print after header lines added
            Dim ii As Integer
            For ii = 0 To alPrintArray.Count - 1
                Dim s2() As String = Split(alPrintArray(ii), cmChar)
                ' psubDoItBonds adds the header when one is due, plus the row. The printed line it
                ' just added is then replaced with a two-part layout: the date, then the field
                ' name followed by the From/To text.
                psubDoItBonds(s2(0).Substring(0, 9) & " | " & saFName(s2(1)), s2(2), "", " ", " ", " ", " ", " ")
                'Make line LB differently
                salPage(salPage.Count - 1) = "L18" & LB & s2(0).Substring(0, 9) & LB & "L99" & LB & saFName(s2(1)) & "  " & s2(2)
            Next ii

            'Clear for future values
            alPrintArray = New ArrayList
        End If

        Return alPrintArray

    End Function

    '------------------------------------PRINT END

    Private Sub psubEscape()
        psubclose()
        Return
    End Sub

    ''' <summary>
    ''' Builds the help text with the shared formatting codes and shows it with qsubQuickHelp. The
    ''' text includes modAmoType and the field 3 label.
    ''' </summary>
    Private Sub psubF1()

        Cursor = Cursors.WaitCursor

        Dim s As String
        s = cmBold & cmFont12 & cmGreen & "View a record" & smFeed
        s &= smFeed
        s &= cmBold & "Select a record" & smFeed
        s &= "Double click a row to view a record." & smFeed
        s &= "     Or, if a record is highlighted, press Enter." & smFeed
        s &= "     Navigate using UpDown arrows." & smFeed
        s &= smFeed

        s &= cmBold & "Sort list" & smFeed
        s &= "Click any column header to sort by that column value." & smFeed
        s &= smFeed

        s &= cmBold & "While viewing a record" & smFeed
        s &= "     The record can be sent to the printer." & smFeed
        s &= "     All or selected data can be copy/pasted elsewhere, such as a spreadsheet or email." & smFeed
        s &= smFeed

        s &= cmBold & "Histories" & smFeed
        s &= "If the software contains the History option:" & smFeed
        s &= "     Historical " & modAmoType & " from a record's " & saFName(3) & " forward will be included." & smFeed
        s &= "     Changes to field values from one month to the next will be displayed." & smFeed
        s &= "     " & cmSplit & cmItalic & cmFont08 & "(History files created by Monthly Posting must exist for the above to function properly)" & smFeed
        s &= smFeed

        qsubQuickHelp(s)

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    Private Sub psubclose()
        Me.Close()

    End Sub

    ''' <summary>
    ''' Order matters: controls are registered, the menu is built, psubInitialize loads the rows,
    ''' and the ListView is then placed under the panel and sized to iMyFormHeight. The first row is
    ''' selected last.
    ''' </summary>
    Private Sub FormViewABQbonds_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = "View a record for " & samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)

        salPage = New ArrayList

        'Reset ith value of Child object's array list.
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList


        iKeepMyFormHeight = iMyFormHeight

        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        alMLVColumnNames = New ArrayList

        'Set up array to sort positioning versus tabs
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelEsc)
            .Add(LabelF4)
        End With
        Dim i As Integer
        For i = 0 To alMoveCursorArray.Count - 1
            With CType(alMoveCursorArray(i), Label)
                modLabelInit(CType(alMoveCursorArray(i), Label), 0, True, Trim(.Text), "", True)
            End With
        Next

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF4, " Click when finished. ")
            .SetToolTip(LabelEsc, " Click to escape. ")
        End With

        psubMyMainMenu()

        psubInitialize()

        With ListView1
            .Top = PanelScreens.Top + PanelScreens.Height - 1
            .Height = iMyFormHeight - ListView1.Top

        End With

        '------Color
        alModColorChangeFontsForTheseForms = New ArrayList()
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()

        Try
            WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try

        bIAmLoaded = True
        Cursor = Cursors.Default


        ModForm.qsubMoveCursor(alMoveCursorArray)

        ' Selecting row 0 gives Enter and psubOkayToView a row to act on right after loading.
        If ListView1.Items.Count > 0 Then
            ListView1.Focus()
            ListView1.Items(0).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Enter opens the selected record, Escape and F4 close the form (F4 only while its label is
    ''' visible), and F1 shows help; F5 does nothing. smKeyDown keeps the last key pressed.
    ''' </summary>
    Private Sub FormImportSRQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        smKeyDown = e.KeyCode

        Select Case smKeyDown
            Case Keys.Enter
                psubOkayToView()

            Case Keys.Escape
                psubEscape()

            Case Keys.F1
                psubF1()

            Case Keys.F4
                If LabelF4.Visible Then
                    Dim f As New EventArgs
                    btnf4_Click(sender, f)
                End If

            Case Keys.F5
        End Select

    End Sub

    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    ''' <summary>
    ''' F4 closes the form the same way Escape does.
    ''' </summary>
    Private Sub btnf4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub


    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim f As New EventArgs
            btnf4_Click(sender, f)
        End If
    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim f As New EventArgs
            btnEscape_Click(sender, f)
        End If
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF1()

        End If
    End Sub

    ''' <summary>
    ''' Clears the shared almRecords and font list, which still refer to this form's records and
    ''' ListView, and resets the sort settings.
    ''' </summary>
    Private Sub FormViewABQbonds_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ListView1.Dispose()
        alModColorChangeFontsForTheseForms = New ArrayList
        almRecords = New ArrayList
        iSortColumns = 0
        bIsSortingAllowed = False
        sFN = ""
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        psubOkayToView()
    End Sub

    ''' <summary>
    ''' qsubGetListViewIndex sets qIndex. The row position is only checked against the record count;
    ''' the record itself is found by the row's ID in alids, because after a sort row N need not be
    ''' record N. With duplicate IDs, IndexOf returns the first match.
    ''' </summary>
    Private Sub psubOkayToView()
        'Displays History Report
        qsubGetListViewIndex(ListView1)

        Dim ImyIndex As Integer = qIndex

        If ImyIndex >= 0 And ImyIndex <= almRecords.Count - 1 Then
            Dim id As String = ListView1.Items(ImyIndex).SubItems(0).Text

            ImyIndex = alids.IndexOf(id)

            If ImyIndex >= 0 Then
                modUnpack(almRecords(ImyIndex))

                'display record in form
                psubViewTheRecord()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicks do nothing unless psubInitialize found at least two rows.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        '---This Sub area used for sorting each colum in Edit
        If bIsSortingAllowed AndAlso ListView1.Items.Count > 1 Then
            psubSortListView(e.Column)
        End If
    End Sub

    ''' <summary>
    ''' FindListView must point at ListView1 before FormFind opens. The dialog is disposed in
    ''' Finally, even after an error.
    ''' </summary>
    Private Sub mEditFind_click(ByVal sender As Object, ByVal e As System.EventArgs)

        ModColor.FindListView = ListView1
        Dim ifrm As New FormFind

        Try
            ifrm.ShowDialog(Me)
        Catch ex As Exception
            Dim sErrorMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            Dim sErrorFunction As String = "An error occurred trying to open (or while operating within) module: " & ifrm.Name & smFeed
            qsubInternalError(sErrorFunction, sErrorMessage)
        Finally
            Cursor = Cursors.Default
            ifrm.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Widths grow from an 800-pixel base by the extra width from modColorfunHowWideAmI. The
    ''' control whose name is the panel's name plus "PB", matched without regard to case, is given
    ''' the panel's width.
    ''' </summary>
    Private Sub FormViewABQbonds_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        '------Add form's object here to widen them
        Dim iwidth As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            With PanelScreens
                .Width = 800 + iwidth
                Dim obj As Control
                For Each obj In Me.Controls
                    If UCase(obj.Name) = UCase(.Name) & "PB" Then
                        obj.Width = .Width
                        Exit For
                    End If
                Next
            End With

            ' The labels shift right by the same extra width.
            LBar4.Left = 556 + iwidth
            LBar6.Left = 640 + iwidth
            LabelF4.Left = 650 + iwidth
            LabelEsc.Left = 564 + iwidth

            '=== Widen the Listview (available column 9 is from SRQ 19107 2024.9.3)
            With ListView1
                .Width = 800 - .Left + iwidth
                ' Columns(9) exists only after psubInitialize adds it; a resize before that throws
                ' and is skipped by the Catch below.
                .Columns(9).Width = 300 + iwidth
                psubListViewAddHorizontalBar(ListView1, LBar2)
                ' The height fills the form below the ListView's top, minus the caption, menu and
                ' horizontal scroll bar heights.
                .Height = Me.Height - (.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            End With
        Catch
            'Ignore errors if during load or close
        End Try
    End Sub


End Class
