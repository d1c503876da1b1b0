Option Strict Off
Option Explicit On
''' <summary>
''' Client settings of the FASB import applications (ABQ bonds, PDQ loans and the VALREREL loan and
''' bond calculators): the client code and import table, the CHANGES lists (paydowns, rate changes,
''' par increases, balances) keyed by ID + smdot + YYYYMM, and the running totals shared by the
''' VALREREL80/82/84 screens.
''' </summary>
Module ModFASBClients

    ' Client code of the import table in use; the screens test it for client layouts (ELTALIO, DORNETEC...).
    Friend sFASBClientCode As String = ""
    ' The VALREREL menu codes of this licence, three characters each ("Dxx" demo price code first).
    Friend smVALRERELGroups As String = ""
    Friend smDisclaimerMessage As Boolean = False

    ' CHANGES lists. Numbers hold the key ID + smdot + YYYYMM; the matching Amounts/Rates entry holds
    ' either the plain value (loans) or description + smdot + MM/DD/YYYY + smdot + value (bonds).
    Friend bAllowFASBLoanPaydown As Boolean = True
    Friend alFASBLoanPaydownNumbers As New ArrayList
    Friend alFASBLoanPaydownAmounts As New ArrayList
    Friend alFASBLoanRateChangeNumbers As New ArrayList
    Friend alFASBLoanRateChangeRates As New ArrayList
    Friend alFASBLoanIncreaseNumbers As New ArrayList
    Friend alFASBLoanIncreaseAmounts As New ArrayList
    Friend alFASBLoanBalanceNumbers As New ArrayList
    Friend alFASBLoanBalanceAmounts As New ArrayList
    Friend bmCostBasisRateChangeOkay As Boolean = False
    Friend bmBondsCanHaveCHANGES As Boolean = False
    Friend alBondCHANGESerrorList As New ArrayList

    ' VALREREL80/82/84 (discounted proceeds, investors and renewals).
    Friend bmVALREREL80isVALREREL82 As Boolean = False
    Friend dVALREREL80ReconAmounts(6, 7) As Double
    Friend alVALREREL80InvestorSam As New ArrayList
    Friend alVALREREL80InvestorRenewals As New ArrayList
    Friend sVALREREL80CalendarStartMonth As String = ""
    Friend sVALREREL80CalendarEndMonth As String = ""
    Friend dVALREREL80TrackRunningOriginalAndNewDeferralFees As Double = 0
    Friend dVALREREL80TrackRunningOriginalAndNewLoanBalances As Double = 0
    Friend dVALREREL80TrackRunningOriginalAndNewProceeds As Double = 0
    Friend dTrackOriginalAndNewProceeds As Double = 0
    Friend dmImportedGrossProceeds As Double = 0
    Friend dmImportedFaceValue As Double = 0
    Friend dmRenewalsgrossProceeds As Double = 0
    Friend dmRenewalsFaceValue As Double = 0
    Friend alEltaLioFiveLoanFeeKeys As New ArrayList
    Friend alEltaLioFiveLoanFeeBalances As New ArrayList
    Friend dEltaLioParticipantPercentages(5) As Double

    ''' <summary>
    ''' The import tables of the running application, as "NAME" + cmChar + "columns" rows for the
    ''' option box on the System Menu. ABQ lists the bond tables read by ModFASBbondImportTable, PDQ
    ''' the loan tables read by ModFASB.modsubFASBUnpackImportRecord.
    ''' </summary>
    Friend Function psubFASBcurrentTables() As ArrayList
        Dim alTables As New ArrayList
        If smAPPU = "ABQ" Then
            alTables.Add("BCOMMON" & cmChar & "ID, Par, Purchase date, Maturity date, Coupon rate, Purchase amount (or price under 200), Coupon frequency")
            alTables.Add("BWELTETEC" & cmChar & "ID, Par, Purchase date, Maturity date, Coupon rate, Purchase percent, Coupon frequency (ANN, SEM, QUA)")
        Else
            alTables.Add("STANDARD" & cmChar & "ID, Payment date, Term, Income, Expense, Original amount, Rate, Payment")
            alTables.Add("STANDARD1" & cmChar & "Standard layout, loan numbers XX-XXXXXXX-0Y")
            alTables.Add("COMMON" & cmChar & "Common layout")
            alTables.Add("COMMONBALLOON" & cmChar & "Common layout, balloon loans")
            alTables.Add("AIRFORCECU" & cmChar & "Standard layout")
            alTables.Add("ALTAVIK" & cmChar & "No rate adjustment; 8 payments a year read as 26")
            alTables.Add("TORVOVIK" & cmChar & "TORVOVIK layout")
        End If
        Return alTables
    End Function

    ''' <summary>
    ''' Sets the client parameters of the chosen import table: the client code, the bond table for
    ''' ABQ (BCOMMON unless a bond table was chosen), balloon loans and rate adjustment.
    ''' </summary>
    Friend Sub psubFASBGetClientParameters()
        If smAPPU = "ABQ" Then
            Select Case UCase(sFASBImportTableName)
                Case "BCOMMON", "BWELTETEC"
                Case Else
                    sFASBImportTableName = "BCOMMON"
            End Select
        End If
        sFASBClientCode = UCase(sFASBImportTableName)
        bFASBisBalloon = (sFASBClientCode = "COMMONBALLOON")
        bFASBAllowLoanRateAdjustment = (sFASBClientCode <> "ALTAVIK")
    End Sub

    ''' <summary>
    ''' Adds one loan CHANGE to the lists, keyed UCase(ID) + smdot + YYYYMM of sDate: "P" paydown
    ''' amount (two paydowns in one month are added together), "R" new rate, "PC" forced payment
    ''' change, "B" balance. A later rate, payment or balance for the same month replaces the earlier.
    ''' </summary>
    Friend Sub modsubFASBChangesIntoArray(ByVal sType As String, ByVal sLoanNumber As String, ByVal sDate As String, ByVal sValue As String)
        Dim sKey As String = UCase(Trim(sLoanNumber)) & smdot & modDateYYMM(sDate)
        Dim i As Integer
        Select Case UCase(sType)
            Case "P"
                i = alFASBLoanPaydownNumbers.IndexOf(sKey)
                If i >= 0 Then
                    alFASBLoanPaydownAmounts(i) = Format(CDbl(alFASBLoanPaydownAmounts(i)) + CDbl(sValue), "#0.00")
                Else
                    alFASBLoanPaydownNumbers.Add(sKey)
                    alFASBLoanPaydownAmounts.Add(Format(CDbl(sValue), "#0.00"))
                End If
            Case "R"
                i = alFASBLoanRateChangeNumbers.IndexOf(sKey)
                If i >= 0 Then
                    alFASBLoanRateChangeRates(i) = Format(CDbl(sValue), "#0.00000")
                Else
                    alFASBLoanRateChangeNumbers.Add(sKey)
                    alFASBLoanRateChangeRates.Add(Format(CDbl(sValue), "#0.00000"))
                End If
            Case "PC"
                i = alFASBPaymentChangeNumbers.IndexOf(sKey)
                If i >= 0 Then
                    alFASBPaymentChangeAmounts(i) = Format(CDbl(sValue), "#0.00")
                Else
                    alFASBPaymentChangeNumbers.Add(sKey)
                    alFASBPaymentChangeAmounts.Add(Format(CDbl(sValue), "#0.00"))
                End If
            Case "B"
                i = alFASBLoanBalanceNumbers.IndexOf(sKey)
                If i >= 0 Then
                    alFASBLoanBalanceAmounts(i) = Format(CDbl(sValue), "#0.00")
                Else
                    alFASBLoanBalanceNumbers.Add(sKey)
                    alFASBLoanBalanceAmounts.Add(Format(CDbl(sValue), "#0.00"))
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Reads the "#" rows that follow row iRow of alRows (column A "#", B amount, C date) into the
    ''' bond paydown lists for the bond in samRecord(30): key ID + smdot + YYYYMM, entry
    ''' "Paydown" + smdot + MM/DD/YYYY + smdot + amount. Returns "" or the error text.
    ''' </summary>
    Friend Function modfunFASBChangesIntoBondArray(ByVal sType As String, ByVal iRow As Integer, ByVal alRows As ArrayList) As String
        Return pfunBondChanges(sType, iRow, alRows)
    End Function

    ''' <summary>
    ''' As modfunFASBChangesIntoBondArray for rate changes: column D date (column C when D is blank),
    ''' column E new rate, into alFASBLoanRateChangeNumbers/Rates.
    ''' </summary>
    Friend Function modfunFASBChangesIntoBondArrayRates(ByVal sType As String, ByVal iRow As Integer, ByVal alRows As ArrayList) As String
        Return pfunBondChanges(sType, iRow, alRows)
    End Function

    Private Function pfunBondChanges(ByVal sType As String, ByVal iRow As Integer, ByVal alRows As ArrayList) As String
        Dim sMsg As String = ""
        Dim sID As String = Trim(samRecord(30))
        If sID.EndsWith("*") Then sID = sID.Substring(0, sID.Length - 1)
        For i As Integer = iRow + 1 To alRows.Count - 1
            Dim saRow() As String = Split(CStr(alRows(i)), cmChar)
            If Trim(saRow(0)) <> "#" Then Exit For
            If UCase(sType) = "P" Then
                If UBound(saRow) < 2 OrElse Trim(saRow(1)) = "" Then Continue For
                Dim dAmount As Double
                Try
                    dAmount = CDbl(saRow(1))
                Catch
                    sMsg &= "# Invalid Column B paydown amount: " & saRow(1) & smFeed
                    Continue For
                End Try
                Dim sDate As String = ModDataTestImportDate(saRow(2))
                If imError <> 0 OrElse Trim(saRow(2)) = "" Then
                    imError = 0
                    sMsg &= "# Invalid Column C paydown date: " & saRow(2) & smFeed
                    Continue For
                End If
                If dAmount <= 0 OrElse dAmount > CDbl(samRecord(2)) Then
                    sMsg &= "# Paydown " & saRow(1) & " must be above zero and not above par " & samRecord(2) & smFeed
                    Continue For
                End If
                Dim sKey As String = sID & smdot & sDate.Substring(6, 4) & sDate.Substring(0, 2)
                If alFASBLoanPaydownNumbers.IndexOf(sKey) >= 0 Then
                    sMsg &= "# Only one paydown a month is allowed: " & sDate & smFeed
                    Continue For
                End If
                alFASBLoanPaydownNumbers.Add(sKey)
                alFASBLoanPaydownAmounts.Add("Paydown" & smdot & sDate & smdot & Format(dAmount, "#0.00"))
            Else
                If UBound(saRow) < 4 OrElse Trim(saRow(4)) = "" Then Continue For
                Dim dRate As Double
                Try
                    dRate = CDbl(saRow(4))
                Catch
                    sMsg &= "# Invalid Column E new rate: " & saRow(4) & smFeed
                    Continue For
                End Try
                If dRate < 0 OrElse dRate >= 100 Then
                    sMsg &= "# Invalid Column E new rate: " & saRow(4) & smFeed
                    Continue For
                End If
                Dim sDateIn As String = saRow(3)
                If Trim(sDateIn) = "" Then sDateIn = saRow(2)
                Dim sDate As String = ModDataTestImportDate(sDateIn)
                If imError <> 0 OrElse Trim(sDateIn) = "" Then
                    imError = 0
                    sMsg &= "# Invalid Column D rate change date: " & sDateIn & smFeed
                    Continue For
                End If
                Dim sKey As String = sID & smdot & sDate.Substring(6, 4) & sDate.Substring(0, 2)
                If alFASBLoanRateChangeNumbers.IndexOf(sKey) >= 0 Then
                    sMsg &= "# Only one rate change a month is allowed: " & sDate & smFeed
                    Continue For
                End If
                alFASBLoanRateChangeNumbers.Add(sKey)
                alFASBLoanRateChangeRates.Add("Rate" & smdot & sDate & smdot & Format(dRate, "#0.00000"))
            End If
        Next
        Return sMsg
    End Function

    ' Client check of an import row of the DORNETEC table, given column J as the loan import leaves
    ' it (an "SL" row arrives as "0"). Column J is the balloon term, blank or a number of months as
    ' the import reads it; a row whose column J is neither is refused with the import's message.
    Friend Function modfunFASBClientsDORNETEC(ByVal sbad As String, ByVal sColumnJ As String) As Boolean
        If Trim(sColumnJ) = "" OrElse IsNumeric(Trim(sColumnJ)) Then Return True
        alFASBErrors.Add(sbad & "Invalid Balloon Term: " & sColumnJ)
        Return False
    End Function

End Module
