Partial Class FormVALREREL01Trinity

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The constructor does nothing but call InitializeComponent, so any setup the form needs
    ''' beyond that has to be added after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' WithEvents lets methods bind to these controls with Handles clauses, and assigning a new
    ''' object to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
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
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    Private alBoxes As ArrayList
    Private dTermForCalcs As Double = 0.0R
    Private iCurrentBox As TextBox
    Private iKeepMyFormHeight As Integer
    Private mMenuRefresh As MenuItem
    Private saccrue As String = ""
    Private sballoon As String = "Balloon"
    Private sBalloonLabelTermText As String = ""
    Private sDORNETECInitialGoToRate As String = ""
    ''' <summary>
    ''' A field initializer runs when each form instance is created, so this holds the module's
    ''' client code as it was at that moment and does not follow later changes to it.
    ''' </summary>
    Private sIWasFASBClientCode As String = ModFASBClients.sFASBClientCode
    Private sLabelTermText As String = ""
    Private sLabelTermToolTipText As String = ""

    ''' <summary>
    ''' These rate fields start at 360 days per year, 12 payments per year and zero for the rates
    ''' and payment, and they keep those values until the form's code assigns new ones.
    ''' </summary>
    Private ddaysinyear As Double = 360.0R
    Private dEIR As Double = 0.0R
    Private dEIRoverride As Double = 0.0R
    Private dnoterate As Double = 0.0R
    Private dpayment As Double = 0.0R
    Private dpaymentsperyear As Double = 12.0R
    Private sRTBLinks() As String

    ''' <summary>
    ''' Without an initializer this starts as False.
    ''' </summary>
    Private bDisplayTheirLoanID As Boolean
    Private bLVwasCopied As Boolean = False


    ''' <summary>
    ''' Doubles declared without an initializer start at 0.0, the same as the explicitly zeroed
    ''' fields below.
    ''' </summary>
    Private dCostBasis As Double
    Private dDaysInMonth As Double
    Private ddiscount As Double
    Private dFeeExpense As Double = 0
    Private dFeeIncome As Double = 0.0
    Private dtotalpayments As Double = 0
    Private dTrinityInterestOnlyAmounts As Double = 0
    Private scontractdate As String = "", sfirstpaydate As String = "", sfinalpaydate As String = ""
    Private sstartpaydate As String = ""
    Private sType As String = "None"

End Class
