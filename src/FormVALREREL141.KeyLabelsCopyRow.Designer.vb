Partial Class FormVALREREL141
    Inherits RENLAVO.MasterForm

    Friend WithEvents RTB2 As RichTextBox
    Friend WithEvents ContextMenu2 As ContextMenu
    Friend WithEvents LabelF6 As Label
    Friend WithEvents ColumnHeader9 As ColumnHeader
    Friend WithEvents ColumnHeader10 As ColumnHeader
    Friend WithEvents ColumnHeader11 As ColumnHeader
    Friend WithEvents ColumnHeader12 As ColumnHeader
    Friend WithEvents Label7 As Label
    Friend WithEvents LabelF7 As Label
    Friend WithEvents LabelCopyRow As Label
    Friend WithEvents TboxCopyRow As TextBox
    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelF9 As Label
    Friend WithEvents CBFontSize As ComboBox
    Friend WithEvents LabelExcel As Label
    Friend WithEvents LabelFileName As Label
    Friend WithEvents LabelF11 As Label
    Friend WithEvents ColumnHeader13 As ColumnHeader
    Friend WithEvents Label8 As Label
End Class
