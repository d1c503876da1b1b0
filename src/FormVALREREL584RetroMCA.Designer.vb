Partial Class FormVALREREL584RetroMCA
    Inherits RENLAVO.MasterForm

    Friend WithEvents RB2 As Windows.Forms.RadioButton
    Friend WithEvents RB3 As Windows.Forms.RadioButton
    Friend WithEvents RB5 As Windows.Forms.RadioButton
    Friend WithEvents RB4 As Windows.Forms.RadioButton
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents LabelF4 As Windows.Forms.Label
    Friend WithEvents LabelF5 As Windows.Forms.Label
    Friend WithEvents TBoxOverride As Windows.Forms.TextBox
    Friend WithEvents Label3 As Windows.Forms.Label
    Friend WithEvents Label4 As Windows.Forms.Label
    Friend WithEvents GroupBox2 As Windows.Forms.GroupBox
    Friend WithEvents RB6 As Windows.Forms.RadioButton
    Friend WithEvents Label5 As Windows.Forms.Label
    Friend WithEvents Label6 As Windows.Forms.Label
    Friend WithEvents DP1 As Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As Windows.Forms.DateTimePicker
    Friend WithEvents RB7 As Windows.Forms.RadioButton
    Friend WithEvents RTB2 As Windows.Forms.RichTextBox
    Friend WithEvents ContextMenu2 As Windows.Forms.ContextMenu
    Friend WithEvents LabelF6 As Windows.Forms.Label
    Friend WithEvents ColumnHeader9 As Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As Windows.Forms.Label
    Friend WithEvents LabelF7 As Windows.Forms.Label
    Friend WithEvents LabelCopyRow As Windows.Forms.Label
    Friend WithEvents TboxCopyRow As Windows.Forms.TextBox
    Friend WithEvents LabelF8 As Windows.Forms.Label
    Friend WithEvents LabelF9 As Windows.Forms.Label
    Friend WithEvents CBFontSize As Windows.Forms.ComboBox
    Friend WithEvents LabelExcel As Windows.Forms.Label
    Friend WithEvents LabelFileName As Windows.Forms.Label
    Friend WithEvents LabelF11 As Windows.Forms.Label
    Friend WithEvents Label8 As Windows.Forms.Label

End Class
