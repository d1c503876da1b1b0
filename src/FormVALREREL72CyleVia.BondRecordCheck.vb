' Validates one pasted spreadsheet row that describes a bond, loads it into the shared samRecord
' field array and, when every check passes, runs the payment stream calculation and appends the
' packed record to almRecords. The row is split on cmChar, and four kinds of row are peeled off
' before validation: commented rows starting with "#", rows starting with "GROUP" that close and
' total a group, "RH-" header rows, and rows with a blank column C. Validation messages pile up in
' the local string s, and each later stage runs only while s is still empty. Form-level state is
' shared with the helper routines: samRecord, imError, smRecalculatingCostBasisEIRerrormessage,
' the Group totals, alIDNumbers, alIDindex and almRecords. At the end any messages go to sRTB2 and
' iAmImportErrorCount, and the function returns True only when a record was added.
Imports System.Drawing.Printing
Imports System.Runtime
Imports System.Runtime.InteropServices.Marshal

Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class FormVALREREL72CyleVia
    Inherits MasterForm

    ''' <summary>
    ''' idorow labels the row ("Row n", " [n]") and must be above zero for errors to be reported;
    ''' sRow is the raw cmChar-delimited row; iActualRow is passed only to the rate/change array
    ''' loaders. A False result covers skipped rows, group and header rows, and rows with errors.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(idorow As Integer, sRow As String, iActualRow As Integer) As Boolean
        'Is the current samRecord okay for processing for a bond
        'include testing all input from the user
        Dim bDoItHasData As Boolean = False
        Dim bAddItemToListview As Boolean = False
        ' s collects every validation message for this row; an empty s means the row is still
        ' valid, and nearly every stage below is gated on s = "".
        Dim s As String = ""
        ' These form-level accumulators are reset per row so that a skipped or failed row never
        ' leaves the previous bond's coupon interest, OID figures or issue cost balance behind;
        ' only the OID pass further down fills the dOID and issue cost values again.
        dMyCouponInterest = 0
        bmIncludeCalendarGraphInterest = False
        dOIDaccumulated = 0
        dOIDthisperiod = 0
        dIssueCostBalance = 0
        ' The rate and payment stream routines leave messages in this shared string; this function
        ' copies them into s and clears it, and it is cleared again just before returning.
        smRecalculatingCostBasisEIRerrormessage = ""
        ' Worksheet name and row are filled only when multiple worksheets are imported and are
        ' quoted in the error header at the end.
        sWorksheetName = ""
        sWorksheetRow = ""

        ' The declared size is irrelevant because Split replaces the array; index 0 is column A,
        ' index 1 column B and so on, so index 17 is column R.
        Dim sTextArray(2) As String 'from excel
        Dim lviRecord As ListViewItem

        Try
            ' A row with no cmChar splits into a single element, which still passes through the
            ' column A checks but is dropped by the six-column minimum below.
            sTextArray = Split(sRow, cmChar)
            ' Field 41 holds a group label; it is cleared so a new bond does not inherit the label
            ' left by an earlier unpacked record, and it is written only when a later GROUP row
            ' closes the group.
            samRecord(41) = ""

            'does it have data
            Dim sTest As String = UCase(modfunRemoveExcelCharacters(sTextArray(0)))
            ' The length test guards Substring against an empty column A; a "#" in the first
            ' character jumps to the end with s empty, so the row is dropped without counting as
            ' an error.
            If Len(sTest) > 0 Then
                If sTest.Substring(0, 1) = "#" Then
                    'this row is commented out
                    GoTo nextrow
                End If
            End If
            ' The comparison is case-insensitive because sTest was upper-cased, so "Group",
            ' "GROUP" or "group totals" all qualify; it runs before the column-count check, so a
            ' group row may consist of column A alone.
            If Len(sTest) > 4 Then
                If sTest.Substring(0, 5) = "GROUP" Then
                    '*******************************************************
                    '    Group grand totals
                    '*******************************************************
                    If Group(1) = 0 Then
                        ' A GROUP row with no records since the last one changes nothing: the
                        ' totals are not cleared and no labels are written.
                        Return False
                    End If
                    Dim iStart As Integer
                    Dim g As ListViewItem
                    ' An exception inside this block is swallowed, and the row then falls through
                    ' to the ordinary bond checks below.
                    Try
                        iStart = ListView1.Items.Count
                        ' Totals are displayed only when the group has at least one record that
                        ' was not excluded; for example Group(1) = 3 with iExcludedRecordsCount =
                        ' 3 shows nothing, though tagging and reset still happen.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                ' psubDisplayGroupTotals receives both the column A label and the
                                ' raw row; any exception it throws is ignored so the tagging and
                                ' reset below still run.
                                psubDisplayGroupTotals(sTextArray(0), sRow)
                            Catch ex As Exception
                                ex.ToString()
                            End Try
                            'display group totals
                            If 1 = 0 Then
                                If Group(10) <> 0 Then
                                    Try
                                        Group(10) = Group(10) / Group(9)
                                    Catch ex As Exception
                                        Group(10) = 0
                                    End Try
                                End If
                                g = pfunLVNewWHITEFiller(sTextArray(0))
                                g.BackColor = ModColorST1
                                With g
                                    .SubItems.Add("Count: " & Group(1))
                                    .SubItems.Add(Format(Group(2), "#,##0.00"))
                                    If RBPremiumIsMinus.Checked = True Then
                                        .SubItems.Add(Format(dGroupRecognitionDiscounts - dGroupRecognitionPremiums, "#,##0.00"))
                                    Else
                                        .SubItems.Add(Format(Group(3), "#,##0.00"))
                                    End If
                                    .SubItems.Add(Format(Group(4), "#,##0.00"))
                                    .SubItems.Add(Format(Group(5), "#,##0.00"))
                                    .SubItems.Add(Format(Group(6), "#,##0.00"))
                                    .SubItems.Add(Format(Group(7), "#,##0.00"))
                                    .SubItems.Add(" ")
                                    .SubItems.Add("$Weighted:")
                                    .SubItems.Add(Format(Group(10), "#0.00000"))
                                    If bField45Active Then

                                    End If
                                    If bField46Active Then
                                        'nothing to do
                                    End If

                                    If bField47Active Then
                                        'nothing to do
                                    End If

                                    If bmCostBasisAccounting = True Then
                                    End If
                                    dGroupRecognitionDiscounts = 0
                                    dGroupRecognitionPremiums = 0

                                End With
                                If Group(3) < 0 Then
                                    modLVAdd(ListView1, pfunLVBlue(g, 2, "9", False))
                                Else
                                    modLVAdd(ListView1, pfunLVBlue(g, 2, "3", False))
                                End If

                                g = pfunLVNewWHITEFiller(" ")
                                With g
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
                                modLVAdd(ListView1, g)

                                alIDindex.Add("Group")
                                alPass1Interest.Add("0.00")
                                alIDindex.Add("Group")
                                alPass1Interest.Add("0.00")

                            End If
                        End If
                        ' These per-group values are reset whether or not totals were displayed,
                        ' so the next group starts from zero.
                        dGroupRecognitionDiscounts = 0
                        dGroupRecognitionPremiums = 0
                        iExcludedRecordsCount = 0

                        ' Group(1) is used as the number of records added since the previous GROUP
                        ' row, so the last Group(1) entries of almRecords belong to this group.
                        If Group(1) > 0 Then
                            If almRecords.Count >= Group(1) Then
                                '   the array holds at least count items
                                For iRec As Integer = almRecords.Count - (CInt(Group(1))) To almRecords.Count - 1
                                    ' For example, with almRecords.Count = 10 and Group(1) = 4,
                                    ' records 6 to 9 are each unpacked into samRecord, given the
                                    ' column A text in field 41 and packed back in place; if fewer
                                    ' records exist than Group(1), none are tagged.
                                    modUnpack(almRecords(iRec))
                                    ' The raw column A text is stored here, not the cleaned form
                                    ' used for field 30.
                                    samRecord(41) = sTextArray(0)

                                    almRecords(iRec) = modPack()
                                Next
                            End If
                        End If
                        Dim x As Integer = 0
                        ' Every element of Group, index 0 included, is zeroed before
                        ' psubZeroTheGroupTotals clears the rest of the group state.
                        For x = 0 To UBound(Group)
                            Group(x) = 0
                        Next
                        psubZeroTheGroupTotals()
                        ' A GROUP row never yields a bond record; s is empty, so it is not counted
                        ' as an error either.
                        Return False
                    Catch

                    End Try

                End If
            End If

            ' Fewer than six columns (UBound below 5 means columns A to F are not all present)
            ' drops the row silently.
            If UBound(sTextArray) < 5 Then
                GoTo nextrow
            End If

            ' A row whose cells are all blank once the separators are removed is dropped silently.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                GoTo nextrow
            End If

            ' In multi-sheet imports the last column carries a marker such as "EFN/2/15": 2
            ' indexes alExcelFileNamesAndSheets, whose second cmChar field is the sheet name, and
            ' "15" becomes sWorksheetRow. Parse errors are ignored and leave both values blank.
            If bmOkayToImportMultipleWorksheets = True Then
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim iLast As Integer = UBound(sTextArray)
                        If iLast > 1 Then
                            Dim j() As String = Split(sTextArray(iLast), "/")
                            If j(0) = "EFN" Then
                                iLast = CInt(j(1))
                                Dim iRow As Integer = CInt(j(2))
                                sWorksheetRow = j(2)
                                j = Split(alExcelFileNamesAndSheets(iLast), cmChar)
                                sWorksheetName = j(1)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    'there is only one worksheet
                    sWorksheetName = sSingleWorksheetName
                    ' With a single sheet the row shown in errors is idorow with thousands
                    ' grouping, e.g. 1234 becomes "1,234".
                    sWorksheetRow = Format(idorow, "#,##0")
                End If
            End If
            '*******************************************************
            '	Set values for pricing sub
            '*******************************************************
            samRecord(21) = "360"
            ' Field 21 (year days) and field 20 (frequency) get defaults of 360 and 2 here, and
            ' columns G and H may override them below.
            samRecord(20) = "2"
            ' Field 30 is the bond ID: "Row n" when column A is blank, otherwise the cleaned text,
            ' optionally with the row number added, e.g. "ABC" on row 7 becomes "ABC [7]". It is
            ' checked for uniqueness and later gets "*" appended when the bond is closed.
            If Trim(sTextArray(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(sTextArray(0))
                If bAppendRowNumber = True Then
                    samRecord(30) &= " [" & Format(idorow, "#0") & "]"
                End If
            End If

            'is this a header row
            If bOKtoImportColumnHeaders AndAlso sTextArray(0) <> "" Then
                ' A header row must start with "RH-" in any case; sImportHeader keeps an
                ' upper-case "RH-" plus the rest as typed, e.g. "rh-Municipal" gives
                ' "RH-Municipal", and it persists so later bonds copy it into field 32.
                Dim sHeader As String
                sHeader = modfunRemoveExcelCharacters(sTextArray(0))
                If Len(sHeader) >= 3 Then
                    If UCase(sHeader.Substring(0, 3)) = "RH-" Then
                        'this is a header row to be imported
                        sImportHeader = UCase(sHeader.Substring(0, 3))
                        If Len(sHeader) > 3 Then
                            sImportHeader &= sHeader.Substring(3)
                        End If
                        ' The header adds one list row with 11 blank subitems and one entry each
                        ' to alIDindex, alReDoArray and alPass1Interest, keeping those lists in
                        ' step; if this throws, the row continues as an ordinary bond.
                        Try
                            lviRecord = pfunLVNewWHITEFiller(sImportHeader)
                            For x2 = 1 To 11
                                lviRecord.SubItems.Add(" ")
                            Next
                            modLVAdd(ListView1, lviRecord)
                            alIDindex.Add("RH")
                            alReDoArray.Add(sRow)
                            alPass1Interest.Add("0.00")
                            Return False
                        Catch

                        End Try

                    End If
                End If
            End If

            ' A blank column C (index 2) drops the row without an error; this is the value that
            ' column P falls back to as a begin date further down.
            Try
                'skip all records that do not have a purchase price
                If Trim(sTextArray(2)) = "" Then

                    Return False
                End If
            Catch

                Return False
            End Try
            'clear all fields that could possibly not be given a value later
            samRecord(1) = "0.00000"
            ' samRecord is shared and still holds the previous bond's values, so every field that
            ' later steps may leave unset is reset here; fields not listed keep whatever the array
            ' already held.
            samRecord(2) = "0.00"
            ' Field 6 starts as "Z"; the call price and issue cost steps below change it to "P" or
            ' "D".
            samRecord(6) = "Z"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""
            samRecord(24) = "0.00" 'optional stream of payments calculation 
            samRecord(25) = "0.00" 'optional stream of payments calculation 
            samRecord(26) = "0.00" 'optional stream of payments calculation
            samRecord(27) = "0.00" 'accumulation of original face when selling
            samRecord(28) = "0.00" 'accumulation of the amortized cost basis adjusted market fraction
            samRecord(29) = "0.00" 'accumulation of modified amortized cost basis adjusted for New Partial face sold
            samRecord(31) = "" 'SaleDate
            ' Every bond after an RH- header row carries that header text until another header row
            ' replaces it.
            samRecord(32) = sImportHeader '00 Tag associated with this bond
            samRecord(33) = "0.00" '01 Saved original accumulated amortized cost for graphing purposes past period 1 of first pass
            samRecord(34) = "0.00000" '02 Saved original accumulated amortized cost for graphing purposes past period 1 of first pass
            samRecord(36) = "0.00" 'gain or loss on the sale
            samRecord(37) = "" 'transaction number field 
            samRecord(38) = "0.00000" '01 First Place and only place for rate change storage
            samRecord(39) = "0.00000" '02 First place and only place for rate change storage
            samRecord(40) = "0.00000" '03 First place and only place for rate change storage
            samRecord(42) = "" '04 Amortized Cost Basis
            samRecord(43) = "" '05 To store Call Dates for Callable Bonds
            ' A call price of 100 means par, expressed as a percent of face.
            samRecord(44) = "100.00" '05 To store Call Price for Callable Bonds as a percent of face
            samRecord(45) = "0.00" '06 To store Purchased Interest
            samRecord(46) = "0.00" '07 To store Sale Proceeds Interest
            samRecord(47) = "0.00" '07 Lump Sum 
            samRecord(53) = "" 'OID issue date
            samRecord(54) = "0.00" 'OID Issue Price
            samRecord(55) = "0.00" 'FN) saved prior OID amortization balance used for Interest due calculations only
            samRecord(56) = "" ' Next coupon due date
            samRecord(57) = "" ' coupon frequency 0,1,2,3,4,6,12
            samRecord(58) = "0.00" 'any purchased interest not yet accumulated
            samRecord(59) = "" ' early sale or updated called date for the next stream
            samRecord(60) = "" ' reason for early sale or updated called price
            samRecord(61) = "" ' code when not to amortize
            samRecord(62) = "0.00" 'amortized cost basis dollar weighting for days calculation
            samRecord(63) = "" ' need for next coupon payment date
            samRecord(66) = ""

            ' Columns B to F are pushed into the form text boxes through ModInvokeDelegates, and
            ' pfuntesttextboxes later validates them; "%" is removed from columns E and F, so
            ' "5.25%" becomes "5.25".
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sTextArray(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sTextArray(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sTextArray(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sTextArray(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sTextArray(5).Replace("%", "")))
            ' An empty column F is filled with 0.00 when either issue cost flag is set; the
            ' following block does the same for acquisition costs.
            If Trim(TboxPayment.Text) = "" Then

                If bDoingIssueCosts = True Or bColumnFisIssueCosts = True Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                End If
            End If
            If Trim(TboxPayment.Text) = "" Then

                If bColumnFisAcquisitionCosts = True Then
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, "0.00")
                End If
            End If

            Dim sMyDescriptor As String
            sMyDescriptor = ""

            ' Column G (index 6) may override the year-day basis: blank, zero or non-numeric gives
            ' 360, and only 360, 365 or 366 are accepted, so "365" sets field 21 while "364" adds
            ' "Invalid YearDays:364".
            Dim iMyBasis As Double
            Dim i As Integer
            i = UBound(sTextArray)
            iMyBasis = 0
            If UBound(sTextArray) > 5 Then
                Try
                    iMyBasis = CDbl(sTextArray(6))
                    If iMyBasis = 0 Then
                        iMyBasis = 360
                    End If
                Catch ex As Exception
                    iMyBasis = 360
                End Try
                Select Case iMyBasis
                    Case 360, 365, 366
                        samRecord(21) = Format(iMyBasis, "#0")
                    Case Else
                        s &= "Invalid YearDays:" & sTextArray(6) & smFeed
                End Select
            End If

            ' With bUseYield, field 20 stays "2" unless column H (index 7) is exactly "1", "2" or
            ' "4"; any other value is ignored without an error. Without bUseYield, field 20 is
            ' always "12".
            Try
                If bUseYield Then
                    samRecord(20) = "2"
                    If UBound(sTextArray) > 6 Then
                        sMyDescriptor = Trim(sTextArray(7))
                        If sMyDescriptor = "1" Or sMyDescriptor = "2" Or sMyDescriptor = "4" Then
                            samRecord(20) = sMyDescriptor
                        End If
                    End If
                Else
                    'default to monthly payments of interest
                    samRecord(20) = "12"
                End If
            Catch ex As Exception
                s &= "Invalid payment frequency." & smFeed
            End Try


            ' "*" is reserved because closed bonds get it appended to field 30 further down.
            If InStr(samRecord(30), "*") > 0 Then
                s &= "An * is reserved for the system and not allowed in Column A description: " & samRecord(30) & smFeed
            End If
            ' pfuntesttextboxes runs only when nothing failed so far, and its result replaces the
            ' empty s.
            If s = "" Then
                s = pfuntesttextboxes()
            End If
            'test for the uniqueness of the ID/Description
            Dim iWhere As Integer = -1
            ' alIDNumbers keeps growing across calls, and IDs are compared as exact strings; the
            ' ID is added even if this row fails later, so a corrected copy of it further down the
            ' same import is reported as a duplicate. With the row number appended, "ABC [7]" and
            ' "ABC [9]" count as different IDs.
            If alIDNumbers.Count > 0 Then iWhere = alIDNumbers.IndexOf(samRecord(30))
            If iWhere < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else
                s &= "Column A ID/Description must be unique for each bond." & smFeed
                s &= "    If bonds are related, append ""-A"" or ""-2"" to the second." & smFeed
            End If
            '*******************************************************
            '	End Set values for pricing sub
            ' 	the text box variables are used in the
            '	pricing subroutine.
            '*******************************************************
            Dim sColLabelEarlySale As String = "Invalid column "
            ' sSaleDate carries the validated early sale date on to the call date comparison,
            ' field 31 and the closing status at the end; it is blank when missing or invalid.
            Dim sSaleDate As String = ""

            If s = "" Then
                If bmVALREREL53ColumnsAthruGonlyIsActive = False Then
                    ' ic + 1 is the zero-based column index of the sale date: 17 (column R)
                    ' normally, or 7 (column H) when VALREREL53 is active. The same number appears in
                    ' the error text.
                    Dim ic As Integer = 16
                    If bmVALREREL53IsActive = True Then
                        ic = 6
                    End If
                    ' UBound must exceed ic so that index ic + 1 exists; shorter rows simply have
                    ' no sale date.
                    If UBound(sTextArray) > ic Then
                        Try
                            If Trim(sTextArray(ic + 1)) <> "" Then
                                ' ModDataTestImportDate returns the converted date and reports
                                ' failure through the shared imError, which is copied and reset to
                                ' 0 so the next date test starts clean.
                                sSaleDate = ModDataTestImportDate(Trim(sTextArray(ic + 1)))
                                If imError <> 0 Then
                                    Dim sOK As Integer = imError
                                    imError = 0
                                    s &= sColLabelEarlySale & (ic + 1) & " Early Sale/Redeem date: " & sTextArray(ic + 1) & smFeed & "   " & modErrorMessage(sOK) & smFeed
                                    imError = 0
                                    sSaleDate = ""
                                Else
                                    ' A sale date equal to the begin date (field 3) is accepted,
                                    ' while one on or after the maturity date (field 22) is
                                    ' rejected; either error also blanks sSaleDate.
                                    If modDateYYYY(sSaleDate) < modDateYYYY(samRecord(3)) Then
                                        s &= sColLabelEarlySale & ic + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sSaleDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sSaleDate = ""
                                    ElseIf modDateYYYY(sSaleDate) >= modDateYYYY(samRecord(22)) Then
                                        s &= sColLabelEarlySale & ic + 1 & " Early Sale/Redeem date: " & ShowAnyDate(sSaleDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        sSaleDate = ""

                                    End If
                                End If
                            End If
                        Catch ex As Exception
                            ' An exception while reading the sale date only blanks it and adds no
                            ' message.
                            sSaleDate = ""
                        End Try
                    End If

                    ' With compound interest the compounding code comes from column M (index 12):
                    ' a blank becomes "NC", input is upper-cased, e.g. "qc" is stored as "QC" in
                    ' field 66, and a row too short to include column M is itself an error.
                    If bmBondsAreCompoundInterest = True Then
                        If UBound(sTextArray) > 11 Then
                            If Trim(sTextArray(12)) = "" Then
                                sTextArray(12) = "NC"
                            End If
                            Dim s12 As String = UCase(sTextArray(12))
                            Select Case s12
                                Case "NC", "QP", "QC", "MC", "MP", "YC", "YP"
                                    samRecord(66) = s12
                                Case Else
                                    s &= "Invalid column M, Interest Compounding Code: " & s12 & smFeed
                            End Select
                        Else
                            s &= "Insufficient number of columns were imported.  Must include column M, Interest Compounding Code." & smFeed
                        End If
                    End If
                    ' The convertible-bond fields are read from indices 19 and 20 normally and
                    ' from 8 and 9 with VALREREL53; short rows, and the columns-A-through-G mode,
                    ' pass blanks instead. Any text returned is an error.
                    If bmVALREREL53IsActive = False Then
                        If UBound(sTextArray) > 19 Then
                            s &= ModfunFASBConvertibleBondsTestField3738(sTextArray(19), sTextArray(20), samRecord(1))
                        Else
                            s &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If
                    Else
                        If UBound(sTextArray) > 8 Then
                            s &= ModfunFASBConvertibleBondsTestField3738(sTextArray(8), sTextArray(9), samRecord(1))
                        Else
                            s &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))
                        End If

                    End If
                Else

                    s &= ModfunFASBConvertibleBondsTestField3738("", "", samRecord(1))

                End If
            End If

            If s = "" Then
                If (bmVALREREL53ColumnsAthruGonlyIsActive = False) Then
                    ' The call date is read from index 21 (column V) normally and index 10 (column
                    ' K) with VALREREL53. The call price sits one column further right.
                    Dim ic As Integer = 20
                    ' When UBound is not above ic the row has no call date column and field 43
                    ' keeps the blank set above.
                    If bmVALREREL53IsActive = True Then
                        ic = 9
                    End If
                    If UBound(sTextArray) > ic Then
                        Dim sCallDate As String = ""
                        Try
                            If Trim(sTextArray(ic + 1)) <> "" Then
                                sCallDate = ModDataTestImportDate(Trim(sTextArray(ic + 1)))
                                If imError <> 0 Then
                                    Dim sOK As Integer = imError
                                    imError = 0

                                    s &= sColLabelEarlySale & (ic + 1) & " Call Date: " & sTextArray(ic + 1) & smFeed & "   " & modErrorMessage(sOK) & smFeed
                                    imError = 0
                                    sCallDate = ""
                                Else
                                    ' A call date must fall strictly after the begin date and
                                    ' strictly before maturity; unlike the sale date, a call date
                                    ' equal to the begin date is rejected.
                                    If modDateYYYY(sCallDate) <= modDateYYYY(samRecord(3)) Then
                                        s &= sColLabelEarlySale & ic + 1 & " Call Date: " & ShowAnyDate(sCallDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                        imError = 0
                                        sCallDate = ""
                                    ElseIf modDateYYYY(sCallDate) >= modDateYYYY(samRecord(22)) Then
                                        s &= sColLabelEarlySale & ic + 1 & " Call Date: " & ShowAnyDate(sCallDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smFeed
                                        imError = 0
                                        sCallDate = ""

                                    End If
                                    ' Both dates survive only if each passed its own checks;
                                    ' unless bACalledCallableBondRequiresASaleDate is set, the
                                    ' sale must come strictly before the call.
                                    If (sSaleDate <> "") And (sCallDate <> "") Then
                                        If bACalledCallableBondRequiresASaleDate = False Then
                                            If modDateYYYY(sSaleDate) >= modDateYYYY(sCallDate) Then
                                                s &= "Sale/Early Redeem date must be earlier than a Call Date." & smFeed
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Field 43 receives the validated call date, or a blank when the
                            ' column was empty or failed validation.
                            samRecord(43) = sCallDate

                        Catch ex As Exception
                            s &= (ic + 1) & " Call Date: " & sTextArray(ic + 1) & smFeed
                        End Try
                    End If

                    ' The call price is read only with cost basis on, issue costs off and no
                    ' errors so far, from index 22 (column W) normally or 11 (column L) with
                    ' VALREREL53.
                    If (bmUseCostBasis = True) Then
                        If bDoingIssueCosts = False Then
                            If s = "" Then
                                ic = 21
                                If bmVALREREL53IsActive = True Then
                                    ic = 10
                                End If
                                If UBound(sTextArray) > ic Then
                                    If (Trim(sTextArray(ic + 1)) <> "") Then
                                        Dim iCallPrice As Double = 100
                                        Try
                                            iCallPrice = CDbl(sTextArray(ic + 1))
                                            If iCallPrice < 0 Then
                                                s &= sColLabelEarlySale & (ic + 1) & " Call Price can not be negative: " & sTextArray(ic + 1) & smFeed
                                            End If
                                            If s = "" Then
                                                ' Prices under 200 are taken as a percent of face;
                                                ' larger ones are treated as dollars and converted,
                                                ' e.g. 102,500 on a face (field 2) of 100,000 stores
                                                ' "102.50000". A negative price is reported and not
                                                ' stored.
                                                If iCallPrice < 200 Then
                                                    samRecord(44) = Format(iCallPrice, "#.00000")
                                                Else
                                                    iCallPrice = iCallPrice / CDbl(samRecord(2)) * 100
                                                    samRecord(44) = Format(iCallPrice, "#.00000")
                                                End If
                                                ' Field 6 changes only while it is neither "P" nor
                                                ' "D": above par gives "D", below par gives "P", and
                                                ' exactly 100 leaves it alone, e.g. 98 sets "P".
                                                If iCallPrice <> 100 Then
                                                    Select Case samRecord(6)
                                                        Case "P", "D"
                                                            'nothing to do
                                                        Case Else
                                                            If iCallPrice > 100 Then
                                                                samRecord(6) = "D"
                                                            Else
                                                                If iCallPrice < 100 Then
                                                                    samRecord(6) = "P"
                                                                End If
                                                            End If

                                                    End Select
                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' Non-numeric call prices, and failures converting
                                            ' against field 2, end up here.
                                            s &= sColLabelEarlySale & (ic + 1) & " Call Price: " & sTextArray(ic + 1) & smFeed
                                        End Try
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                If s = "" Then
                    If bField45Active Then
                        ' The purchased-interest column index is configurable, so the test is >=
                        ' rather than >; the amount goes to field 45 and is copied to field 58 as
                        ' the part not yet accumulated. A negative value is stored but still
                        ' reported.
                        If UBound(sTextArray) >= ifield45Column Then
                            Try
                                If Trim(sTextArray(ifield45Column)) <> "" Then
                                    Dim iRate As Double = CDbl(sTextArray(ifield45Column))
                                    samRecord(45) = Format(iRate, "#,##0.00")
                                    samRecord(58) = samRecord(45)
                                    If iRate < 0 Then
                                        s &= "Purchased Interest" & sWasDate.Substring(6, 4) & " can not be negative: " & sTextArray(ifield45Column) & smFeed
                                    End If
                                End If
                            Catch
                                s &= "Invalid Purchased Interest: " & sTextArray(ifield45Column) & smFeed
                            End Try
                        End If
                    End If

                    ' Sale proceeds are stored in field 46 only when a valid sale date exists; a
                    ' non-zero amount also requires field 36 to be zero, and a value without a
                    ' sale date is an error.
                    If bField46Active Then
                        Try
                            If UBound(sTextArray) >= ifield46Column Then
                                Try
                                    If Trim(sTextArray(ifield46Column)) <> "" Then
                                        Dim iRate As Double = CDbl(sTextArray(ifield46Column))
                                        If sSaleDate <> "" Then
                                            samRecord(46) = Format(iRate, "#,##0.00")
                                            If iRate <> 0 Then
                                                If CDbl(samRecord(36)) <> 0 Then
                                                    s &= "A Sale Proceeds requires column GainOnSale to be blank." & smFeed
                                                End If
                                            End If
                                        Else
                                            s &= "A Sale Proceeds requires a Sale date " & smFeed
                                        End If
                                    End If
                                Catch
                                    s &= "Invalid Sale Proceeds: " & sTextArray(ifield46Column) & smFeed
                                End Try
                            End If
                        Catch
                        End Try
                    End If

                    If s = "" Then
                        If bField47Active Then
                            'not active
                        End If
                    End If
                End If
            End If

            '*******************************************************
            '   The OID issue date is col. P and
            '   the OID issue price is col. Q
            '*******************************************************

            If s = "" And bOIDcolumnisIssueCosts = True Then
                ' Columns P and Q (indices 15 and 16) are read only when bField45Active is set and
                ' the row reaches column Q.
                If bField45Active Then
                    If UBound(sTextArray) > 15 Then
                        If bOIDcolumnisIssueCosts = True Then
                            ' When column Q holds a positive or non-numeric amount and column P is
                            ' blank, column C is copied into P so that the date test below has a
                            ' value.
                            If Trim(sTextArray(16)) <> "" Then
                                Try
                                    If CDbl(sTextArray(16)) > 0 Then
                                        If Trim(sTextArray(15)) = "" Then
                                            sTextArray(15) = sTextArray(2) 'begin date
                                        End If
                                    End If
                                Catch
                                    If Trim(sTextArray(15)) = "" Then
                                        sTextArray(15) = sTextArray(2) 'begin date
                                    End If

                                End Try
                            End If
                        End If

                        ' The OID-specific messages, and the rule that the issue date may not be
                        ' after the begin date, apply only when bOIDcolumnisIssueCosts is False;
                        ' otherwise the column is labelled as a cost begin date.
                        If Trim(sTextArray(15)) <> "" Then
                            Dim sOIDdate As String = ModDataTestImportDate(Trim(sTextArray(15)))
                            If imError <> 0 Then
                                Dim sOK As Integer = imError
                                imError = 0
                                If bOIDcolumnisIssueCosts = False Then
                                    s &= sColLabelEarlySale & "P: OID IssueDate: " & sTextArray(15) & smFeed & "   " & modErrorMessage(sOK) & smFeed
                                Else
                                    s &= sColLabelEarlySale & "P: Cost Begin Date: " & sTextArray(15) & smFeed & "   " & modErrorMessage(sOK) & smFeed
                                End If
                                imError = 0
                                sOIDdate = ""
                            Else
                                If modDateYYYY(sOIDdate) > modDateYYYY(samRecord(3)) And bOIDcolumnisIssueCosts = False Then
                                    s &= sColLabelEarlySale & "P: OID IssueDate: " & ShowAnyDate(sOIDdate) & " must be earlier than or equal to Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sOIDdate = ""
                                End If
                            End If
                            ' Field 53 holds the validated date or a blank; a non-blank field 53
                            ' is what triggers the separate OID calculation pass further down.
                            samRecord(53) = sOIDdate
                            If Trim(samRecord(53)) <> "" Then
                                If UCase(samRecord(6)) = "D" Then
                                End If
                            End If
                            ' A column Q amount of zero or less, or a non-numeric one, is an
                            ' error. In issue cost mode the dollars are stored in field 54;
                            ' otherwise a value under 100 is a percent, 100 to 199 is rejected,
                            ' and 200 or more is dollars converted against face, e.g. 95,000 on
                            ' 100,000 gives "95.00000".
                            If s = "" Then
                                Dim dIss As Double = 0
                                Try
                                    dIss = CDbl(sTextArray(16))
                                Catch ex As Exception
                                    dIss = 0
                                End Try
                                If dIss <= 0 Then
                                    If bOIDcolumnisIssueCosts Then
                                        s &= sColLabelEarlySale & "Q: Invalid Issue Cost: " & sTextArray(16) & smFeed
                                    Else
                                        s &= sColLabelEarlySale & "Q: Invalid OID IssuePrice: " & sTextArray(16) & smFeed
                                    End If
                                Else
                                    If bOIDcolumnisIssueCosts Then
                                        samRecord(54) = Format(dIss, "#,##0.00")
                                    Else
                                        If dIss < 200 Then
                                            If dIss < 100 Then
                                                samRecord(54) = Format(dIss, "#0.00000")
                                            Else
                                                s &= sColLabelEarlySale & "Q: Invalid OID IssuePrice must be less than Par: " & sTextArray(16) & smFeed
                                            End If
                                        Else
                                            Try
                                                If dIss < CDbl(samRecord(2)) Then
                                                    samRecord(54) = Format(dIss / CDbl(samRecord(2)) * 100, "#0.00000")
                                                Else
                                                    s &= sColLabelEarlySale & "Q: Invalid OID IssuePrice must be less than Par: " & sTextArray(16) & smFeed
                                                End If
                                            Catch
                                                s &= sColLabelEarlySale & "Q: Invalid OID IssuePrice: " & sTextArray(16) & smFeed
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Outside issue cost mode, an issue price in column Q with no date in
                            ' column P is reported; the blank test on P uses the untrimmed text.
                            If bOIDcolumnisIssueCosts = False Then
                                If s = "" Then
                                    If UBound(sTextArray) > 15 Then
                                        If sTextArray(15) = "" Then
                                            If (Trim(sTextArray(16)) <> "") Then
                                                s &= sColLabelEarlySale & "P:  OID Issue Price value " & sTextArray(16) & " without an OID issue date: " & sTextArray(15) & smFeed
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            '*******************************************************
            '   make sure aanymore input amounts are valid
            '*******************************************************
            Dim sD As String = "ParDebit"
            ' sD and sC are the fixed last two account labels packed into field 13.
            Dim sC As String = "ParCredit"
            If s = "" Then
                ' Issue cost mode reads column O (index 14). Fields 4, 5, 6 and 8 are cleared, and
                ' face (field 2) is copied to fields 27 and 29 with field 28 at 100%, before the
                ' sign of the cost decides the adjustment.
                If bDoingIssueCosts = True Then
                    Dim iIssueCost As Double = 0
                    If UBound(sTextArray) > 13 Then
                        Try
                            If Trim(sTextArray(14)) <> "" Then iIssueCost = CDbl(Trim(sTextArray(14)))
                        Catch ex As Exception
                            iIssueCost = 0
                            s &= "Invalid Column O Issue Cost: " & sTextArray(14) & smFeed
                        End Try
                    End If
                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(8) = "0.00"
                    samRecord(27) = samRecord(2) 'original face
                    samRecord(28) = "100.00000"
                    samRecord(29) = samRecord(2) 'amortized cost basis
                    ' A positive cost makes the bond "P" and raises the basis, e.g. face 100,000
                    ' with cost 2,000 gives field 29 "102,000.00"; a negative cost makes it "D",
                    ' stores the absolute value in field 4 and lowers the basis by the same
                    ' amount.
                    If iIssueCost > 0 Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(iIssueCost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + iIssueCost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(iIssueCost, "#,##0.00")
                    End If

                    If iIssueCost < 0 Then
                        samRecord(6) = "D"
                        iIssueCost *= -1
                        samRecord(4) = Format(iIssueCost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - iIssueCost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(iIssueCost, "#,##0.00")
                    End If
                    ' Field 33 keeps the starting basis; when there is any cost, field 28 is
                    ' re-expressed as a percent of face, so the example above becomes "102.00000",
                    ' and a failed division falls back to 100.
                    samRecord(33) = samRecord(29)
                    If iIssueCost <> 0 Then
                        Try
                            samRecord(28) = Format(CDbl(samRecord(28)) / CDbl(samRecord(2)) * 100, "#0.00000")
                        Catch
                            samRecord(28) = "100.00000"
                        End Try
                    End If
                End If

                ' Without bUseYield the effective rate is computed from the current fields; a
                ' result below -9999 marks failure. Otherwise it is stored in field 16 and
                ' mirrored in field 34, and any message the rate routine left is moved into s.
                If Not bUseYield Then
                    'stated interest rate
                    dEIR = modfunFASBBondCalculateRate()
                    If dEIR < -9999 Then
                        s &= "Effective interest rate could not be calculated" & smFeed
                    Else
                        samRecord(16) = Format(dEIR, "#0.00000")
                        samRecord(34) = samRecord(16)
                    End If
                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                        s &= smRecalculatingCostBasisEIRerrormessage
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                End If

                If s = "" Then
                    ' Fields 9 and 10 default to premium/discount account labels, switch to issue
                    ' cost labels when column F holds issue costs, and to "is blank" placeholders
                    ' outside the business version; sColumnM starts as the begin date (field 3).
                    samRecord(9) = "Premium Discount Credit" '09
                    samRecord(10) = "Premium Discount Debit" '10
                    If bColumnFisIssueCosts = True Then
                        samRecord(9) = "Issue Cost Credit"
                        samRecord(10) = "Issue Cost Debit"
                    End If
                    Dim sColumnM = samRecord(3)
                    '*******************************************************
                    '    Column T  Premium/Disc Credit Account
                    '    Column U  Premium/Disc Debit Account
                    '*******************************************************
                    Dim sColumnO As String = "Issue Cost Credit Account"
                    Dim sColumnP As String = "Issue Cost Debit Account"
                    If bmVALREREL72BusinessVersion = False Then
                        sColumnO = "Column T value 1 is blank"
                        sColumnP = "Column T value 2 is blank"
                        samRecord(9) = "Column U value 1 is blank"
                        samRecord(10) = "Column U value 2 is blank"
                    End If


                    '   get next coupon due date, next coupon frequency, next coupon payment code and
                    '   coupon payment date and next coupon payment frequency to
                    '   accrue from date
                    '   moved up here for coupon payment frequency of 0
                    Dim sCouponFrequencyForMaturity As String = ""

                    If 1 = 0 Then
                        If bmVALREREL53IsActive = True Then
                            If bDoCouponAccruals = True Then
                                sColumnM = samRecord(3)
                                sD = "ParDebit"
                                sC = "ParCredit"
                                If UBound(sTextArray) >= 19 Then
                                    If Trim(sTextArray(17)) = "" Then
                                        sColumnM = samRecord(3)
                                        sCouponFrequencyForMaturity = ""
                                    Else
                                        sCouponFrequencyForMaturity = ""
                                        Select Case Trim(sTextArray(18))
                                            Case "0"
                                                sCouponFrequencyForMaturity = "0"
                                            Case "1"
                                                sCouponFrequencyForMaturity = "12"
                                            Case "2"
                                                sCouponFrequencyForMaturity = "6"
                                            Case "3" 'now becoming a zero
                                                sCouponFrequencyForMaturity = "4"
                                            Case "4"
                                                sCouponFrequencyForMaturity = "3"
                                            Case "6"
                                                sCouponFrequencyForMaturity = "2"
                                            Case "12"
                                                sCouponFrequencyForMaturity = "1"
                                            Case Else
                                                s &= "Invalid Column S Coupon Payment Frequency of 0,1,2,3,4,6,12.  Value= " & sTextArray(18) & smFeed
                                        End Select
                                        If s = "" Then
                                            sColumnM = UCase(sTextArray(17))
                                            If Len(sColumnM) > 2 Then
                                                If sColumnM.Substring(Len(sColumnM) - 1, 1) = "S" Then
                                                    samRecord(63) = "S"
                                                    sColumnM = Trim(sColumnM.Replace("S", ""))
                                                End If
                                            End If
                                            sColumnM = ModDataTestImportDate(sColumnM)
                                            If imError <> 0 Then
                                                Dim sOK2 As Integer = imError
                                                imError = 0
                                                s &= "Invalid Column R Coupon Payment Date: " & sTextArray(17) & smFeed & "   " & modErrorMessage(sOK2) & smFeed
                                                imError = 0
                                            Else
                                                If sCouponFrequencyForMaturity = "0" Then
                                                    If modDateYYYY(sColumnM) < modDateYYYY(samRecord(3)) Then
                                                        s &= "Column S Coupon Frequency = 0.  Column R Coupon Payment Date: " & sTextArray(17) & " is an Accrue from date and must be equal to or later than Begin Date of " & sTextArray(2) & "." & smFeed
                                                    End If
                                                Else
                                                    If modDateYYYY(sColumnM) <= modDateYYYY(samRecord(3)) Then
                                                        s &= "Column R Coupon Payment Date: " & sTextArray(17) & " must be later than Begin Date of " & sTextArray(2) & ".  Interest prior to Begin Date is Purchased Interest." & smFeed
                                                    End If
                                                    If s = "" Then
                                                        If sColumnM.Substring(3, 2) > "28" Then
                                                            Dim sTestMessageFromJune28thBug As String = pfunCheckFutureCouponDueDates(sColumnM, sCouponFrequencyForMaturity)
                                                            If sTestMessageFromJune28thBug <> "" Then
                                                                s &= "Column R Coupon Payment Date: " & sTextArray(17) & ".  " & sTestMessageFromJune28thBug
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                If (s = "") And (sCouponFrequencyForMaturity <> "") Then
                                                    samRecord(31) = sSaleDate
                                                    samRecord(57) = sCouponFrequencyForMaturity 'next coupon payment frequency
                                                    samRecord(56) = sColumnM 'next coupon payment due date
                                                    sColumnM = pfunModReportVALREREL72SetAccrueFromAndNextCouponNextDueDate(sParAmortizeThruDate)
                                                End If
                                            End If
                                        End If
                                    End If
                                    samRecord(57) = sCouponFrequencyForMaturity
                                    If (sCouponFrequencyForMaturity = "") Then
                                        If Trim(sTextArray(19)) = "" Then
                                            sTextArray(19) = "WARNING: Accrual = 0.00" & "/" & "WARNING: Accrual = 0.00"
                                        End If
                                    End If
                                    If Trim((sTextArray(19))) <> "" Then
                                        sColumnO = Trim((sTextArray(19)))
                                        sColumnP = ""
                                        If InStr(sColumnO, "/") > 0 Then
                                            Try

                                                Dim saSplit() As String = Split(sColumnO, "/")
                                                sColumnO = saSplit(0)
                                                If UBound(saSplit) > 0 Then
                                                    sColumnP = Trim(saSplit(1))
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    End If


                                    If UBound(sTextArray) > 19 Then
                                        If Trim(sTextArray(20)) <> "" Then
                                            Try
                                                samRecord(9) = Trim(sTextArray(20))

                                                If InStr(samRecord(9), "/") > 0 Then
                                                    Try

                                                        Dim saSplit() As String = Split(samRecord(9), "/")
                                                        samRecord(9) = saSplit(0)
                                                        If UBound(saSplit) > 0 Then
                                                            samRecord(10) = Trim(saSplit(1))
                                                        End If
                                                    Catch ex As Exception

                                                    End Try
                                                End If
                                            Catch ex As Exception

                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Column T (index 19) holds an account pair split on "/", e.g. "1200/4500"
                    ' gives sColumnO "1200" and sColumnP "4500"; only the first two parts are
                    ' used. These same indices were also passed to the convertible-bond test when
                    ' VALREREL53 is inactive.
                    If UBound(sTextArray) > 18 Then
                        If Trim(sTextArray(19)) <> "" Then
                            sColumnO = Trim((sTextArray(19)))
                            sColumnP = ""
                            If InStr(sColumnO, "/") > 0 Then
                                Try

                                    Dim saSplit() As String = Split(sColumnO, "/")
                                    sColumnO = saSplit(0)
                                    If UBound(saSplit) > 0 Then
                                        sColumnP = Trim(saSplit(1))
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If

                        ' Column U (index 20) fills fields 9 and 10 in the same way; a value
                        ' without "/" replaces field 9 only and leaves field 10 at its default.
                        If UBound(sTextArray) > 19 Then
                            If Trim(sTextArray(20)) <> "" Then
                                Try
                                    samRecord(9) = Trim(sTextArray(20))

                                    If InStr(samRecord(9), "/") > 0 Then
                                        Try

                                            Dim saSplit() As String = Split(samRecord(9), "/")
                                            samRecord(9) = saSplit(0)
                                            If UBound(saSplit) > 0 Then
                                                samRecord(10) = Trim(saSplit(1))
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    End If
                                Catch ex As Exception

                                End Try
                            End If
                        End If
                    End If

                    '12-01-2023
                    Dim sCouponDescriptor As String = ""
                    ' When rate changes are allowed, the change array is loaded for this row with
                    ' code "P" and then with code "R", both using iActualRow and alPastedArray;
                    ' any non-blank return is error text, and the second load runs only if the
                    ' first returned nothing.
                    If (s = "") Then
                        If ModFASBClients.bmCostBasisRateChangeOkay = True Then
                            sCouponDescriptor = ModFASBClients.modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                            If Trim(sCouponDescriptor) <> "" Then
                                s &= sCouponDescriptor 'bond has user input errors for the change array
                            End If
                        End If
                    End If
                    '12-01-2023
                    If (s = "") Then
                        If ModFASBClients.bmCostBasisRateChangeOkay = True Then
                            sCouponDescriptor = ""
                            sCouponDescriptor = ModFASBClients.modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                            If Trim(sCouponDescriptor) <> "" Then
                                s &= sCouponDescriptor 'bond has user input errors for the change array
                            End If

                        End If
                    End If

                    If s = "" Then
                        ' Field 13 joins the begin date, the two column T accounts and the fixed
                        ' Par labels, separated by smdot.
                        samRecord(13) = sColumnM & smdot & sColumnO & smdot & sColumnP & smdot & sD & smdot & sC
                        samRecord(31) = sSaleDate
                        Dim ialm As New ArrayList


                        Dim sInterestRate As String = ""

                        ' The OID pass packs the record, runs pfunCalculateOID, recomputes the
                        ' rate and runs a payment stream with graph accumulation off (unless in
                        ' issue cost mode). It then restores the packed record, so only fields 55
                        ' and 49 and the dOID and issue cost totals survive from this pass.
                        If (s = "") And (Trim(samRecord(53)) <> "") Then
                            Dim sSave As String = modPack()
                            Dim sOIDamortizationAfterFirstperiod As String = "0.00"
                            s = ""
                            s &= pfunCalculateOID()
                            If s = "" Then
                                dEIR = modfunFASBBondCalculateRate()
                                If dEIR < -9999 Then
                                    s &= "Effective interest rate could not be calculated" & smFeed
                                Else
                                    samRecord(16) = Format(dEIR, "#0.00000")
                                    samRecord(34) = samRecord(16)
                                    sInterestRate = samRecord(16)
                                End If
                                If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                    s &= smRecalculatingCostBasisEIRerrormessage 'bond has user input errors for the change array
                                    smRecalculatingCostBasisEIRerrormessage = ""
                                End If

                                If s = "" Then
                                    ' The graph accumulation flag is saved and restored so that
                                    ' the OID run does not leave it changed for the main run
                                    ' below.
                                    Dim bAccumulateData As Boolean = bmGraphAccumulateData
                                    If bOIDcolumnisIssueCosts = False Then
                                        bmGraphAccumulateData = False
                                    End If
                                    bmIncludeCalendarGraphInterest = False
                                    ialm = modfunFASBConvertibleBondPaymentStreamCyleVia(bUseYield, sCalcDate, sSaleDate)
                                    bmIncludeCalendarGraphInterest = False
                                    If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                        s &= smRecalculatingCostBasisEIRerrormessage 'bond has user input errors for the change array
                                        smRecalculatingCostBasisEIRerrormessage = ""
                                    End If
                                    bmGraphAccumulateData = bAccumulateData

                                End If
                                If s = "" Then
                                    ' Fields 24 to 26 of the OID run are read before modUnpack
                                    ' restores the saved record, because restoring overwrites
                                    ' them.
                                    sOIDamortizationAfterFirstperiod = samRecord(24)
                                    dOIDaccumulated = CDbl(samRecord(25)) 'optional stream of payments calculation 
                                    dOIDthisperiod = CDbl(sOIDamortizationAfterFirstperiod)
                                    If bOIDcolumnisIssueCosts Then
                                        dIssueCostBalance = CDbl(samRecord(26)) 'optional stream of payments calculation 
                                    End If

                                End If
                            End If
                            modUnpack(sSave)
                            samRecord(55) = sOIDamortizationAfterFirstperiod 'First Balance for the OID bond
                            samRecord(49) = sInterestRate
                        End If

                        If s = "" Then
                            ' The main stream run returns an ArrayList of cmChar-delimited lines;
                            ' index 0 is the line date, index 2 the coupon interest, and indices
                            ' 20 to 22 are summed on the second pass.
                            ialm = modfunFASBConvertibleBondPaymentStreamCyleVia(bUseYield, sCalcDate, sSaleDate)
                            If Trim(smRecalculatingCostBasisEIRerrormessage) <> "" Then
                                s &= smRecalculatingCostBasisEIRerrormessage 'bond has user input errors for the change array
                                smRecalculatingCostBasisEIRerrormessage = ""
                            End If
                        End If
                        If s = "" Then
                            Try
                                ' On the first pass, coupon interest is read from the last stream
                                ' line into dMyCouponInterest and field 45.
                                dMyCouponInterest = 0 'accumulated coupon interest to this date
                                If ialm.Count > 0 Then
                                    Dim saLiness() As String = Split(ialm(ialm.Count - 1), cmChar)
                                    If bThisIsSecondPass = False Then
                                        dMyCouponInterest = CDbl(saLiness(2))
                                        samRecord(45) = Format(dMyCouponInterest, "#,##0.00") 'purchased interest get put into the at Cost column
                                    Else
                                        'puts the coupon interest into the purchased interest column
                                        Dim iss As Double = 0
                                        Dim iam As Double = 0
                                        Dim itb As Double = 0
                                        ' On the second pass, lines dated from sWasDate through
                                        ' sCalcDate are summed: coupon interest into field 45 and
                                        ' indices 20 to 22 into fields 24 to 26. The loop stops at
                                        ' the first line dated after sCalcDate, so lines are taken
                                        ' in list order, and it reuses i.
                                        For i = 0 To ialm.Count - 1
                                            saLiness = Split(ialm(i), cmChar)
                                            If modDateYYMM(saLiness(0)) >= modDateYYMM(sWasDate) Then
                                                If modDateYYMM(saLiness(0)) > modDateYYMM(sCalcDate) Then Exit For
                                                dMyCouponInterest += CDec(saLiness(2))
                                                iss += CDbl(saLiness(20))
                                                iam += CDbl(saLiness(21))
                                                itb += CDbl(saLiness(22))
                                            End If
                                        Next
                                        samRecord(45) = Format(dMyCouponInterest, "#,##0.00") 'purchased interest get put into the at Cost column
                                        samRecord(24) = Format(iss, "#,##0.00") 'Expense) Amortization)
                                        samRecord(25) = Format(iam, "#,##0.00") 'Expense) Amortization)
                                        samRecord(26) = Format(itb, "#,##0.00") 'Expense) Amortization)
                                    End If


                                End If


                            Catch

                            End Try

                            Dim bEarlyRedeemOrCalledWasDone As Boolean = False 'trigger for when a criteria is met for early redeem call or mature

                            'if earlyredem date goes less than or equal to calc date
                            If sSaleDate <> "" Then
                                If modDateYYMM(sSaleDate) <= modDateYYMM(sCalcDate) Then
                                    bEarlyRedeemOrCalledWasDone = True
                                    bEarlyRedeemOrCalledWasDone = True
                                    samRecord(59) = sSaleDate
                                    samRecord(60) = "Early redemption"
                                End If
                            End If
                            If bEarlyRedeemOrCalledWasDone = False Then
                                'if call date is on or before the calc date
                                If samRecord(43) <> "" Then
                                    If modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                        If bACalledCallableBondRequiresASaleDate = False Then
                                            bEarlyRedeemOrCalledWasDone = True
                                            samRecord(59) = samRecord(43)
                                            samRecord(60) = "Called"
                                        End If
                                    End If
                                End If
                            Else
                                ' When a status date already exists and equals the call date, its
                                ' reason is relabelled "Called".
                                If samRecord(59) <> "" And samRecord(43) <> "" Then
                                    If samRecord(59) = samRecord(43) Then
                                        samRecord(60) = "Called"
                                    End If
                                End If
                            End If

                            'matured shave balance or early redeem bond
                            If bEarlyRedeemOrCalledWasDone Then
                                '   Don't change the early sale or called trigger to matured
                            Else
                                ' Maturity is checked only if no sale or call applied, and only
                                ' when no paid-off date is set.
                                If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then
                                    If smVALREREL72BondWasPaidOffDate = "" Then
                                        bEarlyRedeemOrCalledWasDone = True
                                        samRecord(59) = samRecord(22)
                                        samRecord(60) = "Matured"
                                    End If
                                End If
                            End If
                            ' With field 42 at zero and no paid-off date, a bond that still has no
                            ' status is closed at the calc date as "Par is zero".
                            If CDbl(samRecord(42)) = 0 Then
                                If smVALREREL72BondWasPaidOffDate = "" Then
                                    If samRecord(59) = "" Then 'if nothing has been set up for the bond as a stream of payments
                                        '*******************************************************
                                        'This should never happen.   It is here for now
                                        'as a bug trap for possibly future VALREREL changes
                                        '*******************************************************
                                        samRecord(59) = sCalcDate
                                        bEarlyRedeemOrCalledWasDone = True
                                        samRecord(60) = "Par is zero"
                                    End If
                                Else
                                    ' With a paid-off date, "Paid Off" replaces an existing status
                                    ' only if it is earlier than that status date; with no status,
                                    ' it applies once it is on or before the calc date.
                                    Dim bOkaytopord As Boolean = False
                                    If samRecord(59) <> "" Then
                                        If modDateYYMM(smVALREREL72BondWasPaidOffDate) < modDateYYMM(samRecord(59)) Then
                                            bOkaytopord = True
                                        End If
                                    Else

                                        If modDateYYMM(smVALREREL72BondWasPaidOffDate) <= modDateYYMM(sCalcDate) Then
                                            bOkaytopord = True
                                        End If

                                    End If
                                    If bOkaytopord = True Then
                                        bEarlyRedeemOrCalledWasDone = True
                                        samRecord(59) = smVALREREL72BondWasPaidOffDate
                                        samRecord(60) = "Paid Off"
                                    End If

                                End If
                            End If
                            ' Each closed bond increments iMatured, gets "*" appended to its ID
                            ' and has field 42 zeroed; field 29 is zeroed too unless
                            ' bmBondTakeFinalBalanceIfSold is set.
                            If bEarlyRedeemOrCalledWasDone = True Then
                                iMatured += 1
                                samRecord(30) &= "*"
                                samRecord(42) = "0.00" 'amortized cost basis set to zero
                                If bmBondTakeFinalBalanceIfSold = False Then
                                    samRecord(29) = "0.00" 'amortized cost basis adjusted by New Partial Face Sold
                                End If
                            End If

                            ' Dollar-weighted days use field 42, which is already zero for closed
                            ' bonds, together with the calc, maturity, call and status dates; the
                            ' result goes to field 68 and into the form-wide total.
                            Dim dDollarWeightedDaysToMaturity As Double = pfunGetDollarWeightedDaysToMaturity(CDbl(samRecord(42)), sCalcDate, samRecord(22), samRecord(43), samRecord(59))
                            samRecord(68) = Format(dDollarWeightedDaysToMaturity, "#,##0.00")

                            dDollarWeightedRemainingTermInDays += dDollarWeightedDaysToMaturity
                            ' The packed record is appended, and its index is added to alIDindex
                            ' as text, alongside the "RH" and "Group" markers that other rows put
                            ' there.
                            almRecords.Add(modPack()) 'catalog all input, this is a unique input line
                            alIDindex.Add(CStr(almRecords.Count - 1))
                            bDoItHasData = True
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' An unexpected exception becomes this row's error text and cancels the record flag.
            s &= ex.ToString & smFeed
            bDoItHasData = False
        End Try

nextrow:

        If bAddItemToListview Then
            qsubDoing(False, "")
        End If

        Dim labelPar As String = samRecord(3) & "  -  " & samRecord(22)

        ' Errors are written only when idorow is positive: a single sheet is identified by row
        ' number, multiple sheets by column A text, sheet name and sheet row. The row then counts
        ' once in iAmImportErrorCount, however many messages it produced.
        If (s <> "") And (idorow > 0) Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                sRTB2 &= cmRed & cmBold & "ERROR for the bond on Row " & idorow & smFeed
            Else

                sRTB2 &= cmRed & cmBold & "ERROR for: " & sTextArray(0) & smFeed
                'put worksheet into the error message if we are appending worksheets
                If sRTB2 <> "" Then
                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed

                End If
            End If
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try

                    Dim caretPosition As Integer = CInt(TboxCopyRow.Text)
                Catch

                End Try
            End If
            sRTB2 &= s
            'bad input copy/pasted out of excel selected rows and columns
            bDoItHasData = False
            iAmImportErrorCount += 1
        End If
        ' The shared rate message is cleared on every exit path so that it never leaks into the
        ' next row.
        smRecalculatingCostBasisEIRerrormessage = ""
        Return bDoItHasData
    End Function

End Class
