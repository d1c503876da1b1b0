Partial Class SetupEditGL
    Inherits MasterForm

    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelCreate As System.Windows.Forms.Label
    Friend WithEvents Lbar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents Lbar5 As System.Windows.Forms.Label
    Friend WithEvents LabelEdit As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LabelDelete As System.Windows.Forms.Label
    Friend WithEvents LabelDeleteSeveral As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LabelSaveStay As System.Windows.Forms.Label
    Friend WithEvents lblRow As System.Windows.Forms.Label
    Friend WithEvents lblRowNumber As System.Windows.Forms.Label
    Friend WithEvents lblChangesNew As System.Windows.Forms.Label
    Friend WithEvents lblChangesEdit As System.Windows.Forms.Label
    Friend WithEvents lblChangesDelete As System.Windows.Forms.Label
    Friend WithEvents lblRecordCount As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents Lbar7 As System.Windows.Forms.Label
    Friend WithEvents Lbar8 As System.Windows.Forms.Label
    Friend WithEvents LBar9 As System.Windows.Forms.Label
    Friend WithEvents LabelApply As System.Windows.Forms.Label
    Friend WithEvents LabelSSDemoMessage As System.Windows.Forms.Label
    Friend WithEvents LblClickHeaderToSort As System.Windows.Forms.Label
    Friend WithEvents LabelIDList As System.Windows.Forms.Label
    Friend WithEvents LabelTrialBalance As System.Windows.Forms.Label
    Friend WithEvents LabelAutoPaste As System.Windows.Forms.Label
    Friend WithEvents LabelViewAll As System.Windows.Forms.Label
    Friend WithEvents LabelHideLabels As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
End Class
