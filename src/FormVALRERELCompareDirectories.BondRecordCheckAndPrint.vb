' Turns delimited import rows for bonds into records in the shared samRecord fields and the
' almRecords list, and prints ListView1 behind a progress bar. pfunIsSamRecordOkayForBonds handles
' one row per call. A GROUP row closes a subtotal and tags the records just added, an RH- row sets
' a header that later records carry, and a data row is checked through the form's text boxes,
' amortized, packed and appended. Group and header rows each add a ListView1 row plus one entry in
' alIDindex, alReDoArray and alPass1Interest, while a data row adds only its almRecords position
' to alIDindex. Errors are gathered per row and written to sRTB2 rather than thrown.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports System.Drawing.Color
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormVALRERELCompareDirectories
    Inherits MasterForm

    ''' <summary>
    ''' One entry per handled row: "Group" for subtotal and spacer rows, "RH" for header rows, or an
    ''' accepted record's almRecords position as text.
    ''' </summary>
    Dim alIDindex As ArrayList
    ''' <summary>
    ''' When False, a row with an empty second column is dropped even if it starts with RH-, instead
    ''' of becoming a header row.
    ''' </summary>
    Dim bOKtoImportColumnHeaders As Boolean
    ''' <summary>
    ''' The last RH- header seen, copied into samRecord(32) of each later accepted record until
    ''' another header replaces it; e.g. "rh-Series A" is stored as "RH-Series A".
    ''' </summary>
    Dim sImportHeader As String
    ''' <summary>
    ''' Counts of accepted records whose maturity, or column R early maturity, falls in or before
    ''' the month of amCF(1); nothing here resets them.
    ''' </summary>
    Dim iMatured As Integer
    Dim iMaturedEarly As Integer
    ''' <summary>
    ''' Switches the row parser to issue-cost mode: column O sets a premium or discount, an empty
    ''' payment takes the principal, and accounts come from columns P and Q.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean

    Dim bUseReportView As Boolean
    ''' <summary>
    ''' In issue-cost mode dprincipal seeds dadjustedprincipal and the carrying balance before any
    ''' issue cost is applied.
    ''' </summary>
    Dim dprincipal As Double
    Dim dadjustedprincipal As Double

    ''' <summary>
    ''' Returns True only when a data row passes every check and its packed record is appended to
    ''' almRecords; GROUP, header, blank, short and failing rows return False. It reads and writes
    ''' Group, almRecords, samRecord and the form's text boxes, so rows must come in file order for
    ''' subtotals and headers to attach to the right records.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String) As Boolean

        Dim bAddingSubtotal As Boolean = False
        Dim bDoingStraightLineCalcs As Boolean = False
        Dim sError As String = ""

        Try

            ' A limit of -1 keeps every field, so UBound(sSplitRow) is one less than the column
            ' count and each later "UBound > n" test means column n exists.
            Dim sSplitRow() As String = Split(sRow, cmChar, -1, CompareMethod.Text)

            ' Cleared first so a data row never inherits a group label written into an earlier
            ' record.
            samRecord(41) = ""
            Dim sCol1 As String = UCase(Trim(sSplitRow(0)))
            ' The length test keeps Substring(0, 5) from throwing on short values; "Group A"
            ' matches because sCol1 is upper-cased.
            If Len(sCol1) > 4 AndAlso sCol1.Substring(0, 5) = "GROUP" Then
                ' A GROUP row with nothing counted since the last subtotal is ignored and adds no
                ' list row.
                If Group(1) = 0 Then Return False
                ' If anything in the subtotal block throws, the inner Catch swallows it and the
                ' GROUP row falls through to the ordinary row checks below.
                Try
                    Try
                        ' Group(10) arrives as a sum and is divided by the total in Group(9) to
                        ' give a weighted value; e.g. 450 over 100,000 shows 0.00450. If the
                        ' division throws, 0 is shown.
                        Group(10) = Group(10) / Group(9)
                    Catch
                        Group(10) = 0
                    End Try

                    Dim lvItem As ListViewItem = New ListViewItem(sSplitRow(0))
                    lvItem.BackColor = ModColorST1
                    With lvItem
                        .SubItems.Add(Format(Group(2), "#,##0.00"))
                        .SubItems.Add(Format(Group(3), "#,##0.00"))
                        .SubItems.Add(Format(Group(4), "#,##0.00"))
                        .SubItems.Add(Format(Group(5), "#,##0.00"))
                        .SubItems.Add(Format(Group(6), "#,##0.00"))
                        .SubItems.Add(Format(Group(7), "#,##0.00"))
                        .SubItems.Add("Count: " & Group(1))
                        .SubItems.Add("$Weighted:")
                        .SubItems.Add(Format(Group(10), "#0.00000"))
                        .SubItems.Add("")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                    If Group(1) > 0 Then
                        If almRecords.Count >= Group(1) Then
                            ' Walks back over the last Group(1) records, e.g. with 10 records and
                            ' a count of 3 it visits indexes 7 to 9, unpacking each into
                            ' samRecord, stamping the group label in samRecord(41) and repacking
                            ' in place.
                            For J As Integer = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                modUnpack(almRecords(J))
                                samRecord(41) = sSplitRow(0)
                                almRecords(J) = modPack()
                            Next J
                        End If
                    End If

                    ' Zeroing every slot starts the next subtotal from nothing.
                    For I As Integer = 0 To UBound(Group)
                        Group(I) = 0
                    Next I
                    ' Each list view row gets matching entries in these three lists so their
                    ' indexes line up with ListView1.
                    alIDindex.Add("Group")
                    alReDoArray.Add(sRow)
                    alPass1Interest.Add("0.00")

                    ' A blank spacer row follows each subtotal and needs its own set of list
                    ' entries.
                    lvItem = New ListViewItem(" ")
                    With lvItem
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                    End With

                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                    alIDindex.Add("Group")
                    alReDoArray.Add(sRow)
                    alPass1Interest.Add("0.00")

                    Return False
                Catch
                End Try
            End If

            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If UBound(sSplitRow) < 5 Then GoTo NotOkayExit
            ' A row holding only separators is skipped with no error text, as is one with fewer
            ' than six columns.
            If Trim(sRow.Replace(cmChar, "")) = "" Then GoTo NotOkayExit
            ' samRecord(30) names the record; a blank name falls back to "Row " plus the row
            ' number, e.g. "Row 12".
            If Trim(sSplitRow(0)) = "" Then samRecord(30) = "Row " & idorow Else samRecord(30) = Trim(sSplitRow(0))
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If Trim(sSplitRow(1)) = "" Then

                ' An empty principal column marks a non-data row. It becomes a header only when
                ' header import is allowed and column A begins with RH- (any case); otherwise it
                ' is dropped silently.
                If bOKtoImportColumnHeaders Then
                    If sSplitRow(0) <> "" Then
                        Dim sA As String = Trim(sSplitRow(0))
                        If Len(sA) >= 3 Then
                            If UCase(sA.Substring(0, 3)) = "RH-" Then
                                sImportHeader = UCase(sA.Substring(0, 3))
                                If Len(sA) > 3 Then sImportHeader &= sA.Substring(3)

                                Try
                                    Dim lvItem As ListViewItem = New ListViewItem(sImportHeader)
                                    For I As Integer = 1 To 10
                                        lvItem.SubItems.Add(" ")
                                    Next I
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                                    alIDindex.Add("RH")
                                    alReDoArray.Add(sRow)
                                    alPass1Interest.Add("0.00")
                                    Return False
                                Catch
                                End Try
                            End If
                        End If
                    End If
                End If
                GoTo NotOkayExit
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If Trim(sSplitRow(2)) = "" Then GoTo NotOkayExit

            ' Every field gets a default before the text boxes are read, so a record never carries
            ' values from the previous row; the year basis defaults to 365 with samRecord(6) "3"
            ' and samRecord(21) "360".
            samRecord(1) = ""
            samRecord(2) = "365"
            samRecord(3) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(6) = "3"
            samRecord(7) = "0"
            samRecord(8) = ""
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(11) = "Z"
            samRecord(12) = ""
            samRecord(13) = ""
            samRecord(14) = "0.00"
            samRecord(15) = "0.00000"
            samRecord(16) = "0.00000"
            samRecord(17) = "0.00"
            samRecord(18) = ""
            samRecord(19) = "0.00"
            samRecord(20) = "0"
            samRecord(21) = "360"
            samRecord(22) = "0.00"
            samRecord(23) = sCalcDate

            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = ""
            samRecord(32) = sImportHeader
            samRecord(36) = "0.00"  'GainOnSale

            ' Columns B to F go into the form's text boxes so pfuntesttextboxes can check them;
            ' the % sign is stripped from rate and payment, e.g. "5.25%" becomes "5.25".
            TboxPrincipal.Text = Trim(sSplitRow(1))
            TboxTerm.Text = sSplitRow(2)
            TboxIncome.Text = sSplitRow(3)
            TboxRate.Text = Trim(sSplitRow(4).Replace("%", ""))
            TboxPayment.Text = Trim(sSplitRow(5).Replace("%", ""))
            If Trim(TboxPayment.Text) = "" AndAlso bDoingIssueCosts Then TboxPayment.Text = TboxPrincipal.Text

            '**************************************************
            Dim iUB As Integer = UBound(sSplitRow)
            Dim dYearDays As Double = 0
            ' Column G, when present, overrides the year-day basis: 0 becomes 365, and text that
            ' is not a number becomes 1, so the Select below rejects it.
            If UBound(sSplitRow) > 5 Then
                Try
                    dYearDays = CDbl(sSplitRow(6))
                    If dYearDays = 0 Then dYearDays = 365
                Catch
                    dYearDays = 1
                End Try

                ' Only 360, 365 and 366 are accepted; 360 sets samRecord(6) to "1", the other two
                ' keep "3", and samRecord(2) and samRecord(21) both take the value.
                Select Case dYearDays
                    Case Is = 360, 365, 366
                        samRecord(2) = Format(dYearDays, "#0")
                        If dYearDays = 360 Then samRecord(6) = "1" Else samRecord(6) = "3"
                        samRecord(21) = Format(dYearDays, "#0")
                    Case Else
                        sError &= "Invalid YearDays:" & sSplitRow(6) & smFeed
                End Select
            End If
            '**************************************************
            sError &= pfuntesttextboxes()

            Dim sNextdDate As String = ""
            ' Columns R and S are read only after the basic fields pass, since the date checks
            ' compare against samRecord(3) and samRecord(12), the begin and maturity dates named
            ' in the messages.
            If sError = "" Then

                ' A column R early maturity must fall strictly between the begin and maturity
                ' dates; a bad date adds an error and clears sNextdDate so no early maturity is
                ' used.
                If UBound(sSplitRow) > 16 Then
                    Try
                        If Trim(sSplitRow(17)) <> "" Then
                            sNextdDate = ModDataTestImportDate(Trim(sSplitRow(17)))
                            If imError Then
                                ' imError holds the error code; it is copied before the reset so
                                ' modErrorMessage can still describe it.
                                Dim J As Integer = imError
                                imError = 0
                                sError &= "Invalid Column R Early Maturity date: " & sSplitRow(17) & smFeed & "   " & modErrorMessage(J) & smFeed
                                imError = 0
                                sNextdDate = ""
                            Else
                                sNextdDate = ChangeToMDY(sNextdDate)
                                If modDateYYYY(sNextdDate) <= modDateYYYY(samRecord(3)) Then
                                    sError &= "Column R Early Maturity date: " & ShowAnyDate(sNextdDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sNextdDate = ""
                                ElseIf modDateYYYY(sNextdDate) >= modDateYYYY(samRecord(12)) Then
                                    sError &= "Column R Early Maturity date: " & ShowAnyDate(sNextdDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(12)) & smFeed
                                    imError = 0
                                    sNextdDate = ""
                                End If
                            End If
                        End If
                    Catch
                        sNextdDate = ""
                    End Try
                End If

                If UBound(sSplitRow) > 17 Then
                    Try
                        If Trim(sSplitRow(18)) <> "" Then
                            ' Column S is stored with thousands separators, e.g. 1500 becomes
                            ' "1,500.00"; text that is not a number adds an error and keeps
                            ' "0.00".
                            Dim dGainOnSale As Double = CDbl(sSplitRow(18))
                            samRecord(36) = Format(dGainOnSale, "#,##0.00")
                        End If
                    Catch
                        sError &= "Invalid Column S GainOnSale: " & sSplitRow(18) & smFeed
                        samRecord(36) = "0.00"
                    End Try
                End If
            End If

            '**************************************************
            If sError = "" Then

                ' A positive column O value becomes a premium and a negative one a discount, with
                ' samRecord(4) keeping the absolute amount. E.g. par 10,000 with -250 gives a
                ' discount of 250 and a carrying balance of 9,750; +250 gives 10,250.
                If bDoingIssueCosts Then
                    'My Column O  (Index 14)              Issue Costs
                    Dim dIssueCosts As Double = 0
                    If UBound(sSplitRow) > 13 Then
                        Try
                            If Trim(sSplitRow(14)) <> "" Then dIssueCosts = CDbl(Trim(sSplitRow(14)))
                        Catch
                            dIssueCosts = 0
                            sError &= "Invalid Column O Issue Cost: " & sSplitRow(14) & smFeed
                        End Try
                    End If
                    samRecord(11) = "Z"
                    samRecord(4) = "0.00"

                    'Copy ImportIssueCosts_BeforePass2 to here. (For Bonds Only).
                    dLVDiscount = 0
                    dLVPremium = 0

                    ' With no issue cost the carrying balance stays at dprincipal, and premium and
                    ' discount stay 0, so samRecord(11) keeps "Z" below.
                    dadjustedprincipal = dprincipal
                    dLVCarryingBalance = dadjustedprincipal

                    If dIssueCosts > 0 Then
                        dLVPremium = Format(dIssueCosts, "#,##0.00")
                        samRecord(4) = Format(dIssueCosts, "#,##0.00")

                        dadjustedprincipal = dLVPar - dLVDiscount + dLVPremium
                        dLVCarryingBalance = Format(dadjustedprincipal, "#,##0.00")
                    End If

                    If dIssueCosts < 0 Then
                        dIssueCosts = dIssueCosts * -1
                        dLVDiscount = Format(dIssueCosts, "#,##0.00")
                        samRecord(4) = Format(dIssueCosts, "#,##0.00")

                        dadjustedprincipal = dLVPar - dLVDiscount + dLVPremium
                        dLVCarryingBalance = Format(dadjustedprincipal, "#,##0.00")
                    End If

                End If

                Try
                    imError = 0
                    samRecord(14) = Format(dLVPar, "#,##0.00")
                    ' samRecord(14) holds par before amortization runs; any exception sets imError
                    ' to 1, so the row is reported as not calculable instead of ending the import.
                    modfunFASBStraightLineAmortization(amCF(1), sNextdDate)
                Catch
                    imError = 1
                End Try

                If imError = 0 Then
                    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                    If dLVCarryingBalance <> dLVPar Then

                        If dLVCarryingBalance < dLVPar Then
                            dLVCarryingBalance = samRecord(14) - samRecord(26)
                        Else
                            dLVCarryingBalance = CDbl(samRecord(14)) + CDbl(samRecord(26))
                        End If
                    End If
                    'Copy ImportIssueCosts to here. (For Bonds Only).
                    If dLVPremium <> dLVDiscount Then
                        If dLVPremium > dLVDiscount Then
                            samRecord(11) = "P"
                            samRecord(9) = "MyExpense"
                            samRecord(10) = "MyPremiums"

                            If RB6.Checked Then
                                samRecord(9) = "MyIncome"
                                samRecord(10) = "MyPremiums"
                            End If
                        Else
                            samRecord(9) = "MyIncome"
                            samRecord(10) = "MyDiscounts"
                            samRecord(11) = "D"

                            If RB6.Checked Then
                                samRecord(9) = "MyExpense"
                                samRecord(10) = "MyDiscounts"
                            End If
                        End If
                    End If

                    '**************************************************************************

                    If UBound(sSplitRow) > 6 Then
                        If Trim(sSplitRow(7)) <> "" Then samRecord(9) = sSplitRow(7)
                    End If

                    If UBound(sSplitRow) > 7 Then
                        If Trim(sSplitRow(8)) <> "" Then samRecord(10) = sSplitRow(8)
                    End If

                    ' In issue-cost mode these defaults replace anything taken from columns H and
                    ' I, and only columns P and Q can override them.
                    If bDoingIssueCosts Then
                        samRecord(9) = "MyCostsP&LAccount"
                        samRecord(10) = "MyCostsDeferralAccount"
                        If UBound(sSplitRow) > 14 Then
                            If Trim(sSplitRow(15)) <> "" Then samRecord(9) = Trim(sSplitRow(15))
                        End If
                        If UBound(sSplitRow) > 15 Then
                            If Trim(sSplitRow(16)) <> "" Then samRecord(10) = Trim(sSplitRow(16))
                        End If
                    End If

                    '**************************************************************************
                    Dim sAccrueFromDate As String = samRecord(3)
                    ' Default accrual and par account names, each replaced by a non-blank value
                    ' from columns K to N; column M feeds sParCredit and column N feeds sParDebit.
                    Dim sAccrualCredit As String = "AccrualCredit"
                    Dim sAccrualDebit As String = "AccrualDebit"
                    Dim sParDebit As String = "ParDebit"
                    Dim sParCredit As String = "ParCredit"

                    If UBound(sSplitRow) > 9 Then
                        If Trim(sSplitRow(10)) <> "" Then sAccrualCredit = sSplitRow(10)
                    End If
                    If UBound(sSplitRow) > 10 Then
                        If Trim(sSplitRow(11)) <> "" Then sAccrualDebit = sSplitRow(11)
                    End If
                    If UBound(sSplitRow) > 11 Then
                        If Trim(sSplitRow(12)) <> "" Then sParCredit = sSplitRow(12)
                    End If
                    If UBound(sSplitRow) > 12 Then
                        If Trim(sSplitRow(13)) <> "" Then sParDebit = sSplitRow(13)
                    End If

                    ' Column J overrides the accrue-from date, which otherwise is the begin date
                    ' in samRecord(3); a bad date adds an error, so the record is not stored.
                    If UBound(sSplitRow) > 8 Then
                        If Trim(sSplitRow(9)) <> "" Then
                            sAccrueFromDate = ModDataTestImportDate(sSplitRow(9))
                            If imError Then
                                Dim J As Integer = imError
                                imError = 0
                                sError &= "Invalid AccrueFrom date: " & sSplitRow(9) & smFeed & "   " & modErrorMessage(J) & smFeed
                                imError = 0
                            Else
                                sAccrueFromDate = ChangeToMDY(sAccrueFromDate)
                            End If
                        End If
                    End If
                    If sError = "" Then

                        ' Five parts joined by smdot in this order: accrue-from date, accrual
                        ' credit, accrual debit, par debit, par credit.
                        samRecord(13) = sAccrueFromDate & smdot & sAccrualCredit & smdot & sAccrualDebit & smdot &
                                                sParDebit & smdot & sParCredit
                        samRecord(31) = sNextdDate
                        samRecord(15) = Format(dLVCouponRate, "#0.00000")
                        samRecord(16) = ""
                        samRecord(17) = Format(dLVCarryingBalance, "#,##0.00")

                        ' Maturity is compared by year and month only, so a bond maturing in the
                        ' same month as amCF(1) already counts as matured. Early maturity is
                        ' tested only when maturity has not passed, and either case appends "*" to
                        ' the name.
                        If modDateYYMM(samRecord(12)) <= modDateYYMM(amCF(1)) Then
                            iMatured += 1
                            samRecord(30) &= "*"
                        ElseIf sNextdDate <> "" Then
                            If modDateYYMM(sNextdDate) <= modDateYYMM(amCF(1)) Then
                                iMaturedEarly += 1
                                samRecord(30) &= "*"
                            End If
                        End If

                        ' modPack captures the current samRecord, and alIDindex records its
                        ' position, which a later GROUP row relies on to stamp labels.
                        almRecords.Add(modPack())
                        alIDindex.Add(CStr(almRecords.Count - 1))
                        bAddingSubtotal = True

                    End If
                Else
                    imError = 0
                    sError &= "Could not calculate this record" & smFeed
                End If
            End If

        Catch ex As Exception
            ' An unexpected exception becomes part of the row's error text and forces a False
            ' result.
            sError &= ex.ToString & smFeed
            bAddingSubtotal = False
        End Try

NotOkayExit:

        If bDoingStraightLineCalcs Then qsubDoing(False, "")

        Dim sText As String = samRecord(3) & "  -  " & samRecord(22)
        ' Error text is written only for positive row numbers. A row with errors never returns
        ' True, since a record is stored only when no error text exists.
        If sError <> "" And idorow > 0 Then

            sRTB2 &= cmRed & cmBold & "ERROR on Row " & idorow & smFeed
            ' If the copy-from row is not 1 and the failing row is that first copied row, a hint
            ' says a header row there needs the value 1; a TboxCopyRow value that is not a number
            ' just skips the hint.
            If Trim(TboxCopyRow.Text) <> "1" Then

                Try
                    Dim iANswer As Integer = CInt(TboxCopyRow.Text)
                    If idorow = iANswer Then sRTB2 &= "     NOTE: If the first copied row is a column header row, " & """Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                Catch
                End Try
            End If
            sRTB2 &= sError
            bAddingSubtotal = False
            ' Counts failing rows across the whole import; nothing here resets it.
            iAmImportErrorCount += 1
        End If

        Return bAddingSubtotal

    End Function

    ''' <summary>
    ''' Shows the wait cursor and runs the print through psubPrintListViewThreadStart. Whether or
    ''' not that throws, it then resets ListView1 fonts, clears salPage, resets the cancel flag and
    ''' restores the cursor.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV
        Cursor = Cursors.WaitCursor

        bmCancelPBar = False
        Try
            ' psubPrintListViewThreadStart has its own handler, so this message box appears only
            ' if that handler throws.
            psubPrintListViewThreadStart()
        Catch ex As Exception
            qfunMsgBox(ex.ToString, "Opening ProgressBar open in " & Name.ToString, "K", "K", "1")
        End Try

        ' A new list holding only ListView1 is set up before psubModColorSetFontSizes runs.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        ' salPage is replaced with an empty list after every print.
        salPage = New ArrayList

        bmCancelPBar = False
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Opens the progress bar, clears imError and the cancel flag, and runs psubPrintListViewThread
    ''' within this call. If it throws, qsubPBarEndThread2014 is skipped and the error goes to
    ''' qsubThreadExError.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()

        Try
            qsubPBarBeginThread2014()
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndThread2014()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try

        ' imError is cleared whether printing finished or threw.
        imError = 0

    End Sub

End Class
