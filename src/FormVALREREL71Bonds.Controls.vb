Partial Class FormVALREREL71Bonds

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents BtnDisplay As System.Windows.Forms.Button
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
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Set during each fill when samRecord(37) is non-empty. It decides whether column F shows the
    ''' constant-rate heading, the per-row column F amounts and the column F total.
    ''' </summary>
    Private bDoingAConvertibleBond As Boolean = False
    ''' <summary>
    ''' When the due date falls on the 1st, each due-date row folds the month's book remainder into
    ''' earned interest, and the running accrual restarts at that remainder.
    ''' </summary>
    Private bDueDateIsTheFirst As Boolean = False
    Private bImportRecordisIssueCosts As Boolean = False
    Private bImportRecordisOID As Boolean = False
    ''' <summary>
    ''' The fill never clears this, so the column F width hint shows at most once per form.
    ''' Straight-line mode sets it so the hint never appears.
    ''' </summary>
    Private bIShowedColumnFNarrowWidthMessage As Boolean = False
    Private bIShowedScheduleTerminationMessage As Boolean = False
    ''' <summary>
    ''' Chooses header cell 10, "not the 1st" or "next month J". It is True for a due date on the
    ''' 1st, a missing due date, or samRecord(57) of "0".
    ''' </summary>
    Private bShowColumnKasNotApplicable As Boolean = False
    ''' <summary>
    ''' These four are overwritten on every month row from fields 6 and 7. After a fill they hold
    ''' the last processed row's deferral and book value.
    ''' </summary>
    Private dAnnualBookValue As Double = 0.0
    Private dAnnualDeferralBalance As Double = 0.0
    Private dQuarterlyBookValue As Double = 0.0
    Private dQuarterlyDeferralBalance As Double = 0.0
    ''' <summary>
    ''' The fill enables this menu item, menuFileOpen, mMenuF2 and mMenuF3 only after the list is
    ''' complete.
    ''' </summary>
    Private menuFileCopy As System.Windows.Forms.ToolStripMenuItem
    Private menuFileOpen As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Cleared at the start of each fill. After the totals row it holds the formatted column F
    ''' total for a convertible bond, and otherwise stays empty.
    ''' </summary>
    Private sConvertibleValue As String = ""

    Private iKeepMyFormHeight As Integer
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem

    Private alBoxes As ArrayList
    Private bIamAfile As Boolean
    Private mMenuRefresh As MenuItem
    ''' <summary>
    ''' As a field initializer, this path is built once, when the form is constructed. Later changes
    ''' to the path, choice or company number are not reflected in it.
    ''' </summary>
    Private sQuarterFile As String = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt" ' as FormVALREREL71 names it

    Private iCurrentBox As TextBox

End Class
