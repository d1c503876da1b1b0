Partial Class FormSpreadImport
    Inherits RENLAVO.MasterForm

End Class
