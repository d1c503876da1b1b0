Partial Public Class FormVALREREL72IssueCostsVALREREL574
    Inherits MasterForm

    Private Sub psubF8ThreadForJV()
        Try
            'set up and begin progress bar 
            qsubPBarBeginoThread(Me)
            ' Clear error and cancel flags first so values from an earlier run don't carry into
            ' this step.
            moddata.imError = 0
            moddata.bmCancelPBar = False
            psubF8ThreadSub()
            qsubPBarEndoThread()
        Catch ex As Exception
            'call procedure to handle ThreadEx errors
            Me.qsubThreadExError(ex.Message, ex.ToString)
            'initialize global error and cancel variables
            moddata.imError = 0
            moddata.bmCancelPBar = True
            ' Exiting here skips the bmCalculatingBondInterestAccrual reset below, so that flag
            ' keeps its value after a failure.
            Exit Sub
        End Try
        ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False      'initialize global error and cancel variables
        moddata.imError = 0

    End Sub

    ' The menus of the import's reports and copies follow Label1, shown once an import has rows.
    Private Sub Label1_VisibleChanged(sender As Object, e As EventArgs) Handles Label1.VisibleChanged
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
    End Sub

End Class
