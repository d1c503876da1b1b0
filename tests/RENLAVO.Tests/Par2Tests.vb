' Par2: the par schedule with paydowns and rate changes of the 574 issue-costs screens,
' built from the P/R rows stored by pfunSetPandRValues, as FormVALREREL72IssueCostsVALREREL574 does.
Imports RENLAVO

Public Class Par2Tests

    ' A cost record the way the 574 import holds it: par 100,000.00, cost 2,000.00 (carrying
    ' 102,000.00, type "P"), 6% on 360 days, 01/01/2024 to 01/01/2027, record index 0.
    Private Shared Sub SetCostRecord()
        ' The array is resized to 80 so fields 64 and 70 exist, and every field starts as ""
        ' rather than Nothing.
        moddata.imMaxFields = 80
        ReDim moddata.samRecord(moddata.imMaxFields)
        For i As Integer = 0 To moddata.imMaxFields
            moddata.samRecord(i) = ""
        Next
        moddata.samRecord(1) = "6.00000"
        moddata.samRecord(2) = "100,000.00"
        moddata.samRecord(3) = "01/01/2024"
        moddata.samRecord(6) = "P"
        moddata.samRecord(21) = "360"
        moddata.samRecord(22) = "01/01/2027"
        moddata.samRecord(29) = "102,000.00"
        moddata.samRecord(64) = "C"
        moddata.samRecord(70) = "0"
        ' The Par2 lists are shared, so they start empty here and only the row stored by the test
        ' reaches the schedule.
        ModFASB.alFASBUSCPar2PaydownNumbers = New ArrayList
        ModFASB.alFASBUSCPar2PaydownAmounts = New ArrayList
        ModFASB.alFASBUSCPar2RateChangeNumbers = New ArrayList
        ModFASB.alFASBUSCPar2RateChangeRates = New ArrayList
        ' Cleared so the check after the schedule sees only this run's message.
        ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = ""
    End Sub

    <Fact>
    Public Sub OnePaydownReachesZeroParAtMaturityAndRecognizesTheWholeCost()
        SetCostRecord()
        Dim sRow As String = "P" & moddata.cmChar & "Paydown" & moddata.cmChar & "40,000.00" & moddata.cmChar & "07/01/2025" & moddata.cmChar & ""
        ' An empty string back means the P row was accepted and stored.
        Assert.Equal("", ModVALRERELPar2.pfunSetPandRValues(sRow, "2", ""))

        Dim alRows As ArrayList = ModVALRERELPar2.modfunVALRERELPar2(False, "", "")

        Assert.Equal("", ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage)
        Dim dRecognized As Double = 0
        Dim sParAfterPaydown As String = ""
        For Each o As Object In alRows
            Dim s() As String = Split(CStr(o), moddata.cmChar)
            ' Column 3 is summed as the cost recognized, and column 5 is the par for the month.
            dRecognized += CDbl(s(3))
            If s(0) = "07/31/2025" Then sParAfterPaydown = s(5)
        Next
        Dim sLast() As String = Split(CStr(alRows(alRows.Count - 1)), moddata.cmChar)
        ' 100,000.00 less the 40,000.00 paydown leaves 60,000.00.
        Assert.Equal("60,000.00", sParAfterPaydown)
        Assert.Equal("0.00", sLast(5))
        Assert.Equal("0.00", sLast(6))
        ' The whole cost is recognized: carrying 102,000.00 less par 100,000.00 is 2,000.00.
        Assert.Equal(2000.0, Math.Round(dRecognized, 2))
    End Sub

End Class
