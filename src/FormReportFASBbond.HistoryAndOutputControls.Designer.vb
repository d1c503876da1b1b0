Partial Class FormReportFASBbond
    Inherits RENLAVO.MasterForm

    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblNavigate As System.Windows.Forms.Label
    Friend WithEvents BtnF7 As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents lboxFields As System.Windows.Forms.ListBox
    Friend WithEvents lblNoSearch As System.Windows.Forms.Label
    Friend WithEvents btnCalcFromPrior As System.Windows.Forms.Button
    Friend WithEvents btnCalcFromNext As System.Windows.Forms.Button
    Friend WithEvents btnCalcThruPrior As System.Windows.Forms.Button
    Friend WithEvents btnCalcThruNext As System.Windows.Forms.Button
    Friend WithEvents lblCalcDate1 As System.Windows.Forms.Label
    Friend WithEvents lblCalcDate2 As System.Windows.Forms.Label
    Friend WithEvents lblMonths As System.Windows.Forms.Label
    Friend WithEvents lblHistory As System.Windows.Forms.Label
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents PanelHistory As System.Windows.Forms.Panel
    Friend WithEvents lblGoNow As System.Windows.Forms.Label
    Friend WithEvents PanelFuture As System.Windows.Forms.Panel
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RBExpandYes As System.Windows.Forms.RadioButton
    Friend WithEvents RBExpandNo As System.Windows.Forms.RadioButton
    Friend WithEvents lblFutureText As System.Windows.Forms.Label
    Friend WithEvents lblRenewRecords As System.Windows.Forms.Label
    Friend WithEvents tboxRenewRecords As System.Windows.Forms.TextBox
    Friend WithEvents tboxInvisible As System.Windows.Forms.TextBox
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

End Class
