Public Partial Class FormReportU04
    Inherits MasterForm

    Friend WithEvents btnCalcFromNext As System.Windows.Forms.Button
    Friend WithEvents btnCalcThruPrior As Button
    Friend WithEvents btnCalcThruNext As Button
    Friend WithEvents lblCalcDate1 As Label
    Friend WithEvents lblCalcDate2 As Label
    Friend WithEvents lblMonths As Label
    Friend WithEvents lblHistory As Label
    Friend WithEvents RB1 As RadioButton
    Friend WithEvents RB2 As RadioButton
    Friend WithEvents PanelHistory As Panel
    Friend WithEvents lblGoNow As Label
    Friend WithEvents PanelFuture As Panel
    Friend WithEvents RB4 As RadioButton
    Friend WithEvents RB3 As RadioButton
    Friend WithEvents RBExpandYes As RadioButton
    Friend WithEvents RBExpandNo As RadioButton
    Friend WithEvents lblFutureText As Label
    Friend WithEvents lblRenewRecords As Label
    Friend WithEvents tboxRenewRecords As TextBox
    Friend WithEvents tboxInvisible As TextBox
    Friend WithEvents CBExportReport As System.Windows.Forms.CheckBox
    Friend WithEvents lblDP1 As System.Windows.Forms.Label
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Private WithEvents LblLimit As System.Windows.Forms.Label
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LabelPrintPrefs As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LabelPrintRecords As System.Windows.Forms.Label
    Friend WithEvents LabelPrintTotals As System.Windows.Forms.Label
    Friend WithEvents LabelCRTRecords As System.Windows.Forms.Label
    Friend WithEvents LabelCRTTotals As System.Windows.Forms.Label
    Friend WithEvents LabelExportGo As System.Windows.Forms.Label
    Friend WithEvents LabelFutureGo As System.Windows.Forms.Label
    Friend WithEvents LabelSendToPrinter As System.Windows.Forms.Label
    Friend WithEvents LbExportReport As System.Windows.Forms.Label
    Friend WithEvents lblAnyDate As System.Windows.Forms.Label
    Friend WithEvents TboxNotes As System.Windows.Forms.TextBox
    Friend WithEvents LblNotes As System.Windows.Forms.Label
    Friend WithEvents TBoxMySubtotals As System.Windows.Forms.TextBox
    Friend WithEvents LabelSubtotals As System.Windows.Forms.Label
End Class
