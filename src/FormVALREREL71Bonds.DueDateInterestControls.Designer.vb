Partial Class FormVALREREL71Bonds
    Inherits RENLAVO.MasterForm

    Friend WithEvents TBoxAnyDueDate As TextBox
    Friend WithEvents LabelAnyDueDate As Label
    Friend WithEvents LabelAnyDueDate2 As Label
    Friend WithEvents CBPaymentsPerYear As ComboBox
    Friend WithEvents LabelPaymentsPerYear As Label
    Friend WithEvents TBoxPurchasedInterest As TextBox
    Friend WithEvents LabelPurchasedInterest As Label
    Friend WithEvents LabelPurchasedinterest2 As Label
    Friend WithEvents LabelF9 As Label
    Friend WithEvents CB2 As CheckBox
End Class
