Partial Class FormVALREREL42
    Inherits RENLAVO.MasterForm

    Friend WithEvents TBoxDesired As System.Windows.Forms.TextBox
    Friend WithEvents TBoxDesiredPriceDollars As System.Windows.Forms.TextBox
    Friend WithEvents TBoxDesiredPricePercent As System.Windows.Forms.TextBox
    Friend WithEvents TBoxDesiredDiscount As System.Windows.Forms.TextBox
    Friend WithEvents PanelDesired As System.Windows.Forms.Panel
    Friend WithEvents LabelDPrice As System.Windows.Forms.Label
    Friend WithEvents LabelDPriceP As System.Windows.Forms.Label
    Friend WithEvents LabelDDiscount As System.Windows.Forms.Label
    Friend WithEvents LabelDesired As System.Windows.Forms.Label
    Friend WithEvents TBoxCallDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelCallDate As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TBoxConvertibleDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelConvertibleDate As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LabelConvertibleRate As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TBoxConvertibleRate As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
