Partial Class FormVALREREL17
  Inherits MasterForm


#Region "Windows Form Designer generated code "

  Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents LabelF4 As System.Windows.Forms.Label
  Friend WithEvents LabelF5 As System.Windows.Forms.Label
  Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
  Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
  Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
  Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
  Friend WithEvents LabelF6 As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents LabelF7 As System.Windows.Forms.Label
  Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox
  Friend WithEvents LabelCopyRow As System.Windows.Forms.Label
  Friend WithEvents LabelF8 As System.Windows.Forms.Label
  Friend WithEvents LabelF9 As System.Windows.Forms.Label
  Friend WithEvents LabelF11 As System.Windows.Forms.Label
  Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
  Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader18 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader20 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader21 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader22 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader23 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader24 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader25 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader26 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader27 As System.Windows.Forms.ColumnHeader
  Friend WithEvents ColumnHeader28 As System.Windows.Forms.ColumnHeader
  Friend WithEvents CB1 As System.Windows.Forms.CheckBox
  Friend WithEvents ColumnHeader29 As System.Windows.Forms.ColumnHeader
#End Region


End Class
