Partial Class FormReportFASB
    Inherits MasterForm

    Friend WithEvents LbExportReport As Label
    Friend WithEvents lblAnyDate As Label
    Friend WithEvents TboxNotes As TextBox
    Friend WithEvents LblNotes As Label
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
End Class
