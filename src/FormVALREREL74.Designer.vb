Partial Class FormVALREREL74
  Inherits MasterForm

  Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
  Friend WithEvents LabelF6 As System.Windows.Forms.Label
  Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents LabelF7 As System.Windows.Forms.Label
  Friend WithEvents LabelCopyRow As System.Windows.Forms.Label
  Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox
  Friend WithEvents LabelF8 As System.Windows.Forms.Label
  Friend WithEvents LabelF9 As System.Windows.Forms.Label
  Friend WithEvents LabelF11 As System.Windows.Forms.Label
  Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
  Friend WithEvents LabelMonthsToCalculate As System.Windows.Forms.Label
  Friend WithEvents CBQuickCalcs As System.Windows.Forms.ComboBox
  Friend WithEvents LabelMaturedRecords As System.Windows.Forms.Label
  Friend WithEvents GroupBoxBeginDate As System.Windows.Forms.GroupBox
  Friend WithEvents RB9 As System.Windows.Forms.RadioButton
  Friend WithEvents RB8 As System.Windows.Forms.RadioButton
  Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
  Friend WithEvents GroupBoxDisplayPremium As System.Windows.Forms.GroupBox
  Friend WithEvents RBPremiumIsMinus As System.Windows.Forms.RadioButton
  Friend WithEvents RBPremiumIsPlus As System.Windows.Forms.RadioButton
  Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
End Class
