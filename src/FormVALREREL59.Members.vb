Partial Class FormVALREREL59

    ''' <summary>
    ''' A row of the schedule with sTitle in its first column and the other columns blank.
    ''' </summary>
    Private Sub psubBlankLine(ByVal sTitle As String)
        RD(0) = sTitle
        For iCol As Integer = 1 To UBound(RD)
            RD(iCol) = " "
        Next
        salPage.Add(modfunListViewJoin("Y"))
    End Sub

    ''' <summary>
    ''' The blank rows (iSkipRows) that separate one month's activity from the next.
    ''' </summary>
    Private Sub psubSkiprows()
        For iRow As Integer = 1 To iSkipRows
            psubBlankLine("")
        Next
    End Sub

    ''' <summary>
    ''' The column letters (A to G) over the schedule's amount columns, repeated before the recap
    ''' (iBlock 1) and before each year of the monthly schedule (iBlock 2), with the deferral type
    ''' sDType; in the report view the row carries the sFuture format of the captions.
    ''' </summary>
    Private Sub psubColumnLetters(ByVal sFuture As String, ByVal iBlock As Integer, Optional ByVal sDType As String = "")
        If iBlock = 1 Then
            RD(0) = "Recap: " & sDType
        Else
            RD(0) = "Schedule: " & sDType
        End If
        For iCol As Integer = 1 To 7
            If iCol <= UBound(RD) Then RD(iCol) = Chr(Asc("A") + iCol - 1)
        Next
        salPage.Add(modfunListViewJoin("Y"))
        If sFuture <> "" Then
            Dim sCaption As String = RD(0)
            RD(0) = sFuture & sCaption
            MLV(MLV.Count - 1) = Join(RD, cmChar)
        End If
    End Sub

    Private Sub psubf6()
        If LabelF6.Visible = True Then
            ' Graph state is reset before the graph form opens.
            ModListView.smCalculateGraphDate = ""
            ModListView.bmGraphRecordsHaveNotBeenCalculated = False
            ModListView.bmGraphDidNegativeAmountsExist = False
            ModListView.imGraphMultipleMonths = 0
            ' A copy is taken before the dialog opens so the Finally block below can restore the
            ' list.
            Dim alOldGraph = New ArrayList
            alOldGraph.AddRange(ModListView.alGraph)
            Dim iOldLVHighlight = ModListView.imGraphInputLV2Highlight
            qsubDoingPBar(qBoxGraph, QBoxPB, 1, "Creating Graph Input", 1, 100)
            psubInitializealProgressBar()
            Dim F As Form = New FormGraphInput
            Try
                F.ShowDialog(Me)
            Catch ex As Exception
                Dim b = ModListView.alGraph.Count
                Dim sMsg = String.Concat(ex.ToString, moddata.smFeed)
                ' A failing graph form hides LabelF6. Because this method only runs while LabelF6
                ' is visible, the graph option stays off from then on.
                LabelF6.Visible = False
            Finally
                F.Dispose()
                qsubDoingPBar(qBoxGraph, QBoxPB, 3, "", 1, 100)
                qBoxGraph.Visible = False
                Try
                    ' The saved copy is put back after the dialog closes, so changes the graph
                    ' form makes to alGraph and the highlight do not outlast it.
                    ModListView.alGraph = New ArrayList
                    ModListView.alGraph.AddRange(alOldGraph)
                    ModListView.imGraphInputLV2Highlight = iOldLVHighlight
                Catch
                    LabelF6.Visible = False
                End Try 'if cancel is pressed on Graph form, this fails
                moddata.smHelpDescription = ""
                moddata.imError = 0
            End Try
            ' Fonts are reapplied to ListView1 only after the graph form has closed.
            ModListView.imRVWidthReportNumber = 1
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
            ModColor.psubModColorSetFontSizes()
            Cursor = Cursors.Default
            qsubMoveCursor(alMoveCursorArray)

        End If
    End Sub

    Private Sub psubPrintListView()

        Me.Cursor = Cursors.WaitCursor

        Call qsubDoing(True, "Preparing")

        salPage = New ArrayList
        salPage.Add(cmLineOne)
        Dim s As String = ""
        Try
            Dim sarr As String() = Split(modfunUSCname(smUSCchoice), "-", -1, CompareMethod.Text)
            ' The title is the text before the first hyphen. A name without a hyphen is used
            ' whole.
            s = sarr(0)
        Catch
            s = modfunUSCname(smUSCchoice)
        End Try
        salPage.Add(s & cmPageNumber)
        salPage.Add("Payments per year=" & dpaymentsperyear & "  Term=" & dterm)


        Try
            ' RF and RD hold 8 entries each, and the last ListView column is never copied into RD,
            ' so at most 9 ListView columns fit; more would throw and land in the Catch below.
            ReDim modListView.RF(7), modListView.RD(7)
            modListView.RF(0) = "L12"
            modListView.RF(1) = "R17"
            modListView.RF(2) = "R17"
            modListView.RF(3) = "R16"
            modListView.RF(4) = "R18"
            modListView.RF(5) = "R18"
            modListView.RF(6) = "R16"
            modListView.RF(7) = "R18"

            For iCol As Integer = 0 To ListView1.Columns.Count - 2
                modListView.RD(iCol) = Trim(ListView1.Columns.Item(iCol).Text)
            Next

            salPage.Add(modfunListViewJoin("N"))

            Dim iRow As Integer = 0
            ' The underline goes after the first row, or after the second when a loan ID row is
            ' shown or the call came from an import. imTitleLines marks where the title block
            ' ends.
            If bIWasCalledByImport Then iRow = 1
            If bDisplayTheirLoanID Then iRow = 1
            For iLine As Integer = 0 To ListView1.Items.Count - 1
                For iCol As Integer = 0 To ListView1.Columns.Count - 2
                    modListView.RD(iCol) = Trim(ListView1.Items.Item(iLine).SubItems.Item(iCol).Text)
                Next
                salPage.Add(modfunListViewJoin("N"))
                If iLine = iRow Then
                    salPage.Add("<Underline>")
                    imTitleLines = salPage.Count + 1
                End If
            Next

            Dim bOld As Boolean = bmReportPrinter
            ' The report printer flag is off only for this print, and the old value is restored
            ' after a normal return.
            bmReportPrinter = False
            qsubPrintDocument(imTitleLines, "Schedule", bmReportPrinter)
            bmReportPrinter = bOld

        Catch ex As Exception
            Dim sMessageString As String = Err.Description & smFeed & smFeed & _
                                    ex.ToString & smFeed
            qsubOK(sMessageString & qfunPadForBiggerMsgBox(100), "An error occurred")
        End Try

        salPage = New System.Collections.ArrayList

        Call qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Asks which report to print (the straight-line/NET report list), sets the report flags for
    ''' that choice and runs the journal-voucher thread; choice 0 is the enlarged view of the
    ''' import schedule. Options 1 to 8 are reports 2 to 9 with records, 9 to 16 the same reports as
    ''' subtotals only.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        bNewRecordsReport = False
        bZeroBalanceReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        sAccrualJVisFor = ""
        sExtraReportTitle = ""

        ' This is only a reminder and does not stop the print.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        Dim sTopLine As String = pfunModReportSetBondReportQuestionsSL(bDoingIssueCosts)
        Dim sResp As String = ModForm.qfunOptionBox(Me, sTopLine, "Report Selection", "C", "C", "", True)
        Dim iChoice As Integer = -1
        If sResp <> "C" Then iChoice = CInt(smHelpDescription)
        smHelpDescription = ""
        alFormOptionArray = New ArrayList
        smReportViewBigTitle = ""

        If iChoice = 0 Then
            smReportViewBigTitle = "Bond listing"
            btnf2_Click(New System.Windows.Forms.Button, New System.EventArgs)
        ElseIf iChoice > 0 Then
            ' Options 9 to 16 repeat reports 2 to 9 without the records.
            If iChoice > 8 Then
                bIncludeDetail = False
                iChoice -= 8
            End If
            imReportNumber = iChoice + 1
            Select Case imReportNumber
                Case 2
                    ' Trial balance, journal voucher and posting file.
                Case 3
                    bNewRecordsReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "New records"
                Case 4
                    bZeroBalanceReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Zero balance records"
                Case 5
                    bInterestAccrualReport = True : bInterestAmoNETreport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "NET: Interest +/- discount/premium recognition"
                Case 6
                    bInterestAccrualReport = True
                    sExtraReportTitle = "Accrued interest"
                Case 7
                    bInterestAccrualReport = True : sAccrualJVisFor = "1"
                    sExtraReportTitle = "Accrued interest from AccrueFrom date"
                Case 8
                    bParAmortizationReport = True : bIncludeTheJournal = False
                    sExtraReportTitle = "Par amortization"
                Case 9
                    bDoingRowHeaderReport = True
                    sExtraReportTitle = "Row Header subtotals"
            End Select

            ' Accrual and par reports need the calculation period to be one month when more than one
            ' month is being calculated.
            If (bInterestAccrualReport And Not bInterestAmoNETreport) AndAlso modDateYYMM(sParAmortizeThruDate) <> modDateYYMM(amCF(2)) AndAlso iSecondPeriodMonths > 1 Then
                qsubOK(smFeed & "This report does not support multiple months." & smFeed & smFeed & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed, "Set reporting period to 1 month")
            Else
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
            End If
        End If

        bInterestAccrualReport = False
        bInterestAmoNETreport = False
        bParAmortizationReport = False
        smReportViewBigTitle = ""
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub psubCopyListView()

        Me.Cursor = Cursors.WaitCursor

        Dim sMsg As String = "The schedule can be copied in its current format or columns and rows can be switched."
        sMsg = sMsg & smFeed

        sMsg = sMsg & "Yes = Current format" & smFeed
        sMsg = sMsg & "No  = Switch columns and rows" & smFeed
        sMsg = sMsg & smFeed
        Dim sChoice As String = qfunMsgBox(sMsg, "Output format?", "YNC", "Y", "")

        Me.Refresh()

        ' Y copies the current layout, N copies with columns and rows switched, and C cancels
        ' without touching the clipboard.
        If sChoice <> "C" Then
            Call qsubDoing(True, "Copying schedule")

            Me.Cursor = Cursors.WaitCursor

            salPage = New ArrayList
            If sChoice = "Y" Then
                salPage = modfunListViewCopyRegular(ListView1, False)
            Else
                salPage = modfunListViewCopySwitch(ListView1, 5, False)

            End If
            ' bLVwasCopied is set only when more than 30 rows were copied.
            If ListView1.Items.Count > 30 Then
                bLVwasCopied = True
            Else
                bLVwasCopied = False
            End If

            Try
                ' The clipboard is loaded from the saved file, so the clipboard and the
                ' tab-delimited file hold the same rows.
                Call modDatasubSaveAnyFileNew(smUSCcopyfile, "Schedule", salPage, True)
                Call qsubSetDataObjectFromAFile(smUSCcopyfile)
                ' This counts every line in salPage, so any header lines are included in the
                ' number reported.
                Dim i As Integer = salPage.Count
                sMsg = i & modfunPlural(i, " row was ", " rows were ") & "copied to the Clipboard and can be pasted elsewhere, such as a spreadsheet." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & "The same data was also saved in this tab delimited file:" & smFeed
                sMsg = sMsg & ModdataFunGetOurFolderPathAndFileName(smUSCcopyfile) & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
                Call qsubOK(sMsg & qfunPadForBiggerMsgBox(100), "Copy complete")
            Catch ex As Exception
                Dim sMessageString As String = Err.Description & smFeed & smFeed & _
                                        ex.ToString & smFeed
                Call qsubOK(sMessageString & qfunPadForBiggerMsgBox(100), "An error occurred")
            End Try

            Call qsubDoing(False, "")
        End If

        salPage = New System.Collections.ArrayList
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubSetLV1ColumnNames()

        ' This is set after psubInitialize clears samRecord, so moving that ReDim later would wipe
        ' it.
        samRecord(14) = "1"                               'this is 1 if rows in spreadsheet are blank for cash flow schedule
        bFASBZERORATEOKAY = False
        ' The schedule's columns keep the captions the designer gives them (month, interest, par,
        ' deferral and carrying amount).

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        ' Report widths are read only before the form counts as loaded, so later calls keep the
        ' user's widths.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
    End Sub

    ''' <summary>
    ''' Fills ListView1 with the payment schedule, its banners and totals, and builds
    ''' ModListView.alGraph for the chart. The record is restored on exit.
    ''' </summary>
    Private Sub psubFillListView()
        ' Indices 1 to 4 hold the payment, interest, principal and adjusted amounts for the
        ' current year. They are filled only when called by import.
        Dim taccumbeginprin(5) As Double 'tracks annual subtotals for import

        Cursor = System.Windows.Forms.Cursors.WaitCursor


        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        qsubDoing(True, "Calculating")
        Dim ix As Integer = 0
        Dim alPlain As New ArrayList  '11/26/2019 handle ibquestfcurrentIBRrate pass back
        ' The whole record is snapshotted here because the loop below unpacks every stream row
        ' into samRecord, and fields 2 and 20 are rewritten before that. The end of this method
        ' unpacks this snapshot so the form sees its own record again.
        Dim samsave As String = moddata.modPack()
        Dim smsaveRateBEGIN As String = moddata.samRecord(16)
        Dim smsaveRateBEGINIR As String = moddata.samRecord(30) 'this is a string (array)
        Dim smFileDesc As String = "Me" & moddata.cmChar
        ' When imported, the header starts with the user description from field 30 instead of
        ' "Me".
        If bIWasCalledByImport = True Then
            'change ".. C¬10.00  ..
            'to    ".. C10.00   ..
            smFileDesc = moddata.samRecord(30) 'this is user desc
            Dim sd1 As String = smFileDesc
            If Len(sd1) > 1 Then
                Try
                    ' A trailing "*" is stripped so the marker does not appear in the description
                    ' text.
                    If sd1.Substring(Len(sd1) - 1, 1) = "*" Then 'meaning constantprincipal
                        smFileDesc = Trim(sd1.Substring(0, Len(sd1) - 1))
                    End If
                Catch
                    smFileDesc = moddata.samRecord(30)
                End Try
            End If
            smFileDesc = smFileDesc & moddata.cmChar
        End If

        ' Field 20 becomes payments per year plus suffixes. For example, "12" with day count "365"
        ' and field 52 = 0 gives "12-365". A value above 0 in field 52 adds "-C" and copies that
        ' value into field 2 as the payment. A non-import with field 52 > 0 gives "12-360-C".
        If bIWasCalledByImport = True Then
            Try
                moddata.samRecord(20) = sOriginalPaymentsPerYear
                ' Day count 360 with no constant principal keeps the bare per-year value.
                If moddata.samRecord(51) = "360" And CDbl(moddata.samRecord(52)) = 0 Then

                Else
                    moddata.samRecord(20) = moddata.samRecord(20) & "-" & moddata.samRecord(51)
                End If
                If (CDbl(moddata.samRecord(52)) > 0) Then
                    moddata.samRecord(20) = moddata.samRecord(20) & "-C"
                    moddata.samRecord(2) = moddata.samRecord(52)
                End If

            Catch ex As Exception
                'pass
            End Try
        Else
            ' An empty or non-numeric field 52 makes CDbl throw. The Catch leaves field 20
            ' unchanged.
            Try
                If (CDbl(moddata.samRecord(52)) > 0) Then
                    moddata.samRecord(20) = moddata.samRecord(20) & "-360-C"
                    moddata.samRecord(2) = moddata.samRecord(52)
                End If
            Catch
            End Try
        End If

        ' Each value takes a fixed position in this cmChar-delimited record. Inserting or removing
        ' one shifts every later field, including the two blank slots.
        smFileDesc = smFileDesc & moddata.samRecord(3) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(7) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(4) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(5) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(19) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(1) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(2) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(20) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(17) & moddata.cmChar
        smFileDesc = smFileDesc & " " & moddata.cmChar
        smFileDesc = smFileDesc & " " & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(31) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(32) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(36) & moddata.cmChar

        alPlain.Add(smFileDesc)
        alPlain = ModFASBUSCLoans.modfunFASBLoanPaymentStream("12/31/2199", False, alPlain, 0)

        ' Entry 0 of alFASBErrors is a title, so a count of 1 means no errors. An empty stream
        ' with no errors gets the generic message.
        If ModFASB.alFASBErrors.Count > 1 Or alPlain.Count = 0 Then
            smFileDesc = moddata.smFeed
            If ModFASB.alFASBErrors.Count > 1 Then
                Dim ic As Integer
                For ic = 1 To ModFASB.alFASBErrors.Count - 1 'error 1 is title
                    smFileDesc = smFileDesc & CStr(ModFASB.alFASBErrors(ic)) & moddata.smFeed
                Next
            Else
                smFileDesc = "Unable to create payment stream." & moddata.smFeed
            End If

            LabelF6.Visible = False

            psubdisplayerror(smFileDesc)
            TboxEIRC.Text = "?"
        Else
            Try
                moddata.modUnpack(alPlain(0))
                ' Unpacking the first stream row overwrites field 30, which holds a rate array and
                ' not just text, so the value saved on entry is put back.
                moddata.samRecord(30) = smsaveRateBEGINIR
            Catch

            End Try
            psubSetLV1ColumnNames()
            ModListView.alGraph = New ArrayList
            Dim Sline As String = ""


            ' An import puts a beginning balance line first, which pushes the two header rows down
            ' by one.
            Dim iGraph As Integer = 0 'assume they have a beginning loan balance to skip

            'create column for Totals if necessary
            If bIWasCalledByImport = True Then 'then we inserted a beginning balance line..
                iGraph = 1
            End If

            ' The list must already hold rows iGraph and iGraph+1 from the column setup. Each
            ' graph column label joins those two header texts with a space. This code sits outside
            ' any Try, so a short list raises here.
            Sline = "C" & moddata.cmChar & ListView1.Items(iGraph + 1).SubItems(0).Text & moddata.cmChar & "Desc" & moddata.cmChar & "Count"
            Sline = Sline & moddata.cmChar & "P+I Flow"

            Dim ic As Integer

            For ic = 2 To 7
                Sline = Sline & moddata.cmChar & ListView1.Items(iGraph).SubItems(ic).Text
                Sline = Sline & " " & ListView1.Items(iGraph + 1).SubItems(ic).Text
            Next


            ModListView.alGraph.Add(Sline)  'the first column of the graph starts with letter "C" meaning Category


            'fill in the first line
            ModListView.imGraphInputLV2Highlight = 5
            Dim smCol As String = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"
            Dim smQ As String = " "
            If bIWasCalledByImport = True Then
                smQ = "PaysPerYear: " & moddata.samRecord(44)
                Dim s62percentP As String = " of P&I"
                ' Field 52 decides the basis text. At 0 it reads P&I. Below 1 it is a reduction
                ' rate shown as a percent, so 0.025 shows "2.50000%". At 1 or above it is a
                ' constant principal amount. Field 50 = "T" overrides all of these with interest
                ' only.
                If CDbl(moddata.samRecord(52)) = 0 Then
                    'pass
                Else
                    If CDbl(moddata.samRecord(52)) < 1 Then
                        s62percentP = " of Principal % Reduction: " & Format(CDbl(moddata.samRecord(52)) * 100, "#0.00000") & "%"
                    Else
                        s62percentP = " of Constant Principal: " & moddata.samRecord(52)
                    End If
                End If
                If moddata.samRecord(50) = "T" Then
                    s62percentP = " of Interest only"
                End If
                smQ = smQ & s62percentP

            End If
            smCol = " "
            Dim lvi As ListViewItem
            lvi = ModListView.pfunLVNewWHITEFiller(smQ)
            With lvi
                .SubItems.Add(smCol)
                lvi.SubItems.Add("BeginRate: " & moddata.samRecord(1))
                lvi.SubItems.Add(" ")
                lvi.SubItems.Add("BeginEIR: " & moddata.samRecord(16))
                lvi.SubItems.Add(Format((dprincipal), "#,##0.00"))
                ' When fees are treated as principal, the deferral column repeats the principal.
                If bmFASBLoanFeesAreInsteadPrincipal = True Then
                    lvi.SubItems.Add(Format((dprincipal), "#,##0.00"))
                Else
                    lvi.SubItems.Add(Format((ddeferral), "#,##0.00"))
                End If

                lvi.SubItems.Add(Format((dadjustedprincipal), "#,##0.00"))
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
            Dim tPrinPayments As Double = 0
            Dim tInterestpayments As Double = 0
            Dim tAmortizations As Double = 0
            Dim tadjustedprincipal As Double = 0

            Dim bIneedmsg As Boolean = False
            Dim dstartrate As Double = 0
            Dim dnewrate As Double = 0
            Dim smnewrate As String = ""
            Dim smnewrateBEGINIR As String = ""
            Dim sMsgconstantbalance As String = ""
            dOurTerm = dterm

            ' A zero term falls back to field 7. A parse failure keeps the term at 0.
            If dOurTerm = 0 Then
                Try
                    dOurTerm = CDbl(samRecord(7)) 'just in case user did not set an import term for unknown
                Catch exz As Exception
                    dOurTerm = 0
                End Try
            End If
            Dim dmyterm As Double = dtermballoon         'ballooned terms
            If dmyterm = 0 Then
                If CDbl(samRecord(17)) > 0 Then
                    If CDbl(samRecord(17)) < dmyterm Then
                        dmyterm = CDbl(samRecord(17))
                    End If
                End If
            End If
            ' A balloon term above 1 replaces the term, so the "to go" counts run down to the
            ' balloon and not the full term.
            If dmyterm > 1 Then
                'balloon gives a new term
                dOurTerm = dmyterm 'from LoanTerms.dtermBalloon
            End If


            Dim bNeedoutputPayChangeInBalloonEngi As Boolean = False

            ' Each row is processed inside its own Try. A parse failure skips the rest of that
            ' row, but list items already added for it stay.
            For ix = 0 To alPlain.Count - 1
                Try
                    moddata.modUnpack(alPlain(ix))

                    dstartrate = CDbl(samRecord(1))
                    If ix = 0 Then
                        dnewrate = dstartrate
                        ' The saved begin EIR is replaced by the first stream row's field 16. This
                        ' is the value written back into field 16 after the snapshot is restored,
                        ' not the value read on entry.
                        smsaveRateBEGIN = samRecord(16)
                    End If
                    ' Field 22 is split on "\". Part 1 is added to the interest totals and part 2
                    ' to the adjusted principal totals. Part 3, when present, is a day-of-month
                    ' and term code.
                    Dim sa() As String = Split(moddata.samRecord(22), "\")

                    Dim sAmort As String = sa(0)
                    Dim sPlace As String = "000"
                    ' Terms under 100 use two digits, as in "Mo 07/53". Longer terms use three, as
                    ' in "Mo 007/353".
                    If dOurTerm < 100 Then
                        sPlace = "00"
                    End If
                    Dim bIneedTYPEofCHANGE As Boolean = False
                    Dim sMsg As String = ""
                    Dim smline2add As String = " @ 30/360"
                    If UBound(sa) > 2 Then 'normal time it contains the dtermCON
                        'as a code it says what dayofmonth and termtopay
                        Try
                            ' The code needs at least 5 characters. For example, "15360" gives " @
                            ' 15/360", and a shorter code leaves the suffix empty.
                            smline2add = " @ " & sa(3).Substring(0, 2) & "/" & sa(3).Substring(2, 3)
                        Catch ex As Exception
                            smline2add = ""
                        End Try
                    End If
                    If bFASBAllowLoanRateAdjustment = True Then
                        ' dnewrate starts at the first row's rate, so no banner appears at the
                        ' start. A banner is added above the first row that carries a different
                        ' rate, and that rate then becomes the one compared.
                        If dnewrate <> CDbl(samRecord(1)) Then
                            sMsg = "*"
                            sMsgconstantbalance = sMsg & sAmort & " Changes"
                            bIneedmsg = True
                            dnewrate = CDbl(samRecord(1))
                            smnewrate = samRecord(1)
                            smnewrateBEGINIR = samRecord(16)
                            lvi = ModListView.pfunLVNewWHITEFiller("*Start using")
                            With lvi
                                If moddata.samRecord(20) = "26" Then
                                    .SubItems.Add("New Pay " & moddata.samRecord(34))
                                Else
                                    .SubItems.Add(" ")
                                End If
                                .SubItems.Add("New Rate " & smnewrate & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add("New EIR " & smnewrateBEGINIR & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .BackColor = ModColor.ModColorST1
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                    End If


                    If bIamAfile = True Then
                        sMsg = sMsg & sAmort

                        sMsg = sMsg & "  # " & Format((ix + 1), "#0") & smline2add


                    Else 'We are formatting the amortization stream here
                        If moddata.samRecord(20) = "26" Then
                            sMsg = sMsg & "Mo " & Format((ix + 1), sPlace) & " " & sAmort
                        Else
                            ' The second count is the payments left. For example, with a term of
                            ' 360, row 0 shows "Mo 001/359".
                            sMsg = sMsg & "Mo " & Format((ix + 1), sPlace) & "/" & Format((CInt(dOurTerm) - (ix + 1)), sPlace)
                        End If


                    End If

                    Dim dprinP As Double = CDbl(samRecord(24))
                    ' With fees as principal, the principal column is the payment less interest.
                    ' For example, 1,000.00 - 600.00 = 400.00.
                    If bmFASBLoanFeesAreInsteadPrincipal = True Then
                        dprinP = CDbl(samRecord(2)) - CDbl(sa(1))
                    End If

                    lvi = ModListView.pfunLVNewWHITEFiller(sMsg)
                    With lvi
                        .SubItems.Add(samRecord(2)) '(dw)
                        .SubItems.Add(sa(1))
                        .SubItems.Add(Format(dprinP, "#,##0.00"))
                        .SubItems.Add(sa(2))
                        .SubItems.Add(samRecord(19))
                        .SubItems.Add(samRecord(26))

                        .SubItems.Add(samRecord(27))
                        If bIneedTYPEofCHANGE = True Then

                            lvi.BackColor = ModColor.ModColorST1


                        End If

                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                    If bIWasCalledByImport = True Then
                        Try
                            taccumbeginprin(1) += CDbl(samRecord(2))
                            taccumbeginprin(2) += CDbl(sa(1))
                            taccumbeginprin(3) += dprinP
                            taccumbeginprin(4) += CDbl(sa(2))
                            ' A year closes when the first three characters of sMsg read DEC, or
                            ' on the final row. In the "Mo " layout and on rows with a "*" prefix
                            ' those characters are never DEC, so there only the final row closes
                            ' the year.
                            If UCase(sMsg.Substring(0, 3)) = "DEC" Or (ix = alPlain.Count - 1) Then
                                bNeedoutputPayChangeInBalloonEngi = True
                                'giving an annual summary ..
                            End If
                        Catch

                        End Try

                    End If

                    Dim slasti As String = ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text
                    Dim slasti2 As String = slasti
                    Try
                        'default is PmtNumber
                        Dim sa2() As String = Split(slasti2, "/")
                        If UBound(sa2) > 0 Then
                            slasti = "Pmt" & sa2(0) & " ToGo" & sa2(1)
                        End If
                    Catch
                        slasti = slasti2
                    End Try

                    ' The graph row is built from the last list item, so it must come right after
                    ' the payment row is added. If the paydown, rate change or annual lines were
                    ' added first, their text would be charted instead.
                    Sline = "1" & moddata.cmChar & slasti & moddata.cmChar & slasti2 & moddata.cmChar & "0" 'null says this amortpayment counts to production
                    Dim iall As Integer = 0
                    iall = 1
                    'for totals do we really want +/- principal? ' I think no, bec a total can be added or subtracted
                    'When adding debits and credit amounts. But when examining the total 
                    'impact on interest, should it be presumed that they are
                    'contra to each other? probably so.
                    For iall = 1 To 7
                        Sline = Sline & moddata.cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(iall).Text
                    Next
                    ModListView.alGraph.Add(Sline) 'toend may mean twelve lines if done monthly for year. whatever


                    tPrinPayments += CDbl(samRecord(2))
                    tInterestpayments += CDbl(sa(1))
                    tAmortizations += dprinP
                    tadjustedprincipal += CDbl(sa(2))

                    If bAllowFASBLoanPaydown = True Then
                        Try
                            If CDbl(moddata.samRecord(37)) > 0 Then
                                ' Field 38 is "EIR\new rate". The new rate is optional and shows
                                ' only when it is non-empty.
                                Dim APaydown() As String = Split(samRecord(38), "\")
                                Dim sPaydownEIR As String = APaydown(0)
                                Dim sNewRate As String = ""
                                If UBound(APaydown) > 0 Then
                                    If APaydown(1) <> "" Then
                                        sNewRate = APaydown(1)
                                    End If
                                End If

                                lvi = ModListView.pfunLVNewWHITEFiller("   Paydown portion=")
                                With lvi
                                    .SubItems.Add(moddata.samRecord(37))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sPaydownEIR)
                                    If sNewRate <> "" Then
                                        .SubItems.Add("New EIR " & sNewRate & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch

                        End Try

                        Try
                            'you may get ".. 2.0034\ .. there should always be a separator
                            If Trim(moddata.samRecord(39)) <> "" Then
                                ' Field 39 holds new rate, EIR and new payment separated by "\".
                                ' Part 2 is read only when field 52 is 0. If parts are missing,
                                ' the Catch drops the whole line.
                                Dim APaydown() As String = Split(moddata.samRecord(39), "\") 'rateEIR when old pay changes by a new rate
                                'could make line "rateEIR_\dtermCON,dAccumOffset"
                                lvi = ModListView.pfunLVNewWHITEFiller("   Rate Change=") ' AT TERM BALANCE
                                With lvi
                                    If samRecord(52) = 0 Then
                                        'when we print a rate change that was computed to fit any factor below the current amount.
                                        'then just print the EIR change
                                        .SubItems.Add("New Pay " & APaydown(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("New Rate " & APaydown(0) & "%") '# is PaymentNumber
                                    .SubItems.Add(" ")
                                    If APaydown(1) <> "" Then
                                        .SubItems.Add("New EIR " & APaydown(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch
                        End Try
                        Try
                            'you may get ".. 2.0034\ .. there should always be a separator
                            If Trim(moddata.samRecord(64)) <> "" Then
                                ' Field 64 has the same three-part layout as field 39, with the
                                ' same dependence on field 52.
                                Dim APaychange() As String = Split(moddata.samRecord(64), "\") 'rateEIRPAy\dtermAT
                                'could make line "rateEIR_\dtermCON,dAccumOffset"
                                lvi = ModListView.pfunLVNewWHITEFiller("  Payment Change=")
                                With lvi
                                    If samRecord(52) = 0 Then
                                        .SubItems.Add("New Pay " & APaychange(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("Rate " & APaychange(0) & "%")
                                    .SubItems.Add(" ")
                                    If APaychange(1) <> "" Then
                                        .SubItems.Add("New EIR " & APaychange(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch
                        End Try
                    End If
                    ' Annual totals come after any paydown or change lines for the closing
                    ' payment. The accumulators are then reset so the next year starts at zero.
                    If bNeedoutputPayChangeInBalloonEngi = True Then
                        bNeedoutputPayChangeInBalloonEngi = False
                        Dim sSubTitle As String = "Annual Totals"
                        Try
                            ' The subtitle takes the four characters after a three-character
                            ' prefix and one separator. A shorter label leaves just "Annual
                            ' Totals".
                            sSubTitle = sSubTitle & " " & sMsg.Substring(4, 4)

                        Catch

                        End Try
                        lvi = ModListView.pfunLVNewWHITEFiller(sSubTitle)
                        With lvi
                            .SubItems.Add(Format(taccumbeginprin(1), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(2), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(3), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(4), "#,##0.00")) 'accumulated 

                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .BackColor = ModColor.ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))

                        taccumbeginprin(1) = 0
                        taccumbeginprin(2) = 0
                        taccumbeginprin(3) = 0
                        taccumbeginprin(4) = 0

                    End If



                    ' The final row writes the grand totals. If any rate change was seen, it also
                    ' adds footnotes showing the last rate and EIR found.
                    If ix = alPlain.Count - 1 Then
                        'ok have it create a last TOTALS line
                        lvi = ModListView.pfunLVNewWHITEFiller("Totals:")
                        With lvi
                            .SubItems.Add(Format(tPrinPayments, "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(tInterestpayments, "#,##0.00"))
                            .SubItems.Add(Format(tAmortizations, "#,##0.00"))
                            .SubItems.Add(Format(tadjustedprincipal, "#,##0.00"))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .BackColor = ModColor.ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))

                        If bIneedmsg = True Then
                            lvi = ModListView.pfunLVNewWHITEFiller(sMsgconstantbalance)

                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            ' The payment footnote needs field 20 to be exactly "26" and a
                            ' positive payment on the last row.
                            If samRecord(20) = "26" Then
                                If CDbl(samRecord(2)) > 0 Then
                                    lvi = ModListView.pfunLVNewWHITEFiller("*Payment " & samRecord(34))

                                    With lvi
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                End If
                            End If
                            lvi = ModListView.pfunLVNewWHITEFiller("*New Rate " & smnewrate)
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            lvi = ModListView.pfunLVNewWHITEFiller("*New EIR: " & smnewrateBEGINIR)
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If


                        Exit For
                    End If
                Catch
                    'SKIPT
                End Try

            Next

            If moddata.samRecord(36) <> "" Then
                Try
                    ' Field 36 is read from the last unpacked stream row. For a date in the
                    ' MM/DD/YYYY layout used for the cutoff passed to the stream builder,
                    ' Substring(6) gives the year.
                    lvi = ModListView.pfunLVNewWHITEFiller("EarlyPayoff:" & moddata.modFunGetAlphaMonth(moddata.samRecord(36)) & ", " & moddata.samRecord(36).Substring(6))
                    With lvi
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                Catch

                End Try
            End If

            ' alGraph holds the header plus one row per payment, so more than 2 entries means at
            ' least two payment rows. With fewer, the chart data is cleared and the F6 label
            ' hidden.
            If ModListView.alGraph.Count > 2 Then
                Sline = "T" & moddata.cmChar & "Totals" & moddata.cmChar & " " & moddata.cmChar & "0"
                For ic = 1 To 7
                    Dim tt As String
                    If ic > 4 Then
                        ' Columns 5 to 7 come from list row 3 and carry the SKIPT tag. Columns 1
                        ' to 4 come from whatever row was added last.
                        tt = ListView1.Items(3).SubItems(ic).Text & "SKIPT"
                    Else

                        tt = ListView1.Items(ListView1.Items.Count - 1).SubItems(ic).Text
                    End If
                    Sline = Sline & moddata.cmChar & tt
                Next

                ModListView.alGraph.Add(Sline)
                'only if i want totals.
                LabelF6.Visible = True
            Else
                ModListView.alGraph = New ArrayList
                LabelF6.Visible = False
            End If


        End If

        ' The error list and stream are cleared so the next run starts empty.
        ModFASB.alFASBErrors = New ArrayList
        alPlain = New ArrayList  '11/26/2019 handle ibquestfcurrentIBRrate pass back
        ' Restoring the snapshot undoes the field 2 and 20 changes and every row unpack.
        moddata.modUnpack(samsave)
        moddata.samRecord(16) = smsaveRateBEGIN
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
        qsubDoing(False, "")

        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True
        ' File Open and Copy follow the F2 and F3 menu states.
        menuFileOpen.Enabled = mMenuF2.Enabled
        menuFileCopy.Enabled = mMenuF3.Enabled

        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    Private Sub psubF8ThreadForJV()
        Try
            ' If an exception occurs, the cancel flag is set and qsubPBarEndoThread is not called.
            qsubPBarBeginoThread((Me))
            imError = 0
            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString())
            imError = 0
            bmCancelPBar = True
            Exit Sub
        End Try
        imError = 0
    End Sub


    Private Sub psubF8ThreadSub()
        almJVLineAmounts = New ArrayList
        almJVArray = New ArrayList
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        imError = 0
        salPage = New ArrayList
        bmCancelPBar = False
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        'Read Customer
        Dim smSaveState = smAPPU
        ' The customer read needs the "PPQ" application code and 30 fields. Both are put back
        ' straight afterwards.
        Dim iMaxSaveState = imMaxFields
        imMaxFields = 30
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = smSaveState
        imMaxFields = iMaxSaveState

        modsubInitializeExtraBondFields()

        Dim AmoNetDoneAlreadyArray As New ArrayList

        If bInterestAccrualReport Or bParAmortizationReport Then
            ' amCF(2) holds the calc date and amCF(1) the through date. The same-month test at 133
            ' and the temporary swap at 178 depend on this order.
            amCF(2) = sWasDate
            amCF(1) = sParAmortizeThruDate
            Dim sParAmoThroughDateYYMM = modDateYYMM(sParAmortizeThruDate)
            Dim sCalcDateYYMM = modDateYYMM(sWasDate)
            qsubPBar(-1, almRecords.Count, "Calculating Accruals ....")

            For i = 0 To almRecords.Count - 1

                If (i + 1) Mod 25 = 0 Then
                    qsubPBar(i + 1, 0, " ")
                    If bmCancelPBar Then
                        Exit For
                    End If
                End If

                Dim smSaveRecord As String = almRecords.Item(i)

                modUnpack(almRecords.Item(i))
                ' Field 13 must hold at least five smdot-separated parts. Parts 0 to 2 feed the
                ' interest branch and parts 3 and 4 the par branch. Too few parts throws outside
                ' the inner Try blocks and ends the whole run through the catch in
                ' psubF8ThreadForJV.
                Dim sic() = Split(samRecord(13), smdot, -1, CompareMethod.Text)

                If bInterestAccrualReport Then
                    Dim smSave = samRecord(3)
                    Dim sJVThroughDte = amCF(2)
                    If bInterestAmoNETreport Then
                        sJVThroughDte = sParAmortizeThruDate
                    Else
                        sJVThroughDte = sParAmortizeThruDate
                        samRecord(3) = sic(0)
                    End If
                    samRecord(6) = "I"
                    samRecord(5) = "0.00"
                    samRecord(22) = samRecord(12)
                    samRecord(2) = samRecord(14)
                    samRecord(8) = samRecord(4)
                    samRecord(29) = samRecord(17)
                    samRecord(1) = samRecord(15)
                    samRecord(16) = "0.00000"
                    samRecord(20) = "12"

                    Dim iLoopForMonths = iSecondPeriodMonths
                    Dim dInt As Decimal = 0

                    Dim sSettlementDate As String = ""
                    sSettlementDate = samRecord(31)

                    Dim BondPayStream As ArrayList
                    If bInterestAmoNETreport Then
                        BondPayStream = modfunFASBBondPaymentStreamForNETreporting(False, sJVThroughDte, sSettlementDate)
                    Else
                        ' When the through date and the calc date share a month, the plain payment
                        ' stream is used. Any wider span uses the NET-reporting stream, as the NET
                        ' report always does.
                        If modDateYYMM(amCF(1)) = modDateYYMM(amCF(2)) Then
                            BondPayStream = modfunFASBBondPaymentStream(False, sJVThroughDte, sSettlementDate)
                        Else
                            BondPayStream = modfunFASBBondPaymentStreamForNETreporting(False, sJVThroughDte, sSettlementDate)
                        End If
                    End If
                    Dim sBondPay() As String = Nothing
                    Dim iPayLoop As Integer = 0
                    ' Any error while reading the stream stops summing but keeps the interest
                    ' totalled so far.
                    Try
                        If BondPayStream.Count > 0 Then
                            For iPayLoop = 0 To BondPayStream.Count - 1
                                sBondPay = Split(CStr(BondPayStream(iPayLoop)), cmChar, -1, CompareMethod.Text)
                                ' Only payments dated from the calc month through the through
                                ' month are summed. For example, with a calc month of March and a
                                ' through month of May, a February line is skipped, March to May
                                ' lines add their column 2, and the first June line ends the loop.
                                ' The stream must therefore be in date order.
                                If modDateYYMM(sBondPay(0)) < sCalcDateYYMM Then
                                    Continue For
                                ElseIf modDateYYMM(sBondPay(0)) > sParAmoThroughDateYYMM Then
                                    Exit For
                                Else
                                    dInt = dInt + CDec(sBondPay(2))
                                End If
                            Next
                        End If
                    Catch
                    End Try
                    modUnpack(smSaveRecord)
                    samRecord(13) += smdot & Format(dInt, "#,##0.00") & smdot & sBondPay(10) & smdot & sAccrualJVisFor
                    ' Fields 9 and 10 are the sort and subtotal keys "9,10" used by the accrual
                    ' report.
                    samRecord(9) = sic(1)
                    samRecord(10) = sic(2)
                    samRecord(3) = smSave
                Else

                    samRecord(6) = "3"
                    samRecord(4) = samRecord(14)
                    samRecord(5) = "0.00"
                    samRecord(18) = ""
                    samRecord(19) = "0.00"
                    samRecord(20) = "0"
                    samRecord(8) = ""
                    ' In the par branch, fields 9 and 10 take parts 3 and 4 instead, so the same
                    ' sort keys group par records differently.
                    samRecord(9) = sic(3)
                    samRecord(10) = sic(4)
                    qsubCalcOneRecord(i + 1)

                    Try
                        If samRecord(30) <> "" Then
                            ' A trailing "*" on field 30 recalculates the record with the through
                            ' date set to the calc date. The second call's results replace the
                            ' first. A positive amCR(3) is folded into amCR(1) and amCR(2), and
                            ' amCR(1) is then cleared if the settlement date, or field 12 when
                            ' there is none, falls before the calc month.
                            If samRecord(30).Substring(Len(samRecord(30)) - 1, 1) = "*" Then
                                Dim sSaveDate = amCF(1)
                                amCF(1) = amCF(2)
                                qsubCalcOneRecord(i + 1)
                                amCF(1) = sSaveDate
                                If amCR(3) > 0 Then
                                    amCR(1) += amCR(3)
                                    amCR(2) += amCR(3)
                                    amCR(3) = 0
                                    amCR(5) = 0
                                    amCR(6) = 0

                                    If samRecord(31) <> "" Then
                                        If modDateYYMM(samRecord(31)) < modDateYYMM(amCF(2)) Then
                                            amCR(1) = 0
                                        End If
                                    ElseIf modDateYYMM(samRecord(12)) < modDateYYMM(amCF(2)) Then
                                        amCR(1) = 0
                                    End If
                                End If
                            End If
                        End If
                    Catch
                    End Try

                    qsubUpdateSamRecord()
                End If
                AmoNetDoneAlreadyArray.Add(modPack())
            Next
            qsubPBar(almRecords.Count + 1, 0, " ")

        Else
            AmoNetDoneAlreadyArray.AddRange(almRecords)
        End If
        ' The filters narrow the list in turn, new records then zero balances then take-all. A
        ' cancel skips them and every later step.
        If Not bmCancelPBar Then
            If bNewRecordsReport Then
                AmoNetDoneAlreadyArray = pfunModReportNewRecordsOnly(AmoNetDoneAlreadyArray, sCalcDate)
            End If
            If bZeroBalanceReport Then
                AmoNetDoneAlreadyArray = pfunModReportZeroBalanceRecordsOnly(AmoNetDoneAlreadyArray)
            End If
            If bTakeAllThisMonth Then
                AmoNetDoneAlreadyArray = pfunModReportTakeAllThisMonth(AmoNetDoneAlreadyArray)
            End If

            ' The report number selects the viewer's column layout. It is reset to 1 after each
            ' viewer opens.
            imRVWidthReportNumber = 2
            Try
                ' An empty result sets the cancel flag, so no report, allocation or journal
                ' voucher follows.
                If AmoNetDoneAlreadyArray.Count = 0 Then
                    psubmodLVUpdatePbar(1, "Reading records ...", 1, 10)
                    psubmodLVUpdatePbar(3, "", 11, 0)
                    Dim sError = "No records meet the requirements." & smFeed

                    qsubOK(sError, "Nothing to report")
                    bmCancelPBar = True
                Else
                    If bInterestAccrualReport Or bParAmortizationReport Then
                        If bParAmortizationReport Then
                            imRVWidthReportNumber = 3
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10", "9,10", "USCPARAMORTIZATION", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)

                        ElseIf bInterestAmoNETreport Then
                            imRVWidthReportNumber = 5
                            modReportingSortWork(AmoNetDoneAlreadyArray, "32", "32", "VALREREL12INTERESTAMONET", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            imRVWidthReportNumber = 4
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10", "9,10", "USCBONDACCRUAL", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        End If
                    Else
                        If RB6.Checked Then
                            If Not bDoingIssueCosts Then
                                ' This setting is not restored here, so it stays cleared for later
                                ' calculations.
                                bFASBDiscountIsIncome = False
                            End If
                        End If
                        If Not bDoingRowHeaderReport Then
                            modReportingSortWork(AmoNetDoneAlreadyArray, "3,9,10,11", "9,10,11", "VALREREL04TB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                        Else
                            modReportingSortWork(AmoNetDoneAlreadyArray, "32", "32", "VALREREL04TB", bIncludeDetail, ListView1.Columns(2).Text, sExtraReportTitle)
                            ' The row-header report never produces a journal voucher.
                            bIncludeTheJournal = False
                        End If

                    End If
                End If
            Catch ex As Exception
                Dim sError = ex.ToString() & smFeed
                bmCancelPBar = True
            End Try
        End If
        AmoNetDoneAlreadyArray = New ArrayList

        If Not bmCancelPBar Then

            ' The report is always shown on screen in landscape. The user's printer and
            ' orientation choices are restored afterwards.
            Dim bSaveReportPrinter As Boolean = bmReportPrinter
            Dim bSaveLandscape As Boolean = bmLandscape
            bmLandscape = True
            bmReportPrinter = False

            qfunOpenAForm(FPBarForm, "REPORTVIEW")
            imRVWidthReportNumber = 1
            bmReportPrinter = bSaveReportPrinter
            bmLandscape = bSaveLandscape
        End If
        modReportingClear()
        ' The cancel flag doubles as the stop signal, so allocation and the voucher are skipped
        ' when the journal is not wanted.
        If Not bIncludeTheJournal Then
            bmCancelPBar = True
        End If


        If Not (bmCancelPBar) And bmAllocate Then

            ' Both lists are emptied at the start of this method, so they are read on every run.
            ' An error from either read skips allocation.
            If almMethods.Count = 0 Then
                modAllocateReadMasterMethods()
            End If

            If imError = 0 Then
                If almCostCenters.Count = 0 Then
                    modAllocateReadCostCenters()
                End If
            End If

            If imError = 0 Then

                bmDidAnyAllocationsOccur = False
                smJVLineDebits = ""
                ' These three title lines match imTitleLines.
                salPage.Add(samCompanies(0, 4))
                salPage.Add("As of: " & Date.Now)
                salPage.Add("In, Out = counters for system purposes only.")
                imTitleLines = 3
                almJVArray = modfunAllocateAllocate(almJVArray, False, True)
                If bmDidAnyAllocationsOccur Then
                    salPage.Add(" ")
                    bmReportPrinter = False
                    salPage.Add(" ")
                    If MLVColumns.Count > 0 Then
                        imRVWidthReportNumber = 9
                        qfunOpenAForm(FPBarForm, "REPORTVIEW")
                        imRVWidthReportNumber = 1
                    End If
                    salPage = New ArrayList
                End If
            End If

        End If
        ' The error flag is cleared so an allocation problem does not block the voucher.
        imError = 0
        If Not bmCancelPBar Then

            modJVCreateALittleJournalVoucher(sExtraReportTitle)
            If Not bmCancelPBar Then
                qfunOpenAForm(FPBarForm, "REPORTVIEW")
                imRVWidthReportNumber = 1
            End If
        End If

        'Back to Entry screen
        modsubUSCsetSamRecord(smUSCchoice)

        salPage = New ArrayList
        alMLVColumnNames = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        smFormReportViewSortStuff = ""

    End Sub

    Private Sub InputRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubRefreshInput()
    End Sub

End Class
