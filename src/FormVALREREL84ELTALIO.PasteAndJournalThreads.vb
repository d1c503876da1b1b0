' Runs two background-thread jobs for the form. Each is bracketed by qsubPBarBeginoThread and
' qsubPBarEndoThread, and each clears moddata.imError and moddata.bmCancelPBar first. The bonds
' job reloads index and rate worksheets. When multiple-fee mode is on, it then validates every
' pasted row and expands each valid one into a base record plus one record per non-zero fee pair,
' and the result replaces alPastedArray. moddata.bmCancelPBar is the shared stop signal: once any
' step sets it, the list view fill and the graph export are skipped. The journal job hands its
' work to psubF8ThreadSub and clears the bond accrual flag only when that returns normally.
Imports System.Data.OleDb
Imports System.Math
Imports System.Runtime.InteropServices
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Partial Public Class FormVALREREL84ELTALIO
    Inherits RENLAVO.MasterForm

#Region " Windows Form Designer generated code "

  ''' <summary>
  ''' Passed with ListView1 to psubListViewSetHorizontalBar at the end of the bonds job.
  ''' </summary>
  Friend WithEvents LBar2 As System.Windows.Forms.Label

#End Region

  ''' <summary>
  ''' Read straight after each pfunIsSamRecordOkayForBonds call; when True the row is copied to the
  ''' output unchanged and is not expanded into fee records.
  ''' </summary>
  Private bIAmAGroupRow As Boolean
  ''' <summary>
  ''' True only for the duration of each per-row validation call in the bonds job; set False at the
  ''' start of the job and again after each call.
  ''' </summary>
  Private bJustTestingIfMultipleFeesAreGood As Boolean
  ''' <summary>
  ''' Compared with moddata.imGraphPeriodInMonths to decide whether the graph export runs.
  ''' </summary>
  Private iPass1LoopCounter As Integer
  ''' <summary>
  ''' Set True before the index worksheets are read and set False again if reading them fails.
  ''' </summary>
  Private bShowImportErrorCancellationBox As Boolean
  Private alIDNumbers As ArrayList
  ''' <summary>
  ''' Holds text destined for RTB2. It is cleared before the fee loop; if it is non-empty when a row
  ''' is rejected, the whole expanded set is discarded and this text is shown in RTB2 instead.
  ''' </summary>
  Private sRTB2 As String
  Private bFirstRowPastedOkay As Boolean
  ''' <summary>
  ''' Pasted rows as strings delimited by moddata.cmChar; element 0 is carried over unchanged as the
  ''' first row, and data rows start at index 1.
  ''' </summary>
  Private alPastedArray As ArrayList
  ''' <summary>
  ''' Defaults to True; when False the bonds job skips index reading and fee expansion and goes
  ''' straight to filling the list view.
  ''' </summary>
  Private bTheyPasted As Boolean = True

  Private Sub psubF6ThreadForBonds()
    Try
      bJustTestingIfMultipleFeesAreGood = False

      qsubPBarBeginoThread(Me)

      moddata.imError = 0

      ' Cleared so that a cancel left over from a previous run does not stop this one.
      moddata.bmCancelPBar = False

      If bTheyPasted = True Then

        ' reset arraylist before rebuilding
        ModFASBClients.alEltaLioFiveLoanFeeKeys = New ArrayList
        ModFASBClients.alEltaLioFiveLoanFeeBalances = New ArrayList
        ModFASBClients.alVALREREL80InvestorSam = New ArrayList
        ModFASBClients.alVALREREL80InvestorRenewals = New ArrayList

        Dim alTemplates As New ArrayList

        ' psubGetIndexesAndRates can change moddata.alExcelFileNamesAndSheets, so a copy is taken
        ' here and put back below.
        If moddata.alExcelFileNamesAndSheets.Count > 0 Then alTemplates.AddRange(moddata.alExcelFileNamesAndSheets)

        ' build cm/all index values
        bShowImportErrorCancellationBox = True

        qsubPBar(-1, 100, "Reading Index file worksheets.  Please wait ....")

        Dim bIndexesRead As Boolean = psubGetIndexesAndRates()

        qsubPBar(3, 100, "Done")

        ' Puts the saved entries into a fresh list; when nothing was saved, the list is reset to
        ' empty regardless of what the index read left in it.
        If alTemplates.Count > 0 Then
          moddata.alExcelFileNamesAndSheets = New ArrayList
          moddata.alExcelFileNamesAndSheets.AddRange(alTemplates)
        Else
          moddata.alExcelFileNamesAndSheets = New ArrayList
        End If

        ' A failed index read sets the cancel flag, which skips fee expansion, the list view fill
        ' and the graph export below.
        If bIndexesRead = False Then
          Me.Cursor = Cursors.Default

          qsubMoveCursor(alMoveCursorArray)

          bShowImportErrorCancellationBox = False

          moddata.bmCancelPBar = True

        End If

        '''''' NOW We have the rate so build the
        ' once off non-streamingrecords.

        Try

          ' Count > 1 means a first row plus at least one data row.
          If moddata.bmCancelPBar = False And alPastedArray.Count > 1 AndAlso moddata.bmCancelPBar = False Then

            If bmVALREREL10CreateMultipleRecordsForMultipleFees = True Then
              ' ReDim without Preserve resizes Group to upper bound 14 and discards its contents.
              ReDim Group(14)

              ' Held at 0 while rows are expanded, then set to 5 once the loop ends or fails.
              imVALREREL10ImportMultipleFeesColumnNumber = 0

              Dim satempVBjustForMultipleFees As New ArrayList
              ' Row 0 is copied as-is, which is why the loop starts at 1.
              satempVBjustForMultipleFees.Add(alPastedArray(0))

              Dim bOneGroupIsBadSoAbortSave As Boolean = False

              qsubPBar(-1, alPastedArray.Count, "Creating multiple Fee records ....")

              sRTB2 = ""

              For iCounter As Integer = 1 To alPastedArray.Count - 1

                ' Progress and cancel are checked on every tenth row: for iCounter = 9, 19, 29 the
                ' test (iCounter + 1) Mod 10 = 0 holds. A cancel leaves the loop early. The abort
                ' flag stays False, so the partial list still replaces alPastedArray, but the
                ' cancel flag then skips the list view fill.
                If ((iCounter + 1) Mod 10 = 0) Then
                  qsubPBar(iCounter + 1, 0, " ")
                  If moddata.bmCancelPBar = True Then
                    Exit For
                  End If
                End If

                'We have to START the tests over for each sam record!
                bJustTestingIfMultipleFeesAreGood = True
                ' Multiple-fee mode is switched off and the test flag on only around the
                ' validation call, then both are restored. Each row is therefore validated as a
                ' single record, and the row number passed is one-based (iCounter + 1).
                ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = False

                Dim bRecordWasI As Boolean = pfunIsSamRecordOkayForBonds(iCounter + 1, CStr(alPastedArray(iCounter)), iCounter)

                bJustTestingIfMultipleFeesAreGood = False
                ModFASB.bmVALREREL10CreateMultipleRecordsForMultipleFees = True

                If bIAmAGroupRow = True Then
                  satempVBjustForMultipleFees.Add(alPastedArray(iCounter))
                  bRecordWasI = False
                End If

                If bRecordWasI = True Then
                  Dim smArrayDelineated() As String

                  ' Splits on moddata.cmChar with a text compare. The base record replaces field 0
                  ' with the trimmed client, one smdiamond and header 1, and keeps every other
                  ' field.
                  smArrayDelineated = Split(CStr(alPastedArray(iCounter)), moddata.cmChar, -1, CompareMethod.Text)
                  Dim sClient As String = smArrayDelineated(0)
                  smArrayDelineated(0) = Trim(sClient) & moddata.smdiamond & smVALREREL10ColumnHeadersPTX(1)
                  ' now add the rest of the fees by rewritting over and over
                  ' again the entire record with changes as we go:
                  satempVBjustForMultipleFees.Add(Join(smArrayDelineated, moddata.cmChar))
                  ' Fee pairs sit in columns 15/16, 19/20, 23/24 and 27/28. A pair emits another
                  ' copy of the row when either amount is non-zero; field 0 then gets the client,
                  ' iFeeArray + 1 smdiamond separators and header iFeeArray + 1. For example, a
                  ' row with only column 19 holding 250 yields the base record plus one record
                  ' whose field 0 is the client, three smdiamonds and header 3. Blank cells count
                  ' as 0; text that cannot convert to Double raises an exception, which the Catch
                  ' below handles.
                  For iFeeArray As Integer = 1 To 4
                    Dim bIsFeeColumnBlank As Boolean = False
                    Select Case iFeeArray
                      Case 1
                        Dim iFeeincrease As Double = 0
                        If Trim(smArrayDelineated(15)) <> "" Then
                          iFeeincrease = smArrayDelineated(15)
                        End If
                        Dim iFeedecrease As Double = 0
                        If Trim(smArrayDelineated(16)) <> "" Then
                          iFeedecrease = smArrayDelineated(16)
                        End If
                        If iFeeincrease = 0 And iFeedecrease = 0 Then
                          bIsFeeColumnBlank = False
                        Else
                          bIsFeeColumnBlank = True
                          smArrayDelineated(0) = Trim(sClient) & moddata.smdiamond & moddata.smdiamond & smVALREREL10ColumnHeadersPTX(iFeeArray + 1)

                        End If
                      Case 2
                        Dim iFeeincrease As Double = 0
                        If Trim(smArrayDelineated(19)) <> "" Then
                          iFeeincrease = smArrayDelineated(19)
                        End If
                        Dim iFeedecrease As Double = 0
                        If Trim(smArrayDelineated(20)) <> "" Then
                          iFeedecrease = smArrayDelineated(20)
                        End If
                        If iFeeincrease = 0 And iFeedecrease = 0 Then
                          bIsFeeColumnBlank = False
                        Else
                          bIsFeeColumnBlank = True
                          smArrayDelineated(0) = Trim(sClient) & moddata.smdiamond & moddata.smdiamond & moddata.smdiamond & smVALREREL10ColumnHeadersPTX(iFeeArray + 1)


                        End If
                      Case 3
                        Dim iFeeincrease As Double = 0
                        If Trim(smArrayDelineated(23)) <> "" Then
                          iFeeincrease = smArrayDelineated(23)
                        End If
                        Dim iFeedecrease As Double = 0
                        If Trim(smArrayDelineated(24)) <> "" Then
                          iFeedecrease = smArrayDelineated(24)
                        End If
                        If iFeeincrease = 0 And iFeedecrease = 0 Then
                          bIsFeeColumnBlank = False
                        Else
                          bIsFeeColumnBlank = True
                          smArrayDelineated(0) = Trim(sClient) & moddata.smdiamond & moddata.smdiamond & moddata.smdiamond & moddata.smdiamond & smVALREREL10ColumnHeadersPTX(iFeeArray + 1)


                        End If
                      Case 4
                        Dim iFeeincrease As Double = 0
                        If Trim(smArrayDelineated(27)) <> "" Then
                          iFeeincrease = smArrayDelineated(27)
                        End If
                        Dim iFeedecrease As Double = 0
                        If Trim(smArrayDelineated(28)) <> "" Then
                          iFeedecrease = smArrayDelineated(28)
                        End If
                        If iFeeincrease = 0 And iFeedecrease = 0 Then
                          bIsFeeColumnBlank = False
                        Else
                          bIsFeeColumnBlank = True
                          smArrayDelineated(0) = Trim(sClient) & moddata.smdiamond & moddata.smdiamond & moddata.smdiamond & moddata.smdiamond & moddata.smdiamond & smVALREREL10ColumnHeadersPTX(iFeeArray + 1)

                        End If
                    End Select
                    ' bIsFeeColumnBlank is True exactly when the current pair held a non-zero
                    ' amount.
                    If bIsFeeColumnBlank = True Then
                      satempVBjustForMultipleFees.Add(Join(smArrayDelineated, moddata.cmChar))
                    End If
                  Next
                Else
                  ' one record in this group was bad so toss the whole thing
                  ' don't paste anything back
                  If sRTB2 <> "" Then
                    bOneGroupIsBadSoAbortSave = True
                  End If
                End If
              Next

              qsubPBar(3, alPastedArray.Count + 1, "Done")

              alIDindex = New ArrayList

              imVALREREL10ImportMultipleFeesColumnNumber = 5
              ' On success, the expanded list replaces alPastedArray, and the record and ID lists
              ' are emptied before the list view is filled.
              If bOneGroupIsBadSoAbortSave = False Then
                alPastedArray = New ArrayList
                alPastedArray.AddRange(satempVBjustForMultipleFees)
                moddata.almRecords = New ArrayList
                alIDNumbers = New ArrayList
              Else
                moddata.bmCancelPBar = True

                ' desination textbox, replace existing text
                ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
              End If
            End If
          End If
        Catch ex As Exception
          ' The error path clears sRTB2, restores the column number to 5 and sets the cancel flag,
          ' so nothing below runs on the partial data.
          sRTB2 = ""
          Dim smerror As String = smFeed
          smerror &= "An error occurred trying to create multiple Fee records." & smFeed
          smerror &= smFeed
          smerror &= "Error:" & smFeed
          smerror &= ex.ToString & smFeed
          qsubOK(smerror, "Error creating multiple records.")
          imVALREREL10ImportMultipleFeesColumnNumber = 5
          moddata.bmCancelPBar = True
        End Try
      End If
      If moddata.bmCancelPBar = False Then
        psubFillListViewForBonds()
      End If

      If moddata.bmCancelPBar = False Then


        ' Runs only when more than one month is being accumulated and the period equals
        ' iPass1LoopCounter.
        If moddata.imGraphPeriodInMonths > 1 AndAlso moddata.imGraphPeriodInMonths = iPass1LoopCounter Then
          ' add graph string
          Dim alGraphString = New ArrayList
          Dim imx As Integer
          Dim imsign As Double = 1
          Dim smText As String = "Net Fee income: "
          ' When the opening amount is negative, every amount is written with its sign flipped and
          ' the label becomes expense. For example, amounts -1200 and -100 become "Net Fee
          ' expense: 1,200.00" and "100.00". Element 0 is flipped in place; the others are flipped
          ' only in the output.
          If moddata.imGraphMonthlyAmounts(0) < 0 Then
            imsign = -1
            ' if starting amount is less than zero
            ' then change the sign of all monthly amounts
            ' to make it balance
            smText = "Net Fee expense: "
            moddata.imGraphMonthlyAmounts(0) *= imsign

          End If
          ' The first row starts with moddata.cmChar, so its label falls in the second column, the
          ' same column as the monthly values.
          alGraphString.Add(moddata.cmChar & smText & Format(moddata.imGraphMonthlyAmounts(0), "#,##0.00"))

          For imx = 1 To moddata.imGraphPeriodInMonths
            alGraphString.Add(moddata.smGraphRowDescriptions(imx) & moddata.cmChar & _
                        Format(moddata.imGraphMonthlyAmounts(imx) * imsign, "#,##0.00"))
          Next
          ' The graph rows go to samCompanies(0, 15) and the clipboard, and the user is told how to
          ' graph them in Excel.
          moddata.modDatasubSaveAnyFileNew(samCompanies(0, 15), "ReportView", alGraphString, True)
          qsubSetDataObjectFromAFile(samCompanies(0, 15))
          qsubOK(moddatafunHowToCreateAGraph() & qfunPadForBiggerMsgBox(200), "Open Excel and view a graph")

          ' Graph state is reset to two-element arrays so the next run starts fresh.
          moddata.bmGraphAccumulateData = False
          moddata.imGraphPeriodInMonths = 0
          moddata.imGraphMonthlyAmounts = New Double(1) {}
          moddata.smGraphRowDescriptions = New String(1) {}
        End If
      End If
      qsubPBarEndoThread()

      ' The list view bar is set through ModInvokeFormStep, which receives the work as a lambda.
      ModInvokeDelegates.ModInvokeFormStep(Me, Sub() psubListViewSetHorizontalBar(ListView1, LBar2))

    Catch ex As Exception

      qsubThreadExError(ex.Message, ex.ToString)

    End Try
    ' Sits after the Try, so the error code is cleared on both the normal and the error paths.
    moddata.imError = 0
  End Sub
  ''' <summary>
  ''' Uses the same begin, reset and end progress-bar bracket as the bonds job, around
  ''' psubF8ThreadSub.
  ''' </summary>
  Private Sub psubF8ThreadForJV()
    Try

      qsubPBarBeginoThread(Me)

      moddata.imError = 0

      moddata.bmCancelPBar = False

      psubF8ThreadSub()

      qsubPBarEndoThread()

    Catch ex As Exception

      qsubThreadExError(ex.Message, ex.ToString)

      moddata.imError = 0

      moddata.bmCancelPBar = True

      ' On an exception the cancel flag is set and the Sub exits here, so qsubPBarEndoThread above
      ' and the accrual flag reset below do not run on this path.
      Exit Sub

    End Try

    ' Cleared only after psubF8ThreadSub and the progress bar end have completed without an
    ' exception.
    ModFASBConvertibleCostBasis.bmCalculatingBondInterestAccrual = False

    moddata.imError = 0

  End Sub


End Class
