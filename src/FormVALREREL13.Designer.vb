Partial Class FormVALREREL13
    Inherits MasterForm

    Friend WithEvents LabelF9 As Label
    Friend WithEvents LabelF11 As Label
    Friend WithEvents CBFontSize As ComboBox
    Friend WithEvents LabelMonthsToCalculate As Label
End Class
