' Builds an Excel schedule worksheet for one deal record, saves it under a fixed workbook name in
' the user folder and then opens it. Cell values come from two places: the record's string fields
' in samrecord, and the shared grid ModFASBUSCLoans501.dRetroArray. Module-level flags such as
' bmMCAallowPayments, bmusc584AddRetroToBalances, bmusc584FreezeDate and bmCancelPBar choose which
' captions, notes and recap rows appear. The shared references smxlapp, smxlWorkBook and
' smxlWorkSheet are opened through modfunExcelOpenExcel when smxlapp is Nothing, filled top to
' bottom, then closed and released at ReleaseExcel. Row 0 of dRetroArray feeds the totals line
' above the schedule. Rows 1 onward become schedule rows until one whose column 0 is 9999, which
' is written as the closing totals row.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports MSExcel = Microsoft.Office.Interop.Excel

Partial Module ModExcelFormulas
    ''' <summary>
    ''' Creates the retrospective or prospective schedule workbook in Excel.
    ''' </summary>
    Friend Function modExcelVALREREL584(
        ByVal samrecord() As String,
        ByVal sParOrPrincipal As String,
        ByVal iRetroViewWhichSchedule As Integer,
        ByVal sImportMonth As String,
        ByVal sCalendarMonth As String) As ArrayList

        Dim sFDSSIexcel As String = ""
        ' Return value. A successful run leaves this list empty, and so does the early return for
        ' a busy file; every failure path replaces it with a two-item list of heading and message.
        Dim alScheduleRow As New ArrayList
        sFDSSIexcel = "BELTERA-PopulateExcel.xlsx"

        ' The workbook path is the user folder from modfungetVALRERELUserFolderpath joined directly to
        ' the fixed file name, so that folder path must already end with its separator.
        sFDSSIexcel = String.Concat(ModData.modfungetVALRERELUserFolderpath(), sFDSSIexcel)
        ' Returns before Excel is touched when the target workbook is reported busy, so nothing is
        ' opened that would then need closing.
        If ModData.moddatafunIsFileBusy(sFDSSIexcel) Then Return alScheduleRow

        ' Called before smxlapp is tested below, so the Nothing check sees the state this helper
        ' leaves in the shared Excel variables.
        Call modExcelCloseVariables()

        Dim iAttempts As Integer = Nothing
        For iAttempts = 1 To 1

            ' Outer Try. It catches failures raised outside the inner Try, such as CInt on a
            ' non-numeric samrecord(60) or an exception from opening Excel. It returns a message
            ' that includes the exception text.
            Try

                ' Excel is started only when no application reference exists yet. If starting it
                ' fails, the caller gets the heading plus the setup message and nothing further
                ' runs.
                If smxlapp Is Nothing Then
                    If Not modfunExcelOpenExcel() Then
                        alScheduleRow = New ArrayList
                        alScheduleRow.Add(String.Concat("Excel interface error", ModData.smFeed))
                        alScheduleRow.Add("Could not create an Excel worksheet during initial setup")
                        Return alScheduleRow
                    End If
                End If

                ' Progress bar maximum is the last dRetroArray row index plus 10, which leaves
                ' room for the header steps. The caption reports that same row count.
                ModData.ModForm.qsubPBar(-1, UBound(ModFASBUSCLoans501.dRetroArray) + 10, "Formatting " & UBound(ModFASBUSCLoans501.dRetroArray) & " Schedule and Total rows prior to opening Excel")

                Dim iGaps As Integer = Nothing
                Dim iPaymentDue As Integer = Nothing

                Dim bmActualAmount As Boolean = Nothing
                ' A non-zero samrecord(60) marks an actual imported amount. Later this shifts the
                ' starting check-payment date back one day. A non-numeric value throws here and is
                ' handled by the outer Catch.
                If CInt(samrecord(60)) <> 0 Then
                    bmActualAmount = True
                End If

                Try
                    Dim SSrange As MSExcel.Range

                    Dim sFirstCell As String = ""
                    Dim sSecondCell As String = ""
                    Dim iHorizontalIndex As Integer = Nothing
                    Dim sColumnNumber As String = ""
                    Dim sDeferralOrFee As String = "Nothing"
                    Dim sMinusPlus As String = ""
                    Dim iNoteRow As Integer = Nothing
                    Dim iFinalPaymentRow As Integer = Nothing

                    ' samrecord(6) selects the header wording. "I" gives the caption "H - I" and a
                    ' " -" sign, and "E" gives "H + I" and " +". Any other value leaves
                    ' sDeferralOrFee as the literal text "Nothing", sMinusPlus blank and the sign
                    ' "-".
                    Dim sSignBeforeDeferral As String = "-"
                    Select Case samrecord(6)
                        Case "I"
                            sDeferralOrFee = "Deferral"
                            sMinusPlus = "H - I"
                            sSignBeforeDeferral = " -"
                        Case "E"
                            sDeferralOrFee = "Deferral"
                            sMinusPlus = "H + I"
                            sSignBeforeDeferral = " +"
                    End Select

                    ' Fill palette used below. ST1, ST3 and ST4 share one light blue. ST8 colours
                    ' header and note cells, ST6 is the grey for alternate rows and ST15 the dark
                    ' band. ST7 marks payment exceptions, ST20 freeze and cash-basis notices, ST21
                    ' (red) the written-off date and ST22 the pale-yellow explanatory notes.
                    Dim ModColorST1 As Color = System.Drawing.Color.FromArgb(183, 222, 232)
                    Dim ModColorST3 As Color = System.Drawing.Color.FromArgb(183, 222, 232)
                    Dim ModColorST4 As Color = System.Drawing.Color.FromArgb(183, 222, 232)
                    Dim ModColorST6 As Color = System.Drawing.Color.FromArgb(230, 230, 230)
                    Dim ModColorST7 As Color = System.Drawing.Color.FromArgb(230, 184, 183)
                    Dim ModColorST8 As Color = System.Drawing.Color.FromArgb(197, 217, 241)
                    Dim ModColorST12 As Color = System.Drawing.Color.FromArgb(242, 220, 219)
                    Dim ModColorST15 As Color = System.Drawing.Color.FromArgb(54, 96, 146)
                    Dim ModColorST16 As Color = System.Drawing.Color.FromArgb(196, 189, 151)
                    Dim iColumnA As Integer = 0
                    Dim iRow As Integer = 1
                    Dim ModColorST20 As Color = System.Drawing.Color.FromArgb(247, 150, 70)
                    Dim ModColorST21 As Color = System.Drawing.Color.Red
                    Dim ModColorST22 As Color = System.Drawing.Color.FromArgb(255, 255, 204)

                    ' Row 1 holds samrecord(30), the file row number from samrecord(54) and the
                    ' ownership percentage from samrecord(64). Column J starts the "Carrying
                    ' Balance = Face value ± Deferral" caption, which runs down rows 1 to 4.
                    smxlWorkSheet.Cells(iRow, 1) = samrecord(30)
                    smxlWorkSheet.Cells(iRow, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    smxlWorkSheet.Cells(iRow, 2) = String.Concat("File Row ", samrecord(54))
                    smxlWorkSheet.Cells(iRow, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iRow, 3) = String.Concat(samrecord(64), " % Owned")
                    smxlWorkSheet.Cells(iRow, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' CDbl throws on a non-numeric ownership field. That sends control to the
                    ' inner Catch, which closes Excel unsaved and returns the populate error.
                    Dim dPercentageOwned As Double = CDbl(samrecord(64))

                    smxlWorkSheet.Cells(iRow, 10) = "Carrying Balance"
                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    smxlWorkSheet.Cells(iRow, 10).Interior.Color = ModColorST8

                    iRow = iRow + 1
                    smxlWorkSheet.Cells(iRow, 1) = "First Payment Due"
                    smxlWorkSheet.Cells(iRow, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iRow, 2) = ModData.ShowAnyDate(samrecord(3))
                    smxlWorkSheet.Cells(iRow, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iRow, 3) = String.Concat("Payment ", samrecord(69))
                    smxlWorkSheet.Cells(iRow, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    smxlWorkSheet.Cells(iRow, 10) = "Column J ="
                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    smxlWorkSheet.Cells(iRow, 10).Interior.Color = ModColorST8

                    iRow = iRow + 1
                    Dim sFinalPaymentDate As String = ""
                    ' When the final payment date in samrecord(65) differs from the imported one
                    ' in samrecord(41), the imported date is appended in parentheses so both dates
                    ' show in cell B3.
                    If samrecord(65) <> samrecord(41) Then
                        sFinalPaymentDate = String.Concat("  (Imported = ", ShowAnyDate(samrecord(41)), ")")
                    End If
                    smxlWorkSheet.Cells(iRow, 1) = "Final Payment Due"
                    smxlWorkSheet.Cells(iRow, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iRow, 2) = String.Concat(ShowAnyDate(samrecord(65)), sFinalPaymentDate)
                    smxlWorkSheet.Cells(iRow, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' Only for one specific custom code, and only when samrecord(71) holds a
                    ' value, C3 shows the written-off date in red.
                    Select Case Trim(UCase(ModDocVALREREL.smVALREREL310CustomCode))
                        Case "SPECIALTYCAPITAL20230516"
                            If samrecord(71) <> "" Then
                                smxlWorkSheet.Cells(iRow, 3) = String.Concat("WRITTEN OFF: ", ShowAnyDate(samrecord(71)))
                                smxlWorkSheet.Cells(iRow, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft
                                smxlWorkSheet.Cells(iRow, 3).Interior.Color = ModColorST21
                            End If
                    End Select

                    smxlWorkSheet.Cells(iRow, 10) = String.Concat("Face value", sSignBeforeDeferral)
                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    smxlWorkSheet.Cells(iRow, 10).Interior.Color = ModColorST8

                    iRow = iRow + 1
                    smxlWorkSheet.Cells(iRow, 1) = "Term in months"
                    smxlWorkSheet.Cells(iRow, 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    smxlWorkSheet.Cells(iRow, 2) = samrecord(7)
                    smxlWorkSheet.Cells(iRow, 2).HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' A non-empty samrecord(66) is the freeze schedule date. It is shown in C4:D4
                    ' in orange, and the same field later moves the month label in column N and
                    ' drives the freeze recap rows.
                    If samrecord(66) <> "" Then
                        smxlWorkSheet.Cells(iRow, 3) = "Freeze Schedule Date"
                        smxlWorkSheet.Cells(iRow, 3).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iRow, 3).Interior.Color = ModColorST20
                        smxlWorkSheet.Cells(iRow, 4) = ShowAnyDate(samrecord(66))
                        smxlWorkSheet.Cells(iRow, 4).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iRow, 4).Interior.Color = ModColorST20
                    End If

                    smxlWorkSheet.Cells(iRow, 10) = sDeferralOrFee
                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter
                    smxlWorkSheet.Cells(iRow, 10).Interior.Color = ModColorST8

                    Dim sDeferralTextCell10 As String = String.Concat(" Face Value Reduction at ", Format(CDbl(samrecord(52)) * 100, "#0.00000"), "%")

                    ' Refreshes the progress bar and checks the cancel flag before any schedule
                    ' rows are built. If the user cancelled, the whole body is skipped and control
                    ' falls through to ReleaseExcel, which closes without saving.
                    ModData.ModForm.qsubPBar(iRow, 0, "")
                    If Not bmCancelPBar Then

                        iRow = iRow + 1
                        ' Row 5 becomes a dark band from column A through the column after the
                        ' last schedule column, so it also spans the notes column. With
                        ' iRetroColumns = 18 the range is a5:s5.
                        sFirstCell = String.Concat("a", Format(iRow, "0"))
                        sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns + 1)), Format(iRow, "0"))
                        SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                        SSrange.Interior.Color = ModColorST15 'Dark Blueish. To distinguish header portion from schedule portion.

                        ' The notes column (iRetroColumns + 1) is filled from row 1 downward,
                        ' independently of iRow. iNoteRow tracks the next free note row so later
                        ' notes stack without gaps.
                        iNoteRow = 1

                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = String.Concat(" ", modfunUSCname("584"))
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST8
                        iRow = iRow + 1

                        ' Row 6 labels each schedule column with its letter so the formula
                        ' captions on row 7 (such as "B - E") can be read against it. The Select
                        ' covers columns 1 to 18.
                        For iHorizontalIndex = 1 To iRetroColumns

                            Select Case iHorizontalIndex
                                Case 1
                                    sColumnNumber = "A"
                                Case 2
                                    sColumnNumber = "B"
                                Case 3
                                    sColumnNumber = "C"
                                Case 4
                                    sColumnNumber = "D"
                                Case 5
                                    sColumnNumber = "E"
                                Case 6
                                    sColumnNumber = "F"
                                Case 7
                                    sColumnNumber = "G"
                                Case 8
                                    sColumnNumber = "H"
                                Case 9
                                    sColumnNumber = "I"
                                Case 10
                                    sColumnNumber = "J"
                                Case 11
                                    sColumnNumber = "K"
                                Case 12
                                    sColumnNumber = "L"
                                Case 13
                                    sColumnNumber = "M"
                                Case 14
                                    sColumnNumber = "N"
                                Case 15
                                    sColumnNumber = "O"
                                Case 16
                                    sColumnNumber = "P"
                                Case 17
                                    sColumnNumber = "Q"
                                Case 18
                                    sColumnNumber = "R"
                            End Select

                            smxlWorkSheet.Cells(iRow, iHorizontalIndex) = sColumnNumber
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter

                        Next iHorizontalIndex

                        iRow = iRow + 1
                        ' Row 7 holds formula captions. Columns 14 to 18 write their own cells
                        ' inside the Select, and columns 1 to 13 only set sColumnNumber, which the
                        ' guarded write below puts in the cell.
                        For iHorizontalIndex = 1 To iRetroColumns     'Headers, Row 1

                            Select Case iHorizontalIndex
                                Case 1
                                    sColumnNumber = ""
                                Case 2
                                    sColumnNumber = ""
                                Case 3
                                    sColumnNumber = ""
                                Case 4
                                    sColumnNumber = ""
                                Case 5
                                    sColumnNumber = "Prior J * L"
                                Case 6
                                    sColumnNumber = "B - E"
                                Case 7
                                    sColumnNumber = "E / B"
                                Case 8
                                    sColumnNumber = "Prior H - B"
                                Case 9
                                    sColumnNumber = "Prior I - E"
                                Case 10
                                    sColumnNumber = sMinusPlus
                                Case 11
                                    sColumnNumber = "I / H"
                                Case 12
                                    sColumnNumber = ""
                                Case 13
                                    sColumnNumber = "Column E"
                                Case 14
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex) = "Actual Amount"
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                Case 15
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex) = "M-N"
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                Case 16
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex) = ""
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                                Case 17
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex) = "General"
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                Case 18
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex) = ""
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                            End Select

                            ' The < 14 guard stops the shared write from overwriting columns 14 to
                            ' 18, which were already filled above. Without it those cells would
                            ' receive whatever sColumnNumber held from an earlier column.
                            If iHorizontalIndex < 14 Then
                                smxlWorkSheet.Cells(iRow, iHorizontalIndex) = sColumnNumber
                                smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                                smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter

                            End If
                        Next iHorizontalIndex

                        ' In payments mode the caption under column B is replaced after the loop,
                        ' so the loop's blank value for B7 is overwritten with the salmon
                        ' "Irregular or No Payment" note.
                        If bmMCAallowPayments Then
                            smxlWorkSheet.Cells(iRow, 2) = "Irregular or No Payment"
                            smxlWorkSheet.Cells(iRow, 2).HorizontalAlignment = XlHAlign.xlHAlignCenter
                            smxlWorkSheet.Cells(iRow, 2).Interior.Color = ModColorST7
                        End If

                        iRow = iRow + 1
                        ' Row 8 is the first word of each header. For column B, samrecord(70)
                        ' upper-cased to "D" or "W" gives "DAILY" or "WEEKLY", and any other value
                        ' keeps "Daily".
                        For iHorizontalIndex = 1 To iRetroColumns   'Headers, Row 2
                            'Column headers
                            Select Case iHorizontalIndex
                                Case 1
                                    sColumnNumber = ""
                                Case 2
                                    sColumnNumber = "Daily"
                                    Select Case UCase(samrecord(70))
                                        Case "D"
                                            sColumnNumber = "DAILY"
                                        Case "W"
                                            sColumnNumber = "WEEKLY"
                                    End Select
                                Case 3
                                    sColumnNumber = "Monthly"
                                Case 4
                                    sColumnNumber = "Yes = Current"
                                    If bmMCAallowPayments Then
                                        sColumnNumber = "Imported"
                                    End If

                                Case 5
                                    sColumnNumber = "Carrying"
                                Case 6
                                    sColumnNumber = "Carrying"
                                Case 7
                                    sColumnNumber = ""
                                Case 8
                                    sColumnNumber = ""
                                Case 9
                                    sColumnNumber = ""
                                Case 10
                                    sColumnNumber = "NPV"
                                Case 11
                                    sColumnNumber = ""
                                Case 12
                                    sColumnNumber = "IRR"
                                Case 13
                                    sColumnNumber = "Monthly"
                                Case 14
                                    sColumnNumber = "Posted"
                                Case 15
                                    sColumnNumber = "Adjustment"
                                Case 16
                                    sColumnNumber = ""
                                Case 17
                                    sColumnNumber = "Ledger"
                                Case 18
                                    sColumnNumber = ""
                            End Select

                            smxlWorkSheet.Cells(iRow, iHorizontalIndex) = sColumnNumber
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Next iHorizontalIndex

                        Dim iLastColumnIndex As Integer = iRetroColumns

                        iRow = iRow + 1
                        For iHorizontalIndex = 1 To iRetroColumns  'Headers, Row 3

                            Select Case iHorizontalIndex
                                Case 1
                                    sColumnNumber = ""
                                Case 2
                                    sColumnNumber = "Face Value"
                                Case 3
                                    sColumnNumber = "Face Value"
                                Case 4
                                    sColumnNumber = "Face Value"
                                    If bmMCAallowPayments = True Then
                                        sColumnNumber = "Current"
                                    End If
                                Case 5
                                    sColumnNumber = "Balance *"
                                Case 6
                                    sColumnNumber = "Balance"
                                Case 7
                                    sColumnNumber = "Ratio"
                                Case 8
                                    sColumnNumber = "Face Value"
                                Case 9
                                    sColumnNumber = sDeferralOrFee
                                    Dim sFeeDescription As String = ModVALREREL584.modfunVALREREL584GetFeeDescription()
                                    If sFeeDescription <> "" Then
                                        sColumnNumber = sFeeDescription
                                    End If

                                Case 10
                                    sColumnNumber = "Carrying"
                                Case 11
                                    sColumnNumber = "Ratio"
                                Case 12
                                    sColumnNumber = "Effective"
                                Case 13
                                    If samrecord(6) = "I" Then
                                        sColumnNumber = "Income"
                                    Else
                                        sColumnNumber = "Expense"
                                    End If
                                Case 14
                                    sColumnNumber = "That Month."
                                Case 15
                                    sColumnNumber = ""
                                Case 16
                                    sColumnNumber = "Running"
                                    ' When retrospective amounts are added to balances without a
                                    ' freeze date, the running-adjustment header reads "N/A". Rows
                                    ' 10 and 11 blank the matching captions in columns N, P and E
                                    ' under the same condition.
                                    If bmusc584AddRetroToBalances And Not bmusc584FreezeDate Then
                                        sColumnNumber = "N/A"
                                    End If
                                Case 17
                                    sColumnNumber = sDeferralOrFee
                                    Dim sFeeDescription As String = ModVALREREL584.modfunVALREREL584GetFeeDescription()
                                    If sFeeDescription <> "" Then
                                        sColumnNumber = sFeeDescription
                                    End If

                                Case 18
                                    sColumnNumber = ""
                            End Select

                            smxlWorkSheet.Cells(iRow, iHorizontalIndex) = sColumnNumber
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Next iHorizontalIndex

                        iRow = iRow + 1
                        For iHorizontalIndex = 1 To iRetroColumns  'Headers, Row 4

                            Select Case iHorizontalIndex
                                Case 1
                                    sColumnNumber = ""
                                Case 2
                                    sColumnNumber = "Reductions"
                                Case 3
                                    sColumnNumber = "Reductions"
                                Case 4
                                    sColumnNumber = "Updated"
                                    If bmMCAallowPayments Then
                                        sColumnNumber = "Face Value"
                                    End If

                                Case 5
                                    sColumnNumber = "IRR"
                                Case 6
                                    sColumnNumber = "Reduction"
                                Case 7
                                    sColumnNumber = ""
                                Case 8
                                    sColumnNumber = "Balance"
                                Case 9
                                    sColumnNumber = "Balance"
                                Case 10
                                    sColumnNumber = "Balance"
                                Case 11
                                    sColumnNumber = ""
                                Case 12
                                    sColumnNumber = "Rate"
                                Case 13
                                    sColumnNumber = ""
                                Case 14
                                    ' Column N's month label uses the earliest of three dates,
                                    ' compared by their modDateYYMM values: the import month, the
                                    ' final payment date samrecord(65) and, when present, the
                                    ' freeze date samrecord(66). For example, a freeze date in a
                                    ' month before the import month wins, and the label names the
                                    ' freeze month.
                                    Dim sFirstPaymentDue As String = sImportMonth
                                    If moddata.modDateYYMM(samrecord(65)) < moddata.modDateYYMM(sImportMonth) Then
                                        sFirstPaymentDue = samrecord(65)
                                    End If
                                    If samrecord(66) <> "" Then
                                        If moddata.modDateYYMM(samrecord(66)) < moddata.modDateYYMM(sFirstPaymentDue) Then
                                            sFirstPaymentDue = samrecord(66)
                                        End If
                                    End If

                                    ' Substring(6, 4) takes the year from characters 7 to 10 of
                                    ' the chosen date string. A value shorter than ten characters
                                    ' throws, which ends the run through the inner Catch.
                                    sColumnNumber = String.Concat("For ", modFunGetAlphaMonth(sFirstPaymentDue), ", ", sFirstPaymentDue.Substring(6, 4))
                                    If bmusc584AddRetroToBalances And Not bmusc584FreezeDate Then
                                        sColumnNumber = ""
                                    End If
                                Case 15
                                    sColumnNumber = ""
                                Case 16
                                    sColumnNumber = "Adjustments"
                                    If bmusc584AddRetroToBalances And Not bmusc584FreezeDate Then
                                        sColumnNumber = ""
                                    End If

                                Case 17
                                    sColumnNumber = "Balance"
                                Case 18
                                    sColumnNumber = "Column B"

                            End Select

                            smxlWorkSheet.Cells(iRow, iHorizontalIndex) = sColumnNumber
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).Interior.Color = ModColorST8
                            smxlWorkSheet.Cells(iRow, iHorizontalIndex).HorizontalAlignment = XlHAlign.xlHAlignCenter
                        Next iHorizontalIndex

                        iRow = iRow + 1
                        Dim iColumnCA As Integer = 0
                        Dim dtCheckPayment As Date
                        ' Row 11 is the totals line and reads row 0 of dRetroArray. Columns K and
                        ' L get computed ratios, some columns get fixed captions, and every other
                        ' column shows row 0's value formatted "#,##0.00".
                        For iColumnCA = 1 To iRetroColumns

                            Select Case iColumnCA
                                Case 1
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = "Date"
                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignLeft
                                Case 7
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                Case 2, 3, 4, 5, 6, 13, 15, 16, 18
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    If iColumnCA = 5 Then
                                        If bmusc584AddRetroToBalances And Not bmusc584FreezeDate Then

                                            smxlWorkSheet.Cells(iRow, iColumnCA) = "Minus O"
                                        End If
                                    End If
                                Case 11 'Efficiency ratio
                                    Try
                                        If Not ModFASBUSCLoans501.dRetroArray(0, 9) = 0 And Not ModFASBUSCLoans501.dRetroArray(0, 8) = 0 Then

                                            smxlWorkSheet.Cells(iRow, iColumnCA) = ModFASBUSCLoans501.dRetroArray(0, 9) / ModFASBUSCLoans501.dRetroArray(0, 8)
                                            smxlWorkSheet.Cells(iRow, iColumnCA).NumberFormat = "0.00%"
                                        End If
                                        smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    Catch ex As Exception
                                        smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                        smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    End Try

                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                Case 12 'IRR
                                    ' Column L (IRR) is copied unformatted from dRetroArray(0, 12)
                                    ' and displayed with five decimal places as a percentage.
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = ModFASBUSCLoans501.dRetroArray(0, iColumnCA)
                                    smxlWorkSheet.Cells(iRow, iColumnCA).NumberFormat = "0.00000%"
                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter


                                Case 14
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = "N = M + P"
                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                    If bmusc584AddRetroToBalances And Not bmusc584FreezeDate Then
                                        smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                    End If
                                Case 17
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = "That Month"
                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter
                                Case Else
                                    smxlWorkSheet.Cells(iRow, iColumnCA) = Format(ModFASBUSCLoans501.dRetroArray(0, iColumnCA), "#,##0.00")
                                    smxlWorkSheet.Cells(iRow, iColumnCA).NumberFormat = "#,##0.00_);(#,##0.00)"

                                    smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST8
                                    smxlWorkSheet.Cells(iRow, iColumnCA).HorizontalAlignment = XlHAlign.xlHAlignCenter

                            End Select
                        Next iColumnCA

                        ' The check-payment date starts at the first paid-to date built from
                        ' samrecord(3) and samrecord(44). It moves back one day when an actual
                        ' amount was imported, and each schedule row then advances it by one day
                        ' in column A's branch.
                        dtCheckPayment = moddata.modGetDate(ModFASB.modfunFASBCreateFirstPaidToDate(samrecord(3), samrecord(44)), True)
                        If bmActualAmount Then
                            dtCheckPayment = moddata.modAddTime(dtCheckPayment, -1, 1)
                        End If

                        Dim iImportedPayment As Integer = 0
                        If CInt(samrecord(60)) > 0 Then
                            iImportedPayment = 1
                        End If

                        ' Freezes the sheet below row 11 so the title, captions and totals stay
                        ' visible while scrolling. Any failure, for instance with no active
                        ' window, is ignored because the panes are only a convenience.
                        Try
                            smxlapp.ActiveWindow.SplitRow = iRow
                            smxlapp.ActiveWindow.SplitColumn = 0
                            smxlapp.ActiveWindow.FreezePanes = True
                        Catch ex As Exception

                        End Try

                        ' Applies alignment and number formats to whole schedule columns in one
                        ' call each, instead of formatting every cell. The range runs from row
                        ' iRow + 1 to row UBound + iRow + 1; with UBound 100 and iRow 11 that is
                        ' rows 12 to 112.
                        For iColumnCA = 1 To iRetroColumns

                            sFirstCell = String.Concat(LCase(modfunGetSSColumn(iColumnCA)), Format(iRow + 1, "0"))
                            sSecondCell = String.Concat(LCase(modfunGetSSColumn(iColumnCA)), Format(UBound(ModFASBUSCLoans501.dRetroArray) + (iRow + 1), "0"))
                            SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                            If iColumnCA <> 1 Then
                                SSrange.HorizontalAlignment = XlHAlign.xlHAlignCenter
                            End If
                            Select Case iColumnCA
                                Case 1
                                    SSrange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                                ' Columns G and K hold ratios, shown as two-decimal percentages,
                                ' and column L holds the rate, shown with five decimals. All other
                                ' columns get the accounting style with parentheses for negatives.
                                Case 7, 11    '0.00%
                                    SSrange.NumberFormat = "0.00%"
                                Case 12       '0.00000%
                                    SSrange.NumberFormat = "0.00000%"
                                Case Else     '#,##0.00
                                    SSrange.NumberFormat = "#,##0.00_);(#,##0.00)"
                            End Select
                        Next iColumnCA

                        ' Both flags persist across all schedule rows. Once a computed current
                        ' face value disagrees with column H, every later filled column D cell is
                        ' also coloured, and the note at the end is added.
                        Dim bmAddedCurrentFaceValueRow As Boolean = False
                        Dim bmPuzzlingFaceValue As Boolean = False
                        For iYearEachRow = 1 To UBound(ModFASBUSCLoans501.dRetroArray)

                            ' Every fifth row refreshes the progress bar and checks for cancel.
                            ' Cancelling jumps straight to ReleaseExcel, so the partly built sheet
                            ' is closed without being saved.
                            If iYearEachRow Mod 5 = 0 Then
                                ModData.ModForm.qsubPBar(iRow, 0, "")
                                If bmCancelPBar Then
                                    GoTo ReleaseExcel
                                End If
                            End If

                            ' Schedule row n of dRetroArray lands on worksheet row 11 + n. Row 1
                            ' therefore sits on row 12, the row the freeze notes call H12, I12 and
                            ' J12.
                            iRow = iRow + 1
                            sFirstCell = String.Concat("a", Format(iRow, "0"))
                            sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                            SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)

                            Dim bmCurrentFaceValue As Boolean = False

                            Dim sCurrentFaceValueToExcel As String = ""

                            ' The due date for row n is the first payment date samrecord(3)
                            ' advanced by n − 1 steps through modAddTime with mode 3. Row 1
                            ' therefore falls on the first payment date itself.
                            Dim dtDueDate As Date = moddata.modAddTime(moddata.modGetDate(samrecord(3), True), iYearEachRow - 1, 3)
                            Try
                                ' The row is the current face value row when its due month and
                                ' year equal the import month. The import month is read
                                ' month-first, with the month in characters 1 to 2 and the year in
                                ' characters 7 to 10. A string too short to parse leaves the flag
                                ' False.
                                If dtDueDate.Year = CLng(sImportMonth.Substring(6, 4)) AndAlso
                                    dtDueDate.Month = CLng(sImportMonth.Substring(0, 2)) Then
                                    bmCurrentFaceValue = True
                                End If
                            Catch ex As Exception

                            End Try

                            Dim dCompareBalanceOutstanding As Double

                            ' Rows whose due date is not the last day of its month alternate
                            ' shading: every second such row turns grey. Month-end rows are always
                            ' light blue, which makes month boundaries stand out in daily or
                            ' weekly schedules.
                            If dtDueDate.Day <> DateTime.DaysInMonth(dtDueDate.Year, dtDueDate.Month) Then
                                iColumnA = iColumnA + 1

                                If iColumnA Mod 2 = 0 Then
                                    SSrange.Interior.Color = ModColorST6
                                End If

                                ' The second-to-last schedule row is also light blue. When it is
                                ' the current-face-value row and samrecord(47) held an imported
                                ' face value, column D shows "Yes", or stays blank in payments
                                ' mode.
                                If iYearEachRow = UBound(ModFASBUSCLoans501.dRetroArray) - 1 Then
                                    SSrange.Interior.Color = ModColorST3

                                    If bmCurrentFaceValue Then
                                        If samrecord(47) <> "" Then 'Imported face value existed
                                            sCurrentFaceValueToExcel = "Yes"
                                            If bmMCAallowPayments Then
                                                sCurrentFaceValueToExcel = ""
                                            End If

                                        End If
                                    End If
                                End If


                            Else
                                SSrange.Interior.Color = ModColorST3

                                ' On a month-end current row with an imported face value,
                                ' non-payments mode marks column D "Yes". Payments mode instead
                                ' shows the face value computed from the payments record and
                                ' checks it against column H.
                                If bmCurrentFaceValue Then
                                    If samrecord(47) <> "" Then 'Imported face value existed
                                        sCurrentFaceValueToExcel = "Yes"
                                        If bmMCAallowPayments Then
                                            Try

                                                ' The current face value is the fourth
                                                ' smdot-separated field of samrecord(31) scaled by
                                                ' samrecord(1) percent. For example 10,000 × (50 /
                                                ' 100) = 5,000. If that differs from
                                                ' dRetroArray(row, 8) once both are rounded to
                                                ' cents, the puzzling flag is set. Any parse failure
                                                ' leaves column D blank.
                                                Dim dCurrentFaceValue As Double = CDbl(Split(samrecord(31), ModData.smdot, -1, CompareMethod.Text)(3)) * (CDbl(samrecord(1)) / 100)
                                                dCompareBalanceOutstanding = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 8)
                                                sCurrentFaceValueToExcel = Format(dCurrentFaceValue, "#,##0.00")
                                                If Format(dCurrentFaceValue, "#,##0.00") <> Format(dCompareBalanceOutstanding, "#,##0.00") Then
                                                    bmPuzzlingFaceValue = True
                                                End If
                                            Catch ex As Exception
                                                sCurrentFaceValueToExcel = ""
                                            End Try
                                        End If
                                    End If
                                End If
                            End If


                            For iColumnCA = 1 To iRetroColumns
                                Dim iCurrentDay As Integer = 0
                                If dtDueDate.Day <> DateTime.DaysInMonth(dtDueDate.Year, dtDueDate.Month) Then
                                    iCurrentDay = iColumnA Mod 2
                                End If
                                Select Case iColumnCA
                                    Case 14
                                        If ModFASBUSCLoans501.dRetroArray(iYearEachRow, iColumnCA) <> 0 Then
                                        End If
                                    Case Else
                                        If iYearEachRow = ModFASBUSCLoans501.iRetroViewScheduleShowMaxPaydownsRow Then
                                        End If
                                End Select

                                Select Case iColumnCA
                                    Case 1
                                        ' Column A reads as the three-digit row number plus the
                                        ' long date, for example "007 - " followed by the seventh
                                        ' due date.
                                        smxlWorkSheet.Cells(iRow, iColumnCA) = String.Concat(
                                            Format(iYearEachRow, "000"), " - ", dtDueDate.ToLongDateString)

                                        'increment date by one day
                                        dtCheckPayment = moddata.modAddTime(dtCheckPayment, 1, 1)

                                    ' Column D receives the Yes or face-value text chosen above.
                                    ' In payments mode a mismatched computed face value also
                                    ' colours the cell and records that the explanatory note is
                                    ' needed.
                                    Case 4
                                        smxlWorkSheet.Cells(iRow, iColumnCA) = sCurrentFaceValueToExcel
                                        If bmMCAallowPayments Then
                                            If sCurrentFaceValueToExcel <> "" Then
                                                smxlWorkSheet.Cells(iRow, iColumnCA) = sCurrentFaceValueToExcel

                                                If bmPuzzlingFaceValue Then
                                                    smxlWorkSheet.Cells(iRow, iColumnCA).interior.color = ModColorST5
                                                    bmAddedCurrentFaceValueRow = True
                                                End If
                                            End If

                                        End If

                                    ' Column G is E / B for the row, dRetroArray(row, 5) /
                                    ' dRetroArray(row, 2). It is skipped on the 9999 totals row
                                    ' and when either value is zero, and any exception leaves the
                                    ' cell blank.
                                    Case 7
                                        Try
                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 0) = 9999 Then
                                            Else
                                                If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2) <> 0 And ModFASBUSCLoans501.dRetroArray(iYearEachRow, 5) <> 0 Then
                                                    Try
                                                        Dim dIRR As Double = 0
                                                        If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 5) <> 0 And ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2) <> 0 Then
                                                            dIRR = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 5) / ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2)
                                                            smxlWorkSheet.Cells(iRow, iColumnCA) = dIRR
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                End If
                                            End If
                                        Catch ex As Exception
                                            smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                        End Try
                                    ' Column K is I / H for the row. Before computing it, the
                                    ' row's column 11 value is added into iGaps, and CInt rounds
                                    ' the sum. For example 3 + 0.001 rounds back to 3, so the
                                    ' no-payment marker 0.001 does not change the count.
                                    Case 11
                                        Try
                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 0) = 9999 Then
                                            Else
                                                iGaps = CInt(iGaps + ModFASBUSCLoans501.dRetroArray(iYearEachRow, 11))
                                                If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 9) <> 0 And ModFASBUSCLoans501.dRetroArray(iYearEachRow, 8) <> 0 Then
                                                    smxlWorkSheet.Cells(iRow, iColumnCA) = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 9) / ModFASBUSCLoans501.dRetroArray(iYearEachRow, 8)
                                                End If
                                            End If
                                        Catch ex As Exception
                                            smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                        End Try
                                    ' Column L copies the row's rate raw, and the column-wide
                                    ' five-decimal percentage format applied earlier displays it.
                                    Case 12 'IRR
                                        smxlWorkSheet.Cells(iRow, iColumnCA) = ModFASBUSCLoans501.dRetroArray(iYearEachRow, iColumnCA)
                                    Case Else

                                        If iColumnCA = 17 Then
                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 17) = -999 Then
                                                ModFASBUSCLoans501.dRetroArray(iYearEachRow, 17) = 0
                                                smxlWorkSheet.Cells(iRow, 15) = "N = Journal Posting"
                                                smxlWorkSheet.Cells(iRow, 17) = smxlWorkSheet.Cells(iRow, 9)
                                            End If
                                        End If


                                        ' Zero values stay blank, except that column B is
                                        ' explicitly cleared when the row's column 11 marker is
                                        ' non-zero. Non-zero values are written as "#,##0.00"
                                        ' text.
                                        If ModFASBUSCLoans501.dRetroArray(iYearEachRow, iColumnCA) = 0 Then
                                            If iColumnCA = 2 Then
                                                If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 11) <> 0 Then
                                                    smxlWorkSheet.Cells(iRow, iColumnCA) = ""
                                                End If
                                            End If
                                        Else
                                            smxlWorkSheet.Cells(iRow, iColumnCA) = Format(ModFASBUSCLoans501.dRetroArray(iYearEachRow, iColumnCA), "#,##0.00")
                                            If iColumnCA = 2 Then
                                                ' A column 11 marker of exactly 0.001 tags the
                                                ' column B amount with " =No Payment" and takes one
                                                ' off iPaymentDue. The non-zero test that follows
                                                ' adds it back on non-total rows, so such a row
                                                ' leaves the paid count unchanged.
                                                If CDbl(ModFASBUSCLoans501.dRetroArray(iYearEachRow, 11)) = 0.001 Then
                                                    smxlWorkSheet.Cells(iRow, iColumnCA) = String.Concat(Format(ModFASBUSCLoans501.dRetroArray(iYearEachRow, iColumnCA), "#,##0.00"), " =No Payment")
                                                    iPaymentDue = iPaymentDue - 1
                                                End If
                                                If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 0) <> 9999 Then
                                                    If ModFASBUSCLoans501.dRetroArray(iYearEachRow, iColumnCA) <> 0 Then
                                                        iPaymentDue = iPaymentDue + 1
                                                    End If
                                                End If
                                            End If
                                        End If
                                End Select

                                'Column B payments and background color
                                If iColumnCA = 2 Then
                                    ' In payments mode column B highlights irregular rows on every
                                    ' non-total row. A flag of 1 in dRetroArray(row, 1) shows "-"
                                    ' and counts one more due day in iGaps. Amounts that are
                                    ' negative, above the imported payment samrecord(69), or
                                    ' between zero and that payment are coloured salmon.
                                    If bmMCAallowPayments Then

                                        If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 0) <> 9999 Then

                                            Dim dPeriodicFaceValue As Double = 0
                                            Dim dFaceValue As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2)

                                            ' "-" is used rather than 0.00 because IRR treats a
                                            ' blank or text cell differently from a zero; the note
                                            ' written later in the notes column explains this to
                                            ' the reader.
                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 1) = 1 Then
                                                smxlWorkSheet.Cells(iRow, iColumnCA) = "-"
                                                smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST7
                                                iGaps = iGaps + 1
                                                dPeriodicFaceValue = ModFASBUSCLoans501.dRetroArray(iYearEachRow + 1, 0)
                                            End If

                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2) < 0 Then
                                                smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST7
                                                dPeriodicFaceValue = ModFASBUSCLoans501.dRetroArray(iYearEachRow + 1, 0)
                                            End If

                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2) > CDbl(samrecord(69)) Then
                                                smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST7
                                                dPeriodicFaceValue = ModFASBUSCLoans501.dRetroArray(iYearEachRow + 1, 0)
                                            End If

                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2) > 0 And ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2) < CDbl(samrecord(69)) Then
                                                smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST7
                                                dPeriodicFaceValue = ModFASBUSCLoans501.dRetroArray(iYearEachRow + 1, 0)
                                            End If

                                            'dRetroArray(iYearEachRow, 12) = loan irr
                                            If Format(ModFASBUSCLoans501.dRetroArray(iYearEachRow - 1, 12), "#0.00000") <> Format(ModFASBUSCLoans501.dRetroArray(iYearEachRow, 12), "#0.00000") Then
                                                Dim dPriorIRR As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow - 1, 12)
                                                Dim dCurrentIRR As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 12)
                                            End If
                                        End If

                                    Else
                                        ' Outside payments mode a flagged missed payment shows
                                        ' "0.00" in salmon instead of "-" and is also counted in
                                        ' iGaps.
                                        If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 0) <> 9999 Then
                                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 1) = 1 Then
                                                smxlWorkSheet.Cells(iRow, iColumnCA) = "0.00"
                                                smxlWorkSheet.Cells(iRow, iColumnCA).Interior.Color = ModColorST7
                                                iGaps = iGaps + 1
                                            End If

                                        End If
                                    End If
                                End If


                            Next iColumnCA

                            ' The 9999 row closes the schedule. It is written like a schedule row
                            ' and then relabelled: column A shows the count of due days from
                            ' iGaps, L is cleared and the whole row turns header blue.
                            If ModFASBUSCLoans501.dRetroArray(iYearEachRow, 0) = 9999 Then
                                Dim dTotalAmortization As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 7)
                                Dim dTotalRatio As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 6)
                                smxlWorkSheet.Cells(iRow, 1) = String.Concat("Total days a payment was due = ", Format(iGaps, "#0"))
                                smxlWorkSheet.Cells(iRow, 1).Interior.Color = ModColorST8
                                smxlWorkSheet.Cells(iRow, 12) = ""
                                Dim dTotalFaceValue As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 2)
                                Dim dTotalColumnG As Double = ModFASBUSCLoans501.dRetroArray(iYearEachRow, 7)
                                Try
                                    If iYearEachRow < UBound(ModFASBUSCLoans501.dRetroArray) Then
                                        If Format(ModFASBUSCLoans501.dRetroArray(iYearEachRow, 4), "#,##0.00") <> Format(ModFASBUSCLoans501.dRetroArray(0, 9), "#,##0.00") Then
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try

                                sFirstCell = String.Concat("a", Format(iRow, "0"))
                                sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                SSrange.Interior.Color = ModColorST8

                                ' When the caller passes 9999 as iRetroViewWhichSchedule, the
                                ' prospective view, column G's total is cleared.
                                If iRetroViewWhichSchedule = 9999 Then
                                    smxlWorkSheet.Cells(iRow, 7) = ""
                                End If
                                ' An extra line with the number of payments made is added only in
                                ' payments mode, and only when that count differs from the number
                                ' of due days.
                                If iPaymentDue <> iGaps Then
                                    If bmMCAallowPayments Then
                                        iRow = iRow + 1
                                        smxlWorkSheet.Cells(iRow, 1) = String.Concat("Total days a payment was made = ", Format(iPaymentDue, "#0"))
                                    End If
                                End If

                                ' iFinalPaymentRow remembers the last totals line. Notes about
                                ' software-calculated payments and freeze schedules are later
                                ' placed in the notes column starting just below it.
                                iFinalPaymentRow = iRow
                                ' The freeze recap writes yellow rows under the totals. It starts
                                ' from the original face value samrecord(23) and original deferral
                                ' samrecord(8), subtracts this schedule's reductions from row 0,
                                ' and shows the outstanding balances.
                                If ModVALREREL584.bmusc584FreezeDate Then
                                    Dim dOrigCarryingBalance As Double = 0
                                    iRow = iRow + 1
                                    smxlWorkSheet.Cells(iRow, 1) = String.Concat("FREEZE SCHEDULE ", ShowAnyDate(samrecord(66)), " Recap: (see ""About Freeze Schedules"" to the right)")
                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22
                                    iRow = iRow + 1
                                    smxlWorkSheet.Cells(iRow, 1) = "   Cash Basis recognition because the Deal is " & Chr(34) & "finalized" & Chr(34)

                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22

                                    iRow = iRow + 1
                                    smxlWorkSheet.Cells(iRow, 1) = "   Original Import Balances"
                                    smxlWorkSheet.Cells(iRow, 8) = samrecord(23)
                                    smxlWorkSheet.Cells(iRow, 8).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 8).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    smxlWorkSheet.Cells(iRow, 9) = samrecord(8)
                                    smxlWorkSheet.Cells(iRow, 9).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 9).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    ' The original carrying balance is face plus deferral only for
                                    ' expense records ("E") and face minus deferral otherwise. For
                                    ' example 10,000 face and 1,500 income deferral give 8,500.
                                    If samrecord(6) = "E" Then
                                        dOrigCarryingBalance = CDbl(samrecord(23)) + CDbl(samrecord(8))
                                    Else
                                        dOrigCarryingBalance = CDbl(samrecord(23)) - CDbl(samrecord(8))
                                    End If

                                    smxlWorkSheet.Cells(iRow, 10) = Format(dOrigCarryingBalance, "#,##0.00")
                                    smxlWorkSheet.Cells(iRow, 10).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22

                                    iRow = iRow + 1
                                    smxlWorkSheet.Cells(iRow, 1) = "   Minus Reductions on this schedule"
                                    smxlWorkSheet.Cells(iRow, 8) = ModFASBUSCLoans501.dRetroArray(0, 8) * -1   'face
                                    smxlWorkSheet.Cells(iRow, 8).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 8).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    smxlWorkSheet.Cells(iRow, 9) = ModFASBUSCLoans501.dRetroArray(0, 9) * -1
                                    smxlWorkSheet.Cells(iRow, 9).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 9).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    smxlWorkSheet.Cells(iRow, 10) = ModFASBUSCLoans501.dRetroArray(0, 10) * -1
                                    smxlWorkSheet.Cells(iRow, 10).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22
                                    iRow = iRow + 1
                                    sColumnNumber = "   Equals Balances Outstanding"
                                    smxlWorkSheet.Cells(iRow, 1) = sColumnNumber

                                    ' Outstanding equals the original minus the totals-row
                                    ' reduction, column by column. For example 10,000 − 6,000 =
                                    ' 4,000 face and 8,500 − 5,100 = 3,400 carrying.
                                    smxlWorkSheet.Cells(iRow, 8) = CDbl(samrecord(23)) - ModFASBUSCLoans501.dRetroArray(0, 8)   'face
                                    smxlWorkSheet.Cells(iRow, 8).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 8).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    smxlWorkSheet.Cells(iRow, 9) = CDbl(samrecord(8)) - ModFASBUSCLoans501.dRetroArray(0, 9)
                                    smxlWorkSheet.Cells(iRow, 9).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 9).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    smxlWorkSheet.Cells(iRow, 10) = dOrigCarryingBalance - ModFASBUSCLoans501.dRetroArray(0, 10)
                                    smxlWorkSheet.Cells(iRow, 10).NumberFormat = "#,##0.00_);(#,##0.00)"
                                    smxlWorkSheet.Cells(iRow, 10).HorizontalAlignment = XlHAlign.xlHAlignCenter

                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22

                                    ' In payments mode the recap adds a line stating the remaining
                                    ' face value, computed as original face minus the face
                                    ' reductions.
                                    If bmMCAallowPayments Then
                                        sColumnNumber = String.Concat("   ", Format(CDbl(samrecord(23)) - ModFASBUSCLoans501.dRetroArray(0, 8), "#,##.00"), " Face Value based on Payments to, not through, Freeze Date.")
                                        iRow = iRow + 1
                                        smxlWorkSheet.Cells(iRow, 1) = sColumnNumber


                                        sFirstCell = String.Concat("a", Format(iRow, "0"))
                                        sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                        SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                        SSrange.Interior.Color = ModColorST22

                                    End If

                                    sColumnNumber = String.Concat("   ", Format(ModFASBUSCLoans501.dRetroArray(0, 9), "#,##0.00"), " is Profit % based on Face Value reduction.")
                                    iRow = iRow + 1
                                    smxlWorkSheet.Cells(iRow, 1) = sColumnNumber

                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22

                                    sColumnNumber = String.Concat("   IRR is irrelevant because ", Format(ModFASBUSCLoans501.dRetroArray(0, 9), "#,##0.00"), " is being recognized in full.")
                                    iRow = iRow + 1
                                    smxlWorkSheet.Cells(iRow, 1) = sColumnNumber

                                    sFirstCell = String.Concat("a", Format(iRow, "0"))
                                    sSecondCell = String.Concat(LCase(modfunGetSSColumn(iRetroColumns)), Format(iRow, "0"))
                                    SSrange = smxlWorkSheet.Range(sFirstCell, sSecondCell)
                                    SSrange.Interior.Color = ModColorST22

                                End If

                                ' Only the first 9999 row is processed; leaving the loop here
                                ' keeps any later array rows off the sheet.
                                Exit For
                            End If
                        Next iYearEachRow

                        ' The notes column continues at row 2 with the credit line. The licensee
                        ' name is appended only when the form reports the program is not a trial
                        ' or demo.
                        iNoteRow = iNoteRow + 1

                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Dim sLicense As String = ""
                        If ModData.ModForm.qfunTrialDemo() = False Then
                            sLicense = String.Concat("  Licensed to and for use only by: ", ModCustomer.smLicensee)
                        End If
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = String.Concat(" By Northwind Ledger Works ", sLicense)
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST8


                        iNoteRow = iNoteRow + 1

                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ' The import month is shown as the full month name plus characters 7 to 10
                        ' of sImportMonth, the same year position used elsewhere.
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = String.Concat(" File YYYYMM Month: ", modFunGetAlphaFullMonth(sImportMonth), ", ", sImportMonth.Substring(6, 4))
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22

                        iNoteRow = iNoteRow + 1
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        ' A value of 9999 selects the prospective note. In payments mode that note
                        ' is an empty string, though the cell is still coloured.
                        If iRetroViewWhichSchedule = 9999 Then
                            Dim sProjected As String = ""
                            If Not bmMCAallowPayments Then
                                sProjected = " PROSPECTIVE Schedule.  A Current Face Value is not included so the schedule reflects what would have happened if payments remained constant."
                            End If

                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = sProjected
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                        Else

                            ' Every other value is treated as retrospective and gets three notes
                            ' on how column B was filled. Payments mode says the amounts were
                            ' imported; otherwise they were calculated from the face-value
                            ' difference.
                            Dim sRetro As String = "About Column B:"
                            If Not bmMCAallowPayments Then
                                sRetro = " RETROSPECTIVE Schedule.  Current Face Value from the import file will be included (unless Calendar Month is earlier than File YYYYMM Month).  Column D will = " & """Yes""" & " if column H is Current Face Value."
                            End If

                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = sRetro
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22

                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                            If bmMCAallowPayments Then
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "     Column B payments through the File YYYYMM Month were imported from the Payments file."
                            Else
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "          Column B payments through the File YYYYMM Month are calculated for the DIFFERENCE between Original and Current Face Values."
                            End If

                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                            If bmMCAallowPayments Then
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "     Column B payments for the rest of the schedule are the imported Payment amount."
                            Else
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "          Column B payments for the rest of the schedule are then calculated for the File YYYYMM Current Face Value."
                            End If

                        End If

                        iNoteRow = iNoteRow + 1
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22


                        ' The IRR and NPV notes give the reader spreadsheet formulas to re-check
                        ' column L against column B. They use row-name placeholders rather than
                        ' fixed addresses because the schedule length varies.
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = " IRR:  Set column B beginning row, prior to payments, as column J, but negative, such as BStartRow =-JBStartRow.  Format another cell as percentage 0.00000.  Enter formula:  " & Chr(34) & "=IRR(BStartRow:BFinalPaymentRow) * 365" & Chr(34) & "."
                        iNoteRow = iNoteRow + 1
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "      When calculating an IRR using column B, results will differ upon whether a cell contains a blank value or 0.00, hence the reason a payment due date without a payment contains " & Chr(34) & "-" & Chr(34) & " instead of " & Chr(34) & "0.00" & Chr(34) & "."

                        iNoteRow = iNoteRow + 1
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                        smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = " NPV formula using column L:  " & Chr(34) & "=NPV(LStartPaymentRow/365, BStartPaymentRow:BFinalPaymentRow)" & Chr(34) & " should equal Column J(BStartPaymentRow - 1)"
                        ' Two extra notes in payments mode explain negative payments and the "-"
                        ' marker written in column B.
                        If bmMCAallowPayments Then
                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "      NPV with Negative Payments set BStartRow (above) to a prior Payment day further decreased by previous Positive/Negative offsets."
                        End If
                        If bmMCAallowPayments Then
                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = " If no payment was due and none was made, column B is blank.  If a payment was due but none was made, column B is set to '-'. (See IRR, above)."
                        End If

                        ' This note appears under the same add-retro-without-freeze condition that
                        ' blanked the column N and P captions.
                        If bmusc584AddRetroToBalances And Not bmusc584FreezeDate Then
                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "Note:  Monthly Adjustments either Increase or Decrease prior ending month columns E, I and J by the Adjustment."
                        End If
                        ' Non-payments mode always adds the weekend and holiday note. Payments
                        ' mode adds the face-value mismatch note only when a column D cell was
                        ' coloured, and quotes samrecord(46).
                        If Not bmMCAallowPayments Then
                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "      Additionally, First Payment and Last Payment will occur on each actual date regardless of weekend or holiday status."
                        Else
                            If bmAddedCurrentFaceValueRow Then
                                iNoteRow = iNoteRow + 1
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST5
                                smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = String.Concat("Note:  Current Face Value calculated from Payments is not equal to Imported Face value: ", samrecord(46))
                            End If
                        End If

                        ' The cash-basis flag is shared module state. It is cleared after its note
                        ' is written, so a later schedule does not repeat the note unless it sets
                        ' the flag again.
                        If bmusc584CashBasisRecognitionOccurred Then
                            iNoteRow = iNoteRow + 1
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1).interior.color = ModColorST20
                            smxlWorkSheet.Cells(iNoteRow, iRetroColumns + 1) = "This Deal had one or more payments insufficient to satisfy GAAP.  On each day(s), Column E Recognition was cash basis calculated as:  " & Chr(34) & "Payment * (Original Deferral / Original Face Value)" & Chr(34) & "."
                            bmusc584CashBasisRecognitionOccurred = False
                        End If

                        ' This note goes in the notes column beside the row just below the totals,
                        ' not in the note block at the top. It is written only in payments mode,
                        ' when the software calculated the projection payments.
                        If bmProjectionPaymentsWereCalculatedBySoftware = True Then
                            If bmMCAallowPayments Then
                                iFinalPaymentRow = iFinalPaymentRow + 1
                                smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                                smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST20
                                smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = String.Concat("Note:  The software calculated future Payment amounts because Imported Payment of ", samrecord(69), " failed to bring Face Value to 0.00 (penny problems may result)")
                            End If
                        End If

                        If bmusc584FreezeDate Then
                            ' Freeze notes start below whichever is lower on the sheet, the totals
                            ' or the note block, so they never overwrite earlier notes. With
                            ' totals ending on row 120 and notes on row 14 they begin at row 121.
                            If iFinalPaymentRow <= iNoteRow Then
                                iFinalPaymentRow = iNoteRow
                            End If

                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = " About FREEZE SCHEDULE dates in an import file column O:"

                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = "      Using a Freeze Schedule date, amortization can be stopped at any time, typically due to a customer failing to make payments for a given number of days."

                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = "      When the system encounters a Freeze Schedule date, it calculates a Percentage equal to Original Carrying Balance / Original Face Value."
                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = "      H12 Face Value for this schedule is the DIFFERENCE between Original Face Value and Current Face Value, i.e. total payments received."
                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = "      J12 Carrying Balance for this schedule is DIFFERENCE X Percentage inasmuch as a direct relationship exists between the two."

                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = "      I12 Deferral Balance for this schedule is H12 - J12 if income or J12 - H12 if expense."

                            iFinalPaymentRow = iFinalPaymentRow + 1
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                            smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = "      In effect, income or expense will be tied directly to cash received."

                            ' The freeze-date explanation text is split on smFeed and written one
                            ' line per row beneath the fixed freeze notes.
                            Dim sFreeze() As String = Split(ModDocVALREREL.modfunExplainFreezeDates(False), ModData.smFeed, -1, CompareMethod.Text)
                            For iColumnCA = 0 To UBound(sFreeze)
                                iFinalPaymentRow = iFinalPaymentRow + 1
                                smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).HorizontalAlignment = XlHAlign.xlHAlignLeft
                                smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1).interior.color = ModColorST22
                                smxlWorkSheet.Cells(iFinalPaymentRow, iRetroColumns + 1) = sFreeze(iColumnCA)
                            Next
                        End If


                        ' Column widths are fitted only after every value, caption and note is
                        ' written, so the widths cover the longest text.
                        smxlWorkSheet.Columns.AutoFit()

                        ' Missing.Value fills the optional SaveAs and Close arguments of the COM
                        ' call. Deleting the old file first lets SaveAs write a fresh workbook at
                        ' the same path.
                        Dim readOnly1 As Object = System.Reflection.Missing.Value
                        ModData.modDataFunDeleteAFileNew(sFDSSIexcel)
                        smxlWorkBook.SaveAs(sFDSSIexcel, XlFileFormat.xlOpenXMLWorkbook, readOnly1, readOnly1, readOnly1, readOnly1, XlSaveAsAccessMode.xlExclusive, readOnly1, readOnly1, readOnly1, readOnly1, readOnly1)
                        Try
                            ' The workbook was already saved, so it is closed without saving again
                            ' and Excel is quit. A failure here only sets
                            ' bmPopulateExcelWithColorError, and the file is still opened
                            ' afterwards.
                            smxlWorkBook.Close(False, readOnly1, readOnly1)
                            smxlapp.Quit()


                        Catch ex As Exception
                            ModFormatExcel.bmPopulateExcelWithColorError = True
                            sColumnNumber = ex.ToString()
                        End Try
                    End If

' Reached after a normal run, after a cancel before building, or by the GoTo from the row loop. On
' cancel the workbook is closed unsaved, and errors from an already-closed Excel are ignored.
ReleaseExcel:
                    If bmCancelPBar Then
                        Try
                            smxlWorkBook.Close(False)
                            smxlapp.Quit()
                        Catch
                        End Try
                    End If
                    ' All three COM references are released on every path through this label. The
                    ' shared variables are then reset, so a later call starts from a fresh Excel
                    ' instance.
                    releaseObject(smxlapp)
                    releaseObject(smxlWorkBook)
                    releaseObject(smxlWorkSheet)
                    Call modExcelCloseVariables()
                    ' Only a completed, uncancelled run shows the populate message and opens the
                    ' saved workbook in Excel.
                    If bmCancelPBar = False Then
                        ModData.ModForm.psubShowPopulateMessage()
                        ModData.ModForm.qsubShell(sFDSSIexcel, "Excel", True)
                    End If

                Catch exRM As Exception
                    ' Any failure while filling the sheet closes the workbook unsaved, quits Excel
                    ' and releases the Excel references before this two-item list is returned.
                    Try
                        smxlWorkBook.Close(False)
                        smxlapp.Quit()
                    Catch
                    End Try
                    Call modExcelCloseVariables()
                    alScheduleRow = New ArrayList
                    alScheduleRow.Add(String.Concat("Excel interface error", ModData.smFeed))
                    alScheduleRow.Add("Unable to populate worksheet with data values")
                    Return alScheduleRow
                End Try

            Catch exRM As Exception 'This Catch goes with the outer Try
                ' The helper is called on this path because this Catch can fire after the shared
                ' Excel variables were already set.
                If iAttempts = 1 Then
                    Call modExcelCloseVariables()
                End If

                alScheduleRow = New ArrayList
                alScheduleRow.Add(String.Concat("Excel interface error", ModData.smFeed))
                alScheduleRow.Add(String.Concat("Could not call Excel worksheet - Catch of big Try Error", ModData.smFeed) & exRM.ToString())
                Return alScheduleRow
            End Try
        Next 'iAttempts
        ' Reached after the loop completes without an early return, so the list is still empty
        ' here.
        Return alScheduleRow
    End Function


End Module
