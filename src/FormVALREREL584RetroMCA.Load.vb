Partial Public Class FormVALREREL584RetroMCA

    ''' <summary>
    ''' Runs InitializeComponent so the form's designer-built controls exist before any other code
    ''' uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
