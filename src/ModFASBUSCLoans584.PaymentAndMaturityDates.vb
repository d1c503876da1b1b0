' Finds payment dates by stepping forward one day at a time from a start date until a day
' qualifies as a payment day. A day qualifies in "W" mode (case-insensitive) when its weekday
' matches a reference date's weekday; in any other mode, when pfunIsaPaymentDue returns a positive
' value. The first-payment function takes its mode and reference date as arguments. The maturity
' function reads them from the shared samRecord array (entries 70 and 3), so that array must be
' loaded first. Both return the found date through ChangeDateToMDY, or an empty string if an
' exception occurs.
Partial Module ModFASBUSCLoans584


    Friend Function pfunCalculateNewFirstPaymentDate(ByVal sBeginDate As String, ByVal sDorW As String, ByVal sOriginalDate As String) As String

        Dim sErrorTitle As String = "Error calculating Conversion First Payment Due Date"
        ' imError is reset before each import so that a failure left over from an earlier call
        ' does not cause a false error title to be returned.
        imError = 0
        sBeginDate = ModDataTestImportDate(sBeginDate)
        If imError > 0 Then Return sErrorTitle

        imError = 0
        sOriginalDate = ModDataTestImportDate(sOriginalDate)
        If imError > 0 Then Return sErrorTitle

        Dim dt As New Date
        Dim ip As Integer = 1
        dt = modGetDate(sBeginDate, True)
        Dim dt2 As New Date
        dt2 = modGetDate(sOriginalDate, True)
        Try
            Dim intknt = 9999999
            While intknt > 0
                ip = 1
                Dim strday As String = dt.DayOfWeek.ToString
                Select Case UCase(sDorW)
                    Case "W"
                        ip = 0
                        ' In weekly mode, a start date of Monday with a Thursday original date
                        ' returns the Thursday three days later; the start date itself counts when
                        ' its weekday matches.
                        If strday = dt2.DayOfWeek.ToString Then ip = 1
                    Case Else
                        ip = pfunIsaPaymentDue(dt)
                End Select
                If ip > 0 Then
                    sErrorTitle = ChangeDateToMDY(dt)
                    Exit While
                End If
                dt = dt.AddDays(1)
            End While
        Catch ex As Exception
            ex.ToString()
            sErrorTitle = ""
        End Try
        Return sErrorTitle
    End Function

    Private Function pfunCalculateNewMaturityDate(ByVal dremainingpayments As Double, ByVal sbeg As String) As String
        Dim sReturn As String = ""
        Dim dt As New Date
        Dim ip As Integer = 1
        dt = modGetDate(sbeg, True)
        Dim dtLoanmaturity As New Date
        dtLoanmaturity = modGetDate(samRecord(3), True)
        Try
            ' Counts qualifying days starting with sbeg itself and returns the day on which the
            ' count reaches zero. For example, 3 payments in weekly mode from a Monday against a
            ' Wednesday maturity date give days 2, 9 and 16, so the result is 16 days after sbeg.
            ' A count of zero or less skips the loop and returns "".
            While dremainingpayments > 0
                ip = 1
                Dim dtStartingdayofweek As String = dt.DayOfWeek.ToString
                Select Case UCase(samRecord(70))
                    Case "W"
                        ip = 0
                        If dtStartingdayofweek = dtLoanmaturity.DayOfWeek.ToString Then ip = 1
                    Case Else
                        ip = pfunIsaPaymentDue(dt)
                End Select
                If ip > 0 Then
                    dremainingpayments = dremainingpayments - 1
                    If dremainingpayments <= 0 Then
                        sReturn = ChangeDateToMDY(dt)
                        Exit While
                    End If
                End If
                dt = dt.AddDays(1)
            End While
        Catch ex As Exception
            ex.ToString()
            sReturn = ""
        End Try
        Return sReturn
    End Function


End Module
