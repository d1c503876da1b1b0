Partial Class FormVALRERELCompareDirectories
    ' The values of the entry checks (pfuntesttextboxes), as the bond import screens keep them.
    Private dnoterate As Double, dterm As Double, dpayment As Double, dEIRoverride As Double
    Private dincome As Double, dexpense As Double, ddeferral As Double
    ' Column F holds issue costs or acquisition costs instead of the price.
    Private bColumnFisIssueCosts As Boolean = False
    Private bColumnFisAcquisitionCosts As Boolean = False
    ' Report flags of the report stream; F8 runs the monthly stream: records, journal and posting file.
    Private bIncludeDetail As Boolean = True
    Private bIncludeTheJournal As Boolean = True
    Private bInterestAccrualReport As Boolean = False
    Private bParAmortizationReport As Boolean = False
    Private bInterestAmoNETreport As Boolean = False
    Private bNewRecordsReport As Boolean = False
    Private bZeroBalanceReport As Boolean = False
    Private bTakeAllThisMonth As Boolean = False
    Private bDoingRowHeaderReport As Boolean = False
    Private sAccrualJVisFor As String = ""
    Private sExtraReportTitle As String = ""
    ' True only while psubF6 calculates the rows of an imported file (pfunPasteData keeps them).
    Private bTheFileWasImported As Boolean = False
    ' The worksheet columns the bond layout reads (A to Z).
    Private Const iMaxImportColumns As Integer = 26
End Class
