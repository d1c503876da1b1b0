Partial Class FormVALREREL84
    ' Fields the form's code uses.
    Private alLiborNamesActualCase As New ArrayList
    Private bColumnFisAcquisitionCosts As Boolean
    Private bColumnFisIssueCosts As Boolean
    Private bErrorWithImport As Boolean
    Private bExcelColumnHeaderError As Boolean
    Private bField36GainOnSaleIsActive As Boolean
    Private bField45Active As Boolean
    Private bField47CashBasisBondWasSoldinaPriorYear As Boolean
    ''' <summary>
    ''' Cleared at the start of each listing pass. It is set when a failing row raises the error
    ''' count, or when the demo or maximum import limit is hit. If it is still set after the pass,
    ''' bErrorWithImport is set.
    ''' </summary>
    Private bThereWereErrors As Boolean
    Private bUseYield As Boolean
    Private dEIR As Double
    Private dEltaLioIncomingFaceValueActual As Double
    Private dEltaLioParticipation As Double
    Private dEltaLioRenewalNumber As Double
    Private dFileNetInterestYTD As Double
    ''' <summary>
    ''' Only indexes 1 to 3 of each dimension are used, and they are zeroed at the start of every
    ''' pass.
    ''' </summary>
    Private dFileTotalExtensions(3, 3) As Double
    Private dMyCouponInterest As Double
    Private dVALREREL80InvestorReportPeriod As Double
    ''' <summary>
    ''' Adds each listed row's running deferral fees. The file total line shows it when
    ''' bmVALREREL80isVALREREL82 is not set.
    ''' </summary>
    Private dVALREREL80TrackRunningOriginalTotals As Double
    Private dnoterate As Double
    Private dusc80InvestorBadDebtRatio As Double
    Private dusc80InvestorManagementFee As Double
    ''' <summary>
    ''' Reset at the start of each pass. Once it passes iMaximumErrorsAllowed, at 100 errors, the
    ''' row loop stops and no summary lines are written.
    ''' </summary>
    Private iAmImportErrorCount As Integer
    Private iExcludedRecordsCount As Integer
    Private iField36GainOnSaleIsActive As Integer
    Private iField47CashBasisBondWasSoldinaPriorYear As Integer
    Private iIndividualFeeOnSchedule As Integer
    Private iMatured As Integer
    Private iMaturedEarly As Integer
    Private Const iMaximumErrorsAllowed As Integer = 99
    Private iTotalRecordsExcluded As Integer
    Private iWasNumberOfCalendarMonthsToCalculate As Integer
    Private ibShortCountOkayToImport As Integer
    Private ifield45Column As Integer
    Private ifield46Column As Integer
    Private ifield47Column As Integer
    ''' <summary>
    ''' Empty on the first pass. The second pass and inner months set it to the period-end date,
    ''' which the inner-month progress text shows.
    ''' </summary>
    Private sCalculateDisplayMonth As String = ""
    Private sColumnHeaderError As String
    Private sEltaLioParticipantNames() As String
    Private sImportHeader As String
    Private sIndexFileUpdated As String = ""
    ''' <summary>
    ''' Label printed before the field 42 totals in the summary text.
    ''' </summary>
    Private sPrincipal As String
    Private sSingleWorksheetName As String
    Private sWorksheetName As String
    Private sWorksheetRow As String
    Private smVALREREL80AdditionalFeesPD As String = ""
    ' The values of the entry checks (pfuntesttextboxes), as the calculator screens keep them.
    Private dprincipal As Double, dterm As Double, dpayment As Double, dadjustedprincipal As Double
    Private dincome As Double, dexpense As Double, ddeferral As Double, dEIRoverride As Double
End Class
