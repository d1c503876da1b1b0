Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL74

    Public Sub New()
        MyBase.New()
        ' The bond captions, as FormVALREREL72Bonds sets them: sPD holds the premium code first,
        ' the discount code second.
        sExpense = "Premium"
        sIncome = "Discount"
        sPrincipal = "Par"
        sPurchase = "Begin"
        sMature = "Mature"
        sPD = "PD"
        InitializeComponent()
        ' The screen's own event handlers (they carry no Handles clause).
        AddHandler ContextMenu1.Popup, AddressOf ContextMenu1_Popup
        AddHandler Label1.VisibleChanged, AddressOf Label1_VisibleChanged
        AddHandler LabelF1.MouseUp, AddressOf LabelF1_MouseUp
        AddHandler LabelF2.MouseUp, AddressOf LabelF2_MouseUp
        AddHandler LabelF3.MouseUp, AddressOf LabelF3_MouseUp
        AddHandler LabelF4.MouseUp, AddressOf LabelF4_MouseUp
        AddHandler LabelF5.MouseUp, AddressOf LabelF5_MouseUp
        AddHandler RB1.CheckedChanged, AddressOf RB1_CheckedChanged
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

        Dim sResp As String = ModForm.qfunOptionBox(Me, pfunModReportSetBondReportQuestionsSL(bDoingIssueCosts), "Report Selection", "C", "C", "", True)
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

End Class
