Partial Class FormReportFASBbond
    Inherits RENLAVO.MasterForm

    Friend WithEvents LbExportReport As System.Windows.Forms.Label
    Friend WithEvents lblAnyDate As System.Windows.Forms.Label
    Friend WithEvents TboxNotes As System.Windows.Forms.TextBox
    Friend WithEvents LblNotes As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog


End Class
