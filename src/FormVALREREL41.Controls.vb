Partial Class FormVALREREL41

    ''' <summary>
    ''' Declares this form's event-bound controls and private state fields, and runs
    ''' InitializeComponent when the form is constructed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The constructor does nothing beyond InitializeComponent; the remaining setup is in the Load
    ''' handler.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    Private bIWasCalledByImport As Boolean
    Private dOurTerm As Double
    Private dtermballoon As Double = 0.0R
    Private menuFileCopy As ToolStripMenuItem
    Private menuFileOpen As ToolStripMenuItem
    Private sOriginalPaymentsPerYear As String

    Private bDisplayTheirLoanID As Boolean
    Private bLVwasCopied As Boolean

End Class
