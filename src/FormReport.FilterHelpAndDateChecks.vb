' Builds the filter help text for alphanumeric, numeric and month fields, runs the edit helper
' when btnF2 is enabled, and checks the report form's date ranges and title before a report is
' created. The help builders only join fixed lines: smFeed ends each line, and cmBold and cmSplit
' mark a line's key and where the key ends and its description begins. psubTestDates walks the
' From/Through textbox pairs in balBoxes, fills saDates and saDatesPrint, and counts the date
' ranges to test. It then sets imError and bOkayToCreate for the caller to read. Its last checks
' require a same-month Calculate range when bEOM is set, and cap report 97 projection periods at
' 37 months.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Partial Public Class FormReport
    Inherits MasterForm

    ''' <summary>
    ''' Returns the help text by reassigning the function name, each step appending one line ended
    ''' by smFeed. Lines led by cmBold pair a filter example with its meaning across cmSplit. The
    ''' text only describes the filter syntax; no matching is done here.
    ''' </summary>
    Private Function pfunIncludeAlpha() As String
        pfunIncludeAlpha = "Alphanumeric data.  Case insensitive: A = a." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "Filter values:" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "cat  " & cmSplit & "Only include records if field is cat or CAT or Cat." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "?cat  " & cmSplit & "contains cat. Include cat, catch and SCATHING MAD." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "?1500  " & cmSplit & "contains 1500. Include 1500, 001-1500, 221500999." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "?blank  " & cmSplit & "has no value (enter all 6 characters)." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "?value  " & cmSplit & "has any value (enter all 6 characters)." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & ">A  " & cmSplit & "is greater than A.  Will include B, AB" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "<M  " & cmSplit & "is less than M." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     Enter both to only include Ab through Lz" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "-1500  " & cmSplit & "Exclude if field contains 1500 will" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     exclude: 1500, 001-1500, 221500999." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     Exclude is typically used as the only field Filter, implying you want all records EXCEPT Filter values." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "Partial field value" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "#  " & cmSplit & "means to apply a Filter beginning at a String position for a given Length in a value." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "#1.7  " & cmSplit & "Start Filter at position 1 for a length of 7 characters." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "#4.9  " & cmSplit & "Start Filter at position 4 for a length of 9 characters." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "#5.99 " & cmSplit & "Start Filter at position 5 for any remaining length." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "At least TWO lines are required:" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "  The Filter Request on the first line." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "  The Filter value second line (plus an additional line for each additional Filter value)." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "Sample two line entry for a Partial field value:" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "#1.1 = Filter Request for position 1, length of 1." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "A    = Value.  Include if first character is A or a." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     Adam would be included." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     apple would be included." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     Banana would not be included." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "A sample three line entry for two partial field values" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "#6.3 = Filter Request for position 6, length of 3" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "000 = Value." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "002 = Another value." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     If fields contained the following values, then:" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     9999900088 is included because Position 6.3 = Filter value 000" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     9999900188 is not included because Position 6.3 = 001 (not a Filter value)" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     9999900277 is included because position 6.3 = Filter value 002" & smFeed

        pfunIncludeAlpha = pfunIncludeAlpha & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & cmBold & "#1 and #2 and #3 ..." & smFeed

        pfunIncludeAlpha = pfunIncludeAlpha & "Single digits can be used when ALL field values contain hyphens.  The digit signifies which hyphenated value is desired from the filter list." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "   Sample field value: 123-45-6789 (for General Ledger numbers only, hyphen logic is also applied to 123 45 6789 or 123.45.6789)" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     #1 Apply Filters to first hyphenated value." & smFeed

        pfunIncludeAlpha = pfunIncludeAlpha & "        If Filter value was 123, the above would be included." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     #2 Apply Filters to second hyphenated value." & smFeed

        pfunIncludeAlpha = pfunIncludeAlpha & "        If Filter value was 45, the above would be included." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "     #3 Apply Filters to third hyphenated value." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "        If Filter value was 6789, the above would be included." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "# is typically used with general ledger account numbers so as to only include certain cost centers or account numbers when separated by a hyphen, space or dot." & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "Sample entry:" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "#1 (apply Filters to first hyphenated value and select only the following two values)" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "123 (a Filter. Include records with this value)" & smFeed
        pfunIncludeAlpha = pfunIncludeAlpha & "124 (a Filter. Also include records with this value)" & smFeed

    End Function

    ''' <summary>
    ''' Uses the same layout as the alphanumeric help, with amounts as examples. It has no ?blank,
    ''' ?value or partial-position entries.
    ''' </summary>
    Private Function pfunIncludeNumeric() As String
        pfunIncludeNumeric = "Numeric data." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & "Filter values:" & smFeed

        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & "0  " & cmSplit & "Only include records if field equals zero." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & "500  " & cmSplit & "equals 500.00." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & "?55  " & cmSplit & "contains 55. Include 55.00, 1,556.00, 888.55." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & ">0  " & cmSplit & "is greater than zero." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & ">45  " & cmSplit & "is greater than 45.00." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & "<9000  " & cmSplit & "is less than 9,000.00." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & "     Enter both filters to only include 45.01 through 8,999.99" & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & cmBold & "-1000  " & cmSplit & "Exclude if field equals 1,000.00." & smFeed
        pfunIncludeNumeric = pfunIncludeNumeric & "        Exclude is typically used as the only field filter, implying you want all records EXCEPT filter values." & smFeed

    End Function

    ''' <summary>
    ''' Opens with the same "Numeric data." heading as the numeric help, but its examples are whole
    ''' numbers sized like month counts rather than amounts.
    ''' </summary>
    Private Function pfunIncludeMonth() As String
        pfunIncludeMonth = "Numeric data." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & "Filter values:" & smFeed

        pfunIncludeMonth = pfunIncludeMonth & cmBold & "0  " & cmSplit & "Only include records if field equals zero." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & "12  " & cmSplit & "equals 12." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & "?4  " & cmSplit & "contains 4. Include 24, 48, 4." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & ">0  " & cmSplit & "is greater than zero." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & ">36  " & cmSplit & "is greater than 36." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & "<61  " & cmSplit & "is less than 61." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & "     Enter both filters to only include 37 through 60" & smFeed
        pfunIncludeMonth = pfunIncludeMonth & cmBold & "-12  " & cmSplit & "Exclude if field equals 12." & smFeed
        pfunIncludeMonth = pfunIncludeMonth & "        Exclude is typically used as the only field filter, implying you want all records EXCEPT filter values." & smFeed

    End Function

    ''' <summary>
    ''' Does nothing unless btnF2 is enabled. One of two editing modes picks the box handed to
    ''' QsubEditAdd through qbox: the shared tboxValues while field values are updated, or the
    ''' balBoxes entry at iTbox while a form box is updated. With neither flag set, nothing happens.
    ''' </summary>
    Private Sub psubF2()
        If Me.btnF2.Enabled = False Then Exit Sub
        If bUpdatingFieldValues = True Then
            ' A list position of 0 or less skips the edit. After the edit, the list selection is
            ' set back to iLboxNumber.
            If iLboxNumber > 0 Then
                qbox = tboxValues
                QsubEditAdd()
                lboxFields.SelectedIndex = iLboxNumber
                ' bLetMeThrough is true only for the duration of the Focus call, so a handler that
                ' runs because of this focus change sees it set; it is cleared right after.
                bLetMeThrough = True
                tboxValues.Focus()
                bLetMeThrough = False
            End If
        ElseIf bUpdatingTBoxValues = True Then

            ' iTbox indexes balBoxes directly, so it must be a valid index of a TextBox in that
            ' list.
            qbox = CType(balBoxes(iTbox), TextBox)
            QsubEditAdd()
            bLetMeThrough = True
            qbox.Focus()
            bLetMeThrough = False
        End If
    End Sub
    ''' <summary>
    ''' Sets imError to the first of boxes 1 through 12 whose Tag is the "Error" string and stops
    ''' there; it stays 0 when none is marked. Index 12 is read, so balBoxes needs at least 13
    ''' entries.
    ''' </summary>
    Private Sub psubTestTag()
        Dim iNdx As Integer
        imError = 0
        For iNdx = 1 To 12
            With CType(balBoxes(iNdx), TextBox)
                If .Tag Is "Error" Then
                    imError = iNdx
                    Exit Sub
                End If
            End With
        Next


    End Sub

    ''' <summary>
    ''' Checks each From/Through pair and the report title, leaving imError at 0 and bOkayToCreate
    ''' True only when every check passes. An imError of 1 to 6 names the failing pair and 7 a blank
    ''' title. iDateFieldsToTest ends as the number of pairs 2 through 5 that restrict dates, or 0
    ''' after a range error.
    ''' </summary>
    Private Sub psubTestDates()


        imError = 0

        bOkayToCreate = False
        Dim iLoop As Integer
        Dim qb As TextBox
        Dim sDT1 As String = ""
        Dim sDT2 As String = ""
        iDateFieldsToTest = 0
        For iLoop = 1 To 6
            Dim bNoTest As Boolean = True
            ' Pair k uses boxes 2k-1 (From) and 2k (Through), and is handled only when 2k is below
            ' the last index, which holds the title. With 14 boxes the last index is 13, so all
            ' six pairs run; with 8 boxes only pairs 1 to 3 do.
            If iLoop * 2 < balBoxes.Count - 1 Then
                qb = CType(balBoxes(iLoop * 2 - 1), TextBox)
                ' Pair 1 (Calculate) is taken as typed, while the other pairs go through
                ' ChangeToMDY first. The text, not the converted value, is kept in saDatesPrint.
                If iLoop = 1 Then sDT1 = qb.Text Else sDT1 = ChangeToMDY(qb.Text)
                saDatesPrint(iLoop, 1) = sDT1
                ' An "Any Date" From is converted from a blank and does not count as a date
                ' filter.
                If sDT1 = "Any Date" Then
                    saDates(iLoop, 1) = modDateYYYY(" ")
                Else
                    saDates(iLoop, 1) = modDateYYYY(sDT1)
                    ' Only pairs 2 through 5 are counted. Clearing bNoTest marks this pair as
                    ' counted, so a set Through date does not count it twice.
                    If iLoop > 1 And iLoop < 6 Then
                        iDateFieldsToTest += 1
                        bNoTest = False
                    End If
                End If
                qb = CType(balBoxes(iLoop * 2), TextBox)
                If iLoop = 1 Then sDT2 = qb.Text Else sDT2 = ChangeToMDY(qb.Text)
                saDatesPrint(iLoop, 2) = sDT2
                ' An "Any Date" Through becomes a fixed far-future date, leaving the range open at
                ' that end.
                If sDT2 = "Any Date" Then
                    saDates(iLoop, 2) = modDateYYYY("12/31/2199")

                Else
                    saDates(iLoop, 2) = modDateYYYY(sDT2)
                    If bNoTest = True Then
                        If iLoop > 1 And iLoop < 6 Then
                            iDateFieldsToTest += 1
                        End If
                    End If
                End If


                ' The converted values are compared as strings, so modDateYYYY's output must sort
                ' in date order. The first reversed pair stops the loop, with sDT1 and sDT2 still
                ' holding its texts for the message.
                If saDates(iLoop, 1) <= saDates(iLoop, 2) Then
                    imError = 0
                Else
                    imError = iLoop
                    iDateFieldsToTest = 0
                    Exit For
                End If


            End If
        Next

        If imError = 0 Then
            ' The last box in balBoxes is the report title. For report 97, a blank or "0" title is
            ' replaced by "00" before the blank check, so it cannot fail that check.
            iLoop = balBoxes.Count - 1
            qb = CType(balBoxes(iLoop), TextBox)
            If imReportNumber = 97 AndAlso (Trim(qb.Text) = "" Or Trim(qb.Text) = "0") Then qb.Text = "00"

            ' Comparing to Nothing is true for an empty string, so a blank title sets error 7. A
            ' single-space From text in the last pair read does the same.
            If Trim(qb.Text) = Nothing Or sDT1 = " " Then imError = 7

        End If


        If imError = 0 Then

            bOkayToCreate = True

        Else
            Dim sMsg As String = Nothing
            Dim sHeader As String = "Date Range Error"
            ' Codes 1 to 6 map to the label of the date pair at that position, while 7 supplies
            ' the whole message and header.
            Select Case imError
                Case 1
                    sMsg = "Calculate"
                Case 2
                    sMsg = "Begin"
                Case 3
                    sMsg = "Review"
                Case 4
                    sMsg = "Alternate Begin"
                Case 5
                    sMsg = "Take Prior Thru"
                Case 6
                    sMsg = "Disposal"
                Case 7
                    sMsg = "Report Title can not be blank."
                    sHeader = "Report Title error."

            End Select
            ' imError is saved and put back after the message box, so the caller sees the failing
            ' pair or 7.
            Dim iTemp As Integer = imError
            If imError <> 7 Then
                sMsg = sMsg & " From date: " & ShowAnyDate(sDT1) & " is greater than Through date: " & ShowAnyDate(sDT2)
            End If
            qfunMsgBox(sHeader & smFeed & smFeed & sMsg, "Error", "K", "K", "1")
            imError = iTemp
            ' A title error restores the box to sMyReportName and returns. A date error falls
            ' through, but bOkayToCreate is still False, so the checks below are skipped.
            If imError = 7 Then
                Me.tboxReportName.Text = sMyReportName
                Exit Sub
            End If
        End If


        If bOkayToCreate = True Then
            ' With bEOM set, the first six characters of the two converted Calculate dates must
            ' match; the message treats them as month and year.
            If bEOM = True Then
                sDT1 = saDates(1, 1).Substring(0, 6)
                sDT2 = saDates(1, 2).Substring(0, 6)
                If sDT1 <> sDT2 Then
                    Dim sMsg As String = "Calculate From date and Calculate Through Date must be the same month and year."
                    qfunMsgBox(sMsg, "Calc date error", "K", "K", "1")
                    bOkayToCreate = False
                    imError = 1
                    Exit Sub
                End If
            ElseIf imReportNumber = 97 Or bAuditRecap = True Then
                Dim dSource As Date
                Dim dTarget As Date
                dSource = modGetDate(Me.tboxCalcFrom.Text, True)
                dTarget = modGetDate(Me.tboxCalcThru.Text, True)
                Dim mAllowableMonths As Long
                ' Adding one counts both end months. If modCalcTime returns 36, the period is 37
                ' and passes; if it returns 37, the period is 38 and report 97 refuses it.
                mAllowableMonths = modCalcTime(dSource, dTarget, 1) + 1
                If mAllowableMonths > 37 Then
                    If imReportNumber = 97 Then
                        Dim sMsg As String = "Calculate From date can be the current or a future date." & smFeed
                        sMsg = sMsg & "Calculate Through date must be equal to or greater than the From date." & smFeed
                        sMsg = sMsg & "Together, they create a projection period for virtually any future point in time." & smFeed
                        sMsg = sMsg & "The maximum length of any period, however, is limited to 37 months." & smFeed
                        sMsg = sMsg & smFeed
                        sMsg = sMsg & "To obtain results for a " & mAllowableMonths & " month period, run the report multiple" & smFeed
                        sMsg = sMsg & "times, using appropriate From and Through dates for each run." & smFeed
                        qfunMsgBox(sMsg, "Projection date range error.  Period exceeds maximum.", "K", "K", "1")
                        bOkayToCreate = False
                        imError = 1
                        Exit Sub
                    End If
                End If
                ' Reached for audit recaps of any length and for report 97 within the cap; the
                ' count is stored in imProjectionMonths.
                imProjectionMonths = CInt(mAllowableMonths)
            End If

        End If
    End Sub
End Class
