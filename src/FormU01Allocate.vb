''' <summary>
''' U01, Allocate spreadsheet data: the journal paste screen (FormVALREREL65) opened with the
''' allocation settings FormSystem gives U01 (smSSWhich and smSSWhatTheyHave "A", bmAllocate):
''' pasted Amounts are allocated to pasted Recipients by their Units.
''' </summary>
Public Class FormU01Allocate
    Inherits FormVALREREL65
End Class
