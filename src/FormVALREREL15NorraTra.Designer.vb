Partial Class FormVALREREL15NorraTra
    Inherits RENLAVO.MasterForm


    Friend WithEvents LabelF6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents LabelF7 As Label
    Friend WithEvents TboxCopyRow As TextBox
    Friend WithEvents LabelCopyRow As Label
    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelF9 As Label
    Friend WithEvents LabelF11 As Label
    Friend WithEvents LabelMonthsToCalculate As Label
    Friend WithEvents CBFontSize As ComboBox
End Class
