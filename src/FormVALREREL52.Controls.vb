Partial Class FormVALREREL52

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so it runs before any other setup such as
    ''' the Load handler.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Either this flag or bIWasCalledByImport moves the printed underline from after the first row
    ''' to after the second.
    ''' </summary>
    Private bDisplayTheirLoanID As Boolean
    Private bIWasCalledByImport As Boolean
    Private dnoterate As Double
    Private dOurTerm As Double
    ''' <summary>
    ''' Par, kept positive: pfuntesttextboxes flips a negative entry.
    ''' </summary>
    Private dprincipal As Double
    Private dtermballoon As Double = 0.0R
    Private menuFileCopy As ToolStripMenuItem
    Private menuFileOpen As ToolStripMenuItem
    Private sOriginalPaymentsPerYear As String

    ''' <summary>
    ''' Set after the first short-file TO-date failure, so the Regional Settings help appears only
    ''' from the second failure onward.
    ''' </summary>
    Private bIShowedTwice As Boolean = False
    Private dConstantRate As Double
    ''' <summary>
    ''' Price read from TboxPayment. Values under 200 are taken as a percent of par, e.g. 98.64 of
    ''' 100,000 gives 98,640.
    ''' </summary>
    Private dpayment As Double

End Class
