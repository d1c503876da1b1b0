Partial Class FormVALREREL12
    Inherits RENLAVO.MasterForm

    Friend WithEvents LabelF11 As System.Windows.Forms.Label
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents LabelMonthsToCalculate As System.Windows.Forms.Label
End Class
