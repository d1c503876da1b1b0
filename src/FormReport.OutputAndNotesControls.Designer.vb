Partial Class FormReport
    Inherits RENLAVO.MasterForm

    Friend WithEvents LabelCRTRecords As Label
    Friend WithEvents LabelCRTTotals As Label
    Friend WithEvents LabelExportGo As Label
    Friend WithEvents LabelFutureGo As Label
    Friend WithEvents LabelSendToPrinter As Label
    Friend WithEvents LbExportReport As Label
    Friend WithEvents lblAnyDate As Label
    Friend WithEvents TboxNotes As TextBox
    Friend WithEvents LblNotes As Label
    Friend WithEvents TBoxMySubtotals As TextBox
    Friend WithEvents LabelSubtotals As Label
    Friend WithEvents CBRP As CheckBox
    Friend WithEvents LabelNotes As Label
    Friend WithEvents CBNotes As CheckBox
    Friend WithEvents LabelOnlyIncludeNotes As Label
    Friend WithEvents CBOnlyIncludeNotes As CheckBox
    Friend WithEvents LabelRecordsAndTotals As Label
    Friend WithEvents LabelTotalsOnly As Label
End Class
