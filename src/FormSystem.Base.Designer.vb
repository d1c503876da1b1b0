Partial Class FormSystem
    Inherits MasterForm

End Class
