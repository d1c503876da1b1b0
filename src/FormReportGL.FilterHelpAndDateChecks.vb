' Builds the help text shown for each kind of report filter field, inserts a selection with F2
' into whichever value box is being edited, and checks the report's date ranges before a report
' may be created. The four help builders only concatenate fixed lines, each ended by smFeed, with
' headed entries marked by cmBold and cmSplit. psubTestDates reads balBoxes as From/Through pairs,
' fills saDatesPrint and saDates, and leaves its result in imError and bOkayToCreate for the
' caller. psubTestTag also reports through imError, so the last of the two to run decides its
' value.
Imports System.Data.OleDb
Partial Public Class FormReportGL
    Inherits MasterForm

#Region "variables"
#End Region

    ''' <summary>
    ''' Returns help text for text fields and reads no form state beyond the smFeed, cmBold and
    ''' cmSplit markers. It only describes the filter syntax; nothing here applies a filter.
    ''' </summary>
    Private Function pfunIncludeAlpha() As String
        Dim sMess As String

        ' Headed lines start with cmBold, then the filter token, then cmSplit and its meaning.
        ' Lines without cmBold are indented continuations of the entry above them.
        sMess = "Alphanumeric data.  Case insensitive: A = a." & smFeed
        sMess &= cmBold & "Filter values:" & smFeed
        sMess &= cmBold & "cat  " & cmSplit & "Only include records if field is cat or CAT or Cat." & smFeed
        sMess &= cmBold & "?cat  " & cmSplit & "contains cat. Include cat, catch and SCATHING MAD." & smFeed
        sMess &= cmBold & "?1500  " & cmSplit & "contains 1500. Include 1500, 001-1500, 221500999." & smFeed
        sMess &= cmBold & "?blank  " & cmSplit & "has no value (enter all 6 characters)." & smFeed
        sMess &= cmBold & "?value  " & cmSplit & "has any value (enter all 6 characters)." & smFeed
        sMess &= cmBold & ">A  " & cmSplit & "is greater than A.  Will include B, AB" & smFeed
        sMess &= cmBold & "<M  " & cmSplit & "is less than M." & smFeed
        sMess &= "     Enter both to only include Ab through Lz" & smFeed
        sMess &= cmBold & "-1500  " & cmSplit & "Exclude if field contains 1500 will" & smFeed
        sMess &= "     exclude: 1500, 001-1500, 221500999." & smFeed
        sMess &= "     Exclude is typically used as the only field Filter, implying you want all records EXCEPT Filter values." & smFeed
        sMess &= smFeed

        ' Covers the "#start.length" form. The sample shows that a request line must come before
        ' one or more value lines.
        sMess &= cmBold & "Partial field value" & smFeed
        sMess &= cmBold & "#  " & cmSplit & "Apply the Filter beginning at a String position for a given Length in a value." & smFeed
        sMess &= cmBold & "#1.7  " & cmSplit & "Start at position 1 for a length of 7 characters." & smFeed
        sMess &= cmBold & "#4.9  " & cmSplit & "Start at position 4 for a length of 9 characters." & smFeed
        sMess &= cmBold & "#5.99 " & cmSplit & "Start at position 5 for any remaining length." & smFeed

        sMess &= "Sample:" & smFeed
        sMess &= "     At least two lines are required, the Filter request and one or more values." & smFeed
        sMess &= "#1.1 = Filter request for position 1, length of 1." & smFeed
        sMess &= "A    = Value.  Include if first character is A or a." & smFeed
        sMess &= "     Adam would be include." & smFeed
        sMess &= "     apple would be included." & smFeed
        sMess &= "     Banana would be excluded." & smFeed
        sMess &= "Another partial field sample:" & smFeed
        sMess &= "#6.3 = Filter request for position 6, length of 3" & smFeed
        sMess &= "000 = Value." & smFeed
        sMess &= "002 = Another value." & smFeed
        sMess &= "     If fields contained the following values, then:" & smFeed
        sMess &= "     9999900088 is included because Position 6.3 = Filter 000" & smFeed
        sMess &= "     9999900188 is excluded because Position 6.3 = 001 (not a Filter)" & smFeed
        sMess &= "     9999900277 is included because position 6.3 = 002" & smFeed

        ' The empty line separates the partial-value section from the hyphen-segment section.
        sMess &= smFeed
        sMess &= cmBold & "#1 and #2 and #3 ..." & smFeed
        sMess &= "Single digits can be used when ALL field values contain hyphens.  The digit signifies which hyphenated value is desired from the filter list." & smFeed
        sMess &= "   Sample field value: 123-45-6789 or, for General Ledger numbers only, blanks function the same way: 123 45 6789" & smFeed
        sMess &= "     #1 Apply Filters to first hyphenated value." & smFeed
        sMess &= "        If Filter value was 123, the above would be included." & smFeed
        sMess &= "     #2 Apply Filters to second hyphenated value." & smFeed
        sMess &= "        If Filter value was 45, the above would be included." & smFeed
        sMess &= "     #3 Apply Filters to third hyphenated value." & smFeed
        sMess &= "        If Filter value was 6789, the above would be included." & smFeed
        sMess &= "# is typically used with general ledger account numbers so as to only include certain cost centers or account numbers when separated by a hyphen." & smFeed
        sMess &= "Sample entry:" & smFeed
        sMess &= "#1 (apply Filters to first hyphenated value)" & smFeed
        sMess &= "123 (a Filter. Include records with this value)" & smFeed
        sMess &= "124 (a Filter. Also include records with this value)" & smFeed

        Return sMess
    End Function
    ''' <summary>
    ''' Rate help shows values with five decimals. So "&gt;4.5" with "&lt;7.25" is described as
    ''' 4.5000 through 7.24999.
    ''' </summary>
    Private Function pfunIncludeRate() As String
        Dim sMess As String

        sMess = "Numeric data." & smFeed
        sMess &= cmBold & "Filter values:" & smFeed
        sMess &= cmBold & "0  " & cmSplit & "Only include records if field equals zero." & smFeed
        sMess &= cmBold & "8.25  " & cmSplit & "equals 8.25000." & smFeed
        sMess &= cmBold & "?8  " & cmSplit & "contains 8. Include 8.50000, 4.68000." & smFeed
        sMess &= cmBold & ">0  " & cmSplit & "is greater than zero." & smFeed
        sMess &= cmBold & ">4.5  " & cmSplit & "is greater than 4.50000." & smFeed
        sMess &= cmBold & "<7.25  " & cmSplit & "is less than 7.25000." & smFeed
        sMess &= "     Enter both filters to only include 4.5000 through 7.24999" & smFeed
        sMess &= cmBold & "-8.25  " & cmSplit & "Exclude if field equals 8.25000." & smFeed
        sMess &= "        Exclude is typically used as the only field filter, implying you want all records EXCEPT filter values." & smFeed

        Return sMess
    End Function
    ''' <summary>
    ''' Same layout as the rate help, but amounts are shown with two decimals and thousands
    ''' separators.
    ''' </summary>
    Private Function pfunIncludeNumeric() As String
        Dim sMess As String

        sMess = "Numeric data." & smFeed
        sMess &= cmBold & "Filter values:" & smFeed
        sMess &= cmBold & "0  " & cmSplit & "Only include records if field equals zero." & smFeed
        sMess &= cmBold & "500  " & cmSplit & "equals 500.00." & smFeed
        sMess &= cmBold & "?55  " & cmSplit & "contains 55. Include 55.00, 1,556.00, 888.55." & smFeed
        sMess &= cmBold & ">0  " & cmSplit & "is greater than zero." & smFeed
        sMess &= cmBold & ">45  " & cmSplit & "is greater than 45.00." & smFeed
        sMess &= cmBold & "<9000  " & cmSplit & "is less than 9,000.00." & smFeed
        sMess &= "     Enter both filters to only include 45.01 through 8,999.99" & smFeed
        sMess &= cmBold & "-1000  " & cmSplit & "Exclude if field equals 1,000.00." & smFeed
        sMess &= "        Exclude is typically used as the only field filter, implying you want all records EXCEPT filter values." & smFeed

        Return sMess
    End Function
    ''' <summary>
    ''' Help for whole-number counts such as months. The range sample "&gt;36" with "&lt;61" leaves
    ''' 37 through 60.
    ''' </summary>
    Private Function pfunIncludeMonth() As String
        Dim sMess As String

        sMess = "Numeric data." & smFeed
        sMess &= cmBold & "Filter values:" & smFeed
        sMess &= cmBold & "0  " & cmSplit & "Only include records if field equals zero." & smFeed
        sMess &= cmBold & "12  " & cmSplit & "equals 12." & smFeed
        sMess &= cmBold & "?4  " & cmSplit & "contains 4. Include 24, 48, 4." & smFeed
        sMess &= cmBold & ">0  " & cmSplit & "is greater than zero." & smFeed
        sMess &= cmBold & ">36  " & cmSplit & "is greater than 36." & smFeed
        sMess &= cmBold & "<61  " & cmSplit & "is less than 61." & smFeed
        sMess &= "     Enter both filters to only include 37 through 60" & smFeed
        sMess &= cmBold & "-12  " & cmSplit & "Exclude if field equals 12." & smFeed
        sMess &= "        Exclude is typically used as the only field filter, implying you want all records EXCEPT filter values." & smFeed

        Return sMess
    End Function

    Private Sub psubF2()
        'F2 Add must not add anything to the tboxvalues field and add selected field name to tboxvalues
        '  but should restore tboxvalues of the prior selected task.
        'Prevent F2 from being able to take focus when tboxvalue has the focus
        If btnF2.Enabled = False Then Exit Sub

        ' The target box depends on which edit mode flag is set. If neither flag is set, F2 does
        ' nothing.
        If bUpdatingFieldValues Then
            ' List index 0 is skipped, so no insert happens when iLboxNumber is 0 or below.
            If iLboxNumber > 0 Then
                qBox = tboxValues
                QsubEditAdd()
                ' Reselects list entry iLboxNumber after QsubEditAdd, so the list keeps its
                ' selection.
                lboxFields.SelectedIndex = iLboxNumber
                ' bLetMeThrough is True only while Focus runs, so any focus events raised by that
                ' call see it set. It is reset right afterwards.
                bLetMeThrough = True
                tboxValues.Focus()
                bLetMeThrough = False
            End If

        ElseIf bUpdatingTBoxValues Then
            ' iTbox indexes balBoxes and picks the value box whose edit is in progress.
            qBox = CType(balBoxes.Item(iTbox), TextBox)
            QsubEditAdd()

            bLetMeThrough = True
            qBox.Focus()
            bLetMeThrough = False
        End If

    End Sub

    ''' <summary>
    ''' Sets imError to the index of the first date box (1 to 12) whose Tag is "Error", or to 0 if
    ''' there is none.
    ''' </summary>
    Private Sub psubTestTag()
        Dim i As Integer
        imError = 0
        For i = 1 To 12
            ' Is tests reference identity. A match therefore needs Tag to hold the same string
            ' object as the literal "Error", such as a value assigned from that literal.
            If CType(balBoxes.Item(i), TextBox).Tag Is "Error" Then
                imError = i
                Exit For
            End If
        Next
    End Sub

    Private Sub psubTestDates()
        Dim i As Integer
        Dim qBox As TextBox
        Dim sFromDate As String = ""
        Dim sThruDate As String = ""

        ' Both results are reset first, so an earlier failure or success cannot carry into this
        ' check.
        imError = 0
        bOkayToCreate = False

        ' Pair i reads boxes 2i-1 (From) and 2i (Through); for example, i = 3 reads boxes 5 and 6.
        ' The test 2i < Count-1 stops the loop before the last box, which holds the projection
        ' months read below.
        For i = 1 To 7
            If i * 2 < balBoxes.Count - 1 Then
                qBox = CType(balBoxes.Item((i * 2) - 1), TextBox)
                ' The Calculate pair is stored exactly as typed. All other pairs pass through
                ' ChangeToMDY first.
                If i = 1 Then
                    sFromDate = qBox.Text
                Else
                    sFromDate = ChangeToMDY(qBox.Text)
                End If
                saDatesPrint(i, 1) = sFromDate
                ' "Any Date" makes the range open-ended: a From becomes modDateYYYY(" ") and a
                ' Through becomes the far 2199 bound.
                If sFromDate = "Any Date" Then
                    saDates(i, 1) = modDateYYYY(" ")
                Else
                    saDates(i, 1) = modDateYYYY(sFromDate)
                End If
                qBox = CType(balBoxes.Item(i * 2), TextBox)
                If i = 1 Then
                    sThruDate = qBox.Text
                Else
                    sThruDate = ChangeToMDY(qBox.Text)
                End If
                saDatesPrint(i, 2) = sThruDate
                If sThruDate = "Any Date" Then
                    saDates(i, 2) = modDateYYYY("12/31/2199")
                Else
                    saDates(i, 2) = modDateYYYY(sThruDate)
                End If

                'Test From date from Through date
                If saDates(i, 1) <= saDates(i, 2) Then
                    imError = 0
                Else
                    ' Records the first failing pair and stops the loop, so later pairs are not
                    ' stored in saDates on this call.
                    imError = i
                    Exit For
                End If
            Else
                Exit For
            End If
        Next

        'Also test the projection months
        If imError = 0 Then
            ' For report 97, a blank or "0" months box is rewritten to "00" so that it passes the
            ' blank test on the next line.
            qBox = CType(balBoxes.Item(balBoxes.Count - 1), TextBox)
            If imReportNumber = 97 AndAlso (Trim(qBox.Text) = "" Or Trim(qBox.Text) = "0") Then qBox.Text = "00"
            ' sFromDate still holds the From text of the last pair processed. A blank months box,
            ' or a last From of a single space, reports error 7.
            If Trim(qBox.Text) = vbNullString Or sFromDate = " " Then imError = 7
        End If

        'Show error message
        If imError = 0 Then
            bOkayToCreate = True
        Else
            Dim sWhichDate As String = vbNullString
            Dim sWhatType As String = "Date Range Error"
            ' Maps the error index to the label of its date pair, so the message names the row the
            ' user must fix.
            Select Case imError
                Case 1
                    sWhichDate = "Calculate"
                Case 2
                    sWhichDate = lblAcq.Text
                Case 3
                    sWhichDate = lblReview.Text
                Case 4
                    sWhichDate = lblAltBegin.Text
                Case 5
                    sWhichDate = lblTakePrior.Text
                Case 6
                    sWhichDate = lblDisposed.Text
                Case 7
                    sWhichDate = LabelField58.Text
                Case 8
                    sWhichDate = "Report Title can not be blank."
                    sWhatType = "Report Title error."
            End Select
            ' imError is saved before qfunMsgBox and restored after it, so the caller still sees
            ' the failing index.
            Dim iTemp As Integer = imError
            'The next line is because the error number has both date range error number, but msgbox number is report number.
            If imError <> 8 AndAlso imError <> 7 Then sWhichDate &= " From date: " & ShowAnyDate(sFromDate) & " is greater than Through date: " & ShowAnyDate(sThruDate)
            qfunMsgBox(sWhatType & smFeed & smFeed & sWhichDate, "Error", "K", "K", "1")
            imError = iTemp
            'Restore Report name if applicable
            If imError = 8 Then
                tboxReportName.Text = sMyReportName
                Exit Sub
            End If
        End If

        'okay if okay to creat
        If bOkayToCreate Then
            ' In EOM mode the first six characters of the converted Calculate dates, compared here
            ' as month and year, must match. If they differ, creation is refused with imError = 1.
            If bEOM Then
                sFromDate = saDates(1, 1).Substring(0, 6)
                sThruDate = saDates(1, 2).Substring(0, 6)
                'Test to make sure From and Thru date are the same month 
                '    and year, if they are not then return error
                If sFromDate <> sThruDate Then
                    Dim smess As String = "Calculate From date and Calculate Through Date must be the same month and year."
                    qfunMsgBox(smess, "Calc date error", "K", "K", "1")
                    bOkayToCreate = False
                    imError = 1
                    Exit Sub
                End If
            ElseIf imReportNumber = 97 Or bAuditRecap Then
                ' The report 97 and audit recap paths both measure the Calculate range in months.
                ' Only report 97 enforces the 37-month cap.
                Dim datTfrom, datTThru As Date
                datTfrom = modGetDate(tboxCalcFrom.Text, True)
                datTThru = modGetDate(tboxCalcThru.Text, True)
                ' Adding 1 counts both end months. If modCalcTime returns 36 the period is 37 and
                ' is allowed; if it returns 37 the period is 38 and report 97 rejects it.
                Dim lAPlus1mo As Long = modCalcTime(datTfrom, datTThru, 1) + 1L

                If lAPlus1mo > 37L AndAlso imReportNumber = 97 Then
                    Dim smess As String = "Calculate From date can be the current or a future date." & smFeed
                    smess &= "Calculate Through date must be equal to or greater than the From date." & smFeed
                    smess &= "Together, they create a projection period for virtually any future point in time." & smFeed
                    smess &= "The maximum length of any period, however, is limited to 37 months." & smFeed
                    smess &= smFeed
                    smess &= "To obtain results for a " & lAPlus1mo & " month period, run the report multiple" & smFeed
                    smess &= "times, using appropriate From and Through dates for each run." & smFeed
                    qfunMsgBox(smess, "Projection date range error.  Period exceeds maximum.", "K", "K", "1")
                    bOkayToCreate = False
                    imError = 1
                    Exit Sub
                End If
                ' The inclusive month count is stored for the report's projection after the cap
                ' check has passed.
                imProjectionMonths = CInt(lAPlus1mo)
            End If
        End If
    End Sub

End Class
