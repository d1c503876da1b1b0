Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.Math

Partial Module moddata


    ''' <summary>
    ''' On failure the return is empty and the code is in imError, which is reset to 0 on entry;
    ''' callers must check imError.
    ''' </summary>
    Friend Function modTestNumber(ByVal sValue As String, ByVal iDecPlaces As Integer, ByVal iWidth As Integer, ByVal dMin As Decimal, ByVal dMax As Decimal) As String
        '************************************************************************************************************
        'Receives a value that should be a number and tests it in the following order:
        '    Does it have a number value at all?
        '    Is it greater then the iMax?
        '    Is it less then the iMin?
        '      dDec tells us how many decimal places to format
        '    If it passes all the tests, we format it and return the value.
        '      We do not format the incoming number beffore testing it.
        'If it does not pass a test, we write back an imError to indicate what type of error is
        '    occured.
        '************************************************************************************************************
        '            1 = Not indicate the type of error
        '            2 = Greater then maxiumn
        '            3 = Less then minimum while minimum = zero
        '            9 = Less then minimum while minimum greater then one
        '            5 = Decimal found where interger expected.
        '
        Dim sNumber As String
        Dim dNumber As Decimal
        Dim sReturn As String = ""
        imError = 0

        ' Blank input is tested as zero, so it passes whenever 0 lies within dMin and dMax.
        If Trim(sValue) = "" Then
            sValue = "0"
        End If

        'Function convert doesn't catch an E error in converting.
        If InStr(UCase(sValue), "E") > 0 Then
            imError = 1
            Return sReturn
        End If

        'Function convert doesn't like '/' used for dates.
        Try
            dNumber = CDec(sValue)
        Catch
            imError = 1
            Return sReturn
        End Try


        'Decimal to interger conversion does a rounding and we sometimes need to catch an error
        '    for an interger wante and a decimal place was entered.
        '    For example, freight: it should have no decimals so 0, 1, 2, 3, 4 or 5 should give
        '    an error message that says ". is  not valid."  Not doing this is embarrasing.
        '  Convert does this by default so we need to use a test instead.
        If iDecPlaces = 0 Then
            Try
                ' Convert.ToInt32 rounds a decimal instead of rejecting it, so this only catches
                ' values outside the Int32 range; the Truncate test catches a fraction. Both give
                ' error 5.
                Convert.ToInt32(dNumber)
            Catch
                imError = 5
                Return sReturn
            End Try
            If dNumber <> Decimal.Truncate(dNumber) Then
                imError = 5
                Return sReturn
            End If
        End If

        'Check for max and min values.
        If dNumber > dMax Then
            imError = 2
        End If
        ' This test runs after the maximum test, so when both fail the minimum code wins. A
        ' negative minimum reports 2, the over-maximum code.
        If dNumber < dMin Then
            If dMin = 0 Then
                imError = 3
            End If
            'Minimum is greater then zero so 9 message (less then minimum, greater then zero) produced.
            If dMin > 0 Then
                imError = 9
            End If
            'Not likely we will get negative min value but just in case!)
            If dMin < 0 Then
                imError = 2
            End If
        End If

        'If this value fails any test, return the error code to the calling sub as blank.
        '  The imError flag will tell it which type of error occured.
        If imError > 0 Then
            Return sReturn
        End If

        'Get the value formated first.
        Select Case iDecPlaces
            ' Only 0 to 5 places produce text. With 2 places 1234.5 gives "1,234.50"; with 0
            ' places no separator is used, so 1234 stays "1234".
            Case 0
                sReturn = Format(dNumber, "##0")
            Case 1
                sReturn = Format(dNumber, "#,###0.0")
            Case 2
                sReturn = Format(dNumber, "#,###0.00")
            Case 3
                sReturn = Format(dNumber, "#,###0.000")
            Case 4
                sReturn = Format(dNumber, "#,###0.0000")
            Case 5
                sReturn = Format(dNumber, "#,###0.00000")
        End Select
        'Now right justify as needed by calling the right justify function.
        sNumber = modFormatRight(sReturn, iWidth)
        Return sNumber
    End Function

    Friend Function modfunSamDec(ByVal ifld As Integer) As Decimal
        Try
            ' Any failure, including an index outside samRecord or non-numeric text, returns 0.
            modfunSamDec = CDec(samRecord(ifld))
            Return modfunSamDec
        Catch
            modfunSamDec = 0
        End Try
    End Function



    Friend Function modfunPlural(ByVal icount As Integer, ByVal sSingular As String, ByVal sPlural As String) As String

        ' The sign is ignored, so -1 takes the singular and 0 the plural.
        If icount < 0 Then
            icount = icount * -1
        End If
        If icount = 1 Then
            Return sSingular
        Else
            Return sPlural
        End If

    End Function

    Friend Function modfunIntegerFromString(ByVal sWhat As String) As Integer
        Dim i As Integer

        'get rid of all the dots
        i = InStr(sWhat, ".")
        If i > 0 Then
            sWhat = Left(sWhat, i)
        End If
        ' Cutting after the first dot keeps the dot, so "12.7" becomes "12." and gives 12, where
        ' CInt on "12.7" would round to 13. Non-numeric text raises from CInt, as nothing is
        ' caught here.
        modfunIntegerFromString = CInt(sWhat)

    End Function

    Friend Function moddatafunGetField(ByVal iField As Integer) As String
        Dim sData As String

        'ALREADY HAVE IT BUT FAST so what?
        sData = " "
        ' Field 0 returns a single space, not the blank marker.
        If iField <> 0 Then
            sData = Trim(samRecord(iField))
            If sData = vbNullString Then
                ' modfunCalendarMonth and modfunCalendarMonthShort detect this marker by its "<B".
                moddatafunGetField = "<blank value>"
                Exit Function
            End If
            ' Date fields come back as yyyyMM, e.g. "04/15/2010" gives "201004"; a date not in
            ' zero-padded mm/dd/yyyy gives "000000".
            If Trim(sData) <> "" And saFType(iField) = "D" Then
                moddatafunGetField = modDateYYMM(sData)
                Exit Function
            End If
            If iField = 9 Then
                If (InStr(ModCustomer.samCompanies(0, 9), "-", CompareMethod.Text) > 0) Then
                    If bmRemoveTrailingGLminussign Then
                        With sData
                            If Len(.Trim()) > 0 Then
                                ' sData is already trimmed, so this is the real last character; a
                                ' lone "-" becomes a single space.
                                If .Substring(.Length - 1, 1) = "-" Then
                                    Dim value As String = " "
                                    If Len(.Trim()) > 1 Then
                                        value = .Substring(0, .Length - 1).ToString()
                                    End If
                                    sData = value
                                End If
                            End If
                        End With
                    End If
                End If
            End If
        End If
        moddatafunGetField = sData

    End Function

    Friend Function modAddTime(ByVal datBeginDate As DateTime, ByVal iUnits As Integer, ByVal iMethod As Integer) As DateTime
        Dim datEndDate As DateTime
        Select Case iMethod
            Case 1, 2
                datEndDate = datBeginDate.AddMonths(iUnits)
            Case 3, 7
                datEndDate = datBeginDate.AddDays(iUnits)
        End Select
        modAddTime = datEndDate
    End Function

    Friend Function modCalcTime(ByVal datBeginDate As DateTime, ByVal datEndDate As DateTime, ByVal iMethod As Integer) As Long
        'Method 1 = Months
        'Method 2 = Years <-----------   NOT USED!!!!
        'Method 3 = Days
        'Method 7 = my day method which starts month greater then 15 counts as next month.
        modCalcTime = 0
        Select Case iMethod
            Case 1, 2
                ' DateDiff by month counts month boundaries crossed: Jan 31 to Feb 1 is 1, Feb 1
                ' to Feb 28 is 0. Method 2 counts months like 1, 7 counts days like 3, and other
                ' methods give 0.
                modCalcTime = DateDiff(DateInterval.Month, datBeginDate, datEndDate)
            Case 3, 7
                modCalcTime = DateDiff(DateInterval.Day, datBeginDate, datEndDate)
        End Select
    End Function

    Friend Function modCalcPeriod(ByVal datBeginDate As DateTime, ByVal datEndDate As DateTime, ByVal iMethod As Integer) As Long


        If ModCustomer.bmIsYearTwelveMonths Then
            modCalcPeriod = modCalcTime(datBeginDate, datEndDate, iMethod)
        Else
            Dim lDays As Long
            Dim iMultiplyBy As Long
            ' Without a twelve-month year, whole periods of LmDaysInPeriod days are counted and
            ' iMethod is ignored. Forward, lDays becomes the inclusive day count, so with 28-day
            ' periods Jan 1 to Jan 28 gives 0 and Jan 1 to Jan 29 gives 1.
            lDays = modCalcTime(datBeginDate, datEndDate, 3)
            iMultiplyBy = 1
            ' Any earlier end date gives at least -1: with 28-day periods, Jan 1 back to Dec 31
            ' gives -1, and 29 days back gives -2.
            If lDays < 0 Then
                iMultiplyBy = -1
                lDays = lDays * iMultiplyBy
                lDays = lDays + ModCustomer.LmDaysInPeriod
            Else
                lDays = lDays + 1
            End If
            If lDays <= ModCustomer.LmDaysInPeriod Then
                modCalcPeriod = 0
            Else
                ' LmDaysInPeriod must be above zero for this division.
                modCalcPeriod = CLng(System.Math.Floor(((lDays - 1) / ModCustomer.LmDaysInPeriod))) * iMultiplyBy
            End If
        End If

    End Function

    Friend Function modfunTodayTime() As String
        '********* Today and Time are reserved functions.
        '********* Must use todaytime instead.
        '******************************************************************************
        'Old function was replaced with more common way of doing things.
        '    It gives us almost the same answer (plus , time tho.
        '******************************************************************************
        modfunTodayTime = System.DateTime.Today.ToLongDateString & "  " & System.DateTime.Now.ToLongTimeString
    End Function

    Friend Function modFunGetAlphaMonth(ByVal sDateToDo As String) As String

        ' The first two characters are the month, so "04/15/2010" and "04" both work; an unknown
        ' pair such as "13" is returned as is, and fewer than two characters raises.
        modFunGetAlphaMonth = sDateToDo.Substring(0, 2)
        Select Case modFunGetAlphaMonth
            Case "01"
                modFunGetAlphaMonth = "Jan"
            Case "02"
                modFunGetAlphaMonth = "Feb"
            Case "03"
                modFunGetAlphaMonth = "Mar"
            Case "04"
                modFunGetAlphaMonth = "Apr"
            Case "05"
                modFunGetAlphaMonth = "May"
            Case "06"
                modFunGetAlphaMonth = "Jun"
            Case "07"
                modFunGetAlphaMonth = "Jul"
            Case "08"
                modFunGetAlphaMonth = "Aug"
            Case "09"
                modFunGetAlphaMonth = "Sep"
            Case "10"
                modFunGetAlphaMonth = "Oct"
            Case "11"
                modFunGetAlphaMonth = "Nov"
            Case "12"
                modFunGetAlphaMonth = "Dec"
        End Select

    End Function

    Friend Function modfunGetAlphaMonthTick(ByVal sdate As String) As String
        'test for quick conversion first
        Try
            ' With bmMarketing the year has four digits ("Apr'2010"), otherwise two ("Apr'10").
            ' Text too short falls back to the input.
            If ModCustomer.bmMarketing Then
                modfunGetAlphaMonthTick = modfunGetAlphaMonthTickYear(sdate)
                Return modfunGetAlphaMonthTick
            End If
            'converts mm/dd/yyyy to Mon'yr (Apr'10)
            modfunGetAlphaMonthTick = modFunGetAlphaMonth(sdate) & "'" & sdate.Substring(8, 2)
        Catch
            modfunGetAlphaMonthTick = sdate
        End Try

    End Function

    Friend Function modfunGetAlphaMonthTickYear(ByVal sdate As String) As String
        'test for quick conversion first
        Try
            modfunGetAlphaMonthTickYear = modFunGetAlphaMonth(sdate) & "'" & sdate.Substring(6, 4)
        Catch
            modfunGetAlphaMonthTickYear = sdate
        End Try

    End Function

    Friend Function modfunGetAlphaMonthDayTick(ByVal sdate As String, ByVal sday As String) As String
        'test for quick conversion first
        Try
            'converts mm/dd/yyyy to Mon(day)'yr (Apr15'10)
            modfunGetAlphaMonthDayTick = modFunGetAlphaMonth(sdate) & sday & "'" & sdate.Substring(8, 2)
        Catch
            modfunGetAlphaMonthDayTick = sdate
        End Try

    End Function

    Friend Function modfunChangeAlphaTickToYYMM(ByVal sTick As String) As String
        'INPUT MON'YY (Mar'12)
        Dim sDate As String
        Dim sYY As String
        Dim sMon As String

        sDate = sTick
        Try
            ' Only the two-digit-year form reads right: "Mar'12" gives 2012, but "Mar'2012" is cut
            ' to "Mar'20" and read as 2020. Text shorter than six characters is returned
            ' unchanged.
            sDate = sTick.Substring(0, 6)
            sYY = sDate.Substring(4, 2)
            sMon = sDate.Substring(0, 3)
            ' An unknown month name comes back as its three upper-case letters and lands in the
            ' built key.
            sMon = modFunGetNumericMonth(sMon)
            sDate = "20" & sYY & sMon & "01"
            ' The result depends on saFType(3): for a date field "20120301" becomes "2012-03 Mar",
            ' otherwise "20120301" is returned as is.
            sDate = modfunCalendarMonthShort(3, sDate)
        Catch
            Return sTick
        End Try
        Return sDate
    End Function

    Friend Function modFunGetNumericMonth(ByVal sDateToDo As String) As String
        'make it uppercase for the compare
        Dim sCompare As String = UCase(sDateToDo.Substring(0, 3))
        Select Case sCompare
            Case "JAN"
                Return "01"
            Case "FEB"
                Return "02"
            Case "MAR"
                Return "03"
            Case "APR"
                Return "04"
            Case "MAY"
                Return "05"
            Case "JUN"
                Return "06"
            Case "JUL"
                Return "07"
            Case "AUG"
                Return "08"
            Case "SEP"
                Return "09"
            Case "OCT"
                Return "10"
            Case "NOV"
                Return "11"
            Case "DEC"
                Return "12"
        End Select
        Return sCompare
    End Function

    Friend Function modFunGetAlphaFullMonth(ByVal sDateToDo As String) As String

        modFunGetAlphaFullMonth = sDateToDo.Substring(0, 2)
        Select Case modFunGetAlphaFullMonth
            Case "01"
                modFunGetAlphaFullMonth = "January"
            Case "02"
                modFunGetAlphaFullMonth = "February"
            Case "03"
                modFunGetAlphaFullMonth = "March"
            Case "04"
                modFunGetAlphaFullMonth = "April"
            Case "05"
                modFunGetAlphaFullMonth = "May"
            Case "06"
                modFunGetAlphaFullMonth = "June"
            Case "07"
                modFunGetAlphaFullMonth = "July"
            Case "08"
                modFunGetAlphaFullMonth = "August"
            Case "09"
                modFunGetAlphaFullMonth = "September"
            Case "10"
                modFunGetAlphaFullMonth = "October"
            Case "11"
                modFunGetAlphaFullMonth = "November"
            Case "12"
                modFunGetAlphaFullMonth = "December"
        End Select

    End Function

    '*************************************************************************************************************
    'Receives a date in the format mm/dd/yyyy and converts to yyyyMMdd
    Friend Function modDateYYYY(ByVal sDate1 As String) As String
        Dim sRet As String
        If Trim(sDate1) <> "" Then
            'Just replace the first 1 or 2 chars with the date then put the month between them
            'get the year
            Try
                ' Fixed positions need zero-padded mm/dd/yyyy: "04/15/2010" gives "20100415",
                ' while "4/15/2010" is too short for Substring(6, 4) and gives "00000000". Digits
                ' are not checked.
                sRet = sDate1.Substring(6, 4) & sDate1.Substring(0, 2) & sDate1.Substring(3, 2)
            Catch
                Return "00000000"
            End Try

            Return sRet
        Else
            Return "00000000"
        End If
    End Function

    '*************************************************************************************************************
    'Receives a date in the format mm/dd/yyyy and converts to yyyyMMdd and Chops off the dd
    Friend Function modDateYYMM(ByVal sDate1 As String) As String
        'now chop off the day
        modDateYYMM = modDateYYYY(sDate1).Substring(0, 6)

    End Function

    Friend Function modfunMonthYearDate(ByVal sdate As String) As String

        modfunMonthYearDate = sdate
        Try
            ' If the year cannot be cut, the month name already assigned is returned alone:
            ' "04/15" gives "April", "04/15/2010" gives "April, 2010".
            modfunMonthYearDate = modFunGetAlphaFullMonth(sdate)
            modfunMonthYearDate = modfunMonthYearDate & ", " & sdate.Substring(6, 4)
        Catch
        End Try

    End Function

    Friend Function modfunMonthYearDateShort(ByVal sdate As String) As String



        modfunMonthYearDateShort = sdate
        Try
            modfunMonthYearDateShort = modFunGetAlphaMonth(sdate)
            modfunMonthYearDateShort = modfunMonthYearDateShort & ", " & sdate.Substring(6, 4)
        Catch
        End Try

    End Function

    Friend Function modfunCalendarMonth(ByVal itestfield As Integer, ByVal sbreakdate As String) As String
        Dim sType As String = saFType(itestfield)
        If sType = "D" Then
            If InStr(UCase(sbreakdate), "<B") > 0 Then
                Return "<blank value>"
            End If
            ' sbreakdate is a yyyyMM key, e.g. "201004" gives "2010-04 April"; text shorter than
            ' six characters raises, as nothing is caught.
            Dim s1 As String = sbreakdate.Substring(0, 4)
            Dim sMonth As String = sbreakdate.Substring(4, 2)
            Dim sName As String = modFunGetAlphaFullMonth(sMonth)
            s1 = s1 & "-" & sMonth & " " & sName
            sbreakdate = s1
        End If
        Return sbreakdate
    End Function

    Friend Function modfunCalendarMonthShort(ByVal itestfield As Integer, ByVal sbreakdate As String) As String
        Dim sType As String = saFType(itestfield)
        If sType = "D" Then
            If InStr(UCase(sbreakdate), "<B") > 0 Then
                Return "<blank value>"
            End If
            Dim s1 As String = sbreakdate.Substring(0, 4)
            Dim sMonth As String = sbreakdate.Substring(4, 2)
            Dim sName As String = modFunGetAlphaMonth(sMonth)
            s1 = s1 & "-" & sMonth & " " & sName
            sbreakdate = s1
        End If
        Return sbreakdate
    End Function


    Friend Function modfunThisPeriod(ByVal scurrentdesc As String, ByVal sBdate As String, ByVal sEDate As String) As String
        'This function is not complex at all but may be the first on the list as it will be used in which pay periods
        '  specific function.  It is the first function that will be used and since it occurs several times in
        '  the program, it is most convient to do it from one place.
        '
        'If the dates are blank or invalid, it will just return the current status thus avoiding all errors
        If Len(sBdate) = 10 And Len(sEDate) = 10 Then
            'Just to protect the code from blowups in case bad entries got into the database.
            Try
                ' Year and month are compared, so only dates in the same month give a single-month
                ' label. Listed smAPPU codes append the first three characters of saFName(24);
                ' others give "For" with no spaces, e.g. "ForApr2010".
                If modDateYYMM(sBdate) = modDateYYMM(sEDate) Then
                    Select Case smAPPU
                        Case "PPQ", "DEQ", "FXQ", "ACR"
                            modfunThisPeriod = modfunGetAlphaMonthTick(sEDate) & saFName(24).Substring(0, 3)
                        Case Else
                            'return just `ending date with Forxxxxxxxoption
                            modfunThisPeriod = "For" & modFunGetAlphaMonth(sEDate) & sEDate.Substring(6, 4)
                    End Select
                Else
                    Select Case smAPPU
                        Case "PPQ", "DEQ", "FXQ", "ACR"
                            ' Different months give day ranges such as "Apr01-May15"; a
                            ' saFName(24) shorter than three characters raises and falls back to
                            ' scurrentdesc.
                            modfunThisPeriod = modFunGetAlphaMonth(sBdate) & sBdate.Substring(8, 2) & "-" & modFunGetAlphaMonth(sEDate) & sEDate.Substring(8, 2) & saFName(24).Substring(0, 3)
                        Case Else
                            modfunThisPeriod = modFunGetAlphaMonth(sBdate) & sBdate.Substring(8, 2) & "-" & modFunGetAlphaMonth(sEDate) & sEDate.Substring(8, 2)
                    End Select
                End If
            Catch
                'some type of screwed up dates probably got into the incoming table somehow
                modfunThisPeriod = scurrentdesc
            End Try
        Else
            modfunThisPeriod = scurrentdesc
        End If

    End Function

    Friend Function modfunThisPeriodFullName(ByVal scurrentdesc As String, ByVal sBdate As String, ByVal sEDate As String) As String
        'This function is not complex at all but may be the first on the list as it will be used in which pay periods
        '  specific function.  It is the first function that will be used and since it occurs several times in
        '  the program, it is most convient to do it from one place.
        '
        'If the dates are blank or invalid, it will just return the current status thus avoiding all errors
        If Len(sBdate) = 10 And Len(sEDate) = 10 Then
            'Just to protect the code from blowups in case bad entries got into the database.
            Try
                If modDateYYMM(sBdate) = modDateYYMM(sEDate) Then
                    Select Case smAPPU
                        Case "PPQ", "DEQ", "FXQ", "ACR"
                            modfunThisPeriodFullName = modfunGetAlphaMonthTick(sEDate) & " " & saFName(24)
                        Case Else
                            'return just `ending date with Forxxxxxxxoption
                            modfunThisPeriodFullName = "For" & modFunGetAlphaMonth(sEDate) & sEDate.Substring(6, 4)
                    End Select
                Else
                    Select Case smAPPU
                        Case "PPQ", "DEQ", "FXQ", "ACR"
                            ' Unlike the same-month label, no space separates saFName(24) here.
                            modfunThisPeriodFullName = modFunGetAlphaMonth(sBdate) & sBdate.Substring(8, 2) & "-" & modFunGetAlphaMonth(sEDate) & sEDate.Substring(8, 2) & saFName(24)
                        Case Else
                            modfunThisPeriodFullName = modFunGetAlphaMonth(sBdate) & sBdate.Substring(8, 2) & "-" & modFunGetAlphaMonth(sEDate) & sEDate.Substring(8, 2)
                    End Select
                End If
            Catch
                'some type of screwed up dates probably got into the incoming table somehow
                modfunThisPeriodFullName = scurrentdesc
            End Try
        Else
            modfunThisPeriodFullName = scurrentdesc
        End If

    End Function

    Friend Function ModDataFunGetFirstDayofPeriod(ByVal iAdd As Integer, ByVal sDate As String) As DateTime
        Dim sdate1 As DateTime
        sdate1 = modGetDate(sDate, True)
        If ModCustomer.bmIsYearTwelveMonths Then
            ' "01" replaces the day of mm/dd/yyyy, so "04/15/2010" becomes "04/01/2010"; iAdd then
            ' moves that many months.
            sdate1 = modGetDate(sDate.Substring(0, 3) & "01" & sDate.Substring(5), True)
            ' Under Option Strict Off any nonzero iAdd is true, and 0 leaves the month.
            If iAdd Then
                sdate1 = modAddTime(sdate1, iAdd, 1)
            End If
            'write back the new "current" date with adjustment to move forwar or not.
            ModDataFunGetFirstDayofPeriod = sdate1
        Else
            ' Without a twelve-month year a period is LmDaysInPeriod days, as modCalcPeriod counts.
            ModDataFunGetFirstDayofPeriod = sdate1.AddDays(iAdd * ModCustomer.LmDaysInPeriod)
        End If

    End Function

    Friend Function ModDataFunGetLastDayofPeriod(ByVal iAdd As Integer, ByVal sDate As String) As DateTime
        Dim sdate1 As DateTime
        Dim iDays As Double
        sdate1 = ModDataFunGetFirstDayofPeriod(iAdd, sDate)
        If ModCustomer.bmIsYearTwelveMonths Then
            ' sdate1 is the 1st here, so this adds DaysInMonth - 1: February 2012 adds 29 - 1 = 28
            ' days, landing on the 29th.
            iDays = System.DateTime.DaysInMonth(sdate1.Year, sdate1.Month) - sdate1.Day
            ModDataFunGetLastDayofPeriod = sdate1.AddDays(iDays)
        Else
            ModDataFunGetLastDayofPeriod = sdate1.AddDays(ModCustomer.LmDaysInPeriod - 1)
        End If

    End Function

    Friend Function ModDataTestImportDate(ByVal sdate As String) As String

        imError = 0

        ' Blank input returns smDate with imError at 0.
        If Trim(sdate) = "" Then
            ModDataTestImportDate = smDate
            Exit Function
        End If

        If InStr(sdate, "/") > 0 Then
            Dim satemp() As String
            Try
                satemp = Split(sdate, "/", -1, CompareMethod.Text)
                ' Exactly two parts means month/year, e.g. "04/2010", completed to "04/01/2010";
                ' full dates fall through to the general test.
                If UBound(satemp) = 1 Then
                    sdate = satemp(0) & "/01/" & satemp(1)
                    'Here we do month/1/year
                    ModDataTestImportDate = modTestDate(sdate)
                    Exit Function
                End If
            Catch
            End Try
        End If

        sdate = ModFunTestMSDate(sdate, True)
        ' ChangeToMDY runs only when ModFunTestMSDate left imError at 0.
        If imError = 0 Then
            sdate = ChangeToMDY(sdate)
        End If
        ModDataTestImportDate = sdate

    End Function

    Friend Function modTestDateFast(ByVal sdate As String) As String
        'This is for a date that should just be  straight dates

        imError = 0
        Try
            ' CDate follows the current culture's date order. On failure imError is 4 and the text
            ' is returned unchanged.
            sdate = ChangeDateToMDY(CDate(sdate))
        Catch
            imError = 4
        End Try
        Return sdate

    End Function


End Module
