Partial Class SetupEdit
    Inherits MasterForm

    Private components As System.ComponentModel.IContainer
    Friend WithEvents LBar1 As Label
    Friend WithEvents LabelF2 As Label
    Friend WithEvents LBar2 As Label
    Friend WithEvents LabelCreate As Label
    Friend WithEvents Lbar4 As Label
    Friend WithEvents LabelF5 As Label
    Friend WithEvents LabelF6 As Label
    Friend WithEvents Lbar5 As Label
    Friend WithEvents LabelEdit As Label
    Friend WithEvents LabelF7 As Label
    Friend WithEvents LabelF8 As Label
    Friend WithEvents LabelDelete As Label
    Friend WithEvents LabelDeleteSeveral As Label
    Friend WithEvents LBar6 As Label
    Friend WithEvents LabelF4 As Label
    Friend WithEvents LabelEsc As Label
    Friend WithEvents LabelSaveStay As Label
    Friend WithEvents lblRow As Label
    Friend WithEvents lblRowNumber As Label
    Friend WithEvents lblChangesNew As Label
    Friend WithEvents lblChangesEdit As Label
    Friend WithEvents lblChangesDelete As Label
    Friend WithEvents lblRecordCount As Label
    Friend WithEvents LabelF9 As Label
    Friend WithEvents Lbar7 As Label
    Friend WithEvents Lbar8 As Label
    Friend WithEvents LBar9 As Label
    Friend WithEvents LabelApply As Label
    Friend WithEvents LabelSSDemoMessage As Label
    Friend WithEvents LblClickHeaderToSort As Label
    Friend WithEvents LabelIDList As Label
    Friend WithEvents LabelTrialBalance As Label
    Friend WithEvents LabelAutoPaste As Label
    Friend WithEvents LabelViewAll As Label
    Friend WithEvents LabelHideLabels As Label
    Friend WithEvents LabelF1 As Label
    Friend WithEvents lblHeading As Label
    Friend WithEvents lblDemo As Label
    Friend WithEvents lblclick1 As Label
    Friend WithEvents lblClick2 As Label
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
    Friend WithEvents ColumnHeader7 As ColumnHeader
    Friend WithEvents ColumnHeader8 As ColumnHeader
    Friend WithEvents ColumnHeader9 As ColumnHeader

End Class
