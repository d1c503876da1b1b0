''' <summary>
''' Form class whose Handles clauses bind its Load event and the Click events of LabelSubtotalThree,
''' LblNotify and LabelViolet, the last through Label1_Click.
''' </summary>
Public Class FormTestColors

    Private Sub FormTestColors_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    Private Sub LabelSubtotalThree_Click(sender As Object, e As EventArgs) Handles LabelSubtotalThree.Click

    End Sub

    Private Sub LblNotify_Click(sender As Object, e As EventArgs) Handles LblNotify.Click

    End Sub

    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles LabelViolet.Click

    End Sub
End Class
