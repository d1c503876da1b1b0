Partial Class SetupEditBELTERA
    ' Controls that InitializeComponent creates and places, and whose declarations the first commit lacks.
    Friend WithEvents MyLVBar As System.Windows.Forms.Label
End Class
