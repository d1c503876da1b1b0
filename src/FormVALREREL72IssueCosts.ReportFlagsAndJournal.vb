Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm

    Private bInterestAmoNETreport As Boolean
    Private bDoingRowHeaderReport As Boolean

    Private bDoingIssueCosts As Boolean
    Private iSecondPeriodMonths As Integer
    Private bCouponStatusReport As Boolean
    Private bInterestAccrualActualReport As Boolean
    Private bInterestAccrualReversal As Boolean
    Private bCashDueReport As Boolean
    Private bIncludeTheJournal As Boolean
    Private bNewRecordsReport As Boolean
    Private bFinalizedReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bInterestAccrualReport As Boolean
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    Private bParAmortizationReport As Boolean
    Private sParAmortizeThruDate As String
    Private bIncludeDetail As Boolean
    Private sCalcDate As String
    Private alMoveCursorArray As ArrayList


    ''' <summary>
    ''' Resets every report flag, asks which report to print, sets the flags for that report, prints
    ''' the journal voucher with a progress bar, then restores the shared defaults for the next
    ''' report.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        ' Print the journal "for real"

        ' Set report parameters
        ModFASB.alVALREREL72ReportViewBondKeys = New ArrayList
        ModFASB.alVALREREL72ReportViewBondSamRecords = New ArrayList
        Dim bTellUserAboutLackOfSupportForButton As Boolean = False
        ' Every flag is cleared here so nothing from the previous selection carries into this one.
        bInterestAmoNETreport = False
        bDoingRowHeaderReport = False
        bIncludeDetail = True
        bIncludeTheJournal = True
        bNewRecordsReport = False
        bFinalizedReport = False
        bTakeAllThisMonth = False
        bInterestAccrualReport = False
        bCouponStatusReport = False
        bInterestAccrualActualReport = False
        bInterestAccrualReversal = False
        bCashDueReport = False
        sAccrualJVisFor = ""
        sExtraReportTitle = ""
        bParAmortizationReport = False

        ' This is only a reminder and does not stop the print. It is skipped when VALREREL53 is active.
        If iSecondPeriodMonths > 1 AndAlso bmVALREREL53IsActive = False Then
            qsubOK("Reminder ..." & smFeed & "Calculation month is a period spanning " & iSecondPeriodMonths & " months." & smFeed & "Balances are ""as of"" ending month." & smFeed, "Multiple months")
        End If

        ' Print the Journal
        Dim sResp As String = ""
        Dim sTopLine As String = ""
        Dim imMaxRep As Integer = -1

        sTopLine = pfunModReportSetBondReportQuestionsVALREREL72IssueCosts(bDoingIssueCosts)
        sResp = ModForm.qfunOptionBox(Me, sTopLine, "Report Selection", "C", "C", "", True)

        ' On cancel imMaxRep stays -1, so neither the listing branch nor the flag setup runs.
        If sResp <> "C" Then
            imMaxRep = CInt(smHelpDescription)
        End If
        smReportViewBigTitle = ""

        ' Option 0 is the bond listing. It is sent to the F2 button handler with a throwaway
        ' button and empty event args instead of the journal thread.
        If imMaxRep = 0 Then
            smHelpDescription = ""
            alFormOptionArray = New ArrayList

            'Rename smReportViewBigTitle to force title change ---


            Dim e As System.EventArgs = New System.EventArgs()
            Dim oButton As System.Windows.Forms.Button = New System.Windows.Forms.Button
            smReportViewBigTitle = "Bond listing"
            btnf2_Click(oButton, e)

        Else


            'start to change smReportViewBigTitle to force title change---------------------------------


            If sResp <> "C" Then
                ' For example, option index 3 becomes report 4, the final amortization.
                imMaxRep = imMaxRep + 1 ' Because sResp does not count the first report of the list (PAR)
                imReportNumber = imMaxRep
                bIncludeDetail = True
                smReportViewBigTitle = pfunModReportingVALREREL72ReportTitlesIssueCosts(imReportNumber).Replace(smFeed, "")
                sExtraReportTitle = smReportViewBigTitle

                'done changing--------------------------------------------

                Try
                    'Include the journal entry for that month?
                    bIncludeTheJournal = False
                    Select Case imReportNumber
                        Case 2
                            sExtraReportTitle = "" ' Means do not change the m.mSTitle
                            bTellUserAboutLackOfSupportForButton = False
                            If bmVALREREL72BusinessVersion Then
                                bmMoreReportsAreComing = True
                                bTellUserAboutLackOfSupportForButton = True
                            End If
                        Case 3
                            ' Accrued interest is refused while only issue costs are being
                            ' imported. Nothing prints, but the resets at the end of this
                            ' method still run.
                            If Not bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly Then

                                sExtraReportTitle = "" ' Means do not change the m.mSTitle
                                'VALREREL - Accrued bond interest
                                bInterestAmoNETreport = True
                                bInterestAccrualReport = True
                                bIncludeTheJournal = False ' Don't do this for Issue Costs!
                                bNewRecordsReport = False
                                bTellUserAboutLackOfSupportForButton = False
                                If bmVALREREL72BusinessVersion Then
                                    bmMoreReportsAreComing = True
                                    bTellUserAboutLackOfSupportForButton = True
                                End If
                            Else
                                qsubOK("Invalid selection", "Selection is invalid")
                                sResp = "C"
                            End If


                        Case 4
                            'VALREREL - "Final" bond amortization - detailed (recalcs from issue)
                            bFinalizedReport = True
                            bIncludeTheJournal = False ' There's no need to enter a journal for any of these reports - they're calcs

                        Case 5
                            'VALREREL - Bond amortization - detailed
                            bIncludeTheJournal = False ' There's no need to enter a journal for any of these reports - they're calcs

                        Case 6
                            'VALREREL - Bond coupon status report
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bCouponStatusReport = True
                        Case 7
                            'VALREREL - Bond cash due report
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bCashDueReport = True
                        Case 8
                            'VALREREL - Bond interest accrual
                            bTellUserAboutLackOfSupportForButton = True
                            bInterestAccrualReport = True
                            bmMoreReportsAreComing = True
                            bInterestAccrualActualReport = True
                            sAccrualJVisFor = "1"
                        Case 9
                            'VALREREL - Bond interest accrual reversal
                            bInterestAccrualReport = True
                            bTellUserAboutLackOfSupportForButton = True
                            bInterestAccrualReversal = True
                            bmMoreReportsAreComing = True
                            sAccrualJVisFor = "1"
                        Case 1
                            'Straight listing
                            ' No additional settings required
                    End Select

                Catch
                    imMaxRep = 0
                End Try
            End If
            smHelpDescription = ""
            alFormOptionArray = New ArrayList

            ' Reports flagged above need a one-month period. If the through date and amCF(2) fall
            ' in different months, sResp becomes "C" so nothing prints.
            If bTellUserAboutLackOfSupportForButton AndAlso modDateYYMM(sParAmortizeThruDate) <> modDateYYMM(amCF(2)) Then
                sTopLine = smFeed
                sTopLine = sTopLine & "This report does not support multiple months." & smFeed
                sTopLine = sTopLine & smFeed
                sTopLine = sTopLine & "Please set Calendar to desired Calculation month with Number of Months to Calculate = 1" & smFeed
                sTopLine = sTopLine & smFeed
                qsubOK(sTopLine, "Set reporting period to 1 month")
                sResp = "C"
            End If

            If sResp <> "C" Then ' Do we want to print?
                bFASBDiscountIsIncome = True
                ' samCompanies(0, 4) is written back after the print, so it holds the same value
                ' afterwards whatever the print changed.
                Dim SaveTheCompanyID As String
                SaveTheCompanyID = samCompanies(0, 4)
                oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
                qsubPBarStartoThread(Me, "Journal Voucher")
                ' The issue-costs-only mode ends once an accrued-interest report has been printed.
                If imReportNumber = 3 Then
                    bmVALREREL72DoingIssueCostsAndImportingIssueCostsOnly = False
                End If
                samCompanies(0, 4) = SaveTheCompanyID
                modReportingClearAll()
            End If
        End If

        ' The lists are emptied again so a later report starts without this run's bond keys or
        ' records.
        alVALREREL72ReportViewBondKeys = New ArrayList
        alVALREREL72ReportViewBondSamRecords = New ArrayList
        bmOkayToEditAReportRecord = False
        smReportViewBigTitle = ""
        ' Reset defaults in case user wants to print other reports

        If bInterestAccrualReport Or bParAmortizationReport Then
            amCF(1) = sCalcDate
            amCF(2) = amCF(1)
            bParAmortizationReport = False
        End If
        bFASBDiscountIsIncome = True
        bInterestAmoNETreport = False
        imRVWidthReportNumber = 1

        'Setup for printing with formatting
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)
        psubModColorSetFontSizes()
        bmCancelPBar = False
        bmMoreReportsAreComing = False
        imError = 0

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Runs on the background thread started for the journal voucher.
    ''' </summary>
    Private Sub psubF8ThreadForJV()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0

            bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
            ' On failure, imError is set to 0 and bmCancelPBar to True so the screen is released.
            ' The early Exit Sub means bmCalculatingBondInterestAccrual is not cleared on this
            ' path.
            imError = 0 ' Contradictory but in thread need this to release the screen
            bmCancelPBar = True ' Because will wait to set it false after RowOutputMsgs is called
            Exit Sub
        End Try
        ' This flag is cleared only when the print finishes without an exception.
        bmCalculatingBondInterestAccrual = False

        imError = 0
    End Sub
End Class
