Public Class FormProgressBar
    Inherits System.Windows.Forms.Form
End Class
