Option Strict Off
Option Explicit On
''' <summary>
''' PDQ: the FASB 91 loan import of the Report Options screen (FormReportFASB).
''' </summary>
Module ModPDQ

    ''' <summary>
    ''' Reads the loan import file sFASBImportFileName (a text file or Sheet1 of a workbook) and
    ''' calculates every loan through sCalcThruDate with the FASB 91 loan stream of ModFASBUSCLoans:
    ''' the deferred fees and costs recognized by effective interest this period, to date and still
    ''' deferred. The loan records (the VALREREL 10 record layout) go to almRecords; the row errors
    ''' are added to alFASBErrors after its heading line. The history file names are those of the
    ''' screen: the loans are calculated from the import file on every run.
    ''' </summary>
    Friend Sub modsubPDQReadImportFile(ByVal fReport As System.Windows.Forms.Form, ByVal sSaveHistoryFullPathFileName As String, ByVal sReadHistoryFileName As String, ByVal sCalcThruDate As String)
        ModFASB.sFASBCalcThruDate = sCalcThruDate
        ModFASBClients.psubFASBGetClientParameters()
        moddata.almRecords = New ArrayList
        If Not System.IO.File.Exists(ModFASB.sFASBImportFileName) Then
            ModFASB.alFASBErrors.Add("ErrorCode 001: Import File " & ModFASB.sFASBImportFileName & " does not exist.")
            Exit Sub
        End If
        moddata.ModForm.qsubPBar(-1, 100, "Reading Import File ....")
        moddata.bmCancelPBar = False
        Dim rOpenAFile As New ClassOpenAFile
        Dim alImport As ArrayList = rOpenAFile.ClassOpenAFileReadAFile(fReport, ModFASB.sFASBImportFileName, "", "Sheet1", False, False)
        moddata.ModForm.qsubPBar(101, 0, "")
        If moddata.bmCancelPBar Then Exit Sub
        If moddata.imError > 0 Then
            ModFASB.alFASBErrors.AddRange(alImport)
            Exit Sub
        End If
        If alImport.Count = 0 Then
            ModFASB.alFASBErrors.Add("ErrorCode 002: Import File " & ModFASB.sFASBImportFileName & " contains zero records.")
            Exit Sub
        End If

        ' The loan stream uses the loan record layout and starts its own error list.
        ModDocVALREREL.modsubUSCsetSamRecord("10")
        Dim alListing As ArrayList = ModFASB.alFASBErrors
        ModFASBUSCLoans.modfunFASBLoanPaymentStream(sCalcThruDate, True, alImport, 0)
        For i As Integer = 1 To ModFASB.alFASBErrors.Count - 1
            alListing.Add(ModFASB.alFASBErrors(i))
        Next
        ModFASB.alFASBErrors = alListing
        If moddata.almRecords.Count = 0 Then
            ModFASB.alFASBErrors.Add("NO records were imported from the Import file.  No History file was created.")
        End If
    End Sub

End Module
