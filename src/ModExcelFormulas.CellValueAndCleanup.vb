' Evaluates a plain cell entry by writing it into the first cell of a shared worksheet and reading
' back the value Excel stores, and releases the shared Excel application, workbook and worksheet.
' When the application reference is Nothing, the open routine runs before any cell is touched.
Partial Module ModExcelFormulas

    Friend Function modExcelGetValue(ByVal sCellContents As String) As String
        'Get a value from a cell.  Assumes sCellContents is a not a formula.
        Dim sCellValue As String = "? Error"

        ' Two passes: a failure in the first releases the shared objects so the second reopens
        ' Excel, while a second failure returns the error text.
        For iIx As Integer = 1 To 2
            Try

                If smxlapp Is Nothing Then
                    If Not modfunExcelOpenExcel() Then
                        modExcelGetValue = sCellValue & ": Unable to interface with Excel"
                        Exit Function
                    End If
                End If
                smxlWorkSheet.Cells(1, 1) = Trim(sCellContents)
                sCellValue = Trim(smxlWorkSheet.UsedRange.Cells(1, 1).Value.ToString)
                Exit For
            Catch ex As Exception
                If iIx = 1 Then
                    ' Leaves smxlapp Nothing, which makes the next pass reopen Excel.
                    Call modExcelCloseVariables()
                End If

                sCellValue = "? Error occurred during Excel interface.  " & ex.ToString
            End Try
        Next

        modExcelGetValue = sCellValue

    End Function

    Friend Sub modExcelCloseVariables()

        'This is intended as a final clean.  Checking for what has been set would be a waste of time.
        Try
            Try
                ' Closes without saving; any error is swallowed so the releases below still run.
                smxlapp.Workbooks(smxlWorkBook.Name).Close(False)
            Catch
            End Try

            releaseObject(smxlWorkSheet)
            releaseObject(smxlWorkBook)
            releaseObject(smxlapp)
            Try
                smxlWorkSheet = Nothing
            Catch ex As Exception
            End Try
            Try
                smxlWorkBook = Nothing
            Catch ex As Exception
            End Try
            ' Clearing this reference makes the next value request reopen Excel.
            smxlapp = Nothing
        Catch ex As Exception
            ex.ToString()
        End Try
    End Sub

End Module
