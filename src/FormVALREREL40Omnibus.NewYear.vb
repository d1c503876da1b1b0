Partial Public Class FormVALREREL40Omnibus

    ''' <summary>
    ''' Initialize a New Year (F3): after the procedure of Help topic F30 is shown and accepted, the
    ''' rows built for the next worksheet (alExcelNextMonthOut: row 1 headings, row 2 with the new
    ''' Start month and month headers, then each record with its end-of-period values as the new
    ''' Start values) are saved to the copy file and put on the clipboard for pasting to cell A1.
    ''' Offered only for a one-period calculation that listed records without errors.
    ''' </summary>
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not bCanTheyCopytoNextMonthExcel OrElse alExcelNextMonthOut Is Nothing OrElse alExcelNextMonthOut.Count < 3 Then
            Dim sMsg As String = "A New Year can be initialized only after a worksheet has been pasted or imported without errors," & smFeed
            sMsg &= "with a calendar month within 12 months of the Start date and a Number of Months to Calculate of 1." & smFeed
            qsubOK(sMsg, "Initialize a New Year")
            Exit Sub
        End If

        Dim sAns As String = qfunMsgBox(PfunModVALRERELDocF("F30") & qfunPadForBiggerMsgBox(600), "Initialize a New Year", "YC", "C", "")
        Refresh()
        If sAns <> "Y" Then Exit Sub

        Cursor = Cursors.WaitCursor
        ' In web mode no file is written and the clipboard is not set.
        If Not bmWeb Then
            modDatasubSaveAnyFileNew(smUSCcopyfile, "New Year", alExcelNextMonthOut, True)
            qsubSetDataObjectFromAFile(smUSCcopyfile)
        End If
        Cursor = Cursors.Default

        Dim sDone As String = "New Year data has been copied:  " & (alExcelNextMonthOut.Count - 2) & " records plus Rows 1 and 2." & smFeed & smFeed
        sDone &= "In Excel, click cell A1 of the new worksheet and click the Excel Paste icon." & smFeed
        qsubOK(sDone, "Initialize a New Year")
        ListView1.Focus()
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

End Class
