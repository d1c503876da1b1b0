Partial Class FormVALREREL40Omnibus
    Inherits RENLAVO.MasterForm

    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents LabelF11 As System.Windows.Forms.Label
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents LabelF12 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader

End Class
