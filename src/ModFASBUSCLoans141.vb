Module ModFASBUSCLoans141

    ''' <summary>
    ''' Purchased loan pools (141). The pool records of the import file (the FASB loan layout that
    ''' modfunVALREREL141ModifyImportFile verified) run through the loan-fee stream as of
    ''' sCalcThruDate; sFileImportDate, the month of the file, is kept for the pool schedules. For a
    ''' file the month's history follows: the pools of last month's history (alHistoryIDPriorMonth)
    ''' that this file no longer has go to alVALREREL584PriorMonthMissingID with the deferral balance
    ''' they had, and each pool's ID with its balance, recognized and deferred fee is saved as this
    ''' month's history file in the master files folder.
    ''' </summary>
    Friend Function modfunFASBLoanPaymentStream141(ByVal sCalcThruDate As String, ByVal bisThisAFile As Boolean,
                                                   ByVal alimport As ArrayList, ByVal iBeginRow As Integer,
                                                   ByVal sFileImportDate As String) As ArrayList
        smVALREREL502FileImportDate = sFileImportDate
        Dim alOut As ArrayList = modfunFASBLoanPaymentStream(sCalcThruDate, bisThisAFile, alimport, iBeginRow)
        If bisThisAFile = False OrElse bmCancelPBar Then Return alOut

        Dim alIDs As New ArrayList
        Dim alHistory As New ArrayList
        For Each sRecord As String In almRecords
            modUnpack(sRecord)
            Dim sID As String = UCase(Trim(samRecord(30)))
            alIDs.Add(sID)
            ' ID, then balance, recognized to date and deferral balance; the deferral comes last,
            ' where the missing-pool listing reads it.
            alHistory.Add(sID & smdot & samRecord(19) & cmChar & samRecord(25) & cmChar & samRecord(26))
        Next

        alVALREREL584PriorMonthMissingID = New ArrayList
        alVALREREL584PriorMonthMissingDeferral = New ArrayList
        For i As Integer = 0 To alHistoryIDPriorMonth.Count - 1
            Dim sPriorID As String = UCase(Trim(CStr(alHistoryIDPriorMonth(i))))
            If alIDs.IndexOf(sPriorID) >= 0 Then Continue For
            alVALREREL584PriorMonthMissingID.Add(CStr(alHistoryIDPriorMonth(i)))
            Dim sDeferral As String = "0.00"
            If i < alHistoryAmountPriorMonth.Count Then
                Dim saAmounts() As String = Split(CStr(alHistoryAmountPriorMonth(i)), cmChar)
                sDeferral = saAmounts(UBound(saAmounts))
            End If
            alVALREREL584PriorMonthMissingDeferral.Add(sDeferral)
        Next

        If alHistory.Count > 0 AndAlso Trim(smVALREREL584CurrentHistoryMonthFileName) <> "" Then
            modDatasubSaveAnyFile(ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder & "\" & smVALREREL584CurrentHistoryMonthFileName, "Saving Posting Masters files", alHistory, True)
        End If
        Return alOut
    End Function

End Module
