Partial Class FormVALREREL58

    ''' <summary>
    ''' Stays Nothing unless InitializeComponent or other form code assigns it a container.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Until InitializeComponent runs, every WithEvents field below is Nothing, so no control may
    ''' be used before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Being WithEvents, each field here connects to any Handles clause that names it, and
    ''' assigning a different control to the field moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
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
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Reference fields here start as Nothing unless given a value, as sballoon is given "Balloon"
    ''' and the three label-text strings are given empty strings.
    ''' </summary>
    Private alBoxes As ArrayList
    Private dprincipal As Double
    Private dtermballoon As Double = 0.0R
    Private iCurrentBox As TextBox
    Private sballoon As String = "Balloon"
    Private sBalloonLabelTermText As String = ""
    Private sExcelReportFileNameOpened As String
    Private sLabelTermText As String = ""
    Private sLabelTermToolTipText As String = ""

    ''' <summary>
    ''' Each Double here starts at 0 until form code sets it, so a read before that sees zero.
    ''' </summary>
    Private dadjustedprincipal As Double
    Private ddaysinyear As Double
    Private ddeferral As Double
    Private dEIR As Double
    Private dEIRoverride As Double
    Private dexpense As Double
    Private dincome As Double
    Private dnoterate As Double
    Private dpayment As Double
    Private iMaxImportColumns As Integer
    Private mMenuF2 As System.Windows.Forms.MenuItem
    Private mMenuF3 As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Both flags start False, and SalPageTwo stays Nothing until it is assigned.
    ''' </summary>
    Private bDoingPDF As Boolean
    Private bIAmLoaded As Boolean
    Private SalPageTwo As ArrayList

    Private dOurTerm As Double
    Private menuFileCopy As System.Windows.Forms.ToolStripMenuItem
    Private menuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Private sOriginalPaymentsPerYear As String

End Class
