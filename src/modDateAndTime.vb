Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Partial Module moddata

    Function ShowAnyDate(ByVal sDate As String) As String
		
		'This function attempts to interpret any sDate passed to it
		'as a date, and if successfully determined as a date,
		' returns it as a MM/DD/YY string.
		
		imError = 0
		
		If VB.Trim(sDate) <> "" Then
			Try 
				Dim MyDate As Date = Convert.ToDateTime(sDate, MyCulture)
				
				' Drops any time of day so only the calendar date is formatted.
				MyDate = MyDate.Date
				
				' The output follows the current culture's short date pattern, while the parsing
				' above uses MyCulture.
				ShowAnyDate = MyDate.ToShortDateString
            Catch
                imError = 7
                ShowAnyDate = ""
            End Try
		Else
			ShowAnyDate = VB.Trim(sDate)
		End If
	End Function
	
	
	Function ChangeToMDY(ByVal sdate As String) As String
		
		imError = 0
		
		If VB.Trim(sdate) <> "" Then
			
			Try 
				ChangeToMDY = ChangeDateToMDY(CDate(sdate))
            Catch
                imError = 4
                ' On failure the trimmed input comes back unchanged and imError is 4, so the
                ' caller still has the original text.
                ChangeToMDY = VB.Trim(sdate)
            End Try

        Else
            ChangeToMDY = VB.Trim(sdate)
        End If
    End Function


    Friend Function ChangeDateToMDY(ByVal dd As Date) As String

        imError = 0

        Try
            ' Pads to two-digit month and day and four-digit year, so 3 January 2005 gives
            ' "01/03/2005".
            ChangeDateToMDY = VB.Format(dd.Month, "0#") & "/" & VB.Format(dd.Day, "0#") & "/" & VB.Format(dd.Year, "000#")
        Catch
            imError = 7
            ChangeDateToMDY = ""
        End Try

    End Function

    Friend Function ChangeDateToString(ByVal ddate As Date, ByVal bAsMDY As Boolean) As String

        imError = 0

        If ddate = Date.MinValue Then
            ChangeDateToString = ""

        ElseIf bAsMDY = True Then
            ChangeDateToString = ChangeDateToMDY(ddate)

        Else
            Try
                ChangeDateToString = ddate.ToShortDateString
            Catch
                imError = 7
                ChangeDateToString = ""
            End Try

        End If

    End Function

    Friend Function modGetDate(ByVal sTemp As String, ByVal bIsMDY As Boolean) As Date
        Dim MyDate As Date

        imError = 0

        If Trim(sTemp) <> "" Then

            If bIsMDY = True Then
                Try
                    ' A parse failure here returns Date.MinValue and leaves imError at 0.
                    ' ChangeDateToString turns MinValue back into an empty string.
                    modGetDate = Convert.ToDateTime(sTemp, MyCulture.DateTimeFormat).Date
                Catch
                    modGetDate = DateTime.MinValue
                End Try
            Else
                Try
                    modGetDate = CDate(sTemp)

                Catch
                    imError = 4
                    modGetDate = MyDate
                End Try
            End If
        Else
            ' MyDate is never assigned, so blank input returns Date.MinValue.
            modGetDate = MyDate
        End If

    End Function


    Friend Function ModsetDP1toEndofMonth() As Date
        Dim dmToday, mdLastDay As Date
        Dim Y, M As Integer
        Dim sWork As String

        dmToday = Today

        If bmMarketing = True Then
            mdLastDay = modAddTime(modGetDate(smDate, True), -1, 1) ' is last month
            M = mdLastDay.Month
            Y = mdLastDay.Year
            Y = DateTime.DaysInMonth(Y, M)
            ' Y is reused to hold the day count of that month, so the string is month/last
            ' day/year. For example, month 2 of 2024 gives "02/29/2024".
            sWork = Format(mdLastDay.Month, "00") & "/" & Format(Y, "00") & "/" & Format(mdLastDay.Year, "0000")
            dmToday = modGetDate(sWork, True)
        Else
            ' Outside marketing, today's date is used unchanged.
            Return Today
        End If


        Return dmToday

    End Function

    Friend Function modfunGetDatePattern() As String
        modfunGetDatePattern = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.ToString
    End Function
End Module

Module ModDateToDate

    Friend d13CalcDate1 As Date 'fist date in period
    Friend d13CalcDate2 As Date 'last date in period
    Friend d13RecordBeginDate As Date 'record begin date
    Friend d13RecordEndDate As Date 'record end date
    Friend L13PeriodinDays As Long = 0 'no of days in month period
    Friend L13RecordTerminDays As Long = 0 'no of days in record
    Friend d13RecordPerDiem As Decimal = 0
    Friend d13RecordOddAmount As Decimal = 0

    Private Sub psubModDateToDateInitialize()
        'Make "Fake" dates for testing
        d13CalcDate1 = "01/02/2005"
        d13CalcDate2 = "01/29/2005"

        d13RecordBeginDate = "01/29/2005"
        d13RecordEndDate = "12/31/2005"

        d13RecordPerDiem = 2
        d13RecordOddAmount = 0.75

        L13PeriodinDays = modCalcTime(d13CalcDate1, d13CalcDate2, 3) + 1&

        L13RecordTerminDays = modCalcTime(d13RecordBeginDate, d13RecordEndDate, 3)

    End Sub

    Friend Sub psubModDateToDateCalculate()
        psubModDateToDateInitialize()
        Dim d13AmountToCharge As Decimal
        Dim L13DaystoCharge, L13daystomidmonth As Long

        d13AmountToCharge = 0

        L13DaystoCharge = L13PeriodinDays

        L13daystomidmonth = modCalcTime(d13CalcDate1, d13RecordBeginDate, 3)

        'Calculate days from begining of month to this record
        If L13daystomidmonth >= 0 Then
            ' A record that starts after the period ends is charged zero days rather than going
            ' below zero.
            If L13daystomidmonth < L13DaystoCharge Then
                L13DaystoCharge = L13DaystoCharge - L13daystomidmonth
            Else
                L13DaystoCharge = 0
            End If
        Else
            'invalid record
            L13daystomidmonth = L13daystomidmonth * -1

            L13daystomidmonth = L13daystomidmonth - L13RecordTerminDays
        End If

        'Is this record open at end of this month?
        'Calc time from end of this month to end of record
        Dim lEndDaystoRecordEnd As Long
        lEndDaystoRecordEnd = modCalcTime(d13CalcDate2, d13RecordEndDate, 3)

        'if netative, terminated record was closed in previous month
        'if zero, record was terminated this mo.
        If lEndDaystoRecordEnd < 2 Then
            ' Only a zero or negative gap shortens the charge, by its absolute value plus one. A
            ' gap of 1 leaves the days alone but still adds the odd amount.
            If lEndDaystoRecordEnd <= 0 Then
                lEndDaystoRecordEnd = lEndDaystoRecordEnd * -1 'get absolute value

                L13DaystoCharge = L13DaystoCharge - (lEndDaystoRecordEnd + 1)
            End If

            If L13DaystoCharge > 0 Then
                d13AmountToCharge = d13AmountToCharge + d13RecordOddAmount
            End If
        End If


        If L13DaystoCharge > 0 Then
            'amount is number of days times amount per day
            d13AmountToCharge = d13AmountToCharge + CInt(L13DaystoCharge) * d13RecordPerDiem
        End If

    End Sub


End Module
