Partial Public Class FieldsGL

    ' Key codes the KeyDown handlers compare smKeyDown (the key code as text) with.
    Private Const vbKeyReturn As Integer = 13
    Private Const vbKeyUp As Integer = 38
    Private Const vbKeyDown As Integer = 40
    Private Const vbKeyF1 As Integer = 112
    Private Const vbKeyF3 As Integer = 114
    Private Const vbKeyF4 As Integer = 115
    Private Const vbKeyF7 As Integer = 118
    Private Const vbKeyF8 As Integer = 119

    ' Field number + 100 of the description file picked from the F7 field list.
    Private imdescriptionFileField As Integer = 0

End Class
