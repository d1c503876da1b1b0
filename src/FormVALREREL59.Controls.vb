Partial Class FormVALREREL59

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each new instance runs InitializeComponent before anything else, so the form's controls are
    ''' in place before any other code uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' These labels are declared WithEvents, so any handlers tied to them with Handles are attached
    ''' again each time a new label is assigned to the field.
    ''' </summary>
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label

    Private alchangesArrayData As ArrayList
    Private alChangesArrayKey As ArrayList
    Private alDPchanges As ArrayList
    Private dprincipal As Double
    Private sExcelReportFileNameOpened As String
    Private sFinalMatDate As String
    Private sMatDateBox As String
    Private sNoteRateBox As String
    Private sOutRow1() As String
    Private sPrincipalBox As String
    Private sPurchaseDateBox As String
    Private sPurchasePricebox As String
    ''' <summary>
    ''' psubDisplayASchedule reads this as MM/DD/YYYY. It compares characters 0-1 with the month of
    ''' each future stream entry and shows Substring(6) as the year, so it needs at least seven
    ''' characters.
    ''' </summary>
    Private sStartDate As String
    ''' <summary>
    ''' The schedule recap heading is built from the first three characters of this value, so it
    ''' must be at least three characters long.
    ''' </summary>
    Private sStartDateShort As String

    Private aldays As ArrayList
    Private bOurExcelFileExists As Boolean
    Private bTheFileWasImported As Boolean
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' These are the standard Windows virtual-key codes: Escape is 27, and F1 through F9 run from
    ''' 112 to 120, one apart, with F11 at 122.
    ''' </summary>
    Private Const vbKeyEscape As Integer = 27
    Private Const vbKeyF1 As Integer = 112
    Private Const vbKeyF11 As Integer = 122
    Private Const vbKeyF2 As Integer = 113
    Private Const vbKeyF3 As Integer = 114
    Private Const vbKeyF4 As Integer = 115
    Private Const vbKeyF5 As Integer = 116
    Private Const vbKeyF6 As Integer = 117
    Private Const vbKeyF7 As Integer = 118
    Private Const vbKeyF8 As Integer = 119
    Private Const vbKeyF9 As Integer = 120
    Private dadjustedprincipal As Double
    Private ddeferral As Double
    Private dEIR As Double
    Private dEIRoverride As Double
    Private dexpense As Double
    Private dincome As Double
    Private dnoterate As Double
    Private dpayment As Double
    Private iCalculateForwardMonths As Integer
    Private iKeepMyFormHeight As Integer
    Private iMaxImportColumns As Integer
    Private iMonthsToCheckForNewValues As Integer
    Private sExcelFileName As String
    Private sMonthPriorToStart As String
    Private sPD As String
    Private sScheduleBeginDate As String

    Private bDoingIssueCosts As Boolean
    Private bDoingRowHeaderReport As Boolean
    Private bIncludeDetail As Boolean
    Private bIncludeTheJournal As Boolean
    Private bInterestAccrualReport As Boolean
    Private bInterestAmoNETreport As Boolean
    Private bNewRecordsReport As Boolean
    Private bParAmortizationReport As Boolean
    Private bTakeAllThisMonth As Boolean
    Private bZeroBalanceReport As Boolean
    Private sAccrualJVisFor As String
    Private sExtraReportTitle As String
    Private sParAmortizeThruDate As String

End Class
