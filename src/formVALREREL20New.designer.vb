Partial Public Class FormVALREREL20New
    Inherits RENLAVO.MasterForm

    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox
    Friend WithEvents LabelCopyRow As System.Windows.Forms.Label

    Friend WithEvents LabelF9 As System.Windows.Forms.Label

    Friend WithEvents LabelMonthsToCalculate As System.Windows.Forms.Label
    Friend WithEvents LabelError As System.Windows.Forms.Label
    Friend WithEvents BtnRecalculate As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TboxCalcDays As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelExcel As System.Windows.Forms.Label

End Class
