Partial Class FormVALREREL71IssueCostsCalculatorVALREREL574

    ''' <summary>
    ''' Container that Dispose-style cleanup of the form's non-control components would use; it
    ''' stays Nothing unless InitializeComponent assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent must run first, because the schedule code writes to ListView1 columns
    ''' and to text boxes such as TboxNewCallDate.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents BtnEIR As System.Windows.Forms.Button
    Friend WithEvents BtnPayment As System.Windows.Forms.Button
    Friend WithEvents BtnPrincipal As System.Windows.Forms.Button
    Friend WithEvents BtnRate As System.Windows.Forms.Button
    Friend WithEvents BtnTerm As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Set True by psubFillListView when samRecord(37) is non-empty; the header code then labels D
    ''' as E-F and F as the constant rate.
    ''' </summary>
    Private bDoingAConvertibleBond As Boolean = False
    ''' <summary>
    ''' Reset on each fill and set True only when the day part of samRecord(56) is "01".
    ''' </summary>
    Private bDueDateIsTheFirst As Boolean = False
    ''' <summary>
    ''' Forced True during straight-line recognition for a convertible bond.
    ''' </summary>
    Private bIShowedColumnFNarrowWidthMessage As Boolean = False
    ''' <summary>
    ''' Reset to False at the start of every debt schedule build.
    ''' </summary>
    Private bIShowedScheduleTerminationMessage As Boolean = False
    Private bmStraightLineDueToSmallAmount As Boolean = False
    Private bShowColumnKasNotApplicable As Boolean = False
    ''' <summary>
    ''' These four balances are overwritten from fields 6 (deferral) and 7 (book) of each period row
    ''' that parses, so after a fill they hold the last such row's values.
    ''' </summary>
    Private dAnnualBookValue As Double = 0.0
    Private dAnnualDeferralBalance As Double = 0.0
    Private dQuarterlyBookValue As Double = 0.0
    Private dQuarterlyDeferralBalance As Double = 0.0
    Private irowcelltoupdate As Integer
    ''' <summary>
    ''' Cleared at the start of a fill and again for every period row.
    ''' </summary>
    Private sConvertibleValue As String = ""

    ''' <summary>
    ''' Positions in samRecord. For example, 44 holds a price as a percent of par, and 100 means
    ''' par, giving a call gain of zero.
    ''' </summary>
    Private Const IND13_sQuarterAddBack As Integer = 13
    Private Const IND22_sDueDate As Integer = 22
    Private Const IND29_sProcessingPrincipal As Integer = 29
    Private Const IND2_dPrincipal As Integer = 2
    Private Const IND30_sDeferredLoanFees As Integer = 30
    Private Const IND31_sMaturityDate As Integer = 31
    Private Const IND36_dYieldPercentage As Integer = 36
    Private Const IND39_dEndingAccretion As Integer = 39
    Private Const IND3_sOriginationDate As Integer = 3
    Private Const IND43_sEarlyRedemptionDate As Integer = 43
    Private Const IND44_dEarlyRedemptionPricePct As Integer = 44
    Private Const IND45_dPurchasedInterest As Integer = 45
    Private Const IND4_dPrincipalAvailable As Integer = 4
    Private Const IND52_sRowNumber As Integer = 52
    Private Const IND53_sRestatementtotheDate As Integer = 53
    Private Const IND55_sLine72 As Integer = 55
    Private Const IND56_sAccruedFrom As Integer = 56
    Private Const IND57_dDeferralBeginningBalance As Integer = 57
    Private Const IND59_sMonthEndMaturSellerCommentary As Integer = 59
    Private Const IND5_dPrincipalDue As Integer = 5
    Private Const IND60_sMonthEndMaturityDate As Integer = 60
    Private Const IND64_sSAMMarkSweepOption As Integer = 64
    Private Const IND70_SCallMaturityFromExcel As Integer = 70

    ''' <summary>
    ''' Together with bImportRecordisOID, this picks the prefix of the reports caption row; if both
    ''' are set, "Cost:" wins because it is checked last.
    ''' </summary>
    Private bImportRecordisIssueCosts As Boolean = False
    Private bImportRecordisOID As Boolean = False
    Private iKeepMyFormHeight As Integer

    ''' <summary>
    ''' In reports for a "C" record, 73 gives the setup date, and an empty 51 shows the action date
    ''' as "Same".
    ''' </summary>
    Private Const IND51_sActionDate As Integer = 51
    Private Const IND73_sSetupDate As Integer = 73

End Class
