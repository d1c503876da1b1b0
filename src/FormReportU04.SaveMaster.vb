Option Strict Off
Option Explicit On

Partial Public Class FormReportU04
    Inherits MasterForm

    Dim smjvlineCredits As String = ""
    ' Field number + 100 of the description file picked from the field list.
    Dim imdescriptionFileField As Integer = 0
    Dim smCalculationThruDate As String = ""

    ''' <summary>
    ''' Task SA: the calculated master records go back to the master file once per read
    ''' (psubReadMaster allows it only for the current master, not a history file).
    ''' </summary>
    Private Sub psubSaveMaster()
        If bOkayToSaveMaster Then
            qsubSaveMasterFile(2)
            bOkayToSaveMaster = False
        End If
    End Sub
End Class
