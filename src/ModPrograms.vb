Option Strict Off
Option Explicit On

''' <summary>
''' Client programs of the Report Options task CP ("Creating Partial field Subtotals"): BONYD and
''' BONYC give the debit (field 9) or credit (field 10) general ledger account's parts, split at
''' a hyphen, space or dot as the GL Field Filters do ("#1", "#2", "#3"), as fields after the last
''' field (imMaxFields + 1 to + 3), so a Print Work preset can subtotal on them.
''' </summary>
Module ModPrograms

    Friend Function modProgramfunBONYDebit(ByVal alWork As ArrayList) As ArrayList
        Return pfunProgramSplitGL(alWork, 9)
    End Function

    Friend Function modProgramfunBONYCredit(ByVal alWork As ArrayList) As ArrayList
        Return pfunProgramSplitGL(alWork, 10)
    End Function

    Private Function pfunProgramSplitGL(ByVal alWork As ArrayList, ByVal iGLField As Integer) As ArrayList
        Dim alOut As New ArrayList
        Dim i, k As Integer
        For i = 0 To alWork.Count - 1
            modUnpack(alWork(i))
            Dim saParts() As String = Split(Trim(samRecord(iGLField)).Replace(" ", "-").Replace(".", "-"), "-")
            Dim sLine As String = CStr(alWork(i))
            For k = 0 To 2
                sLine &= cmChar
                If k <= UBound(saParts) Then sLine &= saParts(k)
            Next
            alOut.Add(sLine)
        Next
        For k = 1 To 3
            saFName(imMaxFields + k) = saFName(iGLField) & " [#" & k & "]"
            saFType(imMaxFields + k) = "A"
            iaFLen(imMaxFields + k) = iaFLen(iGLField)
        Next
        Return alOut
    End Function
End Module
