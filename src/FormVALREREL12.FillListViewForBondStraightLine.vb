' Builds an on-screen amortization schedule for bond rows that were pasted in, one ListView row
' per valid bond followed by summary rows by gain type and a portfolio total line. Each pasted row
' goes through pfunIsSamRecordOkayForBonds, which fills moddata.samRecord and the dLV fields that
' the loop then reads. A second pass is supported: the first pass stores each row's interest
' difference in alPass1Interest, and the second pass subtracts those values from the current
' interest. Totals are built up in Group and aAmRate, summary text goes into sRTB2 for RTB2, and
' sScheduleTotalLines holds the summary rows for printing.
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormVALREREL12

    Inherits MasterForm

    ''' <summary>
    ''' Hidden until a run yields at least one valid row, then shown and brought to the front at the
    ''' end of the fill.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Running totals for the whole run, resized to 0..10 at each fill: index 1 is the row count, 2
    ''' to 7 are the sums of display columns 1 to 6, 9 is par and 10 is par times coupon.
    ''' </summary>
    Private Group() As Double
    ''' <summary>
    ''' One entry per row index, holding first-pass interest (samRecord(25) minus samRecord(24)) or
    ''' "0.00"; the second pass reads it by the same row index.
    ''' </summary>
    Private alPass1Interest As ArrayList
    ''' <summary>
    ''' Chooses between building alPass1Interest (False) and using it to adjust YTD interest with
    ''' the end date pushed forward (True).
    ''' </summary>
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Number of months in the second period; the end date moves forward by this value minus one,
    ''' and values above 1 change the column header and add an "as of" note.
    ''' </summary>
    Private iSecondPeriodMonths As Integer

    Private sScheduleTotalLines As String
    ''' <summary>
    ''' Count of summary rows stored in sScheduleTotalLines, raised by one for each group row and
    ''' for the portfolio row.
    ''' </summary>
    Private iAmScheduleTotalLines As Integer
    ' sScheduleTotalLines format is:
    ' For each rowrecordNumber.text & secondperiod(s) accumdebtor and accumcreditor, chQR & principal debtor/creditor/total--ChrQR-balance debtor/creditor/total chrQR
    ' separated by occurences of vbtab
    ' Accum Increments are final month in 2nd period.

    Private sRTB2 As String

    ''' <summary>
    ''' Date to which par is amortized; it matches sCalcDate after the second-pass shift.
    ''' </summary>
    Private sParAmortizeThruDate As String
    ''' <summary>
    ''' The dLV values below are read right after each successful validation call for the current
    ''' row and feed its par, carrying balance and coupon columns, its gain type and the weighted
    ''' sums.
    ''' </summary>
    Private dLVPar As Double
    Private dLVCarryingBalance As Double
    Private dLVPremium As Double
    Private dLVDiscount As Double
    Private dLVCouponRate As Double

    ''' <summary>
    ''' Set when the first pasted row passes validation in single-row mode.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    Private alPastedArray As ArrayList
    ''' <summary>
    ''' Gets each row that passes validation, and gets row 0 a second time in single-row mode.
    ''' </summary>
    Private alReDoArray As ArrayList
    Private sWasDate As String

    Private sCalcDate As String
    ' IMPORTANT NOTE: USE OF sCalcDate changes date. Must change it back or errors will result.

    Private bUseYield As Boolean

    ''' <summary>
    ''' Reset at the start of each fill; rising above 99 stops the loop.
    ''' </summary>
    Private iAmImportErrorCount As Integer

    ''' <summary>
    ''' Labels for the income and expense recap rows and for the principal lines; sPD gives those
    ''' rows their one-letter type codes by character position.
    ''' </summary>
    Private sExpense As String
    Private sIncome As String
    Private sPrincipal As String
    Private sPD As String


    ''' <summary>
    ''' Runs on the form's thread through the ModInvoke helpers and keeps ListView1 in BeginUpdate
    ''' until the end. Every path reaches the common tail, which clears the progress bar, writes
    ''' sRTB2 to RTB2 and restores sCalcDate.
    ''' </summary>
    Private Sub psubFillListViewForBondStraightLine()

        Dim iScheduleCountAmDebit As Integer

        Dim lvItem As ListViewItem
        ' Gain type per row: 1 is discount, 2 is premium, 3 is none; it picks the aAmRate row.
        Dim iAmTypeGain As Integer = 0
        Dim iSubscript As Integer
        Dim iColumn As Integer
        Dim bAmErrorExit As Boolean

        Dim iInputRowNumber As Integer

        Dim iStartFromInputIndex As Integer
        ' Sums aAmRate column 5 (par) over all groups for the "Total OK Count" principal line.
        Dim f As Double = 0

        Dim sTypeDiscountPremiumNone As String = ""
        Dim sRowLabel As String
        Dim s3 As String

        Me.Cursor = Cursors.WaitCursor
        ReDim Group(10)
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        bAmErrorExit = False
        iScheduleCountAmDebit = 0
        qsubPBar(-1, alPastedArray.Count, "Calculating " & alPastedArray.Count & " rows ....")
        ' Group accumulators: the first index is the gain type (0 to 3), column 0 counts rows, and
        ' columns 1 to 6 sum display columns 1 to 6 of each row added.
        Dim aAmRate(3, 6) As Double

        Dim alRowPastedQRDB_Debtor_1_Creditor_0 As New ArrayList
        bUseYield = False
        ' Yield mode depends only on this choice code; it is reset to False on each fill first.
        If ModDocVALREREL.smUSCchoice = "12" Then
            bUseYield = True
        End If

        sScheduleTotalLines = ""
        iAmScheduleTotalLines = 0

        Dim iNonMaturedCount As Integer = 0

        iAmImportErrorCount = 0

        ' The original date is kept so it can be restored at the end, because the second pass and
        ' the date picker both overwrite sCalcDate.
        Dim sHoldCalcDate As String = sCalcDate
        ' IMPORTANT NOTE: USE OF sCalcDate changes date. Must change it back or errors will result.
        Dim dMaturedPar As Double = 0
        Dim dMaturedChrQR As Double = 0

        Dim dPremiumPar As Double = 0
        Dim dPremiumChQR As Double = 0

        Dim dDiscountPar As Double = 0
        Dim dDiscountChQR As Double = 0
        Dim dPremiumDiscountNonePar As Double = 0
        Dim dPremiumDiscountNoneChQR As Double = 0
        Dim sChHelpAmDeterminant1 As String = ""
        Dim sPreviousAmDeterminant1 As String = ""


        ' With nothing pasted, only "No records were pasted." is written before the shared
        ' cleanup.
        If alPastedArray.Count > 0 Then

            ' moddata.amCF(1) is the running calculation date
            ' moddata.amCF(2) also starts with the same date

            sCalcDate = moddata.ChangeToMDY(DP1.Value.ToShortDateString)

            ' Calculation starts from the date picker value in month-day-year form; amCF(1) and
            ' amCF(2) are set again after a possible second-pass shift.
            sWasDate = sCalcDate

            ReDim moddata.amCF(14)
            moddata.amCF(1) = sCalcDate ' running calc date.
            moddata.amCF(2) = sCalcDate

            sParAmortizeThruDate = sCalcDate

            sHoldCalcDate = sCalcDate
            ' On a first pass, or a second pass of one month, the interest column header shows the
            ' single calculation month.
            ListView1.Columns(2).Text = moddata.modfunGetAlphaMonthTickYear(sCalcDate)

            If bThisIsSecondPass = False Then
                alPass1Interest = New ArrayList
            Else
                ' sCalcDate, the ending month, is moved forward by the second period months.
                sCalcDate = moddata.ChangeDateToMDY(moddata.modAddTime(moddata.modGetDate(sCalcDate.Substring(0, 3) & "15" & sCalcDate.Substring(5), True), iSecondPeriodMonths - 1, 1))
                sParAmortizeThruDate = sCalcDate
                Dim sMonths As String = moddata.modFunGetAlphaMonth(sHoldCalcDate) & "-" & moddata.modfunGetAlphaMonthTickYear(sCalcDate)
                sMonths += "(" & iSecondPeriodMonths & "mos)"
                If iSecondPeriodMonths > 1 Then
                    ' The header becomes "start month-end month(Nmos)", but only when the period
                    ' covers more than one month.
                    ListView1.Columns(2).Text = sMonths
                End If
            End If

            moddata.amCF(1) = sCalcDate ' running calc date.
            moddata.amCF(2) = sCalcDate

            sChHelpAmDeterminant1 = " "
            sRTB2 = "Rows imported count: " & alPastedArray.Count & moddata.smFeed
            iStartFromInputIndex = 1
            Try
                ' The number in TboxCopyRow is added to each row index when rows are validated, so
                ' row numbers shown in messages start there; text that is not a number gives 1.
                iStartFromInputIndex = CInt(TboxCopyRow.Text)
            Catch
                iStartFromInputIndex = 1
            End Try

            Dim iIsFirstImportStart As Integer = 0

            ' Single-row mode: with more than one row pasted, row 0 is validated here with index
            ' 0, and the main loop starts at row 1.
            If Trim(TboxCopyRow.Text) = "1" Then
                ' this is an attempt to process just this one row.
                If alPastedArray.Count > 1 Then
                    iIsFirstImportStart = 1
                    iStartFromInputIndex = 1
                    alReDoArray.Add(alPastedArray(0)) ' this doubles first row
                    ' in order to synchronize with par values, put an interest difference of 0.00 in the arraylist alPass1interest
                    ' for the first row.
                    alPass1Interest.Add("0.00")

                    If pfunIsSamRecordOkayForBonds(0, alPastedArray(0)) = True Then
                        bFirstRowPastedOkay = True
                    End If
                End If
            End If

            ' Now, read through each row and update information.
            For iInputRowNumber = iIsFirstImportStart To alPastedArray.Count - 1

                ' Progress bar
                If ((iInputRowNumber + 1) Mod 25) = 0 Then
                    ' The progress bar and the cancel check run only every 25th row (indexes 24,
                    ' 49, 74, ...), so a cancel can take up to 25 more rows to take effect.
                    qsubPBar(iInputRowNumber + 1, 0, " ")
                    If moddata.bmCancelPBar = True Then
                        Exit For
                    End If
                End If

                ' Saving the error count lets the code tell a row that failed with a new import
                ' error from one rejected without an error.
                Dim iAmStartingError As Integer = iAmImportErrorCount

                ' validates and extracts stuff into samRecord.
                If pfunIsSamRecordOkayForBonds(iInputRowNumber + iStartFromInputIndex, alPastedArray(iInputRowNumber)) = True Then
                    'populate the redo array
                    alReDoArray.Add(alPastedArray(iInputRowNumber))
                    If bThisIsSecondPass = False Then
                        ' first pass; interest on existing record is the difference
                        Try
                            ' First pass stores this row's interest difference; a value that is
                            ' not numeric stores "0.00".
                            alPass1Interest.Add(CDec(moddata.samRecord(25)) - CDec(moddata.samRecord(24)))
                        Catch
                            alPass1Interest.Add("0.00")
                        End Try
                    Else
                        ' add the difference to alPass1Interest into the current record with the amortizing interest
                        Try
                            ' Second pass: YTD interest becomes this month's interest minus the
                            ' first-pass difference, and the last stored record is repacked so
                            ' almRecords holds the new value.
                            Dim dInterestYTD As Decimal = alPass1Interest(iInputRowNumber)
                            dInterestYTD = CDec(moddata.samRecord(25)) - dInterestYTD
                            moddata.samRecord(24) = Format(dInterestYTD, "#,##0.00")
                            moddata.almRecords(moddata.almRecords.Count - 1) = moddata.modPack()
                        Catch
                        End Try
                    End If

                    ' samRecord was populated in the above Boolean test.
                    Try
                        ' Column 0 is the import line number; a trailing "*" on it keeps the row
                        ' out of the weighted totals below.
                        lvItem = New ListViewItem(moddata.samRecord(30)) ' importlinenumber

                        With lvItem
                            .SubItems.Add(moddata.samRecord(4))  ' Bond classification
                            .SubItems.Add(moddata.samRecord(24))  ' YTD Interest 
                            .SubItems.Add(moddata.samRecord(25))  ' This months interest
                            .SubItems.Add(moddata.samRecord(26))    ' Recognition Interest 
                            .SubItems.Add(Format(dLVPar, "#,##0.00"))    ' Par or face
                            .SubItems.Add(Format(dLVCarryingBalance, "#,##0.00")) ' Carrying balance
                            .SubItems.Add(moddata.ShowAnyDate(moddata.samRecord(3))) ' Acquisition date
                            .SubItems.Add(moddata.ShowAnyDate(moddata.samRecord(12))) ' Maturity date
                            .SubItems.Add(Format(dLVCouponRate, "#0.00000")) ' Coupon rate

                        End With

                        iAmTypeGain = 3 ' none
                        Dim dDiscount As Double = dLVDiscount
                        Dim dPremium As Double = dLVPremium
                        ' Equal nonzero discount and premium fall to the else branch and count as
                        ' premium.
                        If dDiscount = 0 And dPremium = 0 Then
                            iAmTypeGain = 3
                            sTypeDiscountPremiumNone = "N"
                        ElseIf dDiscount > dPremium Then
                            iAmTypeGain = 1
                            sTypeDiscountPremiumNone = "D"
                        Else
                            iAmTypeGain = 2
                            sTypeDiscountPremiumNone = "P"
                        End If

                        ' only sum into the weighted totals if the row number is not marked with *.
                        Try
                            If moddata.samRecord(30) <> "" Then
                                ' Only rows whose line number does not end in "*" add to the
                                ' weighted sums; for example, par 1000 at 0.05 and par 3000 at
                                ' 0.03 give (50 + 90) / 4000 = 0.03500.
                                If moddata.samRecord(30).Substring(Len(moddata.samRecord(30)) - 1, 1) <> "*" Then
                                    dMaturedPar += dLVPar
                                    dMaturedChrQR += (dLVPar * dLVCouponRate)
                                    Group(9) += dLVPar
                                    Group(10) += dLVPar * dLVCouponRate
                                    If sTypeDiscountPremiumNone = "P" Then
                                        ' premium
                                        dPremiumPar += dLVPar
                                        dPremiumChQR += (dLVPar * dLVCouponRate)
                                    ElseIf sTypeDiscountPremiumNone = "D" Then
                                        ' discount
                                        dDiscountPar += dLVPar
                                        dDiscountChQR += (dLVPar * dLVCouponRate)
                                    ElseIf sTypeDiscountPremiumNone = "N" Then
                                        ' none
                                        dPremiumDiscountNonePar += dLVPar
                                        dPremiumDiscountNoneChQR += (dLVPar * dLVCouponRate)
                                    End If
                                End If
                            End If
                        Catch
                        End Try
                        ' The one-letter type code is the last column and drives the weighted rate
                        ' choice in the recap rows.
                        lvItem.SubItems.Add(sTypeDiscountPremiumNone)

                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                        ' count them up!
                        aAmRate(iAmTypeGain, 0) += 1  ' cell array count
                        Group(1) += 1 ' Add to total count

                        For iSubscript = 1 To 6
                            aAmRate(iAmTypeGain, iSubscript) += CDbl(lvItem.SubItems(iSubscript).Text)
                            Group(iSubscript + 1) += CDbl(lvItem.SubItems(iSubscript).Text) ' Update the group subtotals
                        Next
                        ' Counts only rows that reached the ListView with all sums added; it is
                        ' checked against the import limits below.
                        iNonMaturedCount += 1
                    Catch ex As Exception
                        ex.ToString()
                    End Try

                ElseIf iAmStartingError < iAmImportErrorCount Then
                    ' this row added a new import error
                    bAmErrorExit = True
                    If iAmImportErrorCount > 99 Then
                        qsubImportErrorCountExceeded(99)
                        sRTB2 += moddata.cmRed & moddata.cmBold & "ERROR COUNT EXCEEDED" & moddata.smFeed
                        sRTB2 += "Please fix problem and import again." & moddata.smFeed
                        Exit For
                    End If
                End If ' statement ends after samRecords is populated and row is validated for bonds.


                ' Once the valid-row count reaches the customer limit the loop stops; the red
                ' message appears only if more rows were pasted than the limit.
                If iNonMaturedCount >= ModCustomer.imMaxImport Then

                    If alPastedArray.Count > ModCustomer.imMaxImport Then
                        sRTB2 += moddata.cmRed & "Maximum import count of " & ModCustomer.imMaxImport & " records has been reached." & moddata.smFeed
                        bAmErrorExit = True
                        Exit For

                    End If
                    Exit For
                End If

                ' A short-file build applies a smaller limit the same way, with its own message.
                If ModCustomer.bShortFile = True Then

                    If iNonMaturedCount >= moddata.ibShortCount Then
                        If alPastedArray.Count > moddata.ibShortCount Then
                            sRTB2 += moddata.cmRed & "Demo maximum count of " & moddata.ibShortCount & " records has been reached." & moddata.smFeed
                            bAmErrorExit = True
                            Exit For
                        End If
                        Exit For
                    End If
                End If  ' importmax rows
            Next

            ' End of Process Routine
            If moddata.bmCancelPBar = False Then
                ' Past 99 errors the recap and total rows are not built, and the error message
                ' written in the loop is the only output.
                If iAmImportErrorCount <= 99 Then

                    If iAmImportErrorCount > 0 Then
                        sRTB2 += moddata.smFeed
                        sRTB2 += moddata.cmRed & "Error rows count: " & iAmImportErrorCount & moddata.smFeed
                        ' The count is zeroed after it is reported, so the later note about errors
                        ' depends on bAmErrorExit alone.
                        iAmImportErrorCount = 0
                        sRTB2 += moddata.smFeed
                    End If

                    sRTB2 += "Recap:" & moddata.smFeed

                    ' Do 1 row each for none, income, expense and none; use the loop count as subscript.

                    For iSubscript = 0 To 3
                        sRowLabel = "None: "
                        sTypeDiscountPremiumNone = "N"
                        Select Case iSubscript
                            Case 0
                                sRowLabel = "None: "
                            Case 1
                                sRowLabel = sIncome & "s: "
                                ' Character 1 of sPD is the type letter for the income row and
                                ' character 0 is the one for the expense row; these letters choose
                                ' which weighted sums apply.
                                sTypeDiscountPremiumNone = sPD.Substring(1, 1)
                            Case 2
                                sRowLabel = sExpense & "s: "
                                sTypeDiscountPremiumNone = sPD.Substring(0, 1)
                            Case 3
                                sTypeDiscountPremiumNone = "N"
                        End Select

                        If aAmRate(iSubscript, 0) > 0 Then

                            s3 = " Count " & aAmRate(iSubscript, 0)
                            sRowLabel = sRowLabel & s3

                            lvItem = New ListViewItem(sRowLabel)
                            If iSubscript = 1 Or iSubscript = 2 Then
                                lvItem.BackColor = ModColor.ModColorST2
                            End If
                            Dim sWeightedRate As String = ""
                            Dim sWeightedLabel As String = ""

                            If sTypeDiscountPremiumNone = "P" Then ' premium
                                ' Weighted rate = par-weighted coupon sum divided by par; the Try
                                ' also covers a division that does not give a number.
                                If dPremiumPar > 0 Then
                                    Try
                                        sWeightedRate = Format(dPremiumChQR / dPremiumPar, "#0.00000")
                                        sWeightedLabel = "$Weighted:"
                                    Catch

                                    End Try
                                End If
                            ElseIf sTypeDiscountPremiumNone = "D" Then ' discount
                                If dDiscountChQR > 0 Then
                                    Try
                                        sWeightedRate = Format(dDiscountChQR / dDiscountPar, "#0.00000")
                                        sWeightedLabel = "$Weighted:"
                                    Catch

                                    End Try
                                End If
                            ElseIf sTypeDiscountPremiumNone = "N" Then ' none
                                If dPremiumDiscountNoneChQR > 0 Then
                                    Try
                                        sWeightedRate = Format(dPremiumDiscountNoneChQR / dPremiumDiscountNonePar, "#0.00000")
                                        sWeightedLabel = "$Weighted:"
                                    Catch

                                    End Try
                                End If
                            End If

                            With lvItem
                                ' Sums for display columns 1 to 6 of the group, in the same order
                                ' as the detail rows, so the recap aligns under them.
                                .SubItems.Add(Format(aAmRate(iSubscript, 1), "#,##0.00"))
                                .SubItems.Add(Format(aAmRate(iSubscript, 2), "#,##0.00"))
                                .SubItems.Add(Format(aAmRate(iSubscript, 3), "#,##0.00"))
                                .SubItems.Add(Format(aAmRate(iSubscript, 4), "#,##0.00"))
                                .SubItems.Add(Format(aAmRate(iSubscript, 5), "#,##0.00"))
                                .SubItems.Add(Format(aAmRate(iSubscript, 6), "#,##0.00"))
                                .SubItems.Add(" ") ' None
                                .SubItems.Add(sWeightedLabel) '  Rate
                                .SubItems.Add(sWeightedRate) '  Rate
                                .SubItems.Add(sTypeDiscountPremiumNone)
                            End With

                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                            ' file it for printing purposes.
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & moddata.smdot
                            End If
                            sScheduleTotalLines = sScheduleTotalLines & lvItem.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iColumn = 1 To lvItem.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & moddata.cmChar & lvItem.SubItems(iColumn).Text
                            Next

                            ' Only the income and expense rows get a recognition line, and it
                            ' reads column 2 of the group row under the current month header.
                            If iSubscript = 1 Or iSubscript = 2 Then
                                sRTB2 += sRowLabel & " Total recognition for " & ListView1.Columns(2).Text & ": " & lvItem.SubItems(2).Text & moddata.smFeed
                            Else
                                sRTB2 += sRowLabel & moddata.smFeed
                            End If

                            ' Column 1 is written as deferral and column 5 (par) as principal.
                            sRTB2 += "Deferral: " & lvItem.SubItems(1).Text & moddata.smFeed
                            sRTB2 += sPrincipal & ": " & lvItem.SubItems(5).Text & moddata.smFeed
                            sRTB2 += "-------------------" & moddata.smFeed
                        End If
                    Next

                    ' Total line for portfolio
                    If aAmRate(0, 0) + (aAmRate(1, 0)) + (aAmRate(2, 0)) + (aAmRate(3, 0)) > 0 Then
                        Try
                            Dim sIO As String = "Portfolio: Count " & aAmRate(0, 0) + aAmRate(1, 0) + aAmRate(2, 0) + aAmRate(3, 0)
                            Dim sPortfolioWeightedLabel As String = "$Weighted:"
                            Dim sPortfolioWeightedRate As String

                            Try
                                ' The portfolio rate uses all unstarred rows; zero par leaves both
                                ' rate cells blank.
                                If dMaturedPar <> 0 Then
                                    sPortfolioWeightedRate = Format(dMaturedChrQR / dMaturedPar, "#0.00000")
                                Else
                                    sPortfolioWeightedLabel = ""
                                    sPortfolioWeightedRate = ""
                                End If
                            Catch
                                sPortfolioWeightedLabel = ""
                                sPortfolioWeightedRate = ""
                            End Try

                            lvItem = New ListViewItem(sIO)
                            lvItem.SubItems.Add(Format(aAmRate(0, 1) + aAmRate(1, 1) + aAmRate(2, 1) + aAmRate(3, 1), "#,##0.00"))
                            lvItem.SubItems.Add(Format(aAmRate(0, 2) + aAmRate(1, 2) + aAmRate(2, 2) + aAmRate(3, 2), "#,##0.00"))
                            lvItem.SubItems.Add(Format(aAmRate(0, 3) + aAmRate(1, 3) + aAmRate(2, 3) + aAmRate(3, 3), "#,##0.00"))
                            lvItem.SubItems.Add(Format(aAmRate(0, 4) + aAmRate(1, 4) + aAmRate(2, 4) + aAmRate(3, 4), "#,##0.00"))
                            lvItem.SubItems.Add(Format(aAmRate(0, 5) + aAmRate(1, 5) + aAmRate(2, 5) + aAmRate(3, 5), "#,##0.00"))
                            lvItem.SubItems.Add(Format(aAmRate(0, 6) + aAmRate(1, 6) + aAmRate(2, 6) + aAmRate(3, 6), "#,##0.00"))
                            lvItem.SubItems.Add(" ")  ' none
                            lvItem.SubItems.Add(sPortfolioWeightedLabel)  ' Rate
                            lvItem.SubItems.Add(sPortfolioWeightedRate)  ' Rate

                            lvItem.SubItems.Add("T")
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)

                            ' file it for printing purposes.
                            If sScheduleTotalLines <> "" Then
                                sScheduleTotalLines = sScheduleTotalLines & moddata.smdot
                            End If
                            sScheduleTotalLines = sScheduleTotalLines & lvItem.SubItems(0).Text
                            iAmScheduleTotalLines += 1
                            For iColumn = 1 To lvItem.SubItems.Count - 1
                                sScheduleTotalLines = sScheduleTotalLines & moddata.cmChar & lvItem.SubItems(iColumn).Text
                            Next

                        Catch

                        End Try
                    End If

                    ' The closing text and error row need at least one valid row; otherwise only
                    ' "No records detected." is written.
                    If iNonMaturedCount > 0 Then


                        For iSubscript = 0 To 3
                            ' Column 5 of aAmRate is the par total, so f is total principal over
                            ' all groups.
                            f += aAmRate(iSubscript, 5)
                        Next

                        sRTB2 += "Total OK Count: " & iNonMaturedCount & moddata.smFeed
                        sRTB2 += sPrincipal & ": " & Format(f, "#,##0.00") & moddata.smFeed
                        If dMaturedPar > 0 Then
                            Try
                                sRTB2 += "$Weighted Rate: " & Format(dMaturedChrQR / dMaturedPar, "#0.00000") & moddata.smFeed
                                sRTB2 += "Matured records are not included in any $Weighted rate calculations." & moddata.smFeed
                            Catch
                            End Try
                        End If
                        If iSecondPeriodMonths > 1 Then
                            sRTB2 += "Accumulated and Balances are ""as of"" ending month." & moddata.smFeed
                        End If
                        sRTB2 += "Double click any row record to view its entire schedule." & moddata.smFeed
                        If bAmErrorExit = True And iAmImportErrorCount = 0 Then
                            sRTB2 += moddata.cmRed & "Please note above error(s)." & moddata.smFeed
                        End If
                        ' A red "Error(s)" row with blank cells is added when an error or an
                        ' import limit ended the run; per-item style is turned off so only its
                        ' first cell is colored.
                        If bAmErrorExit = True Then
                            lvItem = New ListViewItem("Error(s)")
                            For iSubscript = 1 To ListView1.Columns.Count - 1
                                lvItem.SubItems.Add(" ")
                            Next
                            lvItem.UseItemStyleForSubItems = False
                            lvItem.SubItems(0).BackColor = ModColor.FColors.LblError.BackColor
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvItem)
                        End If
                        Label1.Visible = True
                        Label1.BringToFront()
                        Label1.Refresh()


                    Else
                        ' nothing went through the Boolean to build the group array
                        sRTB2 += "No records detected." & moddata.smFeed
                    End If

                    If iAmImportErrorCount > 0 Then
                        sRTB2 += moddata.cmRed & "Error rows count: " & iAmImportErrorCount & moddata.smFeed
                    End If
                    ' The menus are enabled only after a finished, uncanceled run with 99 errors
                    ' or fewer.
                    mMenuF2.Enabled = True

                    mMenuF3.Enabled = True
                End If
            Else
                ' A cancel skips the recap, totals and menu enabling, and keeps whatever rows were
                ' already added.
                sRTB2 += "Process was canceled." & moddata.smFeed
            End If
        Else
            sRTB2 += "No records were pasted." & moddata.smFeed
        End If
        ' Ensure pBar removal every time.
        qsubPBar(alPastedArray.Count + 1, 0, " ")

        ' Text and date are restored on every path; a second pass or the date picker would
        ' otherwise leave sCalcDate changed for other code.
        ModInvokeDelegates.ModInvokeCreateRichTextBox(RTB2, True, sRTB2)
        sCalcDate = sHoldCalcDate ' restore the date changed above

        ' Return ListView back to unupdating
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
    End Sub

End Class
