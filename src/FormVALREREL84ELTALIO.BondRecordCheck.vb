' Validates one cmChar-delimited row of a pasted bond or loan sheet and, when every check passes,
' packs it through modPack into almRecords and records its index in alIDindex. A group title row
' closes the current group by writing its title into field 41 of the group's last Group(1)
' records. Rows whose column A starts "#" or "!" are passed over here, because
' modfunVALREREL80TestForRateMerchantRenewalRows reads them as followers of the record above.
' Column values go into the screen text boxes, pfuntesttextboxes reports on them, and samRecord is
' then refined stage by stage, each stage running only while the error text smNotes is still
' empty. For ELTALIO rows outside VALREREL82, the record's own investor entry and one entry per
' investor portion (built by pfunModVALREREL84GetInvestorPortions) go to alVALREREL80InvestorSam.
' Errors are appended to sRTB2 under a row or sheet heading, and each call depends on shared state
' left by earlier calls, such as the records a group title stamps.
Partial Public Class FormVALREREL84ELTALIO

    Inherits MasterForm
    ''' <summary>
    ''' Returns True only when the row was packed and added to almRecords. idorow is the sheet row
    ''' used in messages, sRow the raw row and iActualRow the position handed to the follower-row
    ''' scan. On the master sheet exactly one of them is shifted by seven. A zero iActualRow becomes
    ''' 7; otherwise idorow grows by 7, so with idorow 3 and iActualRow 2 errors quote row 10.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String, ByVal iActualRow As Integer) As Boolean
        If bImportFileIsEltaLioMasterSheet = True Then
            If iActualRow = 0 Then
                iActualRow = 7
            Else
                idorow = idorow + 7
            End If
        End If

        ' The row number printed in error headings. For ELTALIO it is replaced by column K on the
        ' master sheet, or set to -1 when column K is blank or invalid or when the file is not the
        ' master sheet. A value of -1 switches the heading to the "ERROR for: ID" form. Other
        ' clients keep the shifted idorow.
        Dim iEltaLioRowHasAnExtraLine As Integer = idorow

        ' Becomes True only after the record is packed and added. It is forced back to False
        ' whenever smNotes is non-empty at the display step, and it is the value returned.
        Dim bSaveRecord As Boolean = False
        'True when a record is to be added to the array
        Dim bClearGroupTotals As Boolean = False
        ' Every error found for this row is appended here with smFeed. Each later stage tests for
        ' an empty value, so the first failing stage stops the stages after it. The text is also
        ' what decides whether the row is reported.
        Dim smNotes As String = ""

        ' These shared values belong to the previous row and are reset before any return path. The
        ' ReDim gives indexes 0 to 5, and pfunModVALREREL84GetInvestorPortions fills slots 1 to 5.
        dMyCouponInterest = 0
        ReDim dEltaLioParticipantPercentages(5)
        bIAmAGroupRow = False 'Default, it is checked below
        smRecalculatingCostBasisEIRerrormessage = ""
        'USE to CREATE AN ERROR on the SPECIFIC WORKSHEET  samRecord(41) = when the screen does not contain some value
        sWorksheetName = ""
        sWorksheetRow = ""

        ' The declared size does not matter, because Split replaces the array. A row with no
        ' cmChar yields a single element, which the UBound tests below turn away.
        Dim sValues(2) As String
        Try
            '--------------------------------------------------------
            '--------------------------------------------------------
            '-------------        getting the values   ---------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            sValues = Split(sRow, cmChar, -1, CompareMethod.Text)

            ' Cleared per row because field 41 is where a later group title writes its name into
            ' records already added.
            samRecord(41) = "" 'USED to CREATE AN ERROR on the SPECIFIC WORKSHEET when the screen does not contain some value

            ' Upper-cased so the "GROUP" test matches any case. The same text is later scanned for
            ' smdiamond characters to choose the fee column.
            Dim sTempIDNumber As String = UCase(modfunRemoveExcelCharacters(sValues(0)))
            'CHECK FOR GROUP TITLES   -------------------------------------------

            If Len(sTempIDNumber) > 0 AndAlso (sTempIDNumber.Substring(0, 1) = "#" Or sTempIDNumber.Substring(0, 1) = "!") Then
                ' Rate-change ("#") and renewal ("!") rows are read by the follower scan of the
                ' record above them. Here they reach the display step with no error and return
                ' False.
                GoTo JUST_DISPLAY_ONLY
            ElseIf Len(sTempIDNumber) > 4 AndAlso sTempIDNumber.Substring(0, 5) = "GROUP" Then
                bIAmAGroupRow = True

                'CHECK FOR GROUP PROCESSING
                If Group(1) = 0 Then
                    ' No records are open in the current group, so a title with nothing to close
                    ' is neither stored nor reported.
                    pfunIsSamRecordOkayForBonds = False
                    Exit Function
                Else
                    Try
                        ' Totals are shown only when the group holds more records than were
                        ' excluded. Example: 4 records with 4 excluded show nothing.
                        If Group(1) - iExcludedRecordsCount > 0 Then
                            Try
                                psubDisplayGroupTotals(sValues(0), sRow)
                            Catch ex As Exception
                                ' A failure while showing totals is discarded so that the group is
                                ' still closed below.
                                ex.ToString()
                            End Try
                        End If


                        iExcludedRecordsCount = 0
                        Dim ii As Integer

                        '--------------------------------
                        'RE-DO to clear group values of current block of deleted rows

                        'need to back up
                        'make sure it is less than existing count
                        If Group(1) > 0 Then
                            ' Stamps the group title into field 41 of the group's records, which
                            ' are the last Group(1) entries of almRecords. With 8 records and
                            ' Group(1) = 3, indexes 5 to 7 are unpacked into samRecord, stamped
                            ' and repacked. The Count test keeps the start index from going
                            ' negative.
                            If almRecords.Count >= Group(1) Then
                                For ii = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                    modUnpack(almRecords(ii))
                                    samRecord(41) = sValues(0)
                                    almRecords(ii) = modPack()
                                Next
                            End If
                        End If
                        'reset for each group
                        For ii = 0 To UBound(Group)
                            ' Every group counter is zeroed along with the running totals, so the
                            ' next row starts a new group.
                            Group(ii) = 0
                        Next
                        psubZeroTheGroupTotals()

                        ' A title row is never stored as a record itself.
                        pfunIsSamRecordOkayForBonds = False
                        Exit Function
                    Catch
                    End Try


                End If
            End If


            'first test just basics
            If UBound(sValues) < 5 Then
                ' A row with fewer than six columns (A to F) is shown without an error and not
                ' stored. The same holds for a row that is blank apart from separators.
                GoTo JUST_DISPLAY_ONLY
            ElseIf Trim(sRow.Replace(cmChar, "")) = "" Then
                GoTo JUST_DISPLAY_ONLY
            End If

            'EltaLio BONDS upload file format
            'A ID 0
            'B FaceValue 1
            'C Term 2
            'D Base income 3
            'E Participation rate 4
            'F Proceeds 5
            'G basis 6
            'H frequency 7
            'I 
            'J Accrue From 8
            'K 
            'L AccrualCredit 9
            'M AccrualDebit 10

            'N Index rate name 11
            'O Original rate plus index rates from index file 12
            'P Fee - commission 13

            Dim dFaceValueInSheet As Double = 0
            ' Column F, taken before participation scaling, so it keeps the full sheet amount. It
            ' later becomes the gross proceeds of the investor entries, and stays 0 when the cell
            ' is not numeric.
            Try
                dFaceValueInSheet = sValues(5)
            Catch ex1 As Exception

            End Try


            'EltaLio has a GroupID in column J to indicate they are part of the same fractional loan

            Try
                ' Column B before participation scaling. It is passed as the face value that
                ' pfunModVALREREL84GetInvestorPortions scales per investor.
                dEltaLioIncomingFaceValueActual = sValues(1)
            Catch ex1 As Exception

            End Try

            'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            'TEST FOR ELTALIO
            'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            If sFASBClientCode = "ELTALIO" Then
                ' Column K, read here before columns J to N are blanked further down, supplies the
                ' row number for ELTALIO master-sheet messages. A non-numeric value falls back to
                ' -1.
                If bImportFileIsEltaLioMasterSheet = True Then
                    If UBound(sValues) > 9 Then
                        If Trim(sValues(10)) <> "" Then
                            Try
                                iEltaLioRowHasAnExtraLine = sValues(10)
                                'dont need to adjust  because already took this into consideration
                            Catch ex As Exception
                                iEltaLioRowHasAnExtraLine = -1
                            End Try
                        Else
                            iEltaLioRowHasAnExtraLine = -1

                        End If
                    End If
                Else

                    iEltaLioRowHasAnExtraLine = -1
                End If


                ' Zero means no participation is applied, both here and in the commission and
                ' investor steps further on.
                dEltaLioParticipation = 0
                Try
                    If UBound(sValues) > 3 Then
                        If Trim(sValues(4)) <> "" Then
                            ' The percent sign is dropped, so "25%" and "25" both give 25.
                            dEltaLioParticipation = sValues(4).Replace("%", "")
                            If dEltaLioParticipation > 100 Or dEltaLioParticipation < 0 Then
                                smNotes &= "Column E " & "Participation rate must range from 0 to 100: " & sValues(4) & smFeed
                            ElseIf dEltaLioParticipation <> 0 Then
                                ' Stored as a fraction. With 25, a face of 100,000 becomes
                                ' "25,000.00" and proceeds of 98,000 become "24,500.00". These
                                ' scaled strings are what the text boxes and the master-sheet
                                ' proceeds total receive.
                                dEltaLioParticipation = dEltaLioParticipation / 100

                                'THIS RIGHT?????
                                Try
                                    Dim h As Double = sValues(1)
                                    sValues(1) = Format(h * dEltaLioParticipation, "#,##0.00")

                                    h = sValues(5)
                                    sValues(5) = Format(h * dEltaLioParticipation, "#,##0.00")
                                Catch ex As Exception
                                    smNotes &= "Column E " & "Participation rate =: " & sValues(4) & " but invalid Face Value or Proceeds." & smFeed
                                End Try

                            End If
                        End If

                    End If
                Catch
                    ' Reached when column E is not numeric. A value outside 0 to 100 is reported
                    ' above without scaling.
                    smNotes &= "Column E " & "Invalid Participation rate: " & sValues(4) & smFeed
                End Try
            End If

            'cccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            'MULTIPLE WORKSHEETS check for filename and sheetname
            'cccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            If bmOkayToImportMultipleWorksheets = True Then

                ' With several workbooks or sheets, the last column carries a tag "EFN/index/row".
                ' The index picks an entry of alExcelFileNamesAndSheets whose second cmChar field
                ' is the sheet name. A missing or malformed tag leaves the sheet name and row
                ' blank, because the catch is empty.
                If alExcelFileNamesAndSheets.Count > 1 Then
                    Try
                        Dim j As Integer = UBound(sValues)
                        If j > 1 Then
                            Dim sText() As String = Split(sValues(j), "/", -1, CompareMethod.Text)
                            If sText(0) = "EFN" Then
                                j = sText(1)
                                Dim k As Integer = sText(2)
                                sWorksheetRow = sText(2)
                                sText = Split(alExcelFileNamesAndSheets(j), cmChar, -1, CompareMethod.Text)
                                sWorksheetName = sText(1)
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Else
                    ' A single sheet needs no tag: its name is fixed and the row is idorow
                    ' formatted with thousands separators.
                    sWorksheetName = sSingleWorksheetName
                    sWorksheetRow = Format(idorow, "#,##0")

                End If
            End If


            'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            'samRECORD 
            'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc

            'START FILLING IN THE RECORD 
            samRecord(21) = "360" 'dnoteyearbasisdays
            ' The frequency set here is always replaced in the frequency step below, which uses
            ' column H or 12 depending on bUseYield.
            samRecord(20) = "2" 'inumberDaysInPaymentFrequency

            'override the frequency to 2 because their excels are set for this most times but do not have correct choice

            'use the VALREREL10 option and let the user pick the index name
            ' VALREREL10 RetainRenewedLoanNumber number is retained for the renewal(s) and ImportRenewalsAsNewLoans are imported as new loans

            'samRecord(  0)	"ID Brrower and Comments" string 
            If Trim(sValues(0)) = "" Then
                ' A blank ID becomes "Row n", so the uniqueness test below still has a value to
                ' compare.
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = modfunRemoveExcelCharacters(sValues(0))
            End If

            'samRecord(  1)	"Rate No par"			 String
            'samRecord(  2')	Principal						String
            'samRecord(  3)	InceptionDate			String 

            ' added May 18, 2023
            Try
                ' A blank column C (term) rejects the row with a direct return. This skips the
                ' display section, so no message is written, the error count is unchanged and the
                ' end-of-row resets do not run.
                If Trim(sValues(2)) = "" Then
                    Return False
                End If

            Catch
                Return False
            End Try

            'samRecord(  6)	RateCode					As String
            'samRecord( 16)	Advance rate 2		Single
            'samRecord( 15)	Advance rate				Single

            'samRecord(31)	DatePaidOff				String
            'samRecord(22)	Maturity date					String
            'samRecord(24)	dAmortIncomeThisMonth		double 
            'samRecord(25)	dTotalAmountPaidIntoLoan		As Double
            'samRecord(26)	dTotalAmountPaidOutToBorrower		As Double	
            'samRecord(27)	dAccretionIncomeThisMonth		As Double
            'samRecord(28)	dDeferredIncomeBOM	AND EOM		As Double
            'samRecord(29)	dDeferredIncomeLeftAfterCurrentMonth	As Double	
            'samRecord(40)		Manual miscellaneous value not derived from actual formulas
            'samRecord(39)	AccretedCostBasis	
            'samRecord(43)	The safe date in case full data but SPECIAL case not written off due to mishandled sold loan information

            'samRecord(  4)	FV					As Double
            'samRecord(  5)	Proceeds					As Double
            'samRecord(  9)	FeeGL					As String
            'samRecord( 10)	Fee offset gl				As String
            'samRecord( 13)	Accrual credit			As String
            'samRecord( 33)	AccruedinterestatCost	As String
            'samRecord( 34)	LastCalculatedAmountOfDeferredIncome	As Double
            'samRecord( 36)	LastCalculatedAmountOfAccruedInterest		As Double
            'samRecord( 37)	Reversal source row number			As String ' This is put in by a special utility

            'samRecord(  7)	PP ------ NOT SAVED & NOT USED. When importing Finacle xls: "PP" = PPPPPP used to identify “hashed” rows. 
            'samRecord(  8)	PD ------ NOT SAVED & NOT USED. When importing Finacle xls: "PD" = POS+DISCHARGE used to skip processing “discharged” paydowns = it will be imported
            'samRecord( 11)	Begin Business Date		As Date		Returned from pfunModVALREREL84GetBeginDate
            'samRecord( 12) ------ NOT SAVED & NOT USED. When importing Finacle xls:   
            'samRecord( 14)	AmortIncomeGL	
            'samRecord( 17)	Rate code used when Calculating 				CalculateCostBasis		As String
            'samRecord( 18)	History date			As String				Calculating 	
            'samRecord( 19)	Payment date			As String				Calculating 	
            'samRecord( 23)	Purchase date			As String				Calculating 	
            'samRecord( 30)	RecordType				As String
            'samRecord( 32)	ImportFilename 			As String		
            'samRecord( 38)	bReversaldonotmodify		As Boolean
            'samRecord( 41)	Note				As string
            'samRecord( 42)	On-line comment entered change the record (ENTER) and the comment icon is the row changes to YELLOW
            'samRecord( 44)	SummaryRecord				As Double
            'samRecord( 45)	WasBookedAsAWriteoff		As Double
            'samRecord( 46)	SoldAsAWriteoff				As Double
            'samRecord( 47)	CreditPreviouslyWrittenOffLoans		As Double
            'samRecord( 49)	OrigBasis					As Double	
            'samRecord( 50)	BondMerchantRwNum				As String
            'samRecord( 51)	DateFormerCostBasis					As Double	
            'samRecord( 52)	pass-through coupon			As Double
            'samRecord( 57)	row on excel					As Integer
            'samRecord( 58)	tab on excel					As Integer
            samRecord(1) = "0.00000"
            ' Every default below is rewritten for each row because samRecord is shared. Without
            ' them, values left by the previous row or by a group title would carry into this
            ' record.
            samRecord(2) = "0.00"
            samRecord(6) = "Z"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            ' Replaces the 360 set above, so 366 is the year basis when column G is absent.
            samRecord(21) = "366"
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = ""
            ' The import header, not this row, fills field 32, so every record from one import
            ' shares it.
            samRecord(32) = sImportHeader
            samRecord(33) = "0.00"
            samRecord(34) = "0.00000"
            samRecord(36) = "0.00"
            samRecord(37) = ""
            samRecord(38) = "0.00000"
            samRecord(39) = "0.00000"
            samRecord(40) = "0.00000"
            samRecord(42) = ""
            samRecord(43) = ""
            ' Field 44 starts at 100.00 for every new record.
            samRecord(44) = "100.00"
            samRecord(45) = "0.00"
            samRecord(46) = "0.00"
            samRecord(47) = "0.00"
            samRecord(48) = ""
            samRecord(49) = "0.00000"
            samRecord(50) = ""
            samRecord(51) = ""
            samRecord(52) = ""
            samRecord(57) = "0"
            samRecord(58) = "0"
            ' Field 70 is cleared here and set at the end to the reporting row number.
            samRecord(70) = ""

            ' The column values go into the text boxes checked by pfuntesttextboxes: B face, C
            ' term, D income, E rate, F proceeds. B and F may already be scaled by participation.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sValues(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sValues(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sValues(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sValues(4).Replace("%", "")))
            If bmVALREREL80isVALREREL82 = False Then
                ' Outside VALREREL82 the rate box is forced to zero, so column E, the participation
                ' rate, is never taken as a note rate.
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, "0.00000")
            End If
            ' The percent sign is removed so that a proceeds cell typed as a percentage still
            ' reaches the box as a number.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sValues(5).Replace("%", "")))
            '08/09/22 ticket #743 - DEFERRAL FEES
            Try
                ' The proceeds as read back from the box, 0 when it is not numeric. The base fee
                ' case subtracts it from the face value.
                dTrackOriginalAndNewProceeds = CDbl(TboxPayment.Text)
            Catch ex As Exception
                dTrackOriginalAndNewProceeds = 0
            End Try

            Try
                Dim dFaceValueInTextBox As Double = 0
                Try
                    ' A face value that cannot be read stays 0, which leads to the "Invalid Column
                    ' B Face Value" message in the base fee case.
                    dFaceValueInTextBox = TboxPrincipal.Text
                Catch ex As Exception

                End Try

                iIndividualFeeOnSchedule = imVALREREL10ImportMultipleFeesColumnNumber

                'CHECK TO SEE IF THERE IS A MID CALC RATE 
                If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
                    If bJustTestingIfMultipleFeesAreGood = False Then
                        ' The number of consecutive diamonds after the first one chooses the fee
                        ' column. For "ID◊◊INTFEE" the first diamond is at 1-based position 3, so
                        ' scanning starts at index 2, counts two and sets column number 1. The
                        ' InStr minus one converts to the 0-based Substring index.
                        If InStr(sTempIDNumber, smdiamond) > 0 Then
                            'VALIDATE handling of multiple li
                            Dim jHowManyFees As Integer = 0
                            Dim jTestScheduleChange As Integer = 0
                            For jTestScheduleChange = InStr(sTempIDNumber, smdiamond) - 1 To CInt(Len(sTempIDNumber)) - 1
                                ' ie  ID◊◊INTFEECOMM    MANFEE
                                If sTempIDNumber.Substring(jTestScheduleChange, 1) = smdiamond Then
                                    jHowManyFees += 1
                                Else
                                    'stops when the diamond sign is no longer present
                                    Exit For
                                End If
                            Next

                            If jHowManyFees > 0 Then
                                imVALREREL10ImportMultipleFeesColumnNumber = jHowManyFees - 1
                                iIndividualFeeOnSchedule = imVALREREL10ImportMultipleFeesColumnNumber

                            End If

                        End If
                    End If
                End If
                ' Cleared per row. In testing mode case 1 starts it and cases 2 to 4 append one
                ' letter each: D when the first column of the pair is larger, P when the second
                ' is, Z when they are equal.
                smVALREREL80AdditionalFeesPD = ""
                Dim iTestWhichColumn As Integer = 0
                ' Normally the loop runs once, for the chosen fee column. In testing mode it runs
                ' cases 0 to 4, so every column pair present is checked. The payment box and the
                ' fee value are then left from the last case run.
                Dim iStartOverHere As Integer = imVALREREL10ImportMultipleFeesColumnNumber
                Dim iEndOverHere As Integer = imVALREREL10ImportMultipleFeesColumnNumber

                If bJustTestingIfMultipleFeesAreGood = True Then
                    iStartOverHere = 0
                    iEndOverHere = 4
                End If


                For iTestWhichColumn = iStartOverHere To iEndOverHere
                    Select Case iTestWhichColumn
                        Case 0, 5

                            ' The deferral fee is face minus proceeds. Example: 100,000 - 98,500 =
                            ' 1,500. Proceeds above face are an error only outside VALREREL82; in VALREREL82
                            ' the fee is made positive.
                            dTrackOriginalAndNewDeferralFees = dFaceValueInTextBox - dTrackOriginalAndNewProceeds 'USE TO output the DEFERRAL fee SAM record
                            ' A zero or positive fee needs nothing more. Proceeds above face are
                            ' an error only outside VALREREL82, and the message names column B
                            ' when the face is not positive. Example: face 0 with proceeds 500
                            ' reports column B, while face 1,000 with proceeds 1,200 reports
                            ' column F.
                            If dTrackOriginalAndNewDeferralFees >= 0 Then

                            ElseIf bmVALREREL80isVALREREL82 = False Then
                                If dFaceValueInTextBox <= 0 Then
                                    smNotes &= "Invalid Column B Face Value: " & sValues(1) & smFeed
                                Else
                                    smNotes &= "Invalid Column F Proceeds: " & sValues(5) & " exceeds Column B Face Value: " & sValues(1) & smFeed
                                End If

                            Else
                                'ticket #1324
                                dTrackOriginalAndNewDeferralFees = dTrackOriginalAndNewDeferralFees * -1
                            End If


                            '--------------------------------------------------
                        Case 1
                            ' Columns P and Q (indexes 15 and 16) are used only when Q exists. The
                            ' payment box becomes face + Q - P, so face 10,000 with P 300 and Q 0
                            ' shows 9,700.00. The fee kept is the absolute difference, here 300.
                            If UBound(sValues) >= 16 Then
                                Dim d1 As Double = 0
                                'Ticket #1055
                                Dim d2 As Double = 0
                                Try
                                    If Trim(sValues(15)) <> "" Then
                                        ' Assigning the trimmed text to a Double converts it
                                        ' implicitly. Text that cannot convert throws, and the
                                        ' catch reports column P, leaving it at 0.
                                        d1 = Trim(sValues(15))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column P: " & sValues(15) & smFeed
                                End Try
                                Try
                                    If Trim(sValues(16)) <> "" Then
                                        d2 = CDbl(Trim(sValues(16)))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column Q: " & sValues(16) & smFeed

                                End Try
                                If d1 < 0 Then
                                    smNotes &= "Invalid Column P: " & sValues(15) & " can not be negative." & smFeed
                                End If
                                If d2 < 0 Then
                                    smNotes &= "Invalid Column Q: " & sValues(16) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValueInTextBox + d2 - d1, "#,##0.00"))
                                ' In testing mode this case assigns rather than appends, so it
                                ' starts the letter string that the later cases extend.
                                If bJustTestingIfMultipleFeesAreGood = True Then
                                    Dim sTempLetterForFee As String = "Z"
                                    If d1 > d2 Then
                                        sTempLetterForFee = "D"
                                    End If
                                    If d2 > d1 Then
                                        sTempLetterForFee = "P"
                                    End If
                                    smVALREREL80AdditionalFeesPD = sTempLetterForFee

                                End If
                                dTrackOriginalAndNewDeferralFees = d1 - d2 'USE TO output the DEFERRAL fee SAM record
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = dTrackOriginalAndNewDeferralFees * -1
                                End If
                            End If

                            '--------------------------------------------------
                        Case 2
                            ' Columns T and U (indexes 19 and 20). Only U is scaled by
                            ' participation: U 1,000 at 25% counts as 250, while T is used as
                            ' entered.
                            If UBound(sValues) >= 20 Then
                                Dim d1 As Double = 0
                                Dim d2 As Double = 0
                                Try
                                    If Trim(sValues(19)) <> "" Then
                                        d1 = Trim(sValues(19))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column T: " & sValues(19) & smFeed
                                End Try
                                Try
                                    If Trim(sValues(20)) <> "" Then
                                        d2 = Trim(sValues(20))
                                        If Not d2 = 0 Then
                                            If Not dEltaLioParticipation = 0 Then
                                                d2 = Format(d2 * dEltaLioParticipation, "#,##0.00")
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column U: " & sValues(20) & smFeed
                                End Try
                                If d1 < 0 Then
                                    smNotes &= "Invalid Column T: " & sValues(19) & " can not be negative." & smFeed
                                End If
                                If d2 < 0 Then
                                    smNotes &= "Invalid Column U: " & sValues(20) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValueInTextBox + d2 - d1, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood = True Then
                                    Dim sTempLetterForFee As String = "Z"
                                    If d1 > d2 Then
                                        sTempLetterForFee = "D"
                                    End If
                                    If d2 > d1 Then
                                        sTempLetterForFee = "P"
                                    End If
                                    smVALREREL80AdditionalFeesPD &= sTempLetterForFee

                                End If
                                dTrackOriginalAndNewDeferralFees = d1 - d2 'USE TO output the DEFERRAL fee SAM record
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = dTrackOriginalAndNewDeferralFees * -1
                                End If

                            End If

                            '--------------------------------------------------
                        Case 3
                            ' Columns X and Y (indexes 23 and 24). The payment box and the fee
                            ' follow the same face + Y - X and absolute-difference rule as the
                            ' cases above.
                            If UBound(sValues) >= 24 Then
                                Dim d1 As Double = 0
                                Dim d2 As Double = 0
                                Try
                                    If Trim(sValues(23)) <> "" Then
                                        d1 = Trim(sValues(23))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column X: " & sValues(23) & smFeed
                                End Try
                                Try
                                    If Trim(sValues(24)) <> "" Then
                                        d2 = Trim(sValues(24))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column Y: " & sValues(24) & smFeed
                                End Try
                                If d1 < 0 Then
                                    smNotes &= "Invalid Column X: " & sValues(23) & " can not be negative." & smFeed
                                End If
                                If d2 < 0 Then
                                    smNotes &= "Invalid Column Y: " & sValues(24) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValueInTextBox + d2 - d1, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood = True Then
                                    Dim sTempLetterForFee As String = "Z"
                                    If d1 > d2 Then
                                        sTempLetterForFee = "D"
                                    End If
                                    If d2 > d1 Then
                                        sTempLetterForFee = "P"
                                    End If
                                    smVALREREL80AdditionalFeesPD &= sTempLetterForFee

                                End If
                                dTrackOriginalAndNewDeferralFees = d1 - d2 'USE TO output the DEFERRAL fee SAM record
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = dTrackOriginalAndNewDeferralFees * -1
                                End If

                            End If
                            '--------------------------------------------------
                        Case 4
                            ' Columns AB and AC (indexes 27 and 28). The same rule applies, and
                            ' this pair needs at least 29 columns.
                            If UBound(sValues) >= 28 Then
                                Dim d1 As Double = 0
                                Dim d2 As Double = 0
                                Try
                                    If Trim(sValues(27)) <> "" Then
                                        d1 = Trim(sValues(27))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column AB: " & sValues(27) & smFeed
                                End Try
                                Try
                                    If Trim(sValues(28)) <> "" Then
                                        d2 = Trim(sValues(28))
                                    End If
                                Catch ex As Exception
                                    smNotes &= "Invalid Column AC: " & sValues(28) & smFeed
                                End Try
                                If d1 < 0 Then
                                    smNotes &= "Invalid Column AB: " & sValues(27) & " can not be negative." & smFeed
                                End If
                                If d2 < 0 Then
                                    smNotes &= "Invalid Column AC: " & sValues(28) & " can not be negative." & smFeed
                                End If
                                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Format(dFaceValueInTextBox + d2 - d1, "#,##0.00"))
                                If bJustTestingIfMultipleFeesAreGood = True Then
                                    Dim sTempLetterForFee As String = "Z"
                                    If d1 > d2 Then
                                        sTempLetterForFee = "D"
                                    End If
                                    If d2 > d1 Then
                                        sTempLetterForFee = "P"
                                    End If
                                    smVALREREL80AdditionalFeesPD &= sTempLetterForFee
                                End If
                                dTrackOriginalAndNewDeferralFees = d1 - d2 'USE TO output the DEFERRAL fee SAM record
                                If dTrackOriginalAndNewDeferralFees < 0 Then
                                    dTrackOriginalAndNewDeferralFees = dTrackOriginalAndNewDeferralFees * -1
                                End If
                            End If
                    End Select
                Next
            Catch ex As Exception
                ' Any other failure in the fee columns produces one general message instead of a
                ' column-specific one.
                smNotes &= "Invalid fees or problem in columns P thru AE" & smFeed
            End Try


            '--------------------------------------------------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            Dim Sdeferralbasis As String = ""

            ' Column G holds the year basis. A blank, non-numeric or zero value means 366. Only
            ' 360, 361, 365 and 366 are accepted; anything else is reported. A row without column
            ' G keeps the 366 default.
            Dim dYearDaysBasis As Double = 0
            If UBound(sValues) > 5 Then
                Try
                    dYearDaysBasis = sValues(6)
                    If dYearDaysBasis = 0 Then
                        dYearDaysBasis = 366
                    End If
                Catch
                    dYearDaysBasis = 366
                End Try
                Select Case dYearDaysBasis
                    Case 360, 365, 366, 361
                        samRecord(21) = Format(dYearDaysBasis, "#0")
                    Case Else
                        smNotes &= "Invalid YearDays basis:" & sValues(6) & smFeed
                End Select
            End If


            ' With bUseYield, column H may set the frequency to 1, 2 or 4, and any other value
            ' leaves 2. Without it the frequency is 12. Column H is also read as a fee GL account
            ' further down.
            Try
                If bUseYield = True Then
                    samRecord(20) = "2"
                    If UBound(sValues) > 6 Then
                        Sdeferralbasis = Trim(sValues(7))
                        If Sdeferralbasis = "1" OrElse Sdeferralbasis = "2" OrElse Sdeferralbasis = "4" Then
                            samRecord(20) = Sdeferralbasis
                        End If
                    End If
                Else
                    samRecord(20) = "12"
                End If
            Catch
                smNotes &= "Invalid payment frequency." & smFeed
            End Try

            'END OF FIELDS
            'TEST TEXTBOXES FOR PROPER DATA TYPES
            '--------------------------------------------------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            If smNotes = "" Then smNotes = pfuntesttextboxes()


            '--------------------------------
            '--------------------------------
            '--------------------------------
            '--------------------------------
            Dim iCheckArrayForUniqueIDFields As Integer = -1
            ' IDs are compared as exact strings against every ID seen earlier in the import. The
            ' first occurrence is remembered even if the row later fails, so a corrected repeat of
            ' it is still rejected.
            If alIDNumbers.Count > 0 Then iCheckArrayForUniqueIDFields = alIDNumbers.IndexOf(samRecord(30))

            If iCheckArrayForUniqueIDFields < 0 Then
                alIDNumbers.Add(samRecord(30))
            Else

                smNotes &= "Column A ID/Description must be unique for each record." & smFeed
                smNotes &= "    If records are related, append ""-A"" or ""-2"" to the second (bearing in mind totals may be inflated)." & smFeed

            End If

            '--------------------------------------------------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            '--------------------------------------------------------
            Dim sErrorColumnText As String = "Invalid column "
            ' sDate is the sale or early payoff date from column O, blank when absent or rejected.
            ' sIndexName is the validated column M index sheet.
            Dim sDate As String = ""
            Dim sIndexName As String = ""

            'C sales/early re-payoff   
            'I RATE CODE
            Dim dRateCalc As Double = 0
            Dim sCalcRateCode As String = ""
            ' Keeps samRecord(1) as it was before an index rate can replace it, and field 49
            ' receives it later.
            Dim sNotSure As String = samRecord(1)
            'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            'RATE CODE LOGIC - that changed when a spread is added to a value in a separate worksheet (Libor in ours)
            'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
            If smNotes = "" Then

                ' Index 13 is column N, the rate; index 14 (column O) is the sale date read below.
                Dim iWhichColumn As Integer = 13
                If UBound(sValues) >= iWhichColumn Then
                    If sFASBClientCode = "ELTALIO" Then
                        ' For ELTALIO, column J is kept in field 48 for the investor entries, and
                        ' then J to N are blanked. As a result no index, index rate, accrual date
                        ' or accrual accounts are read from those columns, and the defaults apply.
                        samRecord(48) = Trim(sValues(9))
                        sValues(9) = ""
                        sValues(10) = ""
                        sValues(11) = ""
                        sValues(12) = "" 'for ELTALIO getting accrual dates from a different column
                        sValues(13) = ""
                    End If
                    'only allow no-par if it is VALREREL82
                    If bmVALREREL80isVALREREL82 = False Then
                        ' The index column M is honoured only in VALREREL82.
                        sValues(12) = ""
                    End If

                    ' An index name must be one of alLiborNames. Both sides are upper-cased, so
                    ' "libor" matches "LIBOR".
                    If Trim(sValues(12)) <> "" Then
                        sIndexName = UCase(Trim(sValues(12)))
                        If alLiborNames.IndexOf(UCase(sIndexName)) < 0 Then
                            'index number
                            smNotes &= sErrorColumnText & "Column M " & "Index Worksheet name: " & sIndexName & " was not found in the Index file: " & sIndexFileName & smFeed
                        End If

                    End If

                    'Index LIBOR merge version might create an error note already here
                    If sIndexName <> "" Then
                        Try
                            ' With an index named, column N is required. A negative rate is made
                            ' positive and kept to five decimals: "-4.25%" becomes "4.25000".
                            If Trim(sValues(iWhichColumn)) = "" Then
                                smNotes &= sErrorColumnText & " Column N " & "Original Base Rate plus Index is blank and must contain a value." & smFeed
                            Else


                                dRateCalc = Trim(sValues(iWhichColumn)).Replace("%", "")

                                If dRateCalc < 0 Then dRateCalc = dRateCalc * -1

                                sCalcRateCode = Format(dRateCalc, "#0.00000")
                            End If

                        Catch ex As Exception
                            smNotes &= sErrorColumnText & " Invalid Column N " & "Original Base Rate plus Index: " & sValues(iWhichColumn) & smFeed
                        End Try
                    End If

                End If

                ' Column O is read only when the row reaches it. ModDataTestImportDate reports
                ' failure through imError, which is saved for modErrorMessage and reset so it
                ' cannot leak into later checks. The message names the column by number (14)
                ' rather than by letter.
                If UBound(sValues) > iWhichColumn Then
                    Try
                        If Trim(sValues(iWhichColumn + 1)) <> "" Then
                            sDate = ModDataTestImportDate(Trim(sValues(iWhichColumn + 1)))
                            If imError <> 0 Then
                                Dim ierrorcode As Integer = imError
                                imError = 0
                                smNotes &= sErrorColumnText & iWhichColumn + 1 & " Sale/Early Payoff date: " & sValues(iWhichColumn + 1) & smFeed & "   " & modErrorMessage(ierrorcode) & smFeed
                                imError = 0
                                sDate = ""
                            Else
                                ' A sale date before the begin date in samRecord(3) is rejected
                                ' and dropped. The comparison goes through modDateYYYY for both
                                ' dates.
                                If modDateYYYY(sDate) < modDateYYYY(samRecord(3)) Then
                                    smNotes &= sErrorColumnText & iWhichColumn + 1 & " Sale/Early Payoff date: " & ShowAnyDate(sDate) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sDate = ""

                                End If

                            End If

                        End If
                    Catch
                        ' Any failure while reading column O leaves no sale date, without adding a
                        ' message.
                        sDate = ""
                    End Try
                End If

            End If
            '--------------------------------
            '--------------------------------
            '--------------------------------
            '--------------------------------

            If smNotes = "" Then

                'DATE ROW
                '-------------------------------------------------------------------
                ' ATTENTION  ATTENTION ATTENTION
                'A Maturity
                'B Begin
                'C End or similar like Sales
                'D Total amortization YTD  
                'E amortization of the month  - done on Bond option
                'F amortization of the month  - converted to % 1WeightedAverageCurrentRate


                'E Total accrued interest YTD

                ''---------------------------------------
                'When null the Yield is computed in real time?

                If sIndexName <> "" Then
                    'use only when BONDS. Otherwise, the conversions manage this field.
                    'ADVANCE RATE UNIFIED
                    samRecord(1) = sCalcRateCode
                    ' The index rate goes through the rate box so that dnoterate is read back from
                    ' the screen value. Field 40 keeps the same rate.
                    ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, samRecord(1))
                    dnoterate = CDbl(TboxRate.Text)
                    samRecord(40) = samRecord(1)
                End If

                'IF REQUIRED set Yield
                'dEIR
                If bUseYield = False Then
                    ' Without bUseYield, the rate comes from pfunModVALREREL84CalculateARate using
                    ' the begin date, maturity, face and field 29. A result of -9999 or below
                    ' signals failure and lists the inputs in the message.
                    dEIR = pfunModVALREREL84CalculateARate(samRecord(3), samRecord(22),
                        samRecord(2),
                        samRecord(29), True, 0
                        )
                    If dEIR <= -9999 Then
                        smNotes &= "Effective interest rate could not be calculated using" & smFeed
                        smNotes &= "Begin: " & samRecord(3) & "    Mature: " & samRecord(22) & "   Face Value: " & samRecord(2) & "   Fee: " & Format(dTrackOriginalAndNewDeferralFees, "#,##0.00") & smFeed
                    End If
                    'ticket #1050  need to have the error show up and prox of the proceeds field
                    If Not Trim(smRecalculatingCostBasisEIRerrormessage) = "" Then
                        ' A message left by the cost-basis calculation joins this row's errors and
                        ' is cleared so the next row does not report it again.
                        smNotes &= smRecalculatingCostBasisEIRerrormessage
                        smRecalculatingCostBasisEIRerrormessage = ""
                    End If
                End If


                If smNotes = "" Then
                    'We only need the ones that have fees
                    Select Case imVALREREL10ImportMultipleFeesColumnNumber
                        ' The fee GL pair follows the fee column. Base columns 0 and 5 get fixed
                        ' labels. Case 1 reads R and S, case 2 V and W, case 3 Z and AA, and case
                        ' 4 AD and AE. Each blank or missing cell falls back to its header name
                        ' from smVALREREL10GeneralLedgerColumnHeaderNames.
                        Case 0, 5
                            samRecord(9) = "Fee P&L GL"
                            samRecord(10) = "Fee Offset GL"
                        Case 1
                            If UBound(sValues) >= 18 Then
                                samRecord(9) = Trim(sValues(17))
                                samRecord(10) = Trim(sValues(18))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(4)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(3)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(4)
                            End If
                        Case 2
                            If UBound(sValues) >= 22 Then
                                samRecord(9) = Trim(sValues(21))
                                samRecord(10) = Trim(sValues(22))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(6)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(5)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(6)
                            End If
                        Case 3
                            If UBound(sValues) >= 26 Then
                                samRecord(9) = Trim(sValues(25))
                                samRecord(10) = Trim(sValues(26))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(8)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(7)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(8)
                            End If
                        Case 4
                            If UBound(sValues) >= 30 Then
                                samRecord(9) = Trim(sValues(29))
                                samRecord(10) = Trim(sValues(30))
                                If samRecord(9) = "" Then
                                    samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(9)
                                End If
                                If samRecord(10) = "" Then
                                    samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(10)
                                End If
                            Else
                                samRecord(9) = smVALREREL10GeneralLedgerColumnHeaderNames(9)
                                samRecord(10) = smVALREREL10GeneralLedgerColumnHeaderNames(10)
                            End If
                    End Select
                    '--------------------------------
                    '--------------------------------
                    '--------------------------------
                    '--------------------------------

                    'VALREREL80 BUILD THE SAM ASSUMING NO ALTERNATIVE FROM THE FILE
                    'CONVERT 2 STANDARD GL ACCOUNTS to FASB equivalents

                    'temporarily set accruefrom to the begin date
                    Dim sAccrueFrom As String = samRecord(3)
                    ' Default account names kept in field 13 unless columns K and L supply others.
                    Dim sAccrueCredit As String = "AccrualCredit"
                    Dim sAccrueDebit As String = "AccrualDebit"


                    'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
                    'UPDATE the GL DATA in imports can have its own GL names
                    'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
                    If bmVALREREL53IsActive = False Then
                        ' For the base fee columns, columns H and I (indexes 7 and 8) may name the
                        ' fee GL accounts and replace the labels set above.
                        If imVALREREL10ImportMultipleFeesColumnNumber = 0 Or imVALREREL10ImportMultipleFeesColumnNumber = 5 Then
                            If UBound(sValues) > 6 Then
                                If Trim(sValues(7)) <> "" Then samRecord(9) = Trim(sValues(7))
                            End If
                            If UBound(sValues) > 7 Then
                                If Trim(sValues(8)) <> "" Then samRecord(10) = Trim(sValues(8))
                            End If
                        End If
                        ' Columns K and L supply the accrual credit and debit accounts. A blank
                        ' keeps the default name.
                        If UBound(sValues) > 9 Then
                            'GL NAMES and ACCRUAL DATA
                            If Trim(sValues(10)) <> "" Then sAccrueCredit = sValues(10)
                        End If
                        If UBound(sValues) > 10 Then
                            If Trim(sValues(11)) <> "" Then sAccrueDebit = sValues(11)
                        End If

                        If bmVALREREL53IsActive = False Then
                            If UBound(sValues) > 8 Then
                                If Trim(sValues(9)) <> "" Then
                                    ' Column J replaces the begin date as the accrue-from date. An
                                    ' invalid date is reported, with imError reset so later date
                                    ' checks start clean.
                                    sAccrueFrom = ModDataTestImportDate(sValues(9))
                                    If imError <> 0 Then
                                        Dim ierrorcode As Integer = imError
                                        imError = 0
                                        smNotes &= "Invalid AccrueFrom date: " & sValues(9) & smFeed & "   " & modErrorMessage(ierrorcode) & smFeed
                                        imError = 0
                                    End If
                                End If
                            End If
                        End If
                    End If

                    Dim sDollarPrincipalChangeNo As String = ""

                    If smNotes = "" Then
                        If bmVALREREL80isVALREREL82 = True Then
                            If bmCostBasisRateChangeOkay = True Then

                                ' In VALREREL82, when cost-basis changes are allowed, principal
                                ' changes ("P") and then rate changes ("R") are read from
                                ' alPastedArray starting at iActualRow. The rate step runs only if
                                ' the principal step returned no error text.
                                sDollarPrincipalChangeNo = modfunFASBChangesIntoBondArray("P", iActualRow, alPastedArray)
                                If Not Trim(sDollarPrincipalChangeNo) = "" Then
                                    smNotes &= sDollarPrincipalChangeNo
                                End If
                            End If
                        End If
                    End If
                    If smNotes = "" Then
                        If bmVALREREL80isVALREREL82 = True Then
                            If bmCostBasisRateChangeOkay = True Then
                                sDollarPrincipalChangeNo = ""
                                sDollarPrincipalChangeNo = modfunFASBChangesIntoBondArrayRates("R", iActualRow, alPastedArray)
                                If Not Trim(sDollarPrincipalChangeNo) = "" Then
                                    smNotes &= sDollarPrincipalChangeNo
                                End If

                            End If
                        End If
                    End If
                    ' Field 51 starts at the maturity date. The renewal scan reads it as the
                    ' farthest maturity so far and may push it later. The matured and sale-date
                    ' checks below use field 51 rather than field 22.
                    samRecord(51) = samRecord(22) ' Maturity date
                    samRecord(52) = samRecord(22) ' Maturity date

                    'ticket #1367 need this option as well
                    If bmVALREREL80isVALREREL82 = False Then
                        If sFASBClientCode = "ELTALIO" Then

                            ' Runs when separate fee records are not being created, or when they
                            ' are and this is the base column 0. The investor entries are
                            ' therefore built once per loan.
                            If bmVALREREL10CreateMultipleRecordsForMultipleFees = False Or
                        (bmVALREREL10CreateMultipleRecordsForMultipleFees = True And
                        imVALREREL10ImportMultipleFeesColumnNumber = 0) Then
                                ' Column X (index 23) is the last column read here, so a shorter
                                ' row is reported before any of them is read.
                                If UBound(sValues) < 23 Then
                                    smNotes &= "Insufficient number of columns were imported for column T Commissions and column X Management Fee" & smFeed
                                End If
                                If smNotes = "" Then
                                    Dim s As String = "" 'Commission
                                    Dim dMgtFee As Double = 0 'always in the management file

                                    ' Throw #1643
                                    Try
                                        ' A blank management fee leaves s empty and dMgtFee 0. The
                                        ' raw text s goes into the record's own entry, and the
                                        ' number goes to the investor portions.
                                        If Trim(sValues(23)) <> "" Then
                                            s = sValues(23)
                                            If CDbl(s) < 0 Then
                                                smNotes &= "Management Fee in column X must be a positive number: " & sValues(23) & smFeed
                                            Else
                                                dMgtFee = CDbl(s)
                                            End If
                                        Else
                                            s = ""
                                        End If
                                    Catch ex As Exception
                                        smNotes &= "Invalid Management Fee in column X or column not imported." & smFeed
                                    End Try


                                    Dim dComRcvd As Double = 0
                                    Dim dComPaid As Double = 0
                                    Dim dNet As Double = 0

                                    ' Assigning the column T and U text to Doubles converts it
                                    ' implicitly. Text that cannot convert lands in the catch and
                                    ' names both cells.
                                    Try
                                        If Trim(sValues(19)) <> "" Then
                                            dComRcvd = sValues(19)
                                            If dComRcvd < 0 Then
                                                smNotes &= "Commission income in column T must be a positive number: " & sValues(19) & smFeed
                                            End If
                                        End If
                                        If Trim(sValues(20)) <> "" Then
                                            dComPaid = sValues(20)
                                            If dComPaid < 0 Then
                                                smNotes &= "Commission expense in column U must be a positive number: " & sValues(20) & smFeed
                                            End If

                                        End If
                                        '08/04/2021 take the commission out of the proceeds
                                        dComPaid = dComPaid - dComRcvd
                                        ' dNet keeps the net commission before participation
                                        ' scaling, and it is what goes to
                                        ' pfunModVALREREL84GetInvestorPortions. Only dComPaid in the
                                        ' investor string is scaled. Example: U 1,200 and T 200
                                        ' give a net of 1,000.
                                        dNet = dComPaid

                                        'create the strings here to accurately reflect any details


                                        'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
                                        'EltaLio - adjusts the net proceeds by the participation rate so that only their amnt remains 
                                        ' in the books but they get to keep any interest
                                        'ccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccccc
                                        If Not dEltaLioParticipation = 0 Then
                                            If Not dComPaid = 0 Then
                                                dComPaid = Format(dComPaid * dEltaLioParticipation, "#.##0.00")
                                            End If
                                        End If

                                    Catch ex As Exception
                                        smNotes &= "Invalid Commission in column T or U: " & sValues(19) & " " & sValues(20) & smFeed
                                    End Try


                                    If smNotes = "" Then
                                        '08/03/2022 ticket #696 enter full partipation amount then adjust
                                        Dim dParticipationPart As Double = dEltaLioParticipation

                                        ' With no participation the record owns all of the loan.
                                        ' It shows "1.0000" and "100.00" rather than zero.
                                        If dParticipationPart = 0 Then
                                            dParticipationPart = 1
                                        End If

                                        ' The record's own investor entry, with the same 16-field
                                        ' layout as the per-investor entries. Here field 7 is the
                                        ' face value in samRecord(2) and field 11 is the unscaled
                                        ' column F, and field 8 holds 0 where investor entries
                                        ' hold 1 to 5. At 25% the portion fields read "0.2500" and
                                        ' "25.00".
                                        Dim ssamProper As String = samRecord(30)
                                        'THIS NEEDS TO BE UNPACKED FIRST AND WRITTEN OUT SEPARATELY IN SAM FILE DATA SECTION

                                        ssamProper &= cmChar & samRecord(3)
                                        ssamProper &= cmChar & samRecord(22)

                                        ssamProper &= cmChar & samRecord(27) 'missingly important 5 column

                                        ssamProper &= cmChar & Format(dComPaid, "#,##0.00")

                                        ssamProper &= cmChar & s ' management fee never held by the bank

                                        ssamProper &= cmChar & samRecord(2) 'face value full amt


                                        ssamProper &= cmChar & sDate
                                        'modordate as override
                                        ssamProper &= cmChar & "0"

                                        ssamProper &= cmChar & Format(dParticipationPart, "#,##0.0000") 'no part %


                                        ssamProper &= cmChar & Format(dFaceValueInSheet, "#,##0.00")
                                        ssamProper &= cmChar & samRecord(30)

                                        ssamProper &= cmChar & Format(dParticipationPart * 100, "#0.00")

                                        'NEW CONCEPT ONE ID NUMBER multiple renewal numbers
                                        ssamProper &= cmChar & samRecord(48)

                                        ' Every entry built here carries renewal number 1, as do
                                        ' the per-investor entries.
                                        dEltaLioRenewalNumber = 1
                                        ssamProper &= cmChar & Format(dEltaLioRenewalNumber, "#0")

                                        ssamProper &= cmChar & Format(dParticipationPart, "#,##0.0000")
                                        ' The investor entry is added before
                                        ' pfunModVALREREL84GetInvestorPortions runs, so an error
                                        ' reported by that call does not remove it.
                                        alVALREREL80InvestorSam.Add(ssamProper)

                                        Dim sTempString As String = ""


                                        'background is VALREREL80 but it was written for VALREREL82 NEWER

                                        sTempString = pfunModVALREREL84GetInvestorPortions(True, sRow,
                                            samRecord(30), samRecord(3), samRecord(22), dFaceValueInSheet, dNet, dMgtFee, dEltaLioIncomingFaceValueActual, sDate)
                                        ' Any error from the investor portions joins smNotes, so
                                        ' the row is reported. The entries already added stay in
                                        ' alVALREREL80InvestorSam.
                                        If sTempString <> "" Then smNotes &= sTempString

                                    End If


                                End If
                            End If
                        End If
                    End If

                    'MERCHANT NUMBER Update from IMPORT

                    If smNotes = "" Then
                        'ticket #770   need multiple rate changes not just 1
                        If bmVALREREL80isVALREREL82 = False AndAlso bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then
                            ' Field 31 takes the sale date before the renewal scan, which reads
                            ' samRecord while working.
                            samRecord(31) = sDate

                            sDollarPrincipalChangeNo = ""
                            ' The renewal totals are zeroed so that the scan adds only this
                            ' record's "!" rows. At the end of the row the gross total is added to
                            ' the master-sheet proceeds.
                            dmRenewalsgrossProceeds = 0
                            dmRenewalsFaceValue = 0
                            ' The scan covers the "#" and "!" rows below iActualRow. It returns
                            ' their error text, adds rate changes to the global rate lists, and
                            ' may extend field 51 and the merchant maturity lists.
                            sDollarPrincipalChangeNo = modfunVALREREL80TestForRateMerchantRenewalRows(iActualRow, alPastedArray, samRecord(3), samRecord(22))
                            If Not Trim(sDollarPrincipalChangeNo) = "" Then
                                smNotes &= sDollarPrincipalChangeNo
                            End If

                            ' Any entry in the rate lists means rate changes are rejected on this
                            ' screen. The lists are replaced with empty ones so the next record
                            ' starts clear.
                            If alFASBLoanRateChangeNumbers.Count > 0 Then
                                alFASBLoanRateChangeNumbers = New ArrayList ' clear
                                alFASBLoanRateChangeRates = New ArrayList ' clear
                                smNotes &= "Rate changes are not allowed." & smFeed
                            End If
                        End If
                    End If

                    '-----------------------------------------------
                    Dim sAccrualStop As String = "Notused"
                    Dim sAccrualRestart As String = "Notused"
                    If smNotes = "" Then

                        'ADJUST FIELD 48  Note - to the Index worksheet name an NOT a PO# and the Line # as well to be a value on the Index file. This is not in the current call report  
                        samRecord(48) = sIndexName
                        samRecord(49) = sNotSure

                        ' Field 13 packs five smdot-separated parts: accrue-from date, credit
                        ' account, debit account, stop and restart. Stop and restart are always
                        ' "Notused" here.
                        samRecord(13) = sAccrueFrom & smdot & sAccrueCredit & smdot & sAccrueDebit & smdot & sAccrualStop & smdot & sAccrualRestart


                        samRecord(31) = sDate


                        'update the on screen data before running the computations
                        'ticket #999
                        Dim oParameterStringArrayListChanges As ArrayList = ModFASBIndexedLoans.modfunFASBIndexedLoansPaymentStream(bUseYield, sCalcDate, sDate)
                        ' Each stream row has its date in field 0 and an amount in field 3. Field
                        ' 24 becomes the total of the rows in sCalcDate's month. The loop assumes
                        ' date order: for January, February, February and March rows with a
                        ' February calculation, it sums the two February rows and stops at March.
                        If oParameterStringArrayListChanges.Count > 0 Then

                            Dim dTotalStartOverForMonthOfCalc As Double = 0

                            Dim l As Integer
                            For l = 0 To oParameterStringArrayListChanges.Count - 1
                                Dim sParameters() As String = Split(oParameterStringArrayListChanges(l), cmChar, -1, CompareMethod.Text)

                                If modDateYYMM(sParameters(0)) >= modDateYYMM(sCalcDate) Then
                                    If modDateYYMM(sParameters(0)) > modDateYYMM(sCalcDate) Then
                                        Exit For
                                    End If
                                    dTotalStartOverForMonthOfCalc += CDec(sParameters(3))
                                End If
                            Next

                            samRecord(24) = Format(dTotalStartOverForMonthOfCalc, "#,##0.00")
                        End If

                        If Not Trim(smRecalculatingCostBasisEIRerrormessage) = "" Then
                            smNotes &= smRecalculatingCostBasisEIRerrormessage
                            ' When the list view is not being shown, the cost-basis message is
                            ' also copied into the multi-month error feed. It goes under a heading
                            ' that uses the reporting row and the ID, or the raw column A when the
                            ' ID is blank.
                            If binnermonthsOkayToDisplayListView = False Then
                                'borrow this special situation error worksheet messaging feed
                                sCalculateMultipleMonthsErrorMesssages &=
                                    cmRed & cmBold & "ERROR for the record on Row " & Format(iEltaLioRowHasAnExtraLine, "#0") & smFeed
                                If Not samRecord(30) = "" Then
                                    sCalculateMultipleMonthsErrorMesssages &= samRecord(30) & smFeed
                                Else

                                    sCalculateMultipleMonthsErrorMesssages &= sValues(0) & smFeed
                                End If
                                sCalculateMultipleMonthsErrorMesssages &=
                                    smRecalculatingCostBasisEIRerrormessage
                                sCalculateMultipleMonthsErrorMesssages &= smFeed

                            End If
                            smRecalculatingCostBasisEIRerrormessage = ""

                        End If

                        If smNotes = "" Then
                            'Need to accumulate the coupon interest for renewing loans
                            'change for 524 remove when not needed to use this as a count of total accrued amounts
                            Dim counter As Integer = 0
                            Try
                                Dim sParameters() As String
                                dMyCouponInterest = 0
                                If oParameterStringArrayListChanges.Count > 0 Then
                                    '	0		1	2	3		4			5		6	7		8	7	8	9	0
                                    '	1/31/2021-cmChar-01-cmChar-BegBal-cmChar-0-cmChar-29.58-cmChar-0-cmChar-0-cmChar-29.58	
                                    'ticket 524  October 2021 Acquisitions subsequent to origination date of July 31, 2021 and prior to September 30, 2021
                                    sParameters = Split(oParameterStringArrayListChanges(oParameterStringArrayListChanges.Count - 1), cmChar, -1, CompareMethod.Text)
                                    ' On the first pass the coupon interest is this month's total
                                    ' from field 24. On a second pass it sums field 3 from
                                    ' sWasDate's month through sCalcDate's month: January to March
                                    ' includes all three months' rows.
                                    If bThisIsSecondPass = False Then
                                        dMyCouponInterest = samRecord(24)
                                    Else

                                        Dim iTemp As Integer
                                        For iTemp = 0 To oParameterStringArrayListChanges.Count - 1
                                            sParameters = Split(oParameterStringArrayListChanges(iTemp), cmChar, -1, CompareMethod.Text)

                                            'Is the current row later than the WAS date

                                            If modDateYYMM(sParameters(0)) >= modDateYYMM(sWasDate) Then

                                                If modDateYYMM(sParameters(0)) > modDateYYMM(sCalcDate) Then
                                                    Exit For
                                                End If
                                                dMyCouponInterest += CDec(sParameters(3))
                                                counter += 1
                                            End If

                                        Next
                                    End If
                                End If
                            Catch ex As Exception

                            End Try

                            '06/30/2022 #888 PREPAY OUT OF sequence
                            '01/05/2023 ticket #1100 we are allowing a sold date ahead but projecting to INSURFB  
                            If modDateYYYY(sDate) > modDateYYYY(samRecord(51)) Then
                                ' The check uses field 51, so a renewal that extends the maturity
                                ' also moves the latest allowed sale date.
                                smNotes &= sErrorColumnText & " Sale/Early Payoff date: " & ShowAnyDate(sDate) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(51)) & smFeed
                                imError = 0
                                sDate = ""
                            End If

                            Dim bItIsOver As Boolean = False

                            ' A record is over when its maturity (field 51) or its field 43 date
                            ' falls in or before the calculation month. Otherwise a sale date in
                            ' or before that month counts it as matured early. Either case appends
                            ' "*" to the ID.
                            If modDateYYMM(samRecord(51)) <= modDateYYMM(sCalcDate) Then
                                bItIsOver = True
                            End If
                            If bItIsOver = False Then
                                If Not samRecord(43) = "" Then
                                    If modDateYYMM(samRecord(43)) <= modDateYYMM(sCalcDate) Then
                                        bItIsOver = True
                                    End If
                                End If
                            End If
                            If bItIsOver = True Then
                                iMatured += 1
                                samRecord(30) &= "*"
                            Else
                                If Not sDate = "" Then
                                    If modDateYYMM(sDate) <= modDateYYMM(sCalcDate) Then
                                        iMaturedEarly += 1
                                        samRecord(30) &= "*"
                                    End If
                                End If
                            End If


                            'USE as a flag
                            samRecord(70) = Format(iEltaLioRowHasAnExtraLine, "#")
                            ' The record is packed from samRecord and its index is stored as text
                            ' in alIDindex, so both lists grow together.
                            almRecords.Add(modPack())

                            alIDindex.Add(CStr(almRecords.Count - 1))
                            bSaveRecord = True


                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' An unexpected exception is reported in full as this row's error, and the record is
            ' not kept.
            smNotes &= ex.ToString & smFeed
            bSaveRecord = False
        End Try



        '---------------------------------------------------------
        '---------------------------------------------------------
JUST_DISPLAY_ONLY:
        '---------------------------------------------------------
        '         DISPLAY AND SAVE THE RECORD
        '---------------------------------------------------------
        '---------------------------------------------------------

        If bClearGroupTotals Then
            'the group has ended start over
            qsubDoing(False, "")

        End If
        Dim sTempID As String = samRecord(30)


        ' Errors are reported only for a positive idorow. With one sheet, the heading gives the
        ' reporting row and the ID, or only the ID when that row is -1. With several sheets it
        ' gives the ID, the sheet name and the row taken from the EFN tag.
        If smNotes <> "" And idorow > 0 Then
            If alExcelFileNamesAndSheets.Count < 2 Then
                If iEltaLioRowHasAnExtraLine >= 0 Then
                    sRTB2 &= cmRed & cmBold & "ERROR for the record on Row " & Format(iEltaLioRowHasAnExtraLine, "#0") & smFeed
                    If Not samRecord(30) = "" Then
                        sRTB2 &= samRecord(30) & smFeed
                    Else

                        sRTB2 &= sValues(0) & smFeed
                    End If

                Else

                    sRTB2 &= cmRed & cmBold & "ERROR for: " & sValues(0) & smFeed

                End If


            Else
                sRTB2 &= cmRed & cmBold & "ERROR for: " & sValues(0) & smFeed


                If sRTB2 <> "" Then

                    sRTB2 &= "   Sheet: " & sWorksheetName & smFeed
                    sRTB2 &= "     Row: " & sWorksheetRow & smFeed

                End If

            End If

            ' When the failing row is the first copied row and "Copy from row" is not 1, a hint is
            ' added, since that row is often a header. A non-numeric box value is ignored.
            If Not Trim(TboxCopyRow.Text) = "1" Then
                Try
                    Dim iCopyRow As Integer = CInt(TboxCopyRow.Text)
                    If idorow = iCopyRow Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If

                Catch
                End Try
            End If
            If bImportFileIsEltaLioMasterSheet = True Then
                ' The messages name columns of the upload layout, which are renamed to the
                ' master-sheet layout here. The "|" placeholder keeps a renamed letter from
                ' matching a later rule: "Column X" becomes "Column|AJ", which the "Column AJ"
                ' rule does not touch, whereas a plain rename would turn it into AD. The trailing
                ' space in "Column A " keeps AB to AJ from matching.
                smNotes = smNotes.Replace("Column A ", "Column|D ")
                smNotes = smNotes.Replace("Column B", "Column|H")
                smNotes = smNotes.Replace("Column C", "Column|C")
                smNotes = smNotes.Replace("Column D", "Column|W")
                smNotes = smNotes.Replace("Column E", "Column|AE")
                smNotes = smNotes.Replace("Column F", "Column|G")
                smNotes = smNotes.Replace("Column J", "Column|E")

                smNotes = smNotes.Replace("Column O", "Column|X")

                smNotes = smNotes.Replace("Column P", "Column|AG")
                smNotes = smNotes.Replace("Column U", "Column|AI")
                smNotes = smNotes.Replace("Column X", "Column|AJ")

                smNotes = smNotes.Replace("Column AB", "Column|AH")

                smNotes = smNotes.Replace("Column AF", "Column|Z")
                smNotes = smNotes.Replace("Column AG", "Column|AA")
                smNotes = smNotes.Replace("Column AH", "Column|AB")
                smNotes = smNotes.Replace("Column AI", "Column|AC")
                smNotes = smNotes.Replace("Column AJ", "Column|AD")
                smNotes = smNotes.Replace("|", " ")


            End If

            ' The row's errors join the report, the record is not counted as saved and the import
            ' error count grows by one.
            sRTB2 &= smNotes
            bSaveRecord = False
            iAmImportErrorCount += 1

        End If


        'CHECK FOR AMOUNTS SO CAN SEE IF GROUP DATA HAS CHANGED
        If smNotes = "" Then
            ' On the master sheet, a row without errors adds its column F proceeds and the renewal
            ' gross proceeds to the running total. Column F here already holds the
            ' participation-scaled amount, so 98,000 at 25% adds 24,500.
            If bImportFileIsEltaLioMasterSheet = True Then
                If Not bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then

                    Try

                        If Not Trim(sValues(5)) = "" Then
                            Dim dProceedsInSheet As Double = sValues(5)
                            dmImportedGrossProceeds += dProceedsInSheet
                            dmImportedGrossProceeds += dmRenewalsgrossProceeds

                        End If
                    Catch ex As Exception

                    End Try
                End If
            End If

        End If

        If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then

            ' In multiple-fee mode the fee column returns to 5 after every row. A following row
            ' without diamonds is then processed as the base fee case.
            imVALREREL10ImportMultipleFeesColumnNumber = 5
        End If

        ' Cleared on every path that reaches here, so a cost-basis message is never carried into
        ' the next row.
        smRecalculatingCostBasisEIRerrormessage = ""


        pfunIsSamRecordOkayForBonds = bSaveRecord
    End Function


End Class
