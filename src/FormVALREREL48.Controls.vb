Partial Class FormVALREREL48

    ''' <summary>
    ''' Declares the form's controls and two private flags; the constructor runs InitializeComponent
    ''' so the controls exist before the Load handler sizes them and sets their tips.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Load places this panel two pixels below Label1 and stretches it to four pixels above the
    ''' form height.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    ''' <summary>
    ''' CBFiscalMonth reuses LabelFiscal's tip text.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip


    Private bDisplayTheirLoanID As Boolean
    Private bIWasCalledByImport As Boolean

End Class
