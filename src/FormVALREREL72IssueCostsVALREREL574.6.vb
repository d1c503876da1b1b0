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

End Class
