Partial Class FormVALREREL44
    Inherits MasterForm

    Friend WithEvents TboxCopyRow As TextBox
    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelF9 As Label
    Friend WithEvents LabelF11 As Label
    Friend WithEvents CBFontSize As ComboBox
    Friend WithEvents LabelMonthsToCalculate As Label
    Friend WithEvents CBQuickCalcs As ComboBox
    Friend WithEvents LabelMaturedRecords As Label
    Friend WithEvents GroupBoxBeginDate As GroupBox
    Friend WithEvents RB9 As RadioButton
    Friend WithEvents RB8 As RadioButton
End Class
