Partial Class FormVALREREL59
    Inherits RENLAVO.MasterForm

    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBoxTotals As System.Windows.Forms.GroupBox
    Friend WithEvents CB1 As System.Windows.Forms.CheckBox
    Friend WithEvents CBFiscalMonth As System.Windows.Forms.ComboBox
    Friend WithEvents LabelFiscal As System.Windows.Forms.Label
    Friend WithEvents CBJumpTo As System.Windows.Forms.CheckBox
End Class
