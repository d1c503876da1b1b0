''' <summary>
''' Configures WinForms labels as hover-responsive items. Initialisation sets the text, indented
''' when the label has an image, and optionally doubles the height to add a second line. It also
''' sets the enabled state, clears the background and attaches mouse handlers that call modcolor and
''' switch the cursor. A separate helper shows a wait cursor on a form while quick help is opened.
''' </summary>
Module ModLabel

#Region "LABELS"
    Friend Sub modLabelInit(ByVal qlabel As Label,
                        ByVal qheight As Integer,
                        ByVal bEnabled As Boolean,
                        ByVal qText1 As String,
                        Optional ByVal qText2 As String = "",
                        Optional ByVal bSetMouseEnter As Boolean = True)

        qlabel.Text = modLabelSetText(qlabel, qText1)
        ' A zero height keeps the label's current height; any nonzero value replaces it.
        If qheight Then qlabel.Height = qheight
        If Trim(qText2) <> "" Then
            ' The height doubles, e.g. 20 becomes 40, to fit the second text joined by smFeed.
            Dim qi As Integer = qlabel.Height
            qlabel.Height += qi
            qlabel.Text += smFeed & modLabelSetText(qlabel, qText2)
        End If
        Call modLabelEnable(qlabel, bEnabled)

        If bSetMouseEnter Then Call modLabelMO(qlabel)
    End Sub


    Friend Sub modLabelMO(ByVal qlabel As Label)
        ' Handlers are added on every call, so repeated calls on one label attach them more than
        ' once.
        AddHandler qlabel.MouseEnter, AddressOf modLabelMouseEnter
        AddHandler qlabel.MouseLeave, AddressOf modLabelMouseLeave
    End Sub

    Friend Function modLabelSetText(ByVal llb As Label, ByVal stxt As String) As String

        ' The leading spaces leave room for the label's image before the text.
        If llb.Image Is Nothing Then Return stxt Else Return "      " & stxt
    End Function

    Friend Sub modLabelMouseEnter(sender As Object, e As EventArgs)
        Call modcolor.psubModColorMouseEnter(sender)
        CType(sender, Label).Cursor = Cursors.Hand
    End Sub
    Friend Sub modLabelMouseLeave(sender As Object, e As EventArgs)
        Call modcolor.psubModColorSetAControlColor(sender, "")
        CType(sender, Label).Cursor = Cursors.Default
    End Sub

    Friend Sub modLabelEnable(ByVal qlab As Label, ByVal bTF As Boolean)
        If (bTF) Then qlab.Enabled = True Else qlab.Enabled = False
        qlab.BackColor = Color.Transparent
    End Sub
#End Region

    Friend Sub ModLabelDoDoc(ByVal fDocForm As Form, ByVal sDocName As String)
        fDocForm.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(sDocName)
        ' The wait cursor stays until qsubQuickHelp returns.
        fDocForm.Cursor = Cursors.Default
    End Sub

End Module
