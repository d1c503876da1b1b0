' Stand-in for Microsoft Excel's automation library (Microsoft.Office.Interop.Excel), which these machines
' lack and no registry serves. Placeholder: issue 12 gives it the members the program calls.
Namespace Global.Microsoft.Office.Interop.Excel
    Public Class Application
    End Class
    Public Class Workbook
    End Class
    Public Class Worksheet
    End Class
End Namespace
