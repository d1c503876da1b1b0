Partial Class SetupEditBELTERA
    Inherits RENLAVO.SetupEditListing

    Friend WithEvents PanelColors As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelMaintenance As System.Windows.Forms.Label
End Class
