Imports System.Windows.Forms
Partial Class FormVALREREL72IssueCosts
    Inherits MasterForm

    Friend WithEvents DP1 As DateTimePicker
    Friend WithEvents DP2 As DateTimePicker
    Friend WithEvents RB7 As RadioButton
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
    Friend WithEvents LabelF11 As Label
    Friend WithEvents CBFontSize As ComboBox
    Friend WithEvents LabelMonthsToCalculate As Label
    Friend WithEvents CBQuickCalcs As ComboBox
    Friend WithEvents LabelMaturedRecords As Label
    Friend WithEvents GroupBoxBeginDate As GroupBox
    Friend WithEvents RB9 As RadioButton
    Friend WithEvents RB8 As RadioButton
    Friend WithEvents ColumnHeader13 As ColumnHeader
    Friend WithEvents ColumnHeader14 As ColumnHeader
    Friend WithEvents ColumnHeader15 As ColumnHeader
    Friend WithEvents GroupBoxDisplayPremium As GroupBox
    Friend WithEvents RBPremiumIsMinus As RadioButton
    Friend WithEvents RBPremiumIsPlus As RadioButton
    Friend WithEvents ColumnHeader16 As ColumnHeader
End Class
