Public Class FormProgressBarP2014
    Inherits System.Windows.Forms.Form
End Class
