Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Reflection

Partial Module ModReporting
    Private iaIDCount() As Integer
    Private daTotals(,) As Decimal
    ''' <summary>
    ''' Builds one section's report in the requested format, then clears that section's item count
    ''' and totals. iaIDCount needs an upper bound of at least 10, and daTotals needs a row for
    ''' every section passed.
    ''' </summary>
    Private Sub psubdoFormat(ByVal iSection As Integer, ByVal sFormat As String)
        Dim j As Integer = 0
        Dim I As Integer

        ' Section 3 adds one to the counts of sections 4 to 10 before its report is built. Those
        ' counts are not reset here, so the increments carry into those sections' later reports.
        If iSection = 3 Then
            For j = 4 To 10
                iaIDCount(j) += 1
            Next
        End If

        ' The match ignores case. A format that matches none of the cases builds nothing, but the
        ' reset below still runs.
        Select Case UCase(sFormat)

            Case "VALREREL574CASHOUTFLOWWREPORT"
                psubVALREREL574CASHOUTFLOWREPORT(iSection)
            Case "VALREREL574TB"
                psubVALREREL574TB(iSection)
            Case "VALREREL574INTERESTACCRUAL"
                psubVALREREL574INTERESTACCRUAL(iSection)
            Case "VALREREL574INTERESTACCRUALREVERSAL"
                psubVALREREL574INTERESTACCRUALREVERSAL(iSection)
            Case "VALREREL574DEBTREPORT"
                psubVALREREL574DEBTREPORT(iSection)
            Case "VALREREL574DEBTSUMMARYREPORT"
                psubVALREREL574DEBTSUMMARYREPORT(iSection)
            Case "VALREREL574NETPROCEEDSSUMMARYREPORT"
                psubVALREREL574NETPROCEEDSSUMMARYREPORT(iSection)
            Case "VALREREL574INTERESTPAYABLE"
                PsubVALREREL574INTERESTPAYABLE(iSection)
            Case "VALREREL584TB"
                psubVALREREL584TB(iSection)
            Case "VALREREL584TBHISTORIES"
                psubVALREREL584TBHistories(iSection)
            Case "VALREREL72RECONCILIATIONREPORT"
                psubVALREREL72ReconciliationReport(iSection)
            Case "VALREREL72RECONCILIATIONREPORTFORISSUERS"
                psubVALREREL72ReconciliationReportForIssuers(iSection)
            Case "VALREREL72MARKETQUOTE"
                psubVALREREL72MARKETQUOTE(iSection)
            Case "VALREREL80NEWERAINVESTORREPORT"
                psubVALREREL80EltaLioInvestorReport(iSection)
            Case "VALREREL04TB"
                psubVALREREL04TB(iSection)
            Case "USCFASBTB"
                psubUSCFASBTB(iSection)
            Case "USCCYLEVIATB"
                psubUSCCYLEVIATB(iSection)
            Case "VALREREL72CASHINTERESTAMONET"
                psubVALREREL72CASHINTERESTAMONET(iSection)
            Case "VALREREL72TRIALBALANCE"
                psubVALREREL72TRIALBALANCE(iSection)
            Case "VALREREL72FINALIZEDREPORT"
                psubVALREREL72FINALIZEDREPORT(iSection)
            Case "VALREREL72COUPONSTATUSREPORT"
                psubVALREREL72COUPONSTATUSREPORT(iSection)
            Case "VALREREL72CASHDUEREPORT"
                psubVALREREL72CASHDUEREPORT(iSection)
            Case "VALREREL72INTERESTACCRUAL"
                psubVALREREL72INTERESTACCRUAL(iSection)
            Case "VALREREL72INTERESTACCRUALREVERSAL"
                psubVALREREL72INTERESTACCRUALREVERSAL(iSection)
            Case "USCBONDACCRUAL"
                psubUSCBONDACCRUAL(iSection)
            Case "VALREREL12INTERESTAMONET"
                psubVALREREL12INTERESTAMONET(iSection)
            Case "VALREREL12INTERESTAMONETCOSTBASIS"
                psubVALREREL12INTERESTAMONETcostbasis(iSection)
            Case "VALREREL40TRIALBALANCE"
                psubVALREREL40TRIALBALANCE(iSection)
            Case "VALREREL40INTERESTSTREAM"
                psubVALREREL40InterestStream(iSection)
            Case "USCOMNIBUSCASHFLOW"
                psubVALREREL40OmnibusCashProjection(iSection)
            Case "VALREREL40PAYDOWNS"
                psubVALREREL40PAYDOWNS(iSection)
            Case "VALREREL40AUDITORREPORT"
                psubVALREREL40AUDITORREPORT(iSection)
            Case "VALREREL1520CODES"
                psubVALREREL1520CODES(iSection)
            Case "VALREREL61CODES"
                psubVALREREL61CODES(iSection)
            Case "USCPARAMORTIZATION"
                psubUSCPARAMORTIZATION(iSection)
        End Select
        ' Clearing happens only after the report routine has read this section's count and totals.
        I = 0
        iaIDCount(iSection) = 0
        ' Only this section's row is cleared, from column 1 up; column 0 is left as it was.
        For I = 1 To UBound(daTotals, 2)
            daTotals(iSection, I) = 0
        Next
    End Sub

End Module
