' Validates and normalizes typed date strings, converts money text to and from signed and
' bracketed forms, and splits and joins delimited records held in the module array samRecord. Date
' checks report through the shared imError code (9 blank, 4 bad characters or shape, 6 year
' outside 1900 to 2199, 7 bad month, day or separator count) and return the input, or the partly
' rebuilt text, when they fail. modTestDate parses month-first patterns itself and hands other
' cultures to ModFunTestMSDate. ModFunTestMSDate parses with CDate and sends a month-first string
' back to modTestDate only when the parsed day disagrees with the typed middle part. modPack
' expects the layout modUnpack builds: a blank slot at index 0, so fields start at index 1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Partial Module moddata

    ''' <summary>
    ''' Returns the date as shown by ShowAnyDate when every check passes; otherwise it returns the
    ''' input or the digits rebuilt so far, with the reason left in imError.
    ''' </summary>
    Function modTestDate(sDate1 As String) As String

        Dim sDate As String = ""
        Dim iIndex As Integer
        Dim sTempDate As String = ""
        Dim iMark As Integer
        Dim ctempdate As Char
        Dim stempData As String
        Dim iYear As Integer
        Dim iMonth As Integer
        Dim sToday As String = ""

        imError = 0 ' initialize
        ' Blank or all-space input stops here with code 9 and an empty result.
        If Trim(sDate1) = "" Then
            imError = 9
            Return ""
        End If

        ' Only the month-first patterns fall through to the digit-by-digit parsing below; other
        ' patterns go to ModFunTestMSDate. That function calls back here only under month-first
        ' patterns, so the two cannot loop as long as modfunGetDatePattern gives the same answer.
        Select Case UCase(modfunGetDatePattern())
            Case "M/D/YYYY", "MM/DD/YYYY", "MM/DD/YY", "M/D/YY" ' ** change January 14, 2018; already decided earlier not to worry about D/M/YYYY
            Case Else
                Dim DateSeparator As String = CultureInfo.CurrentCulture.DateTimeFormat.DateSeparator.ToString()
                Dim i As Integer = 0
                ' Counts the culture's separator: a date must have exactly two, so text with one
                ' or three separators fails with code 7 before any parsing.
                For iIndex = 0 To Len(sDate1) - 1
                    If sDate1.Substring(iIndex, 1) = DateSeparator Then
                        i = i + 1
                    End If
                Next iIndex

                If i <> 2 Then
                    imError = 7
                    Return sDate1
                End If
                Return ModFunTestMSDate(Trim(sDate1), False) ' ** Changed January 14, 2018 use method used for all other date formats.  Convert to and from Double
        End Select
        iMonth = 0
        imError = 0
        Dim iContinue As Integer = 0
        Dim sDateData As String
        Dim sMark As String
        ' Keeps only digits and slashes; any other character sets code 4 and the original text is
        ' returned after the scan, so "1-5-24" is rejected here.
        For iIndex = 0 To Len(sDate1) - 1
            sMark = sDate1.Substring(iIndex, 1)
            Select Case sMark
                Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "/" ' ** do nothing
                Case Else
                    imError = 4
                    GoTo SkipCharacter
            End Select
            sDateData = sDateData & sMark
SkipCharacter:
        Next iIndex
        If imError > 0 Then
            Return sDate1
        End If
        sDate1 = Nothing
        sMark = Nothing
        ' Rebuilds the date as digits only, padding a one-digit month or day with a leading zero
        ' when its slash is reached. For "1/5/24", "1" becomes "01" at the first slash, "015"
        ' becomes "0105" at the second, and the year digits give "010524".
        For iIndex = 0 To Len(sDateData) - 1
            imError = 0 ' initialize
            Try

                ' A slash fails CInt, so imError 1 here marks a separator rather than an error; it
                ' is reset at the top of each pass.
                iMark = CInt(sDateData.Substring(iIndex, 1)) 'convert character to int

            Catch ex As Exception

                imError = 1

            End Try
            If imError = 0 Then
                sDate1 = sDate1 & sDateData.Substring(iIndex, 1)
            End If

            If imError <> 0 Then
                iContinue = 1
                If Len(sDate1) = 1 Then
                    sDate1 = "0" & sDateData.Substring(0, 1)
                ElseIf Len(sDate1) = 3 Then
                    sMark = sDate1
                    sDate1 = sMark.Substring(0, 2) & "0" & sMark.Substring(2, 1)
                ElseIf Len(sDate1) = 5 Then
                    sMark = sDate1
                    sDate1 = sMark.Substring(0, 4) & "0" & sMark.Substring(4, 1)
                End If
            End If
        Next iIndex
        ' Pads a last part that is a single digit with no slash after it, e.g. "12/5" gives "125"
        ' and then "1205".
        If iContinue > 0 Then
            Select Case Len(sDate1)
                Case 3
                    sMark = sDate1
                    sDate1 = sMark.Substring(0, 2) & "0" & sMark.Substring(2, 1)
                Case 5
                    sMark = sDate1
                    sDate1 = sMark.Substring(0, 4) & "0" & sMark.Substring(4, 1)
            End Select
        End If

        If Len(sDate1) < 4 Then
            imError = 4
            Return sDate1
        End If
        imError = 0
        Try
            ' Confirms the digits form an Integer; ten-digit strings above 2147483647 overflow and
            ' end with code 4.
            iIndex = CInt(sDate1)
        Catch ex As Exception
            imError = 4
        End Try
        If imError > 0 Then
            Return sDate1
        End If
        If Len(sDate1) = 5 Then
            sDateData = "0" & sDate1 ' they skipped the 0 before the month
        Else
            sDateData = sDate1
        End If
        ' Four digits are month and day only and take the module's smYear; six digits carry a
        ' two-digit year; any other length is kept as is.
        If Len(sDateData) = 4 Then
            sDate1 = sDateData.Substring(0, 4) & smYear ' use current year
        ElseIf Len(sDateData) = 6 Then
            ' incoming record has the year
            Dim smToday As String = CultureInfo.CurrentCulture.Calendar.TwoDigitYearMax.ToString
            ' Picks the century by comparing the two-digit year, as a string, with the last two
            ' digits of the culture's TwoDigitYearMax: with a maximum of 2049, "24" gives 2024 and
            ' "75" gives 1975.
            Dim smCurrent As String = smToday.Substring(2)
            Dim smData As String = sDateData.Substring(4, 2)
            Dim smMode As String
            If smData > smCurrent Then
                smMode = "19" ' this is old data; it changes every year
            Else
                smMode = "20"
            End If

            sDate1 = sDateData.Substring(0, 4) & smMode & sDateData.Substring(4, 2)
        Else
            sDate1 = sDateData
        End If
        ' Seven digits, or more than eight, end here with code 4.
        If Len(sDate1) <> 8 Then
            imError = 4
            Return sDate1
        End If

        imError = 0
        ' The century digits must be 19 to 21, the same 1900 to 2199 range ModFunTestMSDate
        ' applies.
        If sDate1.Substring(4, 2) < "19" Or sDate1.Substring(4, 2) > "21" Then
            imError = 6
            Return sDate1
        End If
        If sDate1.Substring(0, 2) < "01" Or sDate1.Substring(0, 2) > "12" Then
            imError = 7
            Return sDate1
        End If

        sDateData = sDate1
        ' Inserts slashes so "01052024" becomes "01/05/2024"; the day checks below read characters
        ' 3 and 4 of this form.
        sDate1 = sDateData.Substring(0, 2) & "/" & sDateData.Substring(2, 2) & "/" & sDateData.Substring(4, 4)
        If sDate1.Substring(3, 2) < "01" Then
            imError = 7
            Return sDate1
        End If
        ' Days up to 28 exist in every month, so only larger days go through CDate, which rejects
        ' values such as "02/30/2024" with code 7.
        If sDate1.Substring(3, 2) > "28" Then
            Try
                Dim dCheck As Date = CDate(sDate1)
            Catch ex As Exception
                imError = 7
            End Try
        End If
        If imError = 0 Then
            Return ShowAnyDate(sDate1)
        End If

        ' A date that fails the day checks comes back in its slashed form rather than as typed.
        Return sDate1

    End Function

    ''' <summary>
    ''' Completes a two-part dashed date. A three-character first part is taken as the month and
    ''' gets day 01 ("JAN-24" becomes "01-JAN-24"); otherwise smYear is appended ("15-JAN" becomes
    ''' "15-JAN-" plus smYear). Text without a dash, or with any other part count, is returned
    ''' unchanged.
    ''' </summary>
    Function XXXmodFunMilitaryDateAssign(ByVal smDo As String) As String

        Dim sa() As String
        Dim ttemp As String
        Dim iback As Integer

        If InStr(smDo, "-", CompareMethod.Text) Then
            Try

                sa = Split(smDo, "-", -1, CompareMethod.Text)
                iback = UBound(sa)
                If iback > 0 AndAlso iback < 2 Then
                    If Len(Trim(sa(0))) = 3 Then
                        ttemp = "01" & "-" & sa(0) & "-" & sa(1)
                    Else
                        ttemp = sa(0) & "-" & sa(1) & "-" & smYear
                    End If
                    Return ttemp
                End If

            Catch ex As Exception
            End Try

        End If

        Return smDo

    End Function
    ''' <summary>
    ''' Turns a day-month-year dashed date into month/day/year with slashes, e.g. "5-Mar-24" becomes
    ''' "03/05/24"; text it cannot read is returned unchanged.
    ''' </summary>
    Function XXXmodFunMilitaryDate(ByVal sMil As String) As String

        ' change 2/4/08 military date conversion
        Dim iback As Integer
        Dim sa() As String
        If InStr(sMil, "-", CompareMethod.Text) = 0 Then
            Return sMil
        End If
        Dim sdate As String = ""

        sMil = XXXmodFunMilitaryDateAssign(sMil)

        Try

            sa = Split(sMil, "-", -1, CompareMethod.Text)

        Catch ex As Exception
            Return sMil

        End Try

        iback = UBound(sa)
        If iback <> 2 Then
            Return sMil
        End If
        ' Only the first three letters decide the month, so "MARCH" and "Mar" both give "03"; a
        ' numeric or shorter month part is rejected.
        Dim smtemp As String = UCase(Trim(sa(1)))
        Dim stemp1 As String
        If Len(smtemp) > 2 Then
            stemp1 = UCase(smtemp.Substring(0, 3))
            Select Case stemp1
                Case "JAN"
                    smtemp = "01"
                Case "FEB"
                    smtemp = "02"
                Case "MAR"
                    smtemp = "03"
                Case "APR"
                    smtemp = "04"
                Case "MAY"
                    smtemp = "05"
                Case "JUN"
                    smtemp = "06"
                Case "JUL"
                    smtemp = "07"
                Case "AUG"
                    smtemp = "08"
                Case "SEP"
                    smtemp = "09"
                Case "OCT"
                    smtemp = "10"
                Case "NOV"
                    smtemp = "11"
                Case "DEC"
                    smtemp = "12"
                Case Else
                    Return sMil
            End Select

        Else
            Return sMil

        End If
        Dim sYear As String = Trim(sa(2))
        If sYear = "" Then
            Return sMil
        End If
        ' A one-digit year is zero-filled to two digits; longer years are kept as typed.
        If Len(sYear) < 2 Then
            sYear = modZeroFill(sYear, 2)
        End If
        Try

            sdate = smtemp & "/" & modZeroFill(sa(0), 2) & "/" & sYear

        Catch ex As Exception
            Return sMil
        End Try
        Return sdate

    End Function

    ''' <summary>
    ''' Parses with CDate under the current culture and returns the result through
    ''' ChangeDateToString; on failure it returns the input with imError set.
    ''' </summary>
    Function ModFunTestMSDate(ByVal sMSDate As String, ByVal bNumbersOK As Boolean) As String
        ' ** bNumbersOK True = numbers are OK as standalone default value
        imError = 0
        Dim sMS As String = sMSDate

        If Trim(sMSDate) = "" Then
            imError = 9
            Return ""

        End If
        Dim dTemp As Date
        Try

            dTemp = CDate(sMSDate)
            ' Years outside 1900 to 2199 give code 6 and the input is returned.
            If DatePart(DateInterval.Year, dTemp) < 1900 Or DatePart(DateInterval.Year, dTemp) > 2199 Then
                imError = 6
            Else
                Select Case UCase(modfunGetDatePattern())
                    Case "M/D/YYYY", "MM/DD/YYYY", "MM/DD/YY", "M/D/YY"
                    Case Else
                        GoTo SkipTest1
                End Select
                sMS = sMSDate ' ** bypass other processing
                Dim sa() As String
                Try
                    ' Under month-first patterns, when the middle part differs from the parsed
                    ' day, the text is passed to modTestDate and its result returned. Errors in
                    ' this check, such as a non-numeric middle part, are ignored and the CDate
                    ' result stands.
                    sa = Split(sMS, "/", -1, CompareMethod.Text)
                    If UBound(sa) > 1 Then
                        If CInt(sa(1)) <> dTemp.Day Then
                            Return modTestDate(sMS)
                        End If
                    End If

                Catch ex As Exception
                End Try

            End If
SkipTest1:
        Catch ex As Exception
            ' When standalone numbers are allowed, text CDate cannot read is taken as an OLE
            ' Automation day number through DateTime.FromOADate; this path skips the year range
            ' check.
            If bNumbersOK = True Then
                Try

                    dTemp = DateTime.FromOADate(CType(sMS, Double))

                Catch ex2 As Exception
                    imError = 4
                    Return sMSDate

                End Try
            Else
                imError = 4
            End If
        End Try
        If imError = 0 Then
            Return ChangeDateToString(dTemp, False)
        Else
            Return sMSDate

        End If

    End Function

    ''' <summary>
    ''' Zero-fills month and day to two digits and leaves the year unpadded.
    ''' </summary>
    Function XXXmodfunDateFormatToString(ByVal dDate As Date) As String
        ' showing all dates as MM/DD/YYYY
        Dim lDay As Integer = DatePart(DateInterval.Day, dDate)
        Dim lMonth As Integer = DatePart(DateInterval.Month, dDate)
        Dim lYear As Integer = DatePart(DateInterval.Year, dDate)
        Return modZeroFill(CStr(lMonth), 2) & "/" & modZeroFill(CStr(lDay), 2) & "/" & CStr(lYear)

    End Function
    ''' <summary>
    ''' Strips "$" and one kind of negative marker, setting bmNegative, and bmnegativeBrackets for
    ''' parentheses only, so callers can restore the sign. Parentheses are checked first, then a
    ''' minus anywhere, then "CR" in any case: "$(1,234.50)" gives "1,234.50" and "12.00cr" gives
    ''' "12.00". Unmarked text comes back untrimmed with both flags False.
    ''' </summary>
    Function pfunnegative(ByVal sNum As String) As String
        bmNegative = False
        bmnegativeBrackets = False
        sNum = sNum.Replace("$", "")
        If InStr(sNum, "(", CompareMethod.Text) > 0 Then
            sNum = sNum.Replace("(", " ").Replace(")", " ")
            bmNegative = True
            bmnegativeBrackets = True
            Return Trim(sNum)
        End If
        If InStr(sNum, "-", CompareMethod.Text) > 0 Then
            Dim sTemp As String = sNum.Replace("-", " ")
            bmNegative = True
            Return Trim(sTemp)
        End If
        If InStr(UCase(sNum), "CR", CompareMethod.Text) > 0 Then
            Dim sTemp As String = Replace(sNum, "cr", "", 1, -1, CompareMethod.Text)
            bmNegative = True
            Return Trim(sTemp)
        End If
        Return sNum
    End Function
    ''' <summary>
    ''' Turns a minus sign into brackets with the optional dollar inside, so "-12.50" with bdollar
    ''' True gives "($12.50)"; other text only gets the dollar prefix when asked.
    ''' </summary>
    Function modfunAddBrackets(ByVal sAddThemTo As String, ByVal bdollar As Boolean) As String
        If InStr(sAddThemTo, "-") > 0 Then
            Dim sTemp As String = Trim(sAddThemTo.Replace("-", " "))
            sAddThemTo = "("
            If bdollar = True Then
                sAddThemTo = sAddThemTo & "$"
            End If
            sAddThemTo = sAddThemTo & Trim(sTemp) & ")"
        ElseIf bdollar = True Then
            sAddThemTo = "$" & Trim(sAddThemTo)
        End If
        Return sAddThemTo

    End Function

    ''' <summary>
    ''' Zero amounts show as blank instead of "0.00".
    ''' </summary>
    Function modbracketsBlank(ByVal dAmt As Double) As String
        If dAmt = 0 Then
            Return ""
        End If
        Return modbrackets(dAmt)

    End Function


    ''' <summary>
    ''' Negative amounts lose the minus and are bracketed, so -1234.5 gives "(1,234.50)".
    ''' </summary>
    Function modbrackets(ByVal dAmt As Double) As String
        modbrackets = Format(dAmt, "#,##0.00")
        If dAmt < 0 Then
            modbrackets = "(" & Format(dAmt * -1, "#,##0.00") & ")"
        End If
        Return modbrackets
    End Function

    ''' <summary>
    ''' Rounds to two places by formatting and parsing back, so 12.3456 becomes 12.35; both steps
    ''' use the current culture's separators.
    ''' </summary>
    Function modRound(ByVal ddecimal As Decimal) As Decimal
        Return CDec(Format(ddecimal, "###0.00"))

    End Function

    ''' <summary>
    ''' Splits a delimited record into samRecord with a blank placeholder at index 0, so field n
    ''' sits at index n: "A|B" with delimiter "|" becomes " ", "A", "B".
    ''' </summary>
    Sub modUnpack(ByVal sTemp As String)
        Dim iIndex As Integer
        Dim imaxValrerel As Integer
        Dim sFDS() As String
        imError = 0
        Try
            ' Comparing with Nothing also treats an empty string as missing, which blanks every
            ' field of the existing array; that array must already reach imMaxFields or the loop
            ' fails into code 1.
            If sTemp <> Nothing Then
                samRecord = VB.Split(" " & cmChar & sTemp, cmChar, -1, CompareMethod.Text)

                ' Only VALREREL and FDS records are resized. A record with more fields than imMaxFields
                ' raises inside the copy and ends as imError 1.
                If UBound(samRecord) <> imMaxFields Then

                    ' For these two record types a short record is widened to imMaxFields, and
                    ' fields it lacks keep what ModDocVALREREL.psubModDocUSCzeroSam put there;
                    ' other types keep the incoming length.
                    Select Case smAPPU
                        Case "VALREREL", "FDS"
                            ReDim sFDS(UBound(samRecord))
                            ' turn incoming into temporary array
                            For iIndex = 0 To UBound(sFDS)
                                sFDS(iIndex) = samRecord(iIndex)
                            Next iIndex
                            ' ReDim without Preserve discards the contents, which is why the
                            ' fields were copied out first; slot 0 is not copied back.
                            ReDim samRecord(imMaxFields)
                            ' zero out ALL fields
                            ModDocVALREREL.psubModDocUSCzeroSam()
                            ' move incoming array back
                            For iIndex = 1 To UBound(sFDS)
                                samRecord(iIndex) = sFDS(iIndex)
                            Next iIndex

                    End Select

                End If
            Else

                For iIndex = 1 To imMaxFields
                    samRecord(iIndex) = " "
                Next iIndex

            End If
        Catch ex As Exception
            imError = 1
        End Try
    End Sub

    ''' <summary>
    ''' Drops the first two characters, the placeholder space and one delimiter added by modUnpack,
    ''' so "A|B" unpacks and packs back unchanged; a delimiter longer than one character would leave
    ''' part of it in front.
    ''' </summary>
    Function modPack() As String
        Return Join(samRecord, cmChar).Substring(2)
    End Function
    ''' <summary>
    ''' Builds a record of imMaxFields fields typed by saFType: "M" fields get "0.00", "N" fields
    ''' "0", others stay empty, and the last field is the literal "Default". With imMaxFields 3,
    ''' types M and N and delimiter "|", the result is "0.00|0|Default".
    ''' </summary>
    Function modfundataReturnADefaultRecord() As String
        Dim iIndex As Integer
        Dim smTemp As String = ""
        For iIndex = 1 To imMaxFields - 1
            Select Case saFType(iIndex)
                Case "M"
                    smTemp = smTemp & "0.00"
                Case "N"
                    smTemp = smTemp & "0"
                Case Else
                    smTemp = smTemp & ""
            End Select
            smTemp = smTemp & cmChar
        Next iIndex
        smTemp = smTemp & "Default"
        Return smTemp

    End Function

    ''' <summary>
    ''' Left-pads with zeros to iLength; when iLength is above 1, values already that long come back
    ''' unchanged. Blank input becomes "0" first, so "" with length 2 gives "00" and "7" with length
    ''' 3 gives "007".
    ''' </summary>
    Function modZeroFill(ByVal sValue As String, ByVal iLength As Integer) As String
        sValue = Trim(sValue)
        If iLength > 1 And (Len(sValue) >= iLength) Then
            Return sValue
        End If
        If sValue = Nothing Then
            sValue = "0"
        End If
        Dim sZeros As String = "000000000000000000000000"
        ' Lengthens the zero pool for lengths above its 24 characters so the Substring below stays
        ' in range.
        If Len(sZeros) < iLength Then
            Dim iZero As Integer = 0
            For iZero = 1 To iLength
                sZeros = sZeros & "0"
            Next iZero
        End If
        Return sZeros.Substring(0, iLength - Len(sValue)) & sValue

    End Function

    ''' <summary>
    ''' Trims, then returns the text from the first character between "!" and "z", dropping any
    ''' leading characters outside that range; text with no such character gives Nothing, and blank
    ''' input gives an empty string.
    ''' </summary>
    Function modMakeNothing(ByVal sTemp1 As String) As String

        Dim sData As String
        Dim sGiveBack As String
        Dim ii As Integer
        Dim ilen As Integer
        Dim sMark As String

        sData = Trim(sTemp1)
        sGiveBack = sData
        ilen = Len(sData)
        If ilen > 0 Then
            ii = 0
            sGiveBack = Nothing
            For ii = 0 To ilen - 1
                sMark = sData.Substring(ii, 1)
                If sMark >= "!" And sMark <= "z" Then
                    sGiveBack = sData.Substring(ii)
                    Exit For
                End If
            Next ii
        End If
        Return sGiveBack

    End Function

    ''' <summary>
    ''' Each band of 26 numbers adds one leading letter: 28 gives "AB", 53 gives "BA" and 364 gives
    ''' "MZ". Numbers above 364 come back as digits, and zero or negative numbers as "??".
    ''' </summary>
    Function modfunGetSSColumn(ByVal iNo As Integer) As String
        ' this returns alpha characters if given a number for the COLUMN letter
        If iNo > 0 And iNo < 27 Then
            ' A through Z
            Return Chr(iNo + 64)
        ElseIf iNo >= 27 And iNo <= 52 Then
            iNo = iNo - 26 ' this makes it A-Z
            Return "A" & Chr(iNo + 64) ' A is 65, B is 66, etc.
        ElseIf iNo > 52 And iNo < 79 Then
            iNo = iNo - 52 ' this makes it A-Z
            Return "B" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 78 And iNo < 105 Then
            iNo = iNo - 78 ' this makes it A-Z
            Return "C" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 104 And iNo < 131 Then
            iNo = iNo - 104 ' this makes it A-Z
            Return "D" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 130 And iNo < 157 Then
            iNo = iNo - 130 ' this makes it A-Z
            Return "E" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 156 And iNo < 183 Then
            iNo = iNo - 156 ' this makes it A-Z
            Return "F" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 182 And iNo < 209 Then
            iNo = iNo - 182 ' this makes it A-Z
            Return "G" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 208 And iNo < 235 Then
            iNo = iNo - 208 ' this makes it A-Z
            Return "H" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 234 And iNo < 261 Then
            iNo = iNo - 234 ' this makes it A-Z
            Return "I" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 260 And iNo < 287 Then
            iNo = iNo - 260 ' this makes it A-Z
            Return "J" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 286 And iNo < 313 Then
            iNo = iNo - 286 ' this makes it A-Z
            Return "K" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 312 And iNo < 339 Then
            iNo = iNo - 312 ' this makes it A-Z
            Return "L" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 338 And iNo < 365 Then
            iNo = iNo - 338 ' this makes it A-Z
            Return "M" & Chr(iNo + 64) ' B is 66, C is 67 etc.
        ElseIf iNo > 0 Then
            Return CStr(iNo)
        Else
            Return "??"
        End If

    End Function
End Module
