Partial Class FormVALREREL141

    ' The two expense display items, as FormVALREREL310 has them. They are created here so they
    ' exist before psubRefreshInput sets their state; psubMyMainMenu adds them to the menus.
    Private mMenuDisplayExpenseAsNegative As New System.Windows.Forms.MenuItem("With next import, &display expense as (negative)", AddressOf DisplayExpenseNegative_Click)
    Private mMenuDoNotDisplayExpenseAsNegative As New System.Windows.Forms.MenuItem("With next import, d&o not display expense as (negative)", AddressOf DoNotDisplayExpenseNegative_Click)
    Private menuFileAppendA As New System.Windows.Forms.ToolStripMenuItem
    Private menuFileAppendB As New System.Windows.Forms.ToolStripMenuItem

    Private Sub DisplayExpenseNegative_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'sender must be a menu item

        Try
            bDisplayExpenseAsNegative = True
            psubIsExpenseNegative()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub DoNotDisplayExpenseNegative_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'sender must be a menu item

        Try
            bDisplayExpenseAsNegative = False
            psubIsExpenseNegative()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The two expense menu items are kept mutually exclusive. Append A is enabled only while
    ''' expenses are not shown as negative, and Append B only while they are.
    ''' </summary>
    Private Sub psubIsExpenseNegative()

        If bDisplayExpenseAsNegative = True Then
            mMenuDisplayExpenseAsNegative.Enabled = False
            mMenuDoNotDisplayExpenseAsNegative.Enabled = True
            menuFileAppendA.Enabled = False
            menuFileAppendB.Enabled = True
        Else
            mMenuDisplayExpenseAsNegative.Enabled = True
            mMenuDoNotDisplayExpenseAsNegative.Enabled = False
            menuFileAppendA.Enabled = True
            menuFileAppendB.Enabled = False
        End If

    End Sub

End Class
