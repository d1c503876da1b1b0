' Checks and interprets a unit schedule kept in samRecord(6) in the form
' code|total\month1\month2..., lists future pay periods, and splits samRecord(10) at a "Notes"
' marker. modGetSam6 pulls out the method code that modfunDailyTestMethod6 switches on. That
' validator then checks the total and monthly entries against the term in samRecord(7) or
' samRecord(20). modDailyfunMethod6GetTotalandUsedandRemainingUnits reads the same layout from a
' passed string to report progress after a number of months. Most functions turn parsing failures
' into an empty string or a message instead of letting the exception escape.
Option Explicit On
Option Strict On

Module ModDaily



    Friend bmPPQMethod6 As Boolean = False
    Friend bmPPQMethod7 As Boolean = False
    Friend bmPPQMethod8 As Boolean = False
    ''' <summary>
    ''' Of these flags, only this one is read in this module. When it is set, modGetSam6 reduces
    ''' samRecord(6) to its method code.
    ''' </summary>
    Friend bmMorePPQMethodsAreInUse As Boolean = False


    ''' <summary>
    ''' Returns "total\lastUsed\sumUsed\left", or "" when sSam6 has no "|" part or the total cannot
    ''' be parsed. Only iMosPast, iMosTaken and iMosToGo steer the result. Values are rounded to
    ''' five decimals by formatting and parsing back.
    ''' </summary>
    Friend Function modDailyfunMethod6GetTotalandUsedandRemainingUnits(ByVal sSam6 As String, ByVal iMosTaken As Integer, ByVal iMosToGo As Integer, ByVal iMosPast As Integer) As String
        Dim sTemp As String = ""
        Try
            Dim sSplit() As String = Split(sSam6, "|", , CompareMethod.Text)
            If UBound(sSplit) > 0 Then

                Dim sFields() As String = Split(sSplit(1), "\", , CompareMethod.Text)
                sTemp = Trim(sFields(0))
                ' Any past month short-circuits to "total\0\total\0". It uses the untrimmed total
                ' field, whatever iMosTaken is.
                If iMosPast > 0 Then
                    sTemp = sTemp & "\0\" & sFields(0) & "\0"
                    Return sTemp
                End If
                If iMosTaken > 0 Then
                    Dim dTemp As Double = CDbl(sTemp)
                    Dim dUsed As Double = 0.0#
                    Dim dRemaining As Double = 0.0#
                    Dim dHold As Double = dTemp
                    Dim j As Integer
                    ' Example: "6|100\10\20\30" with iMosTaken 2 and iMosToGo 1 gives sums 10 then
                    ' 30 and left 90 then 70, so the result is "100\20\30\70". Months past the
                    ' listed entries count as 0.
                    For j = 1 To iMosTaken
                        ' If a month's value fails to parse, the additions for that month are
                        ' skipped and both running totals stay as they were.
                        Try
                            If j <= UBound(sFields) Then
                                dUsed = CDbl(sFields(j))
                            Else
                                dUsed = 0.0#
                            End If
                            If j = iMosTaken Then
                                ' On the final month with nothing left to go, that month takes
                                ' whatever remains. Using the example with iMosToGo 0, month 2
                                ' uses 90, giving "100\90\100\0".
                                If iMosToGo = 0 Then
                                    dUsed = dHold
                                End If
                            End If
                            If dUsed <> 0.0# Then
                                dUsed = CDbl(Format(dUsed, "#,##0.00000"))
                            End If
                            dRemaining = dRemaining + dUsed
                            dHold = dHold - dUsed
                        Catch

                        End Try
                    Next
                    dUsed = CDbl(Format(dUsed, "#,##0.00000"))
                    dRemaining = CDbl(Format(dRemaining, "#,##0.00000"))
                    dHold = CDbl(Format(dHold, "#,##0.00000"))
                    sTemp = sTemp & "\" & dUsed & "\" & dRemaining & "\" & dHold
                Else
                    ' With no months taken, nothing is used and the whole total remains.
                    sTemp = sTemp & "\0\0\" & Trim(sFields(0))
                End If
            End If
        Catch
            sTemp = ""
        End Try

        Return sTemp

    End Function
    ''' <summary>
    ''' When bmMorePPQMethodsAreInUse is False, the full field is returned unchanged. When it is
    ''' True, the text before "|" is returned, or only the first character if there is no "|". On an
    ''' exception, the full field is kept.
    ''' </summary>
    Friend Function modGetSam6() As String
        Dim sReturn As String = samRecord(6)
        If bmMorePPQMethodsAreInUse Then
            Try
                If InStr(samRecord(6), "|") > 0 Then
                    sReturn = Split(sReturn, "|", , CompareMethod.Text)(0)
                ElseIf Len(samRecord(6)) > 1 Then
                    sReturn = samRecord(6).Substring(0, 1)
                End If
            Catch

            End Try

        End If
        Return sReturn
    End Function
    ''' <summary>
    ''' Returns "" when the Method 6 data is acceptable or the code is not 6. Otherwise it returns
    ''' an error message. "7" and "8" also give "".
    ''' </summary>
    Friend Function modfunDailyTestMethod6() As String
        Dim sSam6ReturnMessage As String = ""


        Dim sSam6 As String = modGetSam6()
        ' With the flag off, sSam6 is the whole field, so a value like "6|100\10" does not match
        ' "6" and falls to Case Else.
        Select Case sSam6
            Case "6"

            Case "7", "8"
                Return sSam6ReturnMessage
            Case Else
                sSam6ReturnMessage = ""
                Return sSam6ReturnMessage
        End Select

        Dim bError As Boolean = False
        Try

            Dim dTerm As Double = 0.0#
            Try
                dTerm = CDbl(samRecord(7))
            Catch
                Return "Invalid Term"
            End Try

            Dim dTermAlt As Double = 0.0#
            Try
                ' A positive alternate term in samRecord(20) replaces the main term. A missing or
                ' unparsable one is ignored.
                dTermAlt = CDbl(samRecord(20))
                If dTermAlt > 0.0# Then
                    dTerm = dTermAlt
                End If
            Catch
                dTermAlt = 0.0#
            End Try

            Dim sComplete() As String
            Dim sSplit2 As String = ""
            Dim sSamRecordFields() As String
            If Len(samRecord(6)) > 1 Then


                Try
                    sComplete = Split(samRecord(6), "|", , CompareMethod.Text)

                    If UBound(sComplete) = 0 Then
                        bError = True
                        Return "Monthly Units are missing"
                    End If
                    sSplit2 = sComplete(1)
                    ' A second part without any "\" has no monthly entries at all. A "/" anywhere
                    ' in the field adds a hint about the wrong separator to the message.
                    If InStr(sSplit2, "\") = 0 Then
                        bError = True
                        sSam6ReturnMessage = "No Monthly Units "
                        If InStr(samRecord(6), "/") > 0 Then
                            sSam6ReturnMessage = sSam6ReturnMessage & "(or the wrong ""\"" was used)"
                        End If
                        sSam6ReturnMessage = sSam6ReturnMessage & ".  At least 1 Monthly Units entry is required, even if entered as \0"
                        Return sSam6ReturnMessage
                    End If

                    sSamRecordFields = Split(sSplit2, "\", , CompareMethod.Text)
                Catch
                    bError = True
                    Return "Invalid Monthly Units"
                End Try
            Else
                bError = True
                Return "Monthly Units are missing"
            End If
            If Not bError Then
                Dim dTotalUnitsStartCurrentPeriod As Double
                Dim dUnitsUsed As Double
                Dim iLen As Integer = UBound(sSamRecordFields)
                ' UBound equals the number of monthly entries, since index 0 is the total. For
                ' example, "100\5\5\5" gives 3, which fails only with a positive term below 3. A
                ' term of zero or less never limits the count.
                If iLen > dTerm Then
                    If dTerm > 0.0# Then

                        Dim sTermMessage As String = "Term"
                        If dTermAlt > 0.0# Then
                            sTermMessage = "Alternate Term"
                        End If


                        bError = True
                        Return "The Number of monthly Unit entries exceeds " & sTermMessage & " of " & dTerm & " months"
                    End If
                End If

                dTotalUnitsStartCurrentPeriod = 0.0#
                Try
                    dTotalUnitsStartCurrentPeriod = CDbl(sSamRecordFields(0))
                    dTotalUnitsStartCurrentPeriod = CDbl(Format(dTotalUnitsStartCurrentPeriod, "#,##0.00000"))
                Catch
                    bError = True
                    Return "Invalid Total Units of " & sSamRecordFields(0)
                End Try

                dUnitsUsed = 0.0#
                ' The total must parse and be positive. "0", "-5" and "abc" are all rejected here.
                If dTotalUnitsStartCurrentPeriod <= 0.0# Then
                    bError = True
                    Return " TotalUnits of " & sSamRecordFields(0) & " must be greater than zero"

                End If
                If Not bError Then

                    Dim iIndex As Integer
                    If UBound(sSamRecordFields) > 0 Then
                        Dim iTally As Integer = 0
                        For iIndex = 1 To UBound(sSamRecordFields)

                            ' Blank entries become "0" and are counted, so a blank month is valid
                            ' unless every month is blank.
                            If Trim(sSamRecordFields(iIndex)) = "" Then
                                sSamRecordFields(iIndex) = "0" ' field not specified set it to zero
                                iTally = iTally + 1
                            End If
                            If Trim(sSamRecordFields(iIndex)) <> "" Then
                                Try
                                    dUnitsUsed = CDbl(sSamRecordFields(iIndex))
                                    ' With a term of zero or less, units are parsed but not
                                    ' subtracted, so the final remaining-units check cannot fail.
                                    If dTerm > 0.0# Then
                                        dTotalUnitsStartCurrentPeriod = CDbl(Format(dTotalUnitsStartCurrentPeriod - dUnitsUsed, "#,##0.00000"))
                                    End If
                                Catch
                                    sSam6ReturnMessage = " Invalid Units of " & sSamRecordFields(iIndex) & "  for Month " & iIndex
                                    Return sSam6ReturnMessage
                                End Try
                            End If
                            ' iTally can reach UBound only on the last pass, and only when every
                            ' monthly entry was blank. For example, "100\\" fails here.
                            If iTally = UBound(sSamRecordFields) Then
                                bError = True
                                Return "No Monthly Units.  At least 1 Monthly Units entry is required, even if entered as \0"
                            End If
                        Next
                    Else
                        bError = True
                        Return "One or more Monthly Units is required"
                    End If

                End If


                If Not bError Then
                    ' Example: "6|100\40\70" leaves 100-40-70 = -10, which is reported as negative
                    ' remaining units.
                    If dTotalUnitsStartCurrentPeriod < 0.0# Then
                        bError = True
                        Return "Remaining Units: " & dTotalUnitsStartCurrentPeriod & "  Remaining Units for final month must be zero or a positive number"
                    End If

                End If
            End If
        Catch
            Return "Unable to determine Units"

        End Try

        If bError Then
            If sSam6ReturnMessage = "" Then
                sSam6ReturnMessage = "Invalid Method 6 Units data"
            End If

        End If

        Return sSam6ReturnMessage
    End Function

    ''' <summary>
    ''' Lists 96 consecutive periods of iWeeks*7 days, each ending on its last day, with smFeed
    ''' after each line. For iWeeks 2, a period begins on day D and ends on D+13, and the next
    ''' begins on D+14.
    ''' </summary>
    Friend Function ModDailyFunGetFuturePeriods(ByVal dBegin As Date, ByVal iWeeks As Integer) As String
        Dim sIX As String = ""

        Dim d72 As Double = iWeeks * 7.0# - 1.0# ' EG weeks is 2. 2 * 7 - 1 = 13 and 13 days equals two weeks starting with the first day
        Dim dEnd As New Date
        dEnd = dBegin.AddDays(d72)

        sIX = sIX & "Current Period:" & smFeed
        sIX = sIX & "          Begins: " & dBegin.ToShortDateString & "  Ends: " & dEnd.ToShortDateString & smFeed
        dBegin = dEnd.AddDays(1)
        For i As Integer = 2 To 12 * 8
            dEnd = dBegin.AddDays(d72)
            sIX = sIX & "Period " & i & ":" & smFeed
            sIX = sIX & "          Begins: " & dBegin.ToShortDateString & "  Ends: " & dEnd.ToShortDateString & smFeed
            dBegin = dEnd.AddDays(1)
            ' Adds a blank line whenever the weeks covered reach a multiple of 52. With iWeeks 2,
            ' this happens after periods 26, 52 and 78.
            If (i * iWeeks) Mod 52 = 0 Then
                sIX = sIX & smFeed
            End If

        Next
        Return sIX
    End Function


    Friend Function ModGetACRSam10Fundings() As String
        Dim sTemp As String = ""
        Try
            ' Text comparison makes the "Notes" split case-insensitive. Only the text between the
            ' first and second marker is returned, and only when it contains a "\".
            Dim asFields() As String = Split(samRecord(10), "Notes", , CompareMethod.Text)
            If UBound(asFields) > 0 Then
                sTemp = Trim(asFields(1))
                If InStr(sTemp, "\") = 0 Then
                    sTemp = ""
                End If
            End If

            Return sTemp
        Catch
            Return ""
        End Try

    End Function
    Friend Function ModGetACRSam10() As String
        Dim sTemp As String = samRecord(10)
        Try
            Dim asFields() As String = Split(samRecord(10), "Notes", , CompareMethod.Text)
            ' Returns the untrimmed text before the first "Notes", or the whole field when there
            ' is no marker.
            sTemp = asFields(0)
            Return sTemp
        Catch
            Return samRecord(10)
        End Try
    End Function

End Module
