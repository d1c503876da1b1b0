Partial Public Class FormVALREREL141
   Inherits MasterForm

   Dim ioption As Int32                  'what option was selected
   Dim sLoanFileNameOnly As String

   Dim bIncludeTheJournal As Boolean

   Dim bNewRecordsReport As Boolean
   Dim bZeroBalanceReport As Boolean
   Dim bTakeAllThisMonth As Boolean
   Dim bInterestAccrualReport As Boolean
   Dim sAccrualJVisFor As String
   Dim sExtraReportTitle As String
   Dim bParAmortizationReport As Boolean
   Dim sParAmortizeThruDate As String
   Dim bIncludeDetail As Boolean

   Dim sWasDate As String
   Dim sCalcDate As String


   Private Sub psubGetMultipleFeeColumns()
      ' The flag starts false on every call so that only an explicit ALL fees choice below turns
      ' it on.
      bmVALREREL10CreateMultipleRecordsForMultipleFees = False

      If alPastedArray.Count > 1 And bmVALREREL10ImportMultipleFees Then
         'user wants the ability to create multiple fees
         'look for the presence of columns AD onward to see if data exists for that worksheet

         Dim sSplit() As String
         Dim sErrMsg As String = ""
         Dim i, ii As Int32
         Dim sCol As String

         ' Defaults are set before the Try so that an early exit or any exception still leaves a
         ' usable column number and header text.
         imVALREREL10ImportMultipleFeesColumnNumber = 0
         smVALREREL10ImportMultipleFeesTheirColumnHeaders = "Deferral = Net of Columns D) FeeIncome,  E) FeeExpense"
         ReDim smVALREREL10GeneralLedgerColumnHeaderNames(8)

         Try
            'read the column headings on first record
            'get the first worksheet; it will already exist in Excel
            sSplit = Split(alPastedArray(0), cmChar)

            ' Column AA is index 26, the highest index read below, so anything shorter than 27
            ' columns falls back to the defaults set above.
            If UBound(sSplit) < 26 Then
               sErrMsg = smFeed
               sErrMsg = sErrMsg & "Caution:" & smFeed
               sErrMsg = sErrMsg & "The system is expecting at least 27 columns (A thru AA) to be imported." & smFeed
               sErrMsg = sErrMsg & "     Only " & (UBound(sSplit) + 1) & " columns were found in the first worksheet." & smFeed
               sErrMsg = sErrMsg & "     (Were any columns closed?  Excel omits a closed column from import.)" & smFeed
               sErrMsg = sErrMsg & smFeed
               sErrMsg = sErrMsg & "As such, the system will default to and report:" & smFeed
               sErrMsg = sErrMsg & smVALREREL10ImportMultipleFeesTheirColumnHeaders & smFeed
               sErrMsg = sErrMsg & smFeed
               qsubOK(sErrMsg, "Insufficient columns were imported")
               sErrMsg = ""
               Exit Try    'just exit, use the above displayed system defaults
            End If

            '--Get the appropriate column numbers (array start is 1 here)
            '--------------------------------------------------
            Dim iFeeColumn As Int32 = 0
            Dim iStartColumnNumber As Int32 = 0
            ReDim smVALREREL10ColumnHeadersPTX(4)
            Try 'get the lrr headers
               For i = 1 To 4
                  Select Case i
                     ' Zero-based indexes 3, 15, 19 and 23 are columns D, P, T and X, the first
                     ' (income) column of each fee set.
                     Case 1 : iStartColumnNumber = 3      'zero based
                     Case 2 : iStartColumnNumber = 15
                     Case 3 : iStartColumnNumber = 19
                     Case 4 : iStartColumnNumber = 23
                  End Select
                  smVALREREL10ColumnHeadersPTX(i) = "Fee " & i      'set an initial default
                  Try
                     'see if the fee is present, have the system read or set defaults
                     Dim sCost As String = Trim(sSplit(iStartColumnNumber))
                     ' Length above 4 keeps Substring(0, 4) from throwing, and a heading that
                     ' starts with "FEE " keeps the "Fee n" default instead.
                     If Len(sCost) > 4 Then
                        If UCase(sCost.Substring(0, 4)) <> "FEE " Then   'trap for that ugly section too
                           smVALREREL10ColumnHeadersPTX(i) = sCost
                        End If
                     End If
                  Catch ex As Exception
                  End Try
               Next
            Catch ex As Exception
            End Try

            'sets GL col number into array smVALREREL10GeneralLedgerColumnHeaderNames
            '   as presented by the file columns
            Try 'get gl column headings for debit and credit
               For i = 1 To 8
                  Select Case i
                     ' Indexes 10/11, 17/18, 21/22 and 25/26 are columns K-L, R-S, V-W and Z-AA,
                     ' one debit and credit heading pair per fee set.
                     Case 1 : iStartColumnNumber = 10
                     Case 2 : iStartColumnNumber = 11
                     Case 3 : iStartColumnNumber = 17
                     Case 4 : iStartColumnNumber = 18
                     Case 5 : iStartColumnNumber = 21
                     Case 6 : iStartColumnNumber = 22
                     Case 7 : iStartColumnNumber = 25
                     Case 8 : iStartColumnNumber = 26
                  End Select
                  sCol = sSplit(iStartColumnNumber)
                  smVALREREL10GeneralLedgerColumnHeaderNames(i) = Trim(sSplit(iStartColumnNumber))
               Next
            Catch ex As Exception
            End Try

            '-----------------------------------------------------------
            'build array for the prompt
            '-----------------------------------------------------------
            alFormOptionArray = New ArrayList
            Dim sBuildArray(5) As String

            'see which sets of fee columns have data
            i = 0
            For i = 1 To 5
               ii = 0
               Dim sSetLabel As String = ""
               Select Case i
                  Case 1 : ii = 3 : sSetLabel = "Columns D-E "
                  Case 2 : ii = 15 : sSetLabel = "Columns P-Q "
                  Case 3 : ii = 19 : sSetLabel = "Columns T-U "
                  Case 4 : ii = 23 : sSetLabel = "Columns X-Y "
                  Case 5 'nothing needed
               End Select

               If i = 5 Then
                  'always have an option for "all fees"
                  sBuildArray(i) = "ALL fees.  Create multiple records, one for each fee"
               Else
                  ' Once the 27-column check above has passed, this holds for every set, because
                  ' index 23 + 1 is still below 26.
                  If UBound(sSplit) > ii + 1 Then       'there is at least an income column
                     If Trim(sSplit(ii)) = "" Then
                        sBuildArray(i) = "Caution:  Column " & sSetLabel & " header on Row 1 is a blank value, indicating this set of columns is not in use"
                     Else
                        sBuildArray(i) = "Deferral = " & Trim(sSplit(ii)) & ":  Net of " & sSetLabel
                     End If
                  End If
               End If

               ' For this client code the generic descriptions built above are replaced, so this
               ' override must stay after them.
               Select Case UCase(sFASBClientCode)
                  Case "TREMONT"
                     Select Case i
                        Case 1 : sBuildArray(i) = "Deferral = Custom column: Fee income"
                        Case 2 : sBuildArray(i) = "Deferral = Custom column: Cost/expense"
                        Case 3, 4 : sBuildArray(i) = "N/A"
                        Case Else
                     End Select
               End Select
               alFormOptionArray.Add(sBuildArray(i))
            Next i

            Dim sChoice As String
            Dim sMsg As String
            sMsg = smFeed & "Please select which set of fee columns to amortize." & smFeed
            sMsg = sMsg & "     If both columns in a set contain values, the system will subtract one from the other and amortize the net result as either income or expense." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "Fee column headings on row 1 in the worksheet can be changed to descriptions more meaningful to your operation, bearing in mind the first column in a set will be considered income and the second column expense.  When importing multiple worksheets at the same time, column headings from the first worksheet will be selected." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "Column D, P, T and X headings become each fee description." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & "ALL fees:  The system will create multiple records, one for each net fee amount.  Doing so allows all fees to be included in monthly accounting and reporting at the same time." & smFeed
            sMsg = sMsg & smFeed
            sMsg = sMsg & cmChar
            sMsg = sMsg & "Fee columns" & cmChar
            sMsg = sMsg & "1000"           'nothing for help

            '--Force user selection
            If alFormOptionArray.Count > 0 Then
               sChoice = ModForm.qfunOptionBox(Me, sMsg, "Amortize which fees", "C", "C", "", True)
               Me.Refresh()
               ' A "C" answer still goes on to assign index 0 below, so the set D-E description is
               ' stored even though the whole run is flagged as cancelled.
               If sChoice = "C" Then
                  smHelpDescription = "0"       'force cancel to default returning field 1
                  bmCancelPBar = True           'force full system cancel
               End If
               ' The returned selection is a zero-based index into alFormOptionArray, not the set
               ' number shown. For example, 0 means columns D-E and 3 means columns X-Y.
               imVALREREL10ImportMultipleFeesColumnNumber = smHelpDescription
               smVALREREL10ImportMultipleFeesTheirColumnHeaders = alFormOptionArray(imVALREREL10ImportMultipleFeesColumnNumber)
               '----------------------------------------------------------------

               'tell the following routines whether to pick up the fees or not
               If imVALREREL10ImportMultipleFeesColumnNumber = 4 Then
                  bmVALREREL10CreateMultipleRecordsForMultipleFees = True
               End If
            End If


         Catch ex As Exception
            'for now, nothing
         Finally
            ' Clearing these in Finally keeps a later option prompt from seeing this prompt's
            ' entries or selection, even after an exception.
            alFormOptionArray = New ArrayList
            smHelpDescription = ""
         End Try
      End If  'from importing a file 


      '-----------------------------------------------------------
   End Sub

   Private Sub psubF8ThreadForJV()
      'do not change this name

      Try
         ' Any exception from the report thread is shown, and the run is marked cancelled.
         qsubPBarBeginoThread(Me)
         imError = 0
         bmCancelPBar = False
         psubF8ThreadSub()
         qsubPBarEndoThread()
      Catch exP8 As Exception
         qsubThreadExError(exP8.Message, exP8.ToString)
         imError = 0
         bmCancelPBar = True
         Exit Sub
      End Try
      imError = 0
   End Sub
   Private Sub psubF8ThreadSub()
      'do not change this name

      'build calculated array

      Dim i As Int32
      Dim sProgramAppu As String
      Dim iSaveAppu As Int32
      Dim alNewRecords As ArrayList
      Dim ss() As String

      almJVLineAmounts = New ArrayList
      almJVArray = New ArrayList      'this is the finished JV lines to report and upload
      almMethods = New ArrayList
      almCostCenters = New ArrayList
      imError = 0

      salPage = New ArrayList
      bmCancelPBar = False
      Me.Cursor = Cursors.WaitCursor

      If bmFASBGrossFees And ioption = 6 Then
         'asked bwo accounting to offer again the 4 doc monthly report for the RMs.  Several clients were asking.
         'Now we have Doc ASC fees not amortized by structured.  Some now even want the whole 4 doc set, in particular the Distribution report.
         'Just provide that one to client.
         Dim sMsg As String = ""
         Try
            'read the file 
            Dim alDistributionFile As New ArrayList
            Dim sSaveFileName As String
            ' This assumes a calc date in MM/dd/yyyy form: "03/31/2024" gives "202403", followed
            ' by the file name from its seventh character on. A shorter name throws, and the Catch
            ' turns that into the error shown below.
            Dim sSaveGroup As String = sCalcDate.Substring(6, 4) & sCalcDate.Substring(0, 2) & sLoanFileNameOnly.Substring(6)
            sSaveFileName = "Distribution" & sSaveGroup & ".txt"
            alDistributionFile = modDataFunReadAnyFile(ModForm.qfunGetWorkingFolder(smProgram) & "\DistributionFiles\" & sSaveFileName, "Creating Distribution report")
            sMsg = modFormatExcelCreateListviewFromArray(Me, alDistributionFile)
         Catch ex As Exception
            sMsg = "Error:" & smFeed & ex.ToString
         End Try
         ' Any non-empty text from building the listview is treated as an error, and the rest of
         ' this run is skipped.
         If sMsg <> "" Then
            Call qsubOK(sMsg, "Error occurred creating Fees Distribution report")
            Exit Sub
         End If

      Else
         'bwo the history of this logic,
         'but matches pmt as-is, thus will leave it as is
         sProgramAppu = smAPPU
         ' The APPU code and field count are switched only for the PPQ load and then put back, so
         ' the code that follows sees the program's own values.
         iSaveAppu = imMaxFields
         imMaxFields = 30
         smAPPU = "PPQ"
         Call psubModCustomerPPQ()
         smAPPU = sProgramAppu
         imMaxFields = iSaveAppu

         Call qsubPBar(-1, almRecords.Count, "Building report records ....")
         i = 0

         alNewRecords = New ArrayList
         If bParAmortizationReport Or bInterestAccrualReport Then

            'to force the above loading of calendar file,
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
         End If

         'fix up each record
         For i = 0 To almRecords.Count - 1
            ' Progress and the cancel check run only every 25th record. For example, i = 24
            ' reports record 25.
            If ((i + 1) Mod 25) = 0 Then
               qsubPBar(i + 1, 0, " ")
               If bmCancelPBar Then
                  Exit For
               End If
            End If

            modUnpack(almRecords(i))

            If bmVALREREL10CreateMultipleRecordsForMultipleFees Then
               samRecord(30) = modfunRemoveDiamondsFromID(samRecord(30), False)
            End If
            'modules below report to a certain worksheet and column.
            'just map these worksheets accordingly.
            If Not bParAmortizationReport Then
               Select Case smUSCchoice
                  Case "13", "40"
                     '06 = premium/discount
                     If bInterestAccrualReport Then

                        Dim sSplitJV() As String = Split(samRecord(13), smdot)
                        'sets total bucket to SplitJv(2) 
                        'here we must calculate the two period accrual and give it a bucket at the end

                        Dim sSaveBondID As String = samRecord(3)

                        samRecord(3) = sSplitJV(0)
                        Dim sHolder As String = modPack()
                        'call a io calculation based upon the two periods 
                        'cycle to the relevant calculate
                        Dim sSplit() As String
                        ' This is how many trailing rows of the payment stream are summed. Values
                        ' below 2 become 1. For example, 3 sums the last three rows' column 2, and
                        ' 0 sums only the last row.
                        Dim iTempTwoMonthOnly As Int32 = iSecondPeriodMonths
                        If iTempTwoMonthOnly < 2 Then iTempTwoMonthOnly = 1
                        Dim iAccrual As Decimal = 0
                        Dim alIO As ArrayList
                        alIO = modfunFASBBondPaymentStream(False, amCF(2), "")   'no first period date is passed
                        sSplit = Nothing
                        Dim iIO As Int32 = 0
                        For iIO = alIO.Count - iTempTwoMonthOnly To alIO.Count - 1
                           ' This skips negative indexes when the stream has fewer rows than the
                           ' months requested.
                           If iIO >= 0 Then
                              sSplit = Split(alIO(iIO), cmChar)
                              iAccrual = iAccrual + CDec(sSplit(2))
                           End If
                        Next
                        modUnpack(sHolder)

                        ' Three dot-separated parts are appended: the accrual formatted as
                        ' "#,##0.00" (1234.5 becomes "1,234.50"), column 10 of the last stream row
                        ' read, and sAccrualJVisFor.
                        samRecord(13) += smdot & Format(iAccrual, "#,##0.00") & smdot & If(sSplit Is Nothing, "", sSplit(10)) & smdot & sAccrualJVisFor

                        samRecord(9) = sSplitJV(1)
                        samRecord(10) = sSplitJV(2)

                        samRecord(3) = sSaveBondID
                     End If

                     samRecord(14) = samRecord(2)
                     samRecord(17) = samRecord(29)
                     samRecord(12) = samRecord(22)
                  Case Else
                     'most others
                     samRecord(14) = samRecord(19)
                     samRecord(17) = samRecord(27)
                     samRecord(12) = ""

                     samRecord(1) = samRecord(67)      'this is the residual date, which is CurrentActual for postings
                     samRecord(16) = samRecord(68)      'needed to have 2-3 periods solely for income and expense accrual
               End Select


               'same for all 
               samRecord(4) = samRecord(8)
               samRecord(8) = ""
               samRecord(11) = samRecord(6)
               samRecord(15) = samRecord(1)
               ' Fields 9 and 10 are read as backslash-separated pairs. The first parts go out as
               ' one record now, and the second parts, marked "E" in field 11, are added at the
               ' end of the loop. Each source record therefore yields two.
               If bmFASBLoanFeesAreInsteadPrincipal Then
                  Dim ss1() As String = Split(samRecord(9), "\")
                  Dim ss2() As String = Split(samRecord(10), "\")
                  'get the expense for this month
                  samRecord(9) = ss1(0)      'expense buckets
                  samRecord(10) = ss2(0)

                  alNewRecords.Add(modPack())

                  samRecord(11) = "E"
                  samRecord(9) = ss1(1)
                  samRecord(10) = ss2(1)

                  'LoadWas and ThisBal
                  Dim ss3() As String = Split(samRecord(22), "\")
                  ' When field 22 has no second part, the balance defaults to "0.00".
                  If UBound(ss3) > 0 Then
                     samRecord(24) = ss3(1)
                  Else
                     samRecord(24) = "0.00"
                  End If
               Else
                  'leave amort res and memo alone
               End If
            Else

               samRecord(6) = "3"
               samRecord(12) = samRecord(22)
               samRecord(4) = samRecord(2)
               samRecord(17) = samRecord(29)
               samRecord(5) = "0.00"       'perhaps will reuse in future, will be blank now
               samRecord(15) = samRecord(1)
               samRecord(18) = ""
               samRecord(19) = "0.00"
               samRecord(20) = "0"
               samRecord(8) = ""

               ' For par amortization, dot parts 3 and 4 of field 13 become the two buckets before
               ' the record is recalculated.
               ss = Split(samRecord(13), smdot)
               samRecord(9) = ss(3)
               samRecord(10) = ss(4)


               ' The record number passed is one-based.
               Call qsubCalcOneRecord(i + 1)
               Call qsubUpdateSamRecord()

            End If

            alNewRecords.Add(modPack())
         Next
         Call qsubPBar(almRecords.Count + 1, 0, " ")

         'clean up the records from the specialized reports like ppp, rfr and rld
         If Not bmCancelPBar Then
            '-------------select any current/new alNewRecords -----------------
            If bNewRecordsReport Then
               alNewRecords = pfunModReportNewRecordsOnly(alNewRecords, sCalcDate)
            End If
            '-------------select zero balance  -----------------
            If bZeroBalanceReport Then
               alNewRecords = pfunModReportZeroBalanceRecordsOnly(alNewRecords)
            End If
            '-------------------------------------------------------------------
            '--add the include/select all this month 
            '-------------------------------------------------------------------
            If bTakeAllThisMonth Then
               alNewRecords = pfunModReportTakeAllThisMonth(alNewRecords)
            End If

            imRVWidthReportNumber = 2

            Try
               bmAllowPBarToCancel = True
               ' Setting cancel when there is nothing to report also skips the report view,
               ' allocation, JV and posting steps below.
               If alNewRecords.Count = 0 Then
                  psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                  psubmodLVUpdatePbar(3, "", 11, 0)
                  Dim sMsg As String = "No records meet the requirements." & smFeed
                  Call qsubOK(sMsg, "Nothing to report")
                  bmCancelPBar = True
               Else
                  If bInterestAccrualReport Or bParAmortizationReport Then
                     'add io dp
                     If bParAmortizationReport Then
                        modReportingSortWork(alNewRecords, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        imRVWidthReportNumber = 3
                     Else
                        modReportingSortWork(alNewRecords, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)
                        imRVWidthReportNumber = 4
                     End If
                  Else
                     Select Case smUSCchoice
                        Case "13"
                           If RB6.Checked Then       'there was only one option here, this is it
                              If Not bDoingIssueCosts Then
                                 'discount income is reported below the line
                                 bFASBDiscountIsIncome = False                   'default
                              End If
                           End If
                           If bDoingIssueCosts Then
                              sExtraReportTitle += "  Column O, Costs"
                           Else
                              sExtraReportTitle += "  Premiums and Discounts"
                           End If
                     End Select
                     '------end of customizing extra report, the details column, dot 13 only
                     smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,D,N,R,R,A"
                     modReportingSortWork(alNewRecords, "3,9,10,11", "9,10,11", "USCFASBTB", bIncludeDetail, ListView1.Columns(3).Text, sExtraReportTitle)


                  End If

               End If  'count 0
            Catch exr As Exception
               Dim sEr As String = exr.ToString & smFeed
               Call qsubOK(sEr, "Error occurred building report records")
               bmCancelPBar = True
            End Try
         End If 'cancel pbar

         bmAllowPBarToCancel = False

         'actively close out modreporting
         alNewRecords = New ArrayList


         If Not bmCancelPBar Then
            ' The printer and orientation flags are forced for this view only and restored right
            ' after it.
            Dim bPrinter As Boolean = bmReportPrinter
            Dim bLand As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False
            Try
               qfunOpenAForm(FPBarForm, "REPORTVIEW")
               imRVWidthReportNumber = 1
            Finally
               bmReportPrinter = bPrinter
               bmLandscape = bLand
            End Try
         End If

         Call modReportingClear()

         'create and post jv

         If bIncludeTheJournal = False Then
            bmCancelPBar = True
         End If
         If bmCancelPBar = False Then
            If bmAllocate Then     'has this been programmed
               If bNewRecordsReport = False Then
                  ' Methods and cost centers are read only when their lists are empty. The lists
                  ' are reset at the start of this routine and again after setup editing.
                  If almMethods.Count = 0 Then
                     Call modAllocateReadMasterMethods()
                  End If
                  If imError = 0 AndAlso almCostCenters.Count = 0 Then
                     Call modAllocateReadCostCenters()
                  End If
                  If imError = 0 Then

                     bmDidAnyAllocationsOccur = False
                     smJVLineDebits = ""
                     ' imTitleLines must match the three title lines added just above.
                     salPage.Add(samCompanies(0, 4))
                     salPage.Add("As of: " & DateTime.Now)
                     salPage.Add("In, Out = counters for system purposes only.")
                     imTitleLines = 3

                     almJVArray = modfunAllocateAllocate(almJVArray, False, True)

                     If bmDidAnyAllocationsOccur Then
                        salPage.Add(" ")
                        Dim bAllocPrinterHold As Boolean = bmReportPrinter
                        bmReportPrinter = False
                        salPage.Add(" ")
                        If MLVColumns.Count > 0 Then
                           imRVWidthReportNumber = 9
                           qfunOpenAForm(FPBarForm, "REPORTVIEW")
                           imRVWidthReportNumber = 1
                        End If
                        bmReportPrinter = bAllocPrinterHold
                        salPage = New ArrayList
                     End If
                  End If
               End If
            End If
         End If

         imError = 0
         If Not bmCancelPBar Then
            Call modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
               smReportViewBigTitle = "Monthly Report Stream: Journal Voucher"
               qfunOpenAForm(Me, "REPORTVIEW")
               imRVWidthReportNumber = 1
            End If
         End If

         'this resets the samrecord to the original upon which the below resets the calendar array
         smReportViewBigTitle = ""
         ' samRecord is reset before the calendar array, because the reset below depends on it.
         Call modsubUSCsetSamRecord(smUSCchoice)

         If bParAmortizationReport Then
            'reset the calendar array to the correct date
            amCF(2) = amCF(1)
            bParAmortizationReport = False
         End If

         salPage = New ArrayList


         'the report viewer is ready
         alMLVColumnNames = New ArrayList
         MLVColumns = New ArrayList
         MLV = New ArrayList
         MLVText = ""
         smFormReportViewSortStuff = ""

         'build allocation JV
         If bmCancelPBar = False Then

            ' amCF(1) is moved to the month end only while the upload file is built, then
            ' restored.
            Dim sSaveDateString As String = amCF(1)

            Dim dt As Date = modGetDate(sCalcDate, True)

            ' This replaces the day with the last day of the month. For example, "02/15/2024"
            ' becomes "02/29/2024".
            amCF(1) = sCalcDate.Substring(0, 3) & Format(DateTime.DaysInMonth(dt.Year, dt.Month), "00") & sCalcDate.Substring(5)

            salPage = modJVCustomUpload.modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
            If bmCancelPBar = False Then
               If salPage.Count > 0 Then

                  Call modDatasubSaveAnyFile(samCompanies(0, 17), "Posting file", salPage, False)

                  'copy to clipboard
                  Dim alc As New ArrayList
                  For i = 0 To salPage.Count - 1
                     ' Line feeds are stripped from each line before it goes to the clipboard.
                     alc.Add(CStr(salPage(i)).Replace(smFeed, ""))
                  Next
                  Call qsubCopyToClipboard(alc, True, samCompanies(0, 17))
                  smReportViewBigTitle = "General Ledger Postings"
                  Call qsubViewClipboard()
                  smReportViewBigTitle = ""
                  Me.Refresh()
               End If
            End If

            'a different postings file code here versus allocate allows for proper division of those notes that are updated on two sheets.

            amCF(1) = sSaveDateString
         End If
      End If
   End Sub

   Private Sub psubF9LoadSetupEditPMethods()

      If LabelF9.Visible Then
         'to edit methods, cost centers and chart of accounts
         Dim bSaveChanged As Boolean = bmChanged
         Dim iSaveCurrent As Int32 = imCurrent
         Dim iSaveIWhat As Int32 = imWhat
         ' The graph array is set aside while the setup dialog runs and put back afterwards.
         Dim alSaveGraph As New ArrayList
         If alGraph.Count > 0 Then
            alSaveGraph.AddRange(alGraph)
            alGraph = New ArrayList
         End If

         Me.Cursor = Cursors.WaitCursor
         ' The "T" lock is taken before the dialog, and the Finally below always releases it.
         ' Errors from the unlock are ignored.
         qsubLock("T")
         If imError = 0 Then
            Dim FormChild As Form
            FormChild = New SetupEditPMethods
            bmWasSetupEditCalledFromFieldsScreen = True     'want the exit allocation screen direct to field screen
            Try
               FormChild.ShowDialog(Me)
            Catch ex As Exception
               Dim sMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
               Dim sTitle As String = "An error occurred trying to open (or while operating within) module: " & FormChild.Name & smFeed
               Call qsubInternalError(sTitle, sMessage)
               'Finally cleans up the formchild
            Finally
               FormChild.Dispose()
               Try
                  qsubUnLock("T")
               Catch
               End Try
            End Try
         Else
            ' If locking left an error, the dialog is skipped and the error is cleared.
            imError = 0
         End If
         bmWasSetupEditCalledFromFieldsScreen = False     'default
         Me.Refresh()
         'and restore the paymentmethod array
         almMethods = New ArrayList
         almCostCenters = New ArrayList

         'and restore the graphic array
         If alSaveGraph.Count > 0 Then
            alGraph = New ArrayList
            alGraph.AddRange(alSaveGraph)
         Else
            alGraph = New ArrayList
         End If
         bmChanged = bSaveChanged
         imCurrent = iSaveCurrent
         imWhat = iSaveIWhat


         imRVWidthReportNumber = 1      'after above report results

         'see if there are RTF items to repair
         'for RTF bug
         alModColorChangeFontsForTheseForms = New ArrayList
         alModColorChangeFontsForTheseForms.Add(ListView1)
         psubModColorSetFontSizes()

         Me.Cursor = Cursors.Default
         Call qsubMoveCursor(alMoveCursorArray)
      End If

   End Sub
End Class
