Option Compare Text

Partial Module ModFASBUSCLoans

    Friend bVALREREL10RecordsAreSamRecords As Boolean

    Friend Function modfunFASBUSCloansCreateMultipleRecordsForMultipleFees(sCalcThruDate As String, alin As ArrayList) As ArrayList

        If alin.Count < 1 Then Return alin
        ' When the feature is off or the list is empty, the input list is returned unchanged.
        If ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False Then Return alin

        'Create multiple records for fees
        Dim alOut As New ArrayList

        'Create 1-4 records for each loan.
        ' If loan 1 has 3 fees, this routine will create 3 loan 1 records
        ' populated with the fee columns

        For igo = 0 To alin.Count - 1

            modUnpack(alin(igo))                                'put incoming record into samRecord

            'Delete * from 4-7
            Dim sTemp30 As String = samRecord(30).Replace("*", "")
            samRecord(30) = sTemp30

            If smVALREREL10ColumnHeadersPTX(1) <> "" Then
                samRecord(30) &= smdiamond & smVALREREL10ColumnHeadersPTX(1) 'add column header 1 amount
            End If

            Dim saFeeAmounts As String() = Split(samRecord(45), smdiamond)  'fee amounts in col 45
            ' Cleared before the first pack, so none of this loan's records carry the combined fee
            ' list.
            samRecord(45) = "" 'fee amount (sam field #34)

            'Add first existing record for loan 
            alOut.Add(modPack())

            Dim iFee As Integer = 0                             'make multiple records to post each fee.
            Try
                Dim iff As Integer
                ' Graph totals restart for each loan. Any error, such as an unallocated array, is
                ' ignored.
                iff = UBound(imGraphMonthlyAmounts)
                For iFee = 0 To iff
                    imGraphMonthlyAmounts(iFee) = 0
                    imGraphMonthlyAmountsTWO(iFee) = 0
                    imGraphMonthlyAmountsTHREE(iFee) = 0
                Next iFee
            Catch ex As Exception
                'do nothing
            End Try

            ' Fee slots 0 to 2 become fees 2 to 4. A slot whose first two values are both zero
            ' adds no record.
            For iFee = 0 To 2        'start at second premium, (use original one also)
                Dim aFeeFrom As String() = Split(saFeeAmounts(iFee), smsquare)  '10year  .000  (field42)

                If Not (aFeeFrom(0) = 0 And aFeeFrom(1) = 0) Then
                    samRecord(4) = aFeeFrom(0)
                    samRecord(5) = aFeeFrom(1)
                    samRecord(9) = aFeeFrom(2)
                    samRecord(10) = aFeeFrom(3)
                    Select Case iFee
                        Case 0
                            ' The number of diamonds sets which header slot in field 30 is filled:
                            ' two for fee 2, up to four for fee 4.
                            samRecord(30) = sTemp30 & smdiamond & smdiamond
                            If smVALREREL10ColumnHeadersPTX(2) <> "" Then
                                samRecord(30) &= smVALREREL10ColumnHeadersPTX(2) 'add column header 2
                            Else
                                samRecord(30) &= "Fee 2"""
                            End If
                        Case 1
                            samRecord(30) = sTemp30 & smdiamond & smdiamond & smdiamond
                            If smVALREREL10ColumnHeadersPTX(3) <> "" Then
                                samRecord(30) &= smVALREREL10ColumnHeadersPTX(3) 'add column header 3
                            Else
                                samRecord(30) &= "Fee 3"""
                            End If
                        Case 2
                            samRecord(30) = sTemp30 & smdiamond & smdiamond & smdiamond & smdiamond
                            If smVALREREL10ColumnHeadersPTX(4) <> "" Then
                                samRecord(30) &= smVALREREL10ColumnHeadersPTX(4) 'add column header 4
                            Else
                                samRecord(30) &= "Fee 4"""
                            End If
                    End Select

                    'Add records for additional fees
                    alOut.Add(modPack())
                End If

            Next iFee

        Next igo

        'Now call the call to get monthly amounts.
        alin = New ArrayList
        ' Cleared so the payment stream does not send these records back through this split, then
        ' set again afterwards.
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False     'don't loop through this again.
        ' Tells the payment stream that it is receiving the expanded fee records.
        bVALREREL10RecordsAreSamRecords = True
        alOut = modfunFASBLoanPaymentStream(sCalcThruDate, True, alOut, 0)
        bVALREREL10RecordsAreSamRecords = False
        bmVALREREL10CreateMultipleRecordsForMultipleFees = True 'reset

        Return alOut

    End Function

End Module
