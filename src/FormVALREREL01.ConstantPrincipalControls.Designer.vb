Partial Class FormVALREREL01
    Inherits MasterForm

    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelF9 As Label

    Friend WithEvents TBoxConstantPrincipal As TextBox

    Friend WithEvents LabelConstantPrincipal As Label

    Friend WithEvents LabelRepriceBy As Label

End Class
