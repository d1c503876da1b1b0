' Turns the CBFontSize selection into a month count for a second period, then reruns the second
' pass; a left click on LabelF12 builds a PDF instead. iSecondPeriodMonths is the month state
' shared by both combo handlers.
Option Explicit On

Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf


Partial Public Class FormVALREREL40Omnibus
    Inherits MasterForm

    Private Sub CBFontSize_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBFontSize.SelectionChangeCommitted
        Try
            CBFontSize.DroppedDown = False
        Catch ex As Exception

        End Try
        psubCalculateMonths()
        ' Shows the month count, not the entry text, or 1 when no second period exists yet.
        If iSecondPeriodMonths = 0 Then CBFontSize.Text = "1" Else CBFontSize.Text = iSecondPeriodMonths  ' present result.


        CBFontSize.Refresh()
    End Sub

    ''' <summary>
    ''' Does nothing until bIAmLoaded is set, or while both the stored count and the index are 0.
    ''' </summary>
    Private Sub psubCalculateMonths()
        If bIAmLoaded Then
            Dim iMonths As Integer
            Try
                iMonths = CBFontSize.SelectedIndex
            Catch
                iMonths = 1
            End Try
            If (iSecondPeriodMonths = 0 And iMonths = 0) Then
            Else
                ' Index to month count: index 2 gives 3 months.
                iMonths = iMonths + 1
                iSecondPeriodMonths = iMonths
                Dim ee As New System.EventArgs
                Dim be As New Button
                ' Recalculates the second pass with a throwaway Button as sender.
                btnSecondPass_Click(be, ee)
            End If
        End If
    End Sub
    Private Sub LabelF12_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF12.MouseUp
        ' Right or middle clicks do nothing.
        If e.Button <> MouseButtons.Left Then Exit Sub
        Dim ee As New System.EventArgs
        pdf_Click(sender, ee)
    End Sub

    Private Sub pdf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try

            bDoingPDF = True 'skip validation in the AutoFill routine
            psubPrintListView(False)

            ModFormPDF(Me, ModCustomer.salPage)

        Catch ex As Exception
            qsubOK("The PDF could not be created." & smFeed & smFeed & ex.Message, "PDF")
        End Try

        ' Sits outside the Try, so the flag is reset even when the PDF fails.
        bDoingPDF = False
        ' Starts the next PDF with an empty page list.
        ModCustomer.salPage = New ArrayList()

    End Sub


End Class
