Partial Class FormReportGL
    Inherits RENLAVO.MasterForm

    Friend WithEvents TBoxMySubtotals As System.Windows.Forms.TextBox
    Friend WithEvents LabelSubtotals As System.Windows.Forms.Label
    Friend WithEvents CBRP As System.Windows.Forms.CheckBox
    Friend WithEvents LabelNotes As System.Windows.Forms.Label
    Friend WithEvents CBNotes As CheckBox
    Friend WithEvents LabelOnlyIncludeNotes As Label
    Friend WithEvents CBOnlyIncludeNotes As CheckBox
    Friend WithEvents LabelRecordsAndTotals As Label
    Friend WithEvents LabelTotalsOnly As Label
    Friend WithEvents LabelField58 As Label
    Friend WithEvents TBox58Begin As TextBox
    Friend WithEvents TBox58End As TextBox
    Friend WithEvents LblHistory2 As Label
    Friend WithEvents LabelWhoAmI As Label
End Class
