' Routes one section of a report to the builder for the named format, then clears that section's
' running count and totals so the next pass starts from zero. The module-level arrays iaIDCount
' and daTotals are shared with the builders, which read a section's values before this routine
' zeroes them. Both arrays must be sized before any call, and iaIDCount must reach index 10
' whenever section 3 is passed.
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Reflection

Partial Module ModReporting
    ''' <summary>
    ''' Per-section counters indexed by section number; entries 4 to 10 are also raised whenever
    ''' section 3 is formatted, so the array needs an upper bound of at least 10.
    ''' </summary>
    Private iaIDCount() As Integer
    ''' <summary>
    ''' Running totals with the section number as the first index and the total column as the
    ''' second; column 0 of each row is never cleared here.
    ''' </summary>
    Private daTotals(,) As Decimal
    ''' <summary>
    ''' The builder runs before the reset, so it sees the values gathered for this section, and the
    ''' reset affects only what comes after.
    ''' </summary>
    Private Sub psubdoFormat(ByVal iSection As Integer, ByVal sFormat As String)
        Dim j As Integer = 0
        Dim I As Integer

        ' Section 3 raises the counters of sections 4 through 10 by one before its builder runs;
        ' if iaIDCount(6) was 2, it is 3 for the builder and stays 3 afterwards, since only
        ' iaIDCount(3) is reset.
        If iSection = 3 Then
            For j = 4 To 10
                iaIDCount(j) += 1
            Next
        End If

        ' The match ignores case. A format that matches none of the cases builds nothing, but the
        ' reset below still runs.
        ' Formats of one record layout share its report: the trial balances of the FASB layout
        ' (574, 584, 04, CyleVia, 40) are USCFASBTB, the 61 codes the 15/20 codes listing, the 574
        ' interest payable the cash due report and the 40 interest stream the cash projection.
        Select Case UCase(sFormat)

            Case "VALREREL574CASHOUTFLOWWREPORT"
                psubVALREREL574CASHOUTFLOWREPORT(iSection)
            Case "VALREREL574TB"
                psubUSCFASBTB(iSection)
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
                psubVALREREL72CASHDUEREPORT(iSection)
            Case "VALREREL584TB"
                psubUSCFASBTB(iSection)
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
                psubUSCFASBTB(iSection)
            Case "USCFASBTB"
                psubUSCFASBTB(iSection)
            Case "USCCYLEVIATB"
                psubUSCFASBTB(iSection)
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
                psubUSCFASBTB(iSection)
            Case "VALREREL40INTERESTSTREAM"
                psubVALREREL40OmnibusCashProjection(iSection)
            Case "USCOMNIBUSCASHFLOW"
                psubVALREREL40OmnibusCashProjection(iSection)
            Case "VALREREL40PAYDOWNS"
                psubVALREREL40PAYDOWNS(iSection)
            Case "VALREREL40AUDITORREPORT"
                psubVALREREL40AUDITORREPORT(iSection)
            Case "VALREREL1520CODES"
                psubVALREREL1520CODES(iSection)
            Case "VALREREL61CODES"
                psubVALREREL1520CODES(iSection)
            Case "USCPARAMORTIZATION"
                psubUSCPARAMORTIZATION(iSection)
        End Select
        I = 0
        iaIDCount(iSection) = 0
        ' Clears columns 1 through the last column of this section's row only; with an upper bound
        ' of 5, columns 1 to 5 become zero and the rows of other sections keep their totals.
        For I = 1 To UBound(daTotals, 2)
            daTotals(iSection, I) = 0
        Next
    End Sub

End Module
