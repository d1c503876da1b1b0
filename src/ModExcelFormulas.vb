' Computes loan rates and internal rates of return through Excel over COM interop: values go into
' column A of one worksheet, a RATE or IRR formula goes below them, and the code reads that
' formula cell back. The application, workbook and sheet are shared module fields.
' modfunExcelOpenExcel creates them whenever the application field is Nothing, so both calculators
' reuse one sheet across calls. Each calculator makes up to two attempts and calls
' modExcelCloseVariables after a failure on the first. Both return -10000 if Excel cannot be
' opened, the formula gives an error value, or both attempts fail.
Imports System.Array
Imports System.Math
Partial Module ModExcelFormulas
    Public smxlapp As Microsoft.Office.Interop.Excel.Application
	Public smxlWorkBook As Microsoft.Office.Interop.Excel.Workbook
	Public smxlWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
    Friend alExcelColumn1 As ArrayList

    ''' <summary>
    ''' Creates Excel with one new workbook and takes its "sheet1", but only if no application
    ''' exists yet. Any exception is shown to the user in a message with the full error text, and
    ''' the function returns False; otherwise it returns True.
    ''' </summary>
    Friend Function modfunExcelOpenExcel() As Boolean
        Dim bOK As Boolean = True
        Try
            If smxlapp Is Nothing Then
                smxlapp = New Microsoft.Office.Interop.Excel.Application
                Dim oMissing As Object = System.Reflection.Missing.Value
                smxlWorkBook = smxlapp.Workbooks.Add(oMissing)
                smxlWorkSheet = smxlWorkBook.Sheets("sheet1")
            End If

        Catch errobj As Exception
            Dim stemp As String = "Unable to create (open) the Excel interface in order " &
            "populate cells with data values and use Excel's Rate calculation." & smFeed
            stemp = stemp & "     It may help to restart your computer." & smFeed
            stemp = stemp & smFeed
            stemp = stemp & "Microsoft error description:" & smFeed
            stemp = stemp & errobj.ToString & smFeed
            stemp = stemp & smFeed
            ModForm.qsubOK(stemp, "Could not open Excel")
            Return False
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' Puts the amount in A1, the payment in A2 and the term in A3 as the number of periods. The
    ''' payment is negated in the formula so that it flows opposite to the amount, which RATE needs
    ''' to find a rate.
    ''' </summary>
    Friend Function modExcelCalculateRate(ByVal sAmountFinanced As String,
               ByVal sPayment As String,
               ByVal sTermInDays As Double) As Double
        Dim dCalculatedRate As Double = -10000.0
        Dim icount As Integer = 0
        For icount = 1 To 2
            Try
                If (smxlapp Is Nothing) Then
                    If Not modfunExcelOpenExcel() Then Return -10000
                End If

                smxlWorkSheet.Cells(1, 1) = sAmountFinanced
                smxlWorkSheet.Cells(2, 1) = sPayment
                smxlWorkSheet.Cells(3, 1) = sTermInDays
                smxlWorkSheet.Cells(4, 1) = "=RATE(a3,-a2,a1)"
                ' An error value in the cell (#NUM! when RATE finds no rate) comes back as an Integer
                ' code, not a rate, and gives the failure value.
                Dim oRate As Object = smxlWorkSheet.UsedRange.Cells(4, 1).Value
                ' The non-error value is converted from its string form to Double when it is
                ' assigned.
                If TypeOf oRate Is Integer Then dCalculatedRate = -10000.0 Else dCalculatedRate = oRate.ToString

            Catch
                ' Only a failure on the first attempt closes the variables; a second failure just
                ' keeps -10000.
                If icount = 1 Then modExcelCloseVariables()
                dCalculatedRate = -10000.0
                Continue For
            End Try
            ' A pass that succeeds, or that gets an Excel error value, ends the loop, so no second
            ' attempt is made.
            Exit For
        Next
        Return dCalculatedRate
    End Function

    Friend Function modExcelCalculateIRR(ByVal istart As Integer) As Double
        Dim dCalculatedIRR As Double = -10000.0
        Dim icount As Integer = 0
        Dim idc As Integer = 0
        Dim istop As Integer
        Dim irowcnt As Integer
        Dim stemp As String

        For icount = 1 To 2
            Try
                If (smxlapp Is Nothing) Then
                    If Not modfunExcelOpenExcel() Then Return -10000
                End If
                ' Writes column 2 of dRetroArray from row istart through one row before the upper
                ' bound of dimension 1, into A1 downward. For example, istart 3 with an upper
                ' bound of 10 fills A1:A7 from rows 3 to 9 and puts =IRR(a1:a7) in A8.
                istop = UBound(ModFASBUSCLoans501.dRetroArray, 1) - 1
                irowcnt = 0
                For idc = istart To istop
                    irowcnt = irowcnt + 1
                    If (ModFASBUSCLoans501.dRetroArray(idc, 2) <> 0.0) Then
                        smxlWorkSheet.Cells(irowcnt, 1) = ModFASBUSCLoans501.dRetroArray(idc, 2)
                        stemp = smxlWorkSheet.UsedRange.Cells(irowcnt, 1).Value.ToString
                    Else
                        ' A zero flow becomes a space, which is text, and IRR skips text cells
                        ' rather than counting them as periods.
                        smxlWorkSheet.Cells(irowcnt, 1) = " "
                    End If
                Next idc
                istop = irowcnt + 1
                smxlWorkSheet.Cells(istop, 1) = "=IRR(a1:a" & CStr(istop - 1) & ")"
                ' As for RATE, an error value comes back as an Integer code and gives the failure value.
                Dim oIRR As Object = smxlWorkSheet.UsedRange.Cells(istop, 1).Value
                If TypeOf oIRR Is Integer Then dCalculatedIRR = -10000.0 Else dCalculatedIRR = oIRR.ToString
                stemp = smxlWorkSheet.UsedRange.Cells(1, 1).Value.ToString & "   |    " &
                smxlWorkSheet.UsedRange.Cells(istop - 1, 1).Value.ToString
                Dim sExcelFilePath As String = ""
                sExcelFilePath = "BELTERA-PopulateExcel.xlsx"
                sExcelFilePath = modfungetVALRERELUserFolderpath() & sExcelFilePath
                Dim oMissing As Object = System.Reflection.Missing.Value

                ' Excel stays open for later calls unless istart exceeds 155.
                If (istart > 155) Then modExcelCloseVariables()

            Catch
                If icount = 1 Then modExcelCloseVariables()
                dCalculatedIRR = -10000.0
                Continue For
            End Try
            Exit For
        Next
        Return dCalculatedIRR
    End Function

End Module
