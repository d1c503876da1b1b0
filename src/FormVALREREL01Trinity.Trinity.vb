Partial Class FormVALREREL01Trinity

    ''' <summary>
    ''' The Trinity batch run that ends this copy's Load. The run itself (read the input file,
    ''' validate, find the coupon rate and EIR, write the schedule and status files, close) is
    ''' FormCustomTrinity's, the fullest copy of it, so it is run through that form; this screen
    ''' then closes as FormCustomTrinity does when its work is done.
    ''' </summary>
    Private Sub psubtrinity()
        Dim fTrinity As New FormCustomTrinity
        Try
            fTrinity.ShowDialog(Me)
        Finally
            fTrinity.Dispose()
        End Try
        Me.Close()
    End Sub

End Class
