''' <summary>
''' U05, General Ledger Postings: the journal paste screen (FormVALREREL65), which turns pasted or
''' imported records into posting transactions and a Journal Voucher (ModU05Upload), opened with
''' the upload settings FormSystem gives U05 (bmUpload).
''' </summary>
Public Class FormU05Upload
    Inherits FormVALREREL65
End Class
