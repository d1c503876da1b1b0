Partial Class FormVALREREL76

    ''' <summary>
    ''' Container for components that the form disposes of along with itself.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The controls below exist only after InitializeComponent runs, so the Load handler and every
    ''' event handler depend on this call coming first.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Its Click handler redraws the schedule. The days-per-year, totals and fiscal-month handlers
    ''' each call BtnDisplay_Click directly with a new EventArgs.
    ''' </summary>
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
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxTotals As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    ''' <summary>
    ''' LabelF1 to LabelF6 are the function labels that Load sizes, initializes in alMoveCursorArray
    ''' order and gives tooltips.
    ''' </summary>
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    ''' <summary>
    ''' psubFillListView fills it between a begin-update and end-update pair, so rows are not
    ''' repainted one at a time. Load lists it for font resizing.
    ''' </summary>
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RB7 As System.Windows.Forms.RadioButton
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    ''' <summary>
    ''' After load, any edit marks the input as unsaved through LabelF5 and mMenuF5, hides LabelF6
    ''' and blanks the desired-value box.
    ''' </summary>
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Private alBoxes As ArrayList
    ''' <summary>
    ''' Load fills this with the labels in the order F1, F2, F3, F5, F4, F6, then passes it to
    ''' qsubMoveCursor.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private bIamAfile As Boolean
    Private bIWasCalledByReports As Boolean
    ''' <summary>
    ''' When set, psubFillListView fills column E and the opening deferral cell. Otherwise those
    ''' cells get a single space, while column F is filled either way.
    ''' </summary>
    Private bShowColumn4 As Boolean
    Private iCurrentBox As TextBox
    ''' <summary>
    ''' Load sets this to File menu item index 8.
    ''' </summary>
    Private mMenuRefresh As MenuItem
    ''' <summary>
    ''' Load builds the presets file name from smVALRERELFilePath, smUSCchoice and the company
    ''' number. For example, company 3 gives a name ending in More-3Presets.txt.
    ''' </summary>
    Private sQuarterFile As String

    Private dexpense As Double
    Private dincome As Double
    ''' <summary>
    ''' This and mMenuF3 hold the copies shown in the File menu, at indexes 2 and 3.
    ''' psubFillListView enables them only when the schedule has rows.
    ''' </summary>
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem

    Private bErrorOccurred As Boolean
    Private dEIR As Double
    Private dEIRoverride As Double
    Private dTerm As Double

    Private bLVwasCopied As Boolean
    ''' <summary>
    ''' psubFillListView uses this as the carrying amount when samRecord(29) is blank or not a
    ''' number.
    ''' </summary>
    Private dadjustedprincipal As Double
    Private dConstantRate As Double
    Private ddeferral As Double

    Private dnoterate As Double

    Private bIShowedTwice As Boolean = False
    Private dpayment As Double
    ''' <summary>
    ''' psubFillListView uses this as Par when samRecord(2) does not convert. A carrying amount
    ''' above Par flips the sign. For example, carry 1,050 on Par 1,000 gives B = C - D and G =
    ''' 1,000 + F.
    ''' </summary>
    Private dprincipal As Double

End Class
