Option Strict Off
Option Explicit On
''' <summary>
''' Routines shared by the VALREREL80/83/84 screens (discounted proceeds, indexed rates, investors
''' and merchant renewals): the rows that follow a record, the investor portions of a record, the
''' index worksheets and the daily interest schedule.
''' </summary>
Module ModVALREREL84

    ''' <summary>
    ''' Reads the rows that follow row iRow of alRows and belong to the record in samRecord (column A
    ''' starting "#" or "!"; the record's own scan skips them). A "#" row with a rate in column E is
    ''' a rate change (date in column D, or column C when D is blank) into the rate change lists. A
    ''' "!" row is a merchant renewal: column B face value, column C renewal date, column D maturity,
    ''' column F gross proceeds; its amounts are added to dmRenewalsFaceValue and
    ''' dmRenewalsgrossProceeds and the most distant renewal maturity goes to samRecord(51) and the
    ''' merchant maturity lists. Dates must lie from sBegin on; a rate date must not pass sMaturity.
    ''' Returns "" or the error text.
    ''' </summary>
    Friend Function modfunVALREREL80TestForRateMerchantRenewalRows(ByVal iRow As Integer, ByVal alRows As ArrayList, ByVal sBegin As String, ByVal sMaturity As String) As String
        ' Layout of the "#" and "!" rows taken from the record row (B face, F proceeds) and the bond
        ' change rows of ModFASBClients (E rate, D or C date): no other layout is given.
        Dim sMsg As String = ""
        Dim sID As String = Trim(samRecord(30)).Replace("*", "")
        If InStr(sID, smdiamond) > 0 Then sID = Trim(Split(sID, smdiamond, -1, CompareMethod.Text)(0))
        Dim sFarthestMaturity As String = samRecord(51)
        If Trim(sFarthestMaturity) = "" Then sFarthestMaturity = sMaturity

        For i As Integer = iRow + 1 To alRows.Count - 1
            Dim saRow() As String = Split(CStr(alRows(i)), cmChar, -1, CompareMethod.Text)
            Dim sMarker As String = Trim(modfunRemoveExcelCharacters(saRow(0)))
            If sMarker = "" Then Exit For
            Dim sKind As String = sMarker.Substring(0, 1)
            If sKind <> "#" AndAlso sKind <> "!" Then Exit For
            Dim sRowText As String = "Row " & (i + 1) & ": "

            If sKind = "#" Then
                If UBound(saRow) < 4 OrElse Trim(saRow(4)) = "" Then Continue For
                Dim dRate As Double
                Try
                    dRate = CDbl(Trim(saRow(4)).Replace("%", ""))
                Catch
                    sMsg &= sRowText & "Invalid Column E new rate: " & saRow(4) & smFeed
                    Continue For
                End Try
                If dRate < 0 OrElse dRate >= 100 Then
                    sMsg &= sRowText & "Invalid Column E new rate: " & saRow(4) & smFeed
                    Continue For
                End If
                Dim sDateIn As String = ""
                If UBound(saRow) >= 3 Then sDateIn = Trim(saRow(3))
                If sDateIn = "" AndAlso UBound(saRow) >= 2 Then sDateIn = Trim(saRow(2))
                imError = 0
                Dim sDate As String = ModDataTestImportDate(sDateIn)
                If imError <> 0 OrElse sDateIn = "" Then
                    imError = 0
                    sMsg &= sRowText & "Invalid Column D rate change date: " & sDateIn & smFeed
                    Continue For
                End If
                sDate = ChangeToMDY(sDate)
                If modDateYYYY(sDate) < modDateYYYY(sBegin) OrElse modDateYYYY(sDate) > modDateYYYY(sMaturity) Then
                    sMsg &= sRowText & "Rate change date " & ShowAnyDate(sDate) & " must fall from Begin date " & ShowAnyDate(sBegin) & " through Maturity " & ShowAnyDate(sMaturity) & "." & smFeed
                    Continue For
                End If
                Dim sKey As String = UCase(sID) & smdot & sDate.Substring(6, 4) & sDate.Substring(0, 2)
                If alFASBLoanRateChangeNumbers.IndexOf(sKey) >= 0 Then
                    sMsg &= sRowText & "Only one rate change a month is allowed: " & ShowAnyDate(sDate) & smFeed
                    Continue For
                End If
                alFASBLoanRateChangeNumbers.Add(sKey)
                alFASBLoanRateChangeRates.Add("Rate" & smdot & sDate & smdot & Format(dRate, "#0.00000"))
            Else
                If UBound(saRow) < 5 Then
                    sMsg &= sRowText & "A renewal row needs columns B through F." & smFeed
                    Continue For
                End If
                Dim dFace As Double
                Dim dProceeds As Double
                Try
                    dFace = CDbl(Trim(saRow(1)))
                Catch
                    sMsg &= sRowText & "Invalid Column B renewal Face Value: " & saRow(1) & smFeed
                    Continue For
                End Try
                Try
                    dProceeds = CDbl(Trim(saRow(5)))
                Catch
                    sMsg &= sRowText & "Invalid Column F renewal Proceeds: " & saRow(5) & smFeed
                    Continue For
                End Try
                If dProceeds > dFace Then
                    sMsg &= sRowText & "Column F renewal Proceeds: " & saRow(5) & " exceeds Column B Face Value: " & saRow(1) & smFeed
                    Continue For
                End If
                imError = 0
                Dim sRenewDate As String = ModDataTestImportDate(Trim(saRow(2)))
                If imError <> 0 OrElse Trim(saRow(2)) = "" Then
                    imError = 0
                    sMsg &= sRowText & "Invalid Column C renewal date: " & saRow(2) & smFeed
                    Continue For
                End If
                sRenewDate = ChangeToMDY(sRenewDate)
                Dim sRenewMaturity As String = ModDataTestImportDate(Trim(saRow(3)))
                If imError <> 0 OrElse Trim(saRow(3)) = "" Then
                    imError = 0
                    sMsg &= sRowText & "Invalid Column D renewal maturity date: " & saRow(3) & smFeed
                    Continue For
                End If
                sRenewMaturity = ChangeToMDY(sRenewMaturity)
                If modDateYYYY(sRenewDate) < modDateYYYY(sBegin) Then
                    sMsg &= sRowText & "Renewal date " & ShowAnyDate(sRenewDate) & " must be later than Begin date " & ShowAnyDate(sBegin) & "." & smFeed
                    Continue For
                End If
                If modDateYYYY(sRenewMaturity) <= modDateYYYY(sRenewDate) Then
                    sMsg &= sRowText & "Renewal maturity " & ShowAnyDate(sRenewMaturity) & " must be later than the renewal date " & ShowAnyDate(sRenewDate) & "." & smFeed
                    Continue For
                End If
                dmRenewalsFaceValue += dFace
                dmRenewalsgrossProceeds += dProceeds
                If modDateYYYY(sRenewMaturity) > modDateYYYY(sFarthestMaturity) Then sFarthestMaturity = sRenewMaturity
            End If
        Next

        If sMsg = "" AndAlso modDateYYYY(sFarthestMaturity) > modDateYYYY(sMaturity) Then
            samRecord(51) = sFarthestMaturity
            Dim k As Integer = alVALREREL80MerchantMaturityDateKeys.IndexOf(sID)
            If k >= 0 Then
                alVALREREL80MerchantMaturityDateData(k) = sFarthestMaturity
            Else
                alVALREREL80MerchantMaturityDateKeys.Add(sID)
                alVALREREL80MerchantMaturityDateData.Add(sFarthestMaturity)
            End If
        End If
        Return sMsg
    End Function

    ''' <summary>
    ''' The investors' portions of the record in row sRow: columns AF to AJ (31 to 35) hold the
    ''' percent each of the five investors named on the header row owns. Each portion is kept in
    ''' dEltaLioParticipantPercentages and added as an investor entry, laid out as the record's own
    ''' entry (investor number in field 8, amounts scaled by the portion), to alVALREREL80InvestorSam,
    ''' or to alVALREREL80InvestorRenewals when bNewRecord is False. Returns "" or the error text.
    ''' </summary>
    Friend Function pfunModVALREREL84GetInvestorPortions(ByVal bNewRecord As Boolean, ByVal sRow As String, ByVal sID As String, ByVal sBegin As String, ByVal sMaturity As String, ByVal dGrossProceeds As Double, ByVal dNetCommission As Double, ByVal dManagementFee As Double, ByVal dFaceValue As Double, ByVal sSaleDate As String) As String
        Dim sMsg As String = ""
        Dim saRow() As String = Split(sRow, cmChar, -1, CompareMethod.Text)
        Dim dTotal As Double = 0
        dEltaLioParticipantPercentages = New Double(5) {}
        For m As Integer = 1 To 5
            If UBound(saRow) < 30 + m Then Exit For
            Dim sValue As String = Trim(saRow(30 + m)).Replace("%", "")
            If sValue = "" Then Continue For
            Dim dPercent As Double
            Try
                dPercent = CDbl(sValue)
            Catch
                sMsg &= "Invalid investor " & m & " portion in column " & modfunGetSSColumn(30 + m + 1) & ": " & saRow(30 + m) & smFeed
                Continue For
            End Try
            If dPercent < 0 OrElse dPercent > 100 Then
                sMsg &= "Investor " & m & " portion in column " & modfunGetSSColumn(30 + m + 1) & " must range from 0 to 100: " & saRow(30 + m) & smFeed
                Continue For
            End If
            dEltaLioParticipantPercentages(m) = dPercent / 100
            dTotal += dPercent
        Next
        If dTotal > 100 Then sMsg &= "Investor portions in columns AF to AJ add up to " & Format(dTotal, "#0.00") & "%, more than 100%." & smFeed
        If sMsg <> "" Then Return sMsg

        Dim dField27 As Double = 0
        Try
            dField27 = CDbl(samRecord(27))
        Catch
            dField27 = 0
        End Try
        For m As Integer = 1 To 5
            Dim dPart As Double = dEltaLioParticipantPercentages(m)
            If dPart = 0 Then Continue For
            Dim sEntry As String = sID
            sEntry &= cmChar & sBegin
            sEntry &= cmChar & sMaturity
            sEntry &= cmChar & Format(dField27 * dPart, "#,##0.00")
            sEntry &= cmChar & Format(dNetCommission * dPart, "#,##0.00")
            sEntry &= cmChar & Format(dManagementFee * dPart, "#,##0.00")
            sEntry &= cmChar & Format(dFaceValue * dPart, "#,##0.00")
            sEntry &= cmChar & sSaleDate
            sEntry &= cmChar & CStr(m)
            sEntry &= cmChar & Format(dPart, "#,##0.0000")
            sEntry &= cmChar & Format(dGrossProceeds * dPart, "#,##0.00")
            sEntry &= cmChar & sID
            sEntry &= cmChar & Format(dPart * 100, "#0.00")
            sEntry &= cmChar & samRecord(48)
            sEntry &= cmChar & "1"
            sEntry &= cmChar & Format(dPart, "#,##0.0000")
            If bNewRecord Then
                alVALREREL80InvestorSam.Add(sEntry)
            Else
                alVALREREL80InvestorRenewals.Add(sEntry)
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The daily schedule of a discounted purchase in samRecord: face value 2 is collected in equal
    ''' daily payments from begin date 3 through maturity 22 (or through the sale date sSaleDate,
    ''' when given, or the end of month sCalcMonth); the proceeds 27 earn the effective rate 34 on a
    ''' year of samRecord(21) days. samRecord(57) is set to the number of days. One row a day,
    ''' cmChar-delimited: 0 date, 1 payment C, 2 balance before the day B, 3 interest D, 4 principal
    ''' E = C - D, 5 payments still to collect H, 6 discount still to recognise G, 7 balance F,
    ''' 8 to 16 blank (no paydown, rate or renewal events). The last day takes what is left of
    ''' H and G. bCancel is set when the progress bar is cancelled.
    ''' </summary>
    Friend Function pfunModVALREREL84CalculateDailyInterestSchedule(ByRef bCancel As Boolean, ByVal sCalcMonth As String, ByVal sSaleDate As String) As ArrayList
        Dim alRows As New ArrayList
        bCancel = False
        Try
            Dim dtBegin As Date = modGetDate(samRecord(3), True)
            Dim dtMaturity As Date = modGetDate(samRecord(22), True)
            Dim iDays As Integer = CInt((dtMaturity - dtBegin).TotalDays)
            If iDays < 1 Then Return alRows
            samRecord(57) = CStr(iDays)

            Dim dtLast As Date = dtMaturity.AddDays(-1)
            Dim bSold As Boolean = False
            If Trim(sSaleDate) <> "" Then
                Dim dtSale As Date = modGetDate(sSaleDate, True)
                If dtSale < dtLast AndAlso dtSale >= dtBegin Then
                    dtLast = dtSale
                    bSold = True
                End If
            End If
            If Trim(sCalcMonth) <> "" Then
                Dim dtCalc As Date = modGetDate(sCalcMonth, True)
                Dim dtMonthEnd As Date = New Date(dtCalc.Year, dtCalc.Month, 1).AddMonths(1).AddDays(-1)
                If dtMonthEnd < dtLast Then dtLast = dtMonthEnd
            End If

            Dim dFace As Double = CDbl(samRecord(2))
            Dim dBalance As Double = CDbl(samRecord(27))
            Dim dRate As Double = CDbl(samRecord(34))
            Dim dYearDays As Double = 360
            Select Case Trim(samRecord(21))
                Case "365", "366" : dYearDays = CDbl(samRecord(21))
            End Select
            Dim dToCollect As Double = dFace
            Dim dToRecognise As Double = Math.Abs(dFace - dBalance)
            Dim dDailyPayment As Double = modfunFASBRound(dFace / iDays)

            Dim dt As Date = dtBegin
            Do While dt <= dtLast
                If bmCancelPBar Then
                    bCancel = True
                    Exit Do
                End If
                Dim bLastDay As Boolean = (dt = dtLast)
                Dim dBefore As Double = dBalance
                Dim dPayment As Double = dDailyPayment
                Dim dInterest As Double = modfunFASBRound(dBefore * dRate / 100 / dYearDays)
                If dPayment > dToCollect Then dPayment = dToCollect
                If dInterest > dToRecognise Then dInterest = dToRecognise
                If bLastDay Then
                    If bSold Then
                        ' The sale takes the rest of the discount; the balance is sold, not collected.
                        dInterest = dToRecognise
                    ElseIf dt = dtMaturity.AddDays(-1) Then
                        dPayment = dToCollect
                        dInterest = dToRecognise
                    End If
                End If
                Dim dPrincipal As Double = modfunFASBRound(dPayment - dInterest)
                dBalance = modfunFASBRound(dBefore - dPrincipal)
                dToCollect = modfunFASBRound(dToCollect - dPayment)
                dToRecognise = modfunFASBRound(dToRecognise - dInterest)

                Dim saRow(16) As String
                saRow(0) = ChangeDateToMDY(dt)
                saRow(1) = Format(dPayment, "#,##0.00")
                saRow(2) = Format(dBefore, "#,##0.00")
                saRow(3) = Format(dInterest, "#,##0.00")
                saRow(4) = Format(dPrincipal, "#,##0.00")
                saRow(5) = Format(dToCollect, "#,##0.00")
                saRow(6) = Format(dToRecognise, "#,##0.00")
                saRow(7) = Format(dBalance, "#,##0.00")
                For k As Integer = 8 To 16
                    saRow(k) = ""
                Next
                alRows.Add(Join(saRow, cmChar))
                dt = dt.AddDays(1)
            Loop
        Catch ex As Exception
            ModFASBConvertibleCostBasis.smRecalculatingCostBasisEIRerrormessage = "The daily schedule could not be calculated: " & ex.Message
            alRows = New ArrayList
        End Try
        Return alRows
    End Function

    ''' <summary>
    ''' The worksheet names of the Index workbook sFile, without quotes and "$", in the order the
    ''' workbook lists them. Nothing, with the reason in sError, when the file is missing or cannot
    ''' be read.
    ''' </summary>
    Friend Function pfunModVALREREL84ReadIndexSheets(ByVal sFile As String, ByRef sError As String) As ArrayList
        sError = ""
        If Not System.IO.File.Exists(sFile) Then
            sError = "The Index file was not found:" & smFeed & sFile & smFeed
            Return Nothing
        End If
        Dim sConn As String = "PROVIDER=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFile & ";Extended Properties=""Excel 8.0;IMEX=1"""
        If UCase(System.IO.Path.GetExtension(sFile)) = ".XLSX" Then
            sConn = "PROVIDER=Microsoft.ACE.OLEDB.12.0;Data Source=" & sFile & ";Extended Properties=""Excel 12.0;IMEX=1"""
        End If
        Dim alSheets As New ArrayList
        Dim cn As New JetExcel.OleDbConnection(sConn)
        Try
            cn.Open()
            Dim dt As System.Data.DataTable = cn.GetOleDbSchemaTable(JetExcel.OleDbSchemaGuid.Tables, Nothing)
            For Each dr As System.Data.DataRow In dt.Rows
                Dim sName As String = CStr(dr.Item("TABLE_NAME"))
                ' Only names with "$" are worksheets; the rest are named ranges.
                If InStr(sName, "$") = 0 Then Continue For
                sName = Trim(sName.Replace("'", "").Replace("""", "").Replace("$", ""))
                If sName <> "" AndAlso Not alSheets.Contains(sName) Then alSheets.Add(sName)
            Next
        Catch ex As Exception
            sError = "The Index file could not be read:" & smFeed & sFile & smFeed & ex.Message & smFeed
            Return Nothing
        Finally
            cn.Close()
        End Try
        Return alSheets
    End Function

End Module
