Partial Class FormVALREREL01

    Friend WithEvents CB1 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelFiscal As Label

    Friend WithEvents CBJumpTo As CheckBox
    Private bDisplayTheirLoanID As Boolean

End Class
