Partial Class FormVALREREL01

    ''' <summary>
    ''' Per-instance flag, shared by every part of this partial class, starting False.
    ''' </summary>
    Private bDisplayTheirLoanID As Boolean

End Class
