' Declares part of a form derived from MasterForm, holding seven labels, a text box and a combo
' box as WithEvents fields so that event handlers elsewhere can attach through Handles clauses.
Partial Public Class FormVALREREL15
    Inherits MasterForm

#Region " Windows Form Designer generated code "


    Friend WithEvents Label7 As Label
    Friend WithEvents LabelF7 As Label
    Friend WithEvents TboxCopyRow As TextBox
    Friend WithEvents LabelCopyRow As Label
    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelF9 As Label
    Friend WithEvents LabelF11 As Label
    Friend WithEvents LabelMonthsToCalculate As Label
    Friend WithEvents CBFontSize As ComboBox
#End Region

End Class
