' Validates one pasted bond row and turns it into a packed record. The row and its settings are
' loaded into the shared samRecord array and the box fields, and pfuntesttextboxes checks them.
' The function then builds one change slot per month, from the begin date through the latest
' maturity found in pasted rows from index 3 on. It merges those rows' change values into the
' slots, serializes the slots into samRecord(35), and runs the rate and principal-reduction
' helpers. A record is appended to almRecords only when sError stays empty at every stage. Option
' Compare Text makes the string comparisons below case-insensitive.
Option Compare Text

Partial Public Class FormVALREREL59
    Inherits MasterForm

    ''' <summary>
    ''' Returns True only when a record was added. idorow is the zero-based row index, and messages
    ''' show it as idorow + 1. Errors go to sRTB2 and the error count only when idorow is above
    ''' zero.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(idorow As Integer, sRowdata As String) As Boolean
        Dim blOK As Boolean = False
        Dim blOK2 As Boolean = False
        Dim sError As String = ""
        Dim r As Integer = 0
        Dim DegenBonds As Boolean = False
        Dim changeBoxesAreGood As Boolean = False
        Dim useYield As Boolean = True
        ' Starts as the pasted row's title, e.g. idorow 4 gives "Row: 5". The serialization loop
        ' later replaces it with the title stored in each month's change entry.
        Dim sWarning As String = "Row: " & CStr(idorow + 1)

        Try
            Dim arr = Split(sRowdata, cmChar)
            ' A row needs at least seven comma-split fields (UBound 6). A shorter row records an
            ' error and jumps to L6, skipping all the work below.
            If UBound(arr) < 6 Then
                sError += "Insufficient number of columns copied." & smFeed
                GoTo L6
            End If
            ' A blank column C leaves sError empty, so the row is skipped silently: it returns
            ' False and writes no error text.
            If Trim(arr(2)) = "" Then
                GoTo L6
            End If
            Dim dCurrentBookTotal As Double = 0
            Dim dCurrentAmortizedCost As Double = 0
            Dim DaysInYear As Double = 360
            Dim dEIRFromRecord As Double
            Dim r1 As Integer
            Dim rateChangeIndex As Double = 0.0
            Dim pdCouponVar As Double = 0.0
            Dim alwaysBulletCheck As Boolean
            'blank all current values
            For iRowChanging = 0 To UBound(dChanges)
                dChanges(iRowChanging) = 0
            Next
            'put control number first
            If Trim(arr(0)) = "" Then
                ' The control-number fallback uses the zero-based idorow, so idorow 4 stores "Row
                ' 4" here while messages say "Row: 5".
                samRecord(30) = "Row " & CStr(idorow)
            Else
                samRecord(30) = Trim(arr(0))
            End If
            samRecord(12) = CStr(idorow)  'ROWNUMBER
            dCurrentBookTotal = 0
            dCurrentAmortizedCost = 0
            ' Resets every record field to its empty or zero default so nothing carries over from
            ' the previously processed row. samRecord(18) is assigned twice, and the later value
            ' "Pasted" is the one kept.
            samRecord(1) = "0.00000"
            samRecord(2) = "0.00"
            samRecord(6) = "N"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            samRecord(18) = ""
            samRecord(19) = ""
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""
            samRecord(18) = "Pasted"
            samRecord(20) = "12"
            samRecord(21) = "360"
            samRecord(23) = ""
            'MONTHEND Begin
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = "0.00"
            samRecord(32) = ""
            samRecord(33) = "0.00000"
            samRecord(34) = "0.00"
            samRecord(35) = ""
            samRecord(36) = ""
            samRecord(37) = "0.00"
            samRecord(38) = "0.00"
            samRecord(39) = ""
            samRecord(40) = ""
            samRecord(41) = "0.00000"
            samRecord(42) = "0.00"
            samRecord(43) = ""
            samRecord(44) = ""
            samRecord(45) = "0.00000"
            samRecord(46) = "0.00000"
            samRecord(47) = "0.00"
            samRecord(48) = "0.00"
            samRecord(49) = "0.00"
            samRecord(50) = "0.00"
            samRecord(51) = "0.00"
            samRecord(52) = "0.00"
            samRecord(53) = "0.00"
            samRecord(54) = "0.00"
            samRecord(55) = "0.00"
            samRecord(56) = "0.00"
            'MONTHEND end
            'clear all Bond fields
            sPrincipalBox = ""
            sNoteRateBox = ""
            sPurchaseDateBox = ""
            sMatDateBox = ""
            sPurchasePricebox = ""

            ' Fields map by position: 1 principal, 2 purchase date, 3 maturity, 4 note rate, 5
            ' purchase price. A percent sign is stripped from the rate and price, e.g. "5.25%"
            ' becomes "5.25".
            sPrincipalBox = Trim(arr(1))
            sPurchaseDateBox = arr(2)
            sMatDateBox = arr(3)
            sNoteRateBox = Trim(arr(4).Replace("%", ""))
            sPurchasePricebox = Trim(arr(5).Replace("%", ""))
            DaysInYear = 360
            ' A non-numeric day count throws on conversion and falls back to 360, and a zero also
            ' becomes 360.
            Try
                If UBound(arr) > 5 Then
                    DaysInYear = arr(6)
                    If DaysInYear = 0 Then DaysInYear = 360
                End If
            Catch
                DaysInYear = 360
            End Try
            ' Only 360, 365 and 366 are stored. Any other value, e.g. 364, is stored as "360".
            Select Case DaysInYear
                Case 360, 365, 366
                    samRecord(21) = Format(DaysInYear, "#0")
                Case Else
                    samRecord(21) = "360"
            End Select
            ' Returns accumulated error text, and an empty string means the box values passed.
            ' samRecord(3) and samRecord(22) are read only after this call.
            sError = pfuntesttextboxes(True, True)
            ' Sentinel value; it is replaced from samRecord(16) only when the rate stage succeeds.
            dEIRFromRecord = -9882
            r1 = 0
            rateChangeIndex = 0
            ' The final maturity starts at the record's maturity and is pushed out by any later
            ' column D date in the change rows, so the month range covers every requested
            ' extension.
            sFinalMatDate = samRecord(22)
            If sError = "" Then
                Dim dt1 As DateTime
                Dim sEIR As String
                If alPastedArray.Count > 3 Then
                    ' Change rows start at index 3 of alPastedArray. A failure on any single row
                    ' is swallowed, so that row just does not extend the range.
                    For r = 3 To alPastedArray.Count - 1
                        Try
                            Dim sa = Split(alPastedArray(r), cmChar)
                            If UBound(sa) > 2 Then
                                If Trim(sa(3)) <> "" Then
                                    ' imError is a shared flag. It is cleared before the
                                    ' conversion and tested after it, so a column D date counts
                                    ' only when the call leaves the flag at zero. It is cleared
                                    ' again afterwards so the next row starts clean.
                                    imError = 0
                                    Dim sTestDate = ModDataTestImportDate(sa(3))
                                    If imError = 0 Then
                                        If modDateYYYY(sFinalMatDate) < modDateYYYY(sTestDate) Then
                                            sFinalMatDate = sTestDate
                                        End If
                                    End If
                                    imError = 0
                                End If
                            End If
                        Catch
                        End Try
                    Next
                End If
                imError = 0
                sStartDate = samRecord(3)
                ' Combines the month text from modFunGetAlphaMonth with the start date from index
                ' 6 onward. A start date shorter than seven characters throws into the outer
                ' Catch.
                sStartDateShort = modFunGetAlphaMonth(sStartDate) & sStartDate.Substring(6)
                alChangesArrayKey = New ArrayList
                alchangesArrayData = New ArrayList
                iMonthsToCheckForNewValues = 0
                dt1 = modGetDate(samRecord(3), True)
                ' Adds one key per month from the begin month through the final maturity month
                ' inclusive. For example, March of one year through May of the next gives 15 keys,
                ' and iMonthsToCheckForNewValues ends at 15. Each data entry starts as six
                ' "\"-separated fields: "0", "", "0", the smdiamond day placeholder, "0" and
                ' "Row".
                While modDateYYMM(ChangeDateToMDY(dt1)) <= modDateYYMM(sFinalMatDate)
                    alChangesArrayKey.Add(modDateYYMM(ChangeDateToMDY(dt1)))
                    alchangesArrayData.Add("0\\0\" & smdiamond & "\0\Row")
                    dt1 = modAddTime(dt1, 1, 1) 'add 1 month
                    iMonthsToCheckForNewValues += 1
                End While
                aldays = New ArrayList
                ' aldays is built for the same start date and month count. It is later passed to
                ' the principal-reduction step, which needs it to match the change slots.
                aldays = modfunFASBBondCreateALdays(sStartDate, iMonthsToCheckForNewValues)

                'begin new EIR test
                dEIR = modfunFASBBondCalculateRate()
                ' A result below -9999 is treated as a failed calculation, and the row ends at L6
                ' with the error.
                If dEIR < -9999 Then
                    sError += "IRR Effective Interest Rate could not be calculated based on imported data." & smFeed
                    GoTo L6
                End If
                samRecord(16) = Format(dEIR, "#0.00000")
                'end of new EIR test
                sEIR = ""

                If sError = "" Then
                    ' Converts the stored text fields to numbers for the book-total and
                    ' amortized-cost arithmetic below.
                    dCurrentBookTotal = CDbl(samRecord(2))
                    dCurrentAmortizedCost = CDbl(samRecord(29))
                    ' Copies the current values into fields 42 to 49. The error branch later
                    ' restores fields 25, 29, 34 and 38 from samRecord(48) and samRecord(31).
                    samRecord(42) = samRecord(2)
                    samRecord(43) = samRecord(3)
                    samRecord(44) = samRecord(22)
                    samRecord(45) = samRecord(1)
                    samRecord(46) = samRecord(16)
                    samRecord(47) = samRecord(27)
                    samRecord(48) = samRecord(8)
                    samRecord(49) = samRecord(29)

                    ' The boxes are refilled from the record, and useYield is set False. That
                    ' choice sends the final stage into the rate-recalculation branch rather than
                    ' the payment-stream branch.
                    sPrincipalBox = samRecord(2)
                    sMatDateBox = samRecord(22)
                    sNoteRateBox = samRecord(1)
                    sPurchaseDateBox = samRecord(3)
                    changeBoxesAreGood = False
                    useYield = False

                    dEIRFromRecord = CDbl(samRecord(16))
                    samRecord(41) = Format(dEIRFromRecord, "#0.00000")
                    ' rateChangeIndex is zeroed before each format, so fields 50 to 55 all hold
                    ' "0.00". r1 ends at 16 here and is reset before its later uses.
                    r1 = 14
                    rateChangeIndex = 0
                    samRecord(50) = Format(rateChangeIndex, "#,##0.00")
                    samRecord(52) = samRecord(50)
                    r1 += 1
                    rateChangeIndex = 0
                    samRecord(51) = Format(rateChangeIndex, "#,##0.00")
                    samRecord(53) = samRecord(51)
                    r1 += 1
                    rateChangeIndex = 0
                    samRecord(54) = Format(rateChangeIndex, "#,##0.00")
                    samRecord(55) = samRecord(54)
                    samRecord(34) = samRecord(29)

                    sPurchasePricebox = samRecord(34)
                    ' sEIR was set to "" just above and is not changed, so this add branch runs
                    ' whenever sError is still empty.
                    If sEIR = "" Then
                        If sError = "" Then
                            'begin add
                            samRecord(31) = samRecord(2)
                            samRecord(32) = samRecord(22)
                            samRecord(33) = samRecord(1)
                            samRecord(34) = samRecord(29)
                            ' Field 31 was just copied from field 2 and field 34 from field 29.
                            ' Both differences therefore come out to zero, e.g. 100000 - 100000,
                            ' and fields 37 and 38 store "0.00". The sign flip matters only for a
                            ' negative difference.
                            dCurrentBookTotal -= samRecord(31)
                            dCurrentAmortizedCost -= samRecord(34)
                            If dCurrentAmortizedCost < 0 Then dCurrentAmortizedCost *= -1
                            samRecord(37) = Format(dCurrentBookTotal, "#,##0.00")
                            samRecord(38) = Format(dCurrentAmortizedCost, "#,##0.00")
                            'end add
                        End If
                    Else
                        sError = sError & sEIR
                    End If

                End If
            End If

            samRecord(35) = ""
            ' Runs even after an earlier error, in which case field 31 still holds the default
            ' "0.00". Each month's paydown is subtracted from this value during serialization.
            pdCouponVar = samRecord(31)
            DegenBonds = False
            alwaysBulletCheck = True

            'begin changemonths
            If alwaysBulletCheck Then
                Try
                    If alPastedArray.Count > 3 Then
                        ' The inner While runs at most once per pasted row because tempWhoknows
                        ' goes from 1 to 2. Each Exit While inside it therefore means "skip this
                        ' row".
                        For r = 3 To alPastedArray.Count - 1
                            Dim tempWhoknows As Integer = 1
                            tempWhoknows = 1
                            While tempWhoknows <= 1
                                Dim errTitle = "Row: " & CStr(r + 1)
                                Dim dateString As String
                                Dim sRowRowdata = Split(alPastedArray(r), cmChar)
                                ' A row with three or fewer fields carries no change data.
                                If UBound(sRowRowdata) <= 1 Then
                                    Exit While
                                End If
                                'reduce the amount of data going into the array
                                For sRowEachValue = 0 To UBound(sRowRowdata)
                                    If Trim(sRowRowdata(sRowEachValue)) <> "" Then
                                        sRowRowdata(sRowEachValue) = sRowRowdata(sRowEachValue).Replace("%", "").Replace("$", "")
                                    End If
                                Next
                                dateString = Trim(sRowRowdata(2))
                                If dateString = "" Then
                                    Exit While
                                End If
                                imError = 0
                                dateString = ModDataTestImportDate(dateString)
                                ' The range checks run before the imError test. The messages
                                ' therefore mention an invalid date, because an unparseable value
                                ' can fail here first.
                                If modDateYYYY(dateString) < modDateYYYY(samRecord(3)) Then
                                    sError = sError & errTitle & "  Column " & ChrW(AscW("C")) & " Change value of " & sRowRowdata(2) & _
                                        " is earlier than Begin date or an invalid date." & smFeed
                                    Exit While
                                End If
                                If modDateYYYY(dateString) > modDateYYYY(sFinalMatDate) Then
                                    sError = sError & errTitle & "  Column " & ChrW(AscW("C")) & " Change value of " & sRowRowdata(2) & _
                                        " is greater than most distant Maturity date or an invalid date." & smFeed
                                    Exit While
                                End If
                                If imError Then
                                    imError = 0
                                    sError = sError & errTitle & "  Invalid column C Change date = " & sRowRowdata(2) & smFeed
                                    Exit While
                                End If
                                'create changing arrays using ("C")
                                Dim changeMonthofRow = modDateYYMM(dateString)
                                Dim alChangesKeyIndex = alChangesArrayKey.IndexOf(changeMonthofRow)
                                If alChangesKeyIndex >= 0 Then
                                    Dim chngArr = Split(CStr(alchangesArrayData(alChangesKeyIndex)), "\")

                                    'creates array 1 paydown amount
                                    Dim chngArr1value As String = "0"
                                    If UBound(sRowRowdata) > 3 Then
                                        If Trim(sRowRowdata(4)) <> "" Then
                                            chngArr1value = sRowRowdata(4)
                                            dChanges(3) += 1 'this tells the changereport count that this field has produced results
                                        End If
                                    End If

                                    'creates array 2 maturity date
                                    Dim chngArr2value As String = ""
                                    If Trim(chngArr(1)) <> "" Then
                                        chngArr2value = chngArr(1)
                                    End If
                                    If UBound(sRowRowdata) > 2 Then
                                        If Trim(sRowRowdata(3)) <> "" Then
                                            chngArr2value = sRowRowdata(3)
                                            imError = 0
                                            Dim chkDate = modTestDateFast(chngArr2value)
                                            If imError Then
                                                imError = 0
                                            Else
                                                If modDateYYMM(chkDate) < modDateYYMM(dateString) Then
                                                    sError = sError & errTitle & "  Invalid column D New Maturity of" & sRowRowdata(3) & ". Can't be earlier than Change month." & smFeed
                                                Else
                                                    dChanges(4) += 1
                                                End If
                                            End If
                                        End If
                                    End If
                                    'creates array 4 other fees
                                    Dim chngArr4value As String = "0"
                                    Dim chngArr4ValTemp As Double = 0.0
                                    ' Column F fees add to the month's existing fee field, e.g.
                                    ' 100 then 50 gives "150.00". A non-numeric column F throws
                                    ' from CType into the outer Catch, which abandons all
                                    ' remaining change rows.
                                    If UBound(sRowRowdata) > 4 Then
                                        If Trim(sRowRowdata(5)) <> "" Then
                                            chngArr4value = sRowRowdata(5)
                                            chngArr4ValTemp = CType(chngArr4value, Double)
                                            dChanges(5) += 1 'this tells the changereport count that this field has produced results
                                        End If
                                    End If
                                    Try
                                        If Trim(chngArr(2)) <> "" Then
                                            chngArr4ValTemp += chngArr(2)
                                        End If
                                    Catch
                                    End Try
                                    If chngArr4ValTemp <> 0 Then
                                        chngArr4value = Format(chngArr4ValTemp, "#,##0.00")
                                    Else
                                        chngArr4value = "0"
                                    End If

                                    'creates array 5 paydown dBalance
                                    Dim chngArr5value As String = "0"
                                    Dim chngArr5ValTemp As Double = 0.0
                                    Try
                                        ' Column B is counted and summed into dChanges(1) and
                                        ' dChanges(2) only when it converts. A bad value becomes 0
                                        ' without being counted, and the result is then added to
                                        ' the month's existing balance field.
                                        If Trim(sRowRowdata(1)) <> "" Then
                                            chngArr5ValTemp = (sRowRowdata(1))
                                            dChanges(1) += 1
                                            dChanges(2) += chngArr5ValTemp
                                        End If
                                    Catch
                                        chngArr5ValTemp = 0
                                    End Try
                                    Try
                                        If Trim(chngArr(4)) <> "" Then
                                            chngArr5ValTemp += chngArr(4)
                                        End If
                                    Catch
                                    End Try
                                    If chngArr5ValTemp <> 0 Then
                                        chngArr5value = Format(chngArr5ValTemp, "#,##0.00")
                                    Else
                                        chngArr5value = "0"
                                    End If
                                    'creates array 7 paydown day
                                    Dim chngArr7value As String = chngArr(3)
                                    If chngArr7value = smdiamond Then
                                        Try
                                            chngArr7value = dateString.Substring(3, 2)
                                            chngArr7value = Format(CInt(chngArr7value), "#0")
                                        Catch
                                            chngArr7value = chngArr(3)
                                            sError = sError & errTitle & "  Invalid column C Change date = " & sRowRowdata(2) & smFeed
                                            Exit While
                                        End Try
                                    End If
                                    ' Writes the six fields back in the fixed order that
                                    ' serialization reads by position. The last field records
                                    ' which pasted row last touched the month.
                                    alchangesArrayData(alChangesKeyIndex) = chngArr1value & "\" & chngArr2value & "\" & chngArr4value & "\" & chngArr7value & "\" & chngArr5value & "\" & errTitle
                                Else
                                    sError = sError & errTitle & "  Invalid column " & ChrW(AscW("C")) & " Change date of " & sRowRowdata(2) & " outside of system date range based on Begin and Maturity dates." & smFeed
                                End If
                                tempWhoknows += 1
                            End While
                        Next
                    End If
                Catch
                    ' Any exception in the change pass ends it, and rows after the failing one are
                    ' not examined.
                    sError = sError & "Error:  Unable to establish Changes data." & smFeed
                End Try

                ' Serialization runs only when every change row was accepted. Otherwise the Else
                ' restores the snapshot values.
                If sError = "" Then
                    If iMonthsToCheckForNewValues > 0 Then
                        Dim sChangeArray() As String = Nothing
                        For r = 0 To (iMonthsToCheckForNewValues - 1)
                            If sError <> "" Then Exit For
                            ' Defaults for one month: rate "0", no maturity, fees "0", day "1",
                            ' paydown "0".
                            Dim sThisRow(4) As String
                            sThisRow(0) = "0"
                            sThisRow(1) = ""
                            sThisRow(2) = "0"
                            sThisRow(3) = "1"
                            sThisRow(4) = "0"
                            Try
                                sChangeArray = Split(CStr(alchangesArrayData(r)), "\")
                            Catch
                            End Try
                            Dim iUbMonth = UBound(sChangeArray)
                            If iUbMonth >= 4 Then
                                ' A day field still holding smdiamond means no pasted row touched
                                ' the month. Forcing iUbMonth to 0 makes the month emit the
                                ' defaults.
                                If Trim(sChangeArray(3)) = CStr(smdiamond) Then
                                    iUbMonth = 0
                                    sChangeArray(3) = "0"
                                End If
                            End If
                            If iUbMonth < 4 Then
                                sThisRow(0) = "0"
                                sThisRow(1) = ""
                                sThisRow(2) = "0"
                                sThisRow(3) = "1"
                                sThisRow(4) = "0"
                            Else
                                sWarning = sChangeArray(5)
                                r1 = 0
                                Dim sTempstring As String = sChangeArray(r1)
                                sTempstring = sTempstring.Replace("%", "").Replace("$", "")
                                If Trim(sTempstring) <> "" Then
                                    ' The exact text "0.00000" is kept as it is. Any other number
                                    ' is stored with five decimals, e.g. "4.5" becomes "4.50000",
                                    ' and a value of zero is stored as "0".
                                    If sTempstring = "0.00000" Then
                                        sThisRow(0) = sTempstring
                                        rateChangeIndex = CType(sTempstring, Double)
                                    Else
                                        Try
                                            rateChangeIndex = CType(sTempstring, Double)
                                            If rateChangeIndex = 0 Then
                                                sThisRow(0) = "0"
                                            Else
                                                sThisRow(0) = Format(rateChangeIndex, "#0.00000")
                                            End If
                                        Catch
                                            sError = sError & sWarning & "  Invalid column E rate change of " & sChangeArray(r1) & smFeed
                                            rateChangeIndex = 0
                                        End Try
                                    End If
                                Else
                                    sThisRow(0) = "0"
                                End If

                                'maturity date
                                r1 += 1
                                sTempstring = sChangeArray(r1)
                                sTempstring = sTempstring.Replace("%", "").Replace("$", "")
                                If Trim(sTempstring) <> "" Then
                                    Try
                                        imError = 0
                                        ' The date is converted and normalized with ChangeToMDY. A
                                        ' date whose year value is earlier than the begin date is
                                        ' rejected and blanked.
                                        sThisRow(1) = modTestDateFast(sTempstring)
                                        If imError Then
                                            'fails to convert to date
                                            sError = sError & sWarning & "  Invalid column D maturity date change of " & sChangeArray(r1) & smFeed
                                            rateChangeIndex = 0
                                            sThisRow(1) = ""
                                            imError = 0
                                        Else
                                            sThisRow(1) = ChangeToMDY(sThisRow(1))
                                            If modDateYYYY(sThisRow(1)) < modDateYYYY(samRecord(3)) Then
                                                sError = sError & sWarning & "  column D maturity date change can not be earlier than column B begin date." & smFeed
                                                rateChangeIndex = 0
                                                sThisRow(1) = ""
                                            End If
                                        End If
                                        imError = 0
                                    Catch
                                        rateChangeIndex = 0
                                        sThisRow(1) = ""
                                    End Try
                                Else
                                    sThisRow(1) = ""
                                End If

                                'additional fees
                                r1 += 1
                                sTempstring = sChangeArray(r1)
                                sTempstring = sTempstring.Replace("%", "").Replace("$", "")
                                If Trim(sTempstring) <> "" Then
                                    Try
                                        rateChangeIndex = CType(sTempstring, Double)
                                        sThisRow(2) = Format(rateChangeIndex, "#,##0.00")
                                    Catch
                                        sError = sError & sWarning & "  Invalid column F additional fees of " & sChangeArray(r1) & smFeed
                                        rateChangeIndex = 0
                                    End Try
                                Else
                                    sThisRow(2) = "0"
                                End If

                                'day of month
                                r1 += 1
                                sTempstring = sChangeArray(r1)
                                sTempstring = sTempstring.Replace("%", "").Replace("$", "")
                                If Trim(sTempstring) <> "" Then
                                    Dim tempInt1 As Integer = 0
                                    Try
                                        tempInt1 = CType(sTempstring, Integer)
                                        If tempInt1 < 2 Then tempInt1 = 1
                                        If tempInt1 < 0 Or tempInt1 > 31 Then
                                            If tempInt1 < 0 Then
                                                sError += "Negative"
                                            Else
                                                sError += "Too many"
                                            End If
                                            sError = sError & sWarning & " column " & ChrW(AscW("C")) & " Action paydown day of " & sChangeArray(r1) & smFeed
                                        Else
                                            sThisRow(3) = tempInt1
                                        End If
                                    Catch
                                        sError = sError & sWarning & " column " & ChrW(AscW("C")) & " Action paydown day of " & sChangeArray(r1) & smFeed
                                    End Try
                                Else
                                    sThisRow(3) = "1"
                                End If

                                'paydown amount
                                r1 += 1
                                sTempstring = sChangeArray(r1)
                                sTempstring = sTempstring.Replace("%", "").Replace("$", "")
                                If Trim(sTempstring) <> "" Then
                                    Try
                                        rateChangeIndex = CType(sTempstring, Double)
                                        sThisRow(4) = Format(rateChangeIndex, "#,##0.00")
                                        pdCouponVar -= rateChangeIndex
                                    Catch
                                        sError = sError & sWarning & " Invalid column B Paydown amount of " & sChangeArray(r1) & smFeed
                                        rateChangeIndex = 0
                                    End Try
                                Else
                                    sThisRow(4) = "0"
                                End If
                            End If
                            ' Each month adds its five fields joined by "\" and then smdot, so
                            ' samRecord(35) holds one segment per month in key order. The loop
                            ' stops at the first month that adds an error.
                            samRecord(35) &= Join(sThisRow, "\") & smdot
                        Next r
                    End If
                Else
                    ' After a change error, fields 25, 29, 34 and 38 are reset from the snapshot
                    ' values in fields 48 and 31.
                    samRecord(24) = "0.00"
                    samRecord(25) = samRecord(48)
                    samRecord(26) = "0.00"
                    samRecord(29) = samRecord(31)
                    samRecord(38) = samRecord(48)
                    samRecord(34) = samRecord(29)
                End If

                'redundant scramble
                If alwaysBulletCheck Then
                    ' Repeats the same reset when DegenBonds is set.
                    If DegenBonds Then
                        samRecord(24) = "0.00"
                        samRecord(25) = samRecord(48)
                        samRecord(26) = "0.00"
                        samRecord(29) = samRecord(31)
                        samRecord(38) = samRecord(48)
                        samRecord(34) = samRecord(29)
                    End If
                End If
                'End redundant
            End If
            ' The final stage, from rate recalculation through packing, runs only while no error
            ' has been recorded.
            If sError = "" Then

                If Not DegenBonds Then

                    If Not useYield Then
                        ' Recalculates the rate only when field 26 converts to a nonzero number.
                        ' Before that, the begin date moves forward to sStartDate when it is
                        ' earlier and field 38 is nonzero.
                        If Not changeBoxesAreGood AndAlso samRecord(26) <> 0 Then
                            If modDateYYMM(samRecord(3)) < modDateYYMM(sStartDate) Then
                                If samRecord(38) <> 0 Then
                                    samRecord(3) = sStartDate
                                End If
                            End If
                            dEIR = modfunFASBBondCalculateRate()
                            If dEIR < -9999 Then
                                sError &= "EIR Effective Interest Rate could not be calculated using Column J."
                            Else
                                samRecord(16) = Format(dEIR, "#0.00000")
                            End If
                        End If
                    Else
                        Dim alp2 As New ArrayList
                        alp2 = modfunFASBBondPaymentStream(useYield, sMonthPriorToStart, "")
                        samRecord(34) = samRecord(29)
                        samRecord(18) = "Calculated"
                        samRecord(38) = samRecord(25)
                        ' Sums column 2 of each payment-stream line into field 50 and column 4
                        ' into field 51, starting from the "0.00" set earlier.
                        If alp2.Count > 0 Then
                            For r1 = 0 To alp2.Count - 1
                                Dim l11 = Split(CStr(alp2(r1)), cmChar)
                                samRecord(50) = Format(CDbl(samRecord(50)) + CDbl(l11(2)), "#,##0.00")
                                samRecord(51) = Format(CDbl(samRecord(51)) + CDbl(l11(4)), "#,##0.00")
                            Next
                        End If
                    End If
                End If
                ' Field 41 mirrors the final rate, whether or not it was recalculated.
                samRecord(41) = samRecord(16)

                If sError = "" Then

                    If Not DegenBonds Then
                        ' samRecord(39) receives samRecord(3) whichever way the year comparison
                        ' goes.
                        If modDateYYYY(samRecord(3)) < modDateYYYY(sScheduleBeginDate) Then
                            samRecord(39) = samRecord(3)
                        Else
                            samRecord(39) = samRecord(3)
                        End If

                        iCalculateForwardMonths = iMonthsToCheckForNewValues 'This is needed for indexing the screen
                        ' sStartDate is reloaded because the begin date may have been moved above.
                        ' The principal-reduction call returns error text, which is appended to
                        ' sError.
                        sStartDate = samRecord(3)

                        sError &= modfunFASBBondPrincipalReductions(sStartDate, iMonthsToCheckForNewValues, aldays, idorow)
                    Else
                        samRecord(39) = ""
                        If alwaysBulletCheck Then
                            sError &= modfunFASBBondPrincipalReductions(sStartDate, iMonthsToCheckForNewValues, aldays, idorow)
                        End If
                    End If
                End If
                If sError = "" Then

                    ' modPack's result is added only when no stage left an error.
                    almRecords.Add(modPack())
                    blOK = True
                End If

            End If
        Catch ex As Exception
            ' Any unexpected exception adds its full text to the row's errors and forces a False
            ' result.
            sError = sError & ex.ToString & smFeed
            blOK = False
        End Try
' The early GoTo exits land here and bypass the Try body's remaining steps.
L6:
        If blOK2 Then qsubDoing(False, "")
        ' Errors are written as a red, bold "ERROR" heading followed by the collected messages,
        ' and the shared import error count goes up by one. Row 0 returns False without logging.
        If sError <> "" And idorow > 0 Then
            sRTB2 &= cmRed & cmBold & "ERROR" & smFeed
            sRTB2 &= sError
            blOK = False
            iAmImportErrorCount += 1
        End If
        Return blOK
    End Function


End Class
