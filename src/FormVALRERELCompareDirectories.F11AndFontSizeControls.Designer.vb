Partial Class FormVALRERELCompareDirectories
    Inherits RENLAVO.MasterForm

    Friend WithEvents LabelF11 As System.Windows.Forms.Label
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox

End Class
