Partial Class FormVALREREL41
    Inherits RENLAVO.MasterForm

    Friend WithEvents LabelFiscal As Label
    Friend WithEvents TBoxDesired As TextBox
    Friend WithEvents TBoxDesiredPriceDollars As TextBox
    Friend WithEvents TBoxDesiredPricePercent As TextBox
    Friend WithEvents TBoxDesiredDiscount As TextBox
    Friend WithEvents PanelDesired As Panel
    Friend WithEvents LabelDPrice As Label
    Friend WithEvents LabelDPriceP As Label
    Friend WithEvents LabelDDiscount As Label
    Friend WithEvents LabelDesired As Label
    Friend WithEvents TBoxCallDate As TextBox
    Friend WithEvents LabelCallDate As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents TBoxConvertibleDate As TextBox
    Friend WithEvents LabelConvertibleDate As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents LabelConvertibleRate As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents TBoxConvertibleRate As TextBox
    Friend WithEvents Label10 As Label
End Class
