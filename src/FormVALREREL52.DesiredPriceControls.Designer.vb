Partial Class FormVALREREL52
    Inherits RENLAVO.MasterForm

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
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
End Class
