Partial Class FieldsABC
    Inherits MasterForm

    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LBar5 As System.Windows.Forms.Label
    Friend WithEvents LabelF11 As System.Windows.Forms.Label
    Friend WithEvents LabelF12 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LblDisposal As System.Windows.Forms.Label
    Friend WithEvents LabelTips As System.Windows.Forms.Label
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents LblCloseLV1 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LblDateCaution As System.Windows.Forms.Label
    Friend WithEvents LblF8Message As System.Windows.Forms.Label
    Friend WithEvents LabelDark1 As System.Windows.Forms.Label
    Friend WithEvents LabelDark2 As System.Windows.Forms.Label
    Friend WithEvents TBoxNotUsed As System.Windows.Forms.TextBox
    Friend WithEvents LblCalcedReview As System.Windows.Forms.Label
    Friend WithEvents LV2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PanelNotes As System.Windows.Forms.Panel
    Friend WithEvents LabelNotes As System.Windows.Forms.Label
    Friend WithEvents LabelNotesText As System.Windows.Forms.Label
    Friend WithEvents LabelNotesF2image As System.Windows.Forms.Label
    Friend WithEvents RTB7 As System.Windows.Forms.RichTextBox
    Friend WithEvents RTB6 As System.Windows.Forms.RichTextBox
    Friend WithEvents LblRTB7RemainingUnits As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
End Class
