Partial Class SetupEditGL
    ' Controls that InitializeComponent creates and places, and whose declarations the first commit lacks.
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents lblKeyin As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblclick1 As System.Windows.Forms.Label
    Friend WithEvents lblClick2 As System.Windows.Forms.Label
    Friend WithEvents lblDemo As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents lblRTB1 As System.Windows.Forms.Label
    Friend WithEvents lblF5Cover As System.Windows.Forms.Label
    Friend WithEvents TboxMRDelete As System.Windows.Forms.TextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
End Class
