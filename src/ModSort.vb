Module ModSort
    ''' <summary>
    ''' Set when a "2\" subtotal entry is accepted. modSortfunAddExtraDescFields splits field 2 only
    ''' while it is True.
    ''' </summary>
    Friend bmMySubtotalsSplitField2 As Boolean = False
    ''' <summary>
    ''' Highest zero-based split level found in field 2, from 0 to 3. One more than this is the
    ''' number of AddDesc fields.
    ''' </summary>
    Friend imMySubtotalsSplitMaximum As Integer = 0
    ''' <summary>
    ''' Text typed after "2\". It is applied only when all four split levels occur.
    ''' </summary>
    Friend smMySubtotalsSplitSortOrder As String = ""
    Friend bmMySubtotals As Boolean = False
    ''' <summary>
    ''' Two-digit field numbers joined without separators, with "2\" as a marker for the split
    ''' fields, for example "012\05".
    ''' </summary>
    Friend smMySubtotalFields As String = ""

    ''' <summary>
    ''' Builds a fixed-width key for one field so keys compare as plain strings. The company code in
    ''' samCompanies(0, 1) picks which field numbers get special handling, and "ABQ" gets the value
    ''' unchanged.
    ''' </summary>
    Friend Function pfunModSort(iFd As Integer, sVal As String, sType As String, iLen As Integer) As String
        'sType is data type  d  n m r a
        'itype field type from mod mandatory field table
        Dim sRet As String
        Dim sUsVal As String
        Dim sUCaseItem As String

        sUsVal = sVal
        'm n r d a
        If iLen = 99 Then
            iLen = 40
        End If
        Select Case UCase(ModCustomer.samCompanies(0, 1))
            Case "SLQ"
                Select Case sType
                    Case "D"
                        sRet = modDateYYYY(sVal)
                    Case "N", "R"
                        sRet = modZeroFill(sVal, iLen)
                    Case "M"
                        ' The key is one sign character followed by the value formatted by
                        ' modFormatRight to width iLen. Every minus is replaced by a blank, so
                        ' "-12.50" becomes "0" and modFormatRight(" 12.50", iLen) with its digits
                        ' inverted and blanks made "Z", so negatives sort before "1" positives and
                        ' in order, compared as text or ordinally.
                        iLen += 1
                        Dim smsign As String = "1"
                        If InStr(sVal, "-", CompareMethod.Text) > 0 Then
                            smsign = "0"
                            sVal = Replace(sVal, "-", " ")
                        End If

                        sRet = smsign & modFormatRight(sVal, iLen - 1)
                        If smsign = "0" Then sRet = smsign & modSortfunNegativeKey(sRet.Substring(1))

                    Case Else
                        Select Case iFd
                            ' These fields are cut or padded to 100 characters whatever iLen says.
                            Case 1, 13, 15, 17, 19
                                'UCASE
                                If Len(sVal) > 100 Then
                                    sRet = UCase(sVal.Substring(0, 100))
                                Else
                                    sRet = UCase(sVal.PadRight(100))
                                End If
                            Case 6 To 11
                                'numeric a yyyymmdd
                                Dim iLoop As Integer
                                Dim sItem As String
                                ' Only digits, "." and "," count as numeric after trimming. A
                                ' blank value becomes " ", which fails the test and is padded as
                                ' text.
                                sUCaseItem = Trim(UCase(sVal))
                                If sUCaseItem = "" Then
                                    sUCaseItem = " "
                                End If
                                Dim isnumeric As Boolean
                                isnumeric = True
                                For iLoop = 0 To Len(sUCaseItem) - 1
                                    sItem = sUCaseItem.Substring(iLoop, 1)
                                    Select Case sItem
                                        Case "."
                                            'do nothing
                                        Case ","
                                            'do nothing
                                        Case "0"
                                            'do nothing
                                        Case "1"
                                            'do nothing
                                        Case "2"
                                            'do nothing
                                        Case "3"
                                            'do nothing
                                        Case "4"
                                            'do nothing
                                        Case "5"
                                            'do nothing
                                        Case "6"
                                            'do nothing
                                        Case "7"
                                            'do nothing
                                        Case "8"
                                            'do nothing
                                        Case "9"
                                            'do nothing
                                        Case Else
                                            isnumeric = False
                                            Exit For
                                    End Select
                                Next iLoop
                                If isnumeric Then
                                    ' CDec still rejects strings such as "1.2.3" that pass the
                                    ' character test, and those fall back to padded text.
                                    Try
                                        Dim dTest As Decimal = CDec(sVal)
                                        sRet = modZeroFill(sVal, iLen)
                                    Catch
                                        sRet = sUCaseItem.PadRight(iLen)
                                    End Try
                                Else
                                    sRet = sUCaseItem.PadRight(iLen)
                                End If
                            Case Else
                                ' PadRight never shortens, so a value longer than iLen keeps its
                                ' full length.
                                sRet = UCase(sVal.PadRight(iLen))
                        End Select
                End Select
            Case "ABQ"
                ' The value is returned as passed, with no padding or case change.
                sRet = sUsVal
            Case Else
                Select Case sType
                    Case "D"
                        sRet = modDateYYYY(sVal)
                    Case "N", "R"
                        sRet = modZeroFill(sVal, iLen)
                    Case "M"
                        iLen += 1
                        Dim smsign As String = "1"
                        If InStr(sVal, "-", CompareMethod.Text) > 0 Then
                            smsign = "0"
                            sVal = Replace(sVal, "-", " ")
                        End If

                        sRet = smsign & modFormatRight(sVal, iLen - 1)
                        If smsign = "0" Then sRet = smsign & modSortfunNegativeKey(sRet.Substring(1))

                    Case Else
                        Select Case iFd
                            ' Here only field 1 gets the 100-character treatment and fields 13 to
                            ' 17 get the numeric test, unlike the "SLQ" branch.
                            Case 1
                                'UCASE
                                If Len(sVal) > 100 Then
                                    sRet = UCase(sVal.Substring(0, 100))
                                Else
                                    sRet = UCase(sVal.PadRight(100))
                                End If
                            Case 13 To 17
                                'numeric a yyyymmdd
                                Dim iLoop As Integer
                                Dim sItem As String
                                sUCaseItem = Trim(UCase(sVal))
                                If sUCaseItem = "" Then
                                    sUCaseItem = " "
                                End If
                                Dim isnumeric As Boolean
                                isnumeric = True
                                For iLoop = 0 To Len(sUCaseItem) - 1
                                    sItem = sUCaseItem.Substring(iLoop, 1)
                                    Select Case sItem
                                        Case "."
                                            'do nothing
                                        Case ","
                                            'do nothing
                                        Case "0"
                                            'do nothing
                                        Case "1"
                                            'do nothing
                                        Case "2"
                                            'do nothing
                                        Case "3"
                                            'do nothing
                                        Case "4"
                                            'do nothing
                                        Case "5"
                                            'do nothing
                                        Case "6"
                                            'do nothing
                                        Case "7"
                                            'do nothing
                                        Case "8"
                                            'do nothing
                                        Case "9"
                                            'do nothing
                                        Case Else
                                            isnumeric = False
                                            Exit For
                                    End Select
                                Next iLoop
                                If isnumeric Then
                                    Try
                                        Dim dTest As Decimal = CDec(sVal)
                                        sRet = modZeroFill(sVal, iLen)
                                    Catch
                                        sRet = sUCaseItem.PadRight(iLen)
                                    End Try
                                Else
                                    sRet = sUCaseItem.PadRight(iLen)
                                End If
                            Case Else
                                sRet = UCase(sVal.PadRight(iLen))
                        End Select
                End Select

        End Select

        Return sRet

    End Function
    ''' <summary>
    ''' Inverts each digit and turns blanks into "Z" so larger negative amounts sort first.
    ''' </summary>
    Friend Function modSortfunNegativeKey(sKey As String) As String
        Dim sOut As New System.Text.StringBuilder(sKey.Length)
        For Each c As Char In sKey
            If c >= "0"c AndAlso c <= "9"c Then
                sOut.Append(ChrW(AscW("9"c) - (AscW(c) - AscW("0"c))))
            ElseIf c = " "c Then
                sOut.Append("Z"c)
            Else
                sOut.Append(c)
            End If
        Next
        Return sOut.ToString()
    End Function
    ''' <summary>
    ''' True only when bmNegativeOkay is set and field 9 of samRecord ends in "-". An empty field 9
    ''' gives False.
    ''' </summary>
    Friend Function ModFunIsSamNegative() As Boolean
        ModFunIsSamNegative = False
        If bmNegativeOkay Then
            If Len(samRecord(9)) > 0 AndAlso samRecord(9).Substring(Len(samRecord(9)) - 1, 1) = "-" Then
                ModFunIsSamNegative = True
            End If
        End If
    End Function
    Friend Sub ModSubTHRIFTYMakeSamNegative()
        'every major must have a sam negative flag set when a negative number is to be entered in field six through eleven, or twenty five.
        'the igenerated sub that cleans this up will note that SAM negative is being used and will not set the non-sam field to negative twice on import.
        'we have to target fields six through eleven, twenty five, twenty six 
        'sam must always be on (set up by creating posting cut).
        If bmNegativeOkay Then
            Dim iFields As Integer = 0
            Dim iherefd As Integer = 0
            If Len(samRecord(9)) > 0 AndAlso samRecord(9).Substring(Len(samRecord(9)) - 1, 1) = "-" Then
                ' Fields 4, 5, 19, 24, 25 and 26 are the ones whose sign is changed. For example
                ' 1234.5 in field 4 becomes "-1,234.50". Blank fields are skipped, and text that
                ' CDec cannot read is left as it is.
                For iFields = 1 To 6 'six fields..
                    Select Case iFields
                        Case 1
                            iherefd = 4
                        Case 2
                            iherefd = 5
                        Case 3
                            iherefd = 19
                        Case 4
                            iherefd = 24
                        Case 5
                            iherefd = 25
                        Case 6
                            iherefd = 26
                    End Select
                    If iherefd > 0 Then
                        If Trim(samRecord(iherefd)) <> "" Then
                            Dim dAmount As Decimal = 0.0
                            Try
                                dAmount = CDec(samRecord(iherefd))
                                ' With this flag off only positive amounts are flipped, so a
                                ' second run leaves an amount negative. With it on every nonzero
                                ' amount is flipped, so a second run restores the original sign.
                                If Not bmMorePPQMethodsAreInUse Then
                                    'minus
                                    If dAmount > 0 Then
                                        '- value
                                        'we want make sam field negative and force non-sam field to be also
                                        'we need to make non-sam field zero so get negative of its current value.
                                        samRecord(iherefd) = Format(dAmount * -1, "#,###0.00")
                                    End If
                                Else
                                    'nothing is negative ever
                                    If dAmount <> 0 Then
                                        'nothing is - value
                                        'we want make sam field negative and force non-sam field to be also
                                        'we need to make non-sam field zero so get negative of its current value.
                                        samRecord(iherefd) = Format(dAmount * -1, "#,###0.00")
                                    End If

                                End If
                            Catch
                                'continue if error
                            End Try
                        End If
                    End If
                Next iFields
            End If
        End If

    End Sub
    Friend Function ModFunTHRIFTYMakeNonSamNegative(sRec As String) As String
        'f we have got a sam negative then we possibly need to wipe it out and make it positive.
        'every major must have a sam negative flag set when a negative number is to be entered in field six through eleven, or twenty five.
        'we have to target fields six through eleven, twenty five, twenty six 
        'the igenerated sub that cleans this up will note that SAM negative is being used and will not set the non-sam field to negative twice on import.
        If bmNegativeOkay Then
            ' A leading blank element and delimiter are added before splitting so that
            ' samfields(1) is the first field of sRec, matching the samRecord numbering used
            ' elsewhere in this module.
            Dim samfields() As String = Split(" " & cmChar & sRec, cmChar, -1, CompareMethod.Text)
            Dim iFields As Integer = 0
            Dim iherefd As Integer = 0
            ' sRec must hold at least nine delimited fields, and at least 26 when field 9 ends in
            ' "-", because these reads sit outside the Try and would throw.
            If Len(samfields(9)) > 0 AndAlso samfields(9).Substring(Len(samfields(9)) - 1, 1) = "-" Then
                For iFields = 1 To 6 'six fields..
                    Select Case iFields
                        Case 1
                            iherefd = 4
                        Case 2
                            iherefd = 5
                        Case 3
                            iherefd = 19
                        Case 4
                            iherefd = 24
                        Case 5
                            iherefd = 25
                        Case 6
                            iherefd = 26
                    End Select
                    If iherefd > 0 Then
                        If Trim(samfields(iherefd)) <> "" Then
                            Dim dAmount As System.Decimal = 0
                            Try
                                dAmount = CDec(samfields(iherefd))
                                'sam has negative set
                                If Not bmMorePPQMethodsAreInUse Then
                                    'minus
                                    If dAmount > 0 Then
                                        'we want sam field to be negative and non-sam field also to be negative.
                                        'we make sam negative and since non-sam = 0 we make that negative.
                                        samfields(iherefd) = Format(dAmount * -1, "#,###0.00")
                                    End If
                                Else
                                    'nothing is negative ever
                                    If dAmount <> 0 Then
                                        'nothing has negative value      
                                        'we want sam field to be negative and non-sam field also to be negative.
                                        'we make sam negative and since non-sam = 0 we make that negative.
                                        samfields(iherefd) = Format(dAmount * -1, "#,###0.00")
                                    End If
                                End If
                            Catch
                                'continue if error
                            End Try
                        End If
                    End If
                Next iFields
                ' Substring(2) strips the leading blank and one delimiter added at the split, so
                ' this relies on cmChar being a single character.
                sRec = Join(samfields, cmChar).Substring(2)
            End If
        End If
        Return sRec

    End Function
    Friend Function modfunTHRIFTYTestMySubtotalValues(fForm As System.Windows.Forms.Form, sTheirEntry As String, sMyFields As String) As Integer
        'we return a nonzero error code.
        'sTheirEntry contains a low of the error is invalid field and which it is.
        'we return return a non-zero error code
        'and build a message as below for the form feeder to pass to qFunmsgbox.
        'return 1 invalid field character for split
        'return 3 invalid maximum number of subtotal fields 
        'return 999 invalid combination of number and non-number in field number.

        'smMySubtotalFields contains the field numbers delimited by "\".  
        'the first comma delimited entry if 2\, can have an extra non-number character in it to 
        'represent the sort order for extra subtotal fields.  
        '?\0230
        'other wise no comma and the sMyFields that user sent is retured, or all fields 1 to imMax in zero filled form.
        'the global setting for the maximum extra fields allowed is stored in global imMaxSubtotals.

        smMySubtotalFields = ""
        ' The outputs are cleared first so a new entry leaves no result from an earlier call.
        bmMySubtotalsSplitField2 = False
        'if blank then return an empty form and all fields are subtotals.
        'so make smMySubtotal = all fieds.
        If Trim(sMyFields) = "" Then
            ' A blank field list is built from every field with a nonzero length. For example
            ' fields 1, 2 and 4 give "\01\02\04".
            For i As Integer = 1 To imMaxFields
                'if a blank field then not a field...
                If iaFLen(i) <> 0 Then
                    sMyFields = sMyFields & "\" & modZeroFill(CStr(i), 2)
                End If
            Next i
        End If

        imError = 0
        Dim sInvalid As String
        smMySubtotalsSplitSortOrder = ""
        sInvalid = ""

        ' A blank entry returns 0 with no message and leaves smMySubtotalFields empty.
        If Trim(sTheirEntry) = "" Then GoTo imDone
        Try
            Dim aEntries() As String = Split(sTheirEntry, ",", -1, CompareMethod.Text)
            'if split, SHELL MSDOSfind a form field number that is invalid it will return immediately.
            'our answer to this should be a blank screen with all fields enabled.  For FORM RPTs.
            If UBound(aEntries) > (imMaxSubtotals - 1) Then
                imError = 3
            End If
            If imError = 0 Then
                'now test each one to see if it passes our smMyRptfieldsstring.
                For i As Integer = 0 To UBound(aEntries)
                    If Len(aEntries(i)) >= 2 Then
                        ' An entry beginning "2\" marks field 2 for splitting. Any text after the
                        ' backslash is kept as the split sort order, and the entry is cut back to
                        ' "2\" so it passes the length test below.
                        If aEntries(i).Substring(0, 2) = "2\" Then
                            'possible extra split field
                            'if len > 2 then +| for asc or -| for desc preceeding \ character
                            'we know here that element 5 <> ""
                            'it must have passed earlier tests.
                            If Len(aEntries(i)) > 2 Then
                                smMySubtotalsSplitSortOrder = aEntries(i).Substring(2)
                            End If
                            aEntries(i) = "2\"

                        End If
                    End If
                    ' An entry longer than two characters sets error 1 but the loop goes on. A
                    ' later entry can replace it with 2 or 999, and while imError is nonzero no
                    ' more field numbers are appended.
                    If Len(aEntries(i)) > 2 Then
                        imError = 1
                        Try
                            Dim iTest As Integer = CInt(aEntries(i))
                        Catch ex As Exception
                            imError = 999
                        End Try
                    Else
                        If aEntries(i) = "2\" Then
                            'if we have a 2 length \2 then we already have a possible split
                            'in order to point to an extra split field in its 
                            'then add the two extra ones.
                            ReDim imMyReportSubtotals(5)
                            'change the numbers to our extra split fields loc.
                            smMySubtotalFields = smMySubtotalFields & "2\"
                            'set this field flag to so that later while creating the form screens and labels
                            'we will know to call a routine that creates extra (up to four) field vars that point to the
                            'extra fields discovered (input form data file) 
                            bmMySubtotalsSplitField2 = True
                        Else
                            ' Field numbers are matched as "\" plus two digits. So "3" looks for
                            ' "\03" in a list such as "\01\03" and cannot match part of another
                            ' number.
                            Dim stest As String = "\" & modZeroFill(aEntries(i), 2)
                            If InStr(sMyFields, stest) = 0 Then
                                'subtotalled field must be in a field list.
                                'look for the char value in the field list
                                imError = 2
                                sInvalid = aEntries(i)
                                Exit For
                            Else
                                'valid
                                If imError = 0 Then
                                    smMySubtotalFields = smMySubtotalFields & modZeroFill(aEntries(i), 2)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ex.ToString()
            'test for invalid number chars.
            imError = 999
        End Try
        ' Error 2 means the field number is not in sMyFields, and the message names the entry that
        ' failed.
        If imError <> 0 Then
            'build an error message and
            'either respond with just a blank return string with error = 2
            'or with an error and an extra or amended message.
            Dim sErrorMessage As String = "Entry: " & sTheirEntry & smFeed & smFeed
            Select Case imError
                Case 1
                    sErrorMessage = sErrorMessage & "Exceeds maximum field number length of two." & smFeed
                Case 2
                    sErrorMessage = sErrorMessage & "Invalid field number: " & sInvalid
                Case 3
                    sErrorMessage = sErrorMessage & "Maximum fields to Subtotal is " & imMaxSubtotals & "."
                Case 999
                    sErrorMessage = sErrorMessage & "Invalid combination of characters."
            End Select
            sErrorMessage = sErrorMessage & smFeed
            ModForm.qfunMsgBox(sErrorMessage, "Invalid Subtotal entry", "O", "O", "1")

        End If
imDone:
        Return imError

    End Function
    Friend Sub modSortsubInitializeExtraFields(ifld As Integer)
        bmMySubtotalsSplitField2 = True
        'for a report enable screen it will change our sam field sort definition screen
        'by increasing the number of screen labels and boxes by 4 (if more than one field is entered in field location 2 
        'according to the multiple rule above) 
        'and adding new variables to pass the addl information back and forth from 4 new field numbers
        'for form rpt screen, it will change the screen fields enabling all.
        'field definitions and screen labels..
        'for their fields, the leading field will use the first addl and the others will use the next...
        'extra fields as in report same as they entered, only one entered is stored in saram(2)
        'because of our additional program coding we must nuke the unwanted fields according to the 
        'subtotals they entered.
        Try
            ' The Catch covers an array that was never allocated. ReDim without Preserve clears
            ' any subtotal values already held.
            If UBound(ModCustomer.imMyReportSubtotals) < 4 Then
                ReDim ModCustomer.imMyReportSubtotals(5)
            End If
        Catch
            ReDim ModCustomer.imMyReportSubtotals(5)
        End Try
        ' One description field of type "A" and length 30 is created per split level, from ifld
        ' upward. For example a maximum of 2 gives AddDesc#1 to AddDesc#3.
        For i As Integer = 1 To imMySubtotalsSplitMaximum + 1
            'ifld is memaxfields + 1
            saFName(ifld + (i - 1)) = "AddDesc#" & i
            saFType(ifld + (i - 1)) = "A"
            iaFLen(ifld + (i - 1)) = 30
            ' The index is taken relative to imMaxFields + 1. With ifld = imMaxFields + 1 and a
            ' maximum of 3 it writes slots 0 to 3, inside the bound of 5 set above.
            ModCustomer.imMyReportSubtotals(ifld + (i - 1) - (imMaxFields + 1)) = 0
        Next
    End Sub
    Friend Function modSortfunAddExtraDescFields(alin As ArrayList, ibeginfield As Integer) As ArrayList
        'for increaseing the number of subtotals, splitting and splitting again
        'define 4 additional fields beyond imMaxFields named x1 through x4
        '1234 mode
        'after modifiedvalues would change the \2 code to \2\31 for fld 31 etc.
        'we would change the field desc fld 3 to %desc fld 31, %desc fld 32
        'only called by report function
        If alin.Count = 0 Or Not bmMySubtotalsSplitField2 Then
            modSortfunAddExtraDescFields = alin
            Exit Function
        End If

        imMySubtotalsSplitMaximum = 0
        Dim alout As New ArrayList
        'to contain new separated lines.

        psubmodLVUpdatePbar(1, "Splitting " & ModCustomer.saShortFName(2) & "\values ....", 1, alin.Count)
        For igo = 0 To alin.Count - 1
            If (igo + 1) Mod 50D = 0 Then
                psubmodLVUpdatePbar(2, " ", igo + 1, alin.Count)

                ' On cancel the input list is returned unchanged and any lines already split are
                ' discarded.
                If bmCancelPBar Then
                    modSortfunAddExtraDescFields = alin
                    Exit Function
                End If
            End If
            Dim sframe As String = alin(igo)
            'fld2\
            'create up to four new fields from just one.
            'lets find out how many are in there now.
            modUnpack(sframe)
            ' An empty field 2 still splits into one empty element, so imMySubtotalsSplitMaximum
            ' never stays below 0 and at least one AddDesc field is made.
            Dim safds() As String = Split(samRecord(2), "\", -1, CompareMethod.Text)
            'i is the field to create in alin.
            Dim i As Integer
            Dim sval As String = ""
            ' Exactly four fields are appended to every line, so all lines keep the same field
            ' count, and pieces past the fourth are dropped. For example field 2 "A\B" appends
            ' "A", "B", "" and "", and raises the maximum to at least 1.
            For i = 0 To 3
                If i <= UBound(safds) Then
                    'i = field number
                    If i > imMySubtotalsSplitMaximum Then imMySubtotalsSplitMaximum = i
                    sval = safds(i)
                Else
                    sval = ""
                End If
                sframe = sframe & cmChar & sval

            Next
            alout.Add(sframe)
        Next
        ' This must run after the loop. It creates one AddDesc field per split level, so it needs
        ' the final imMySubtotalsSplitMaximum gathered over every line.
        modSortsubInitializeExtraFields(ibeginfield)
        'IMMYREPORTLIST CONTAINS THE VALID FIELD NUMBERS WE WANT TO KEEP HERE
        'IMMAXFIELDS + 1 - IMMAXFIELDS + 4 WE NEED TO WORK ON OK BUT WE
        'MAY HAVE A PROBLEM.  ACU STARTS A BCK ARRAY SUCH AS OURS
        'AT 1 BUT VB NET THIS IS ZERO.

        If bmMySubtotals Then
            Dim sMySubtotalFieldslastfour As String = ""
            Select Case imMySubtotalsSplitMaximum
                Case 0
                    sMySubtotalFieldslastfour = "31"
                Case 1
                    sMySubtotalFieldslastfour = "3132"
                Case 2
                    sMySubtotalFieldslastfour = "313233"
                Case 3
                    sMySubtotalFieldslastfour = "31323334"
                    'check here for the sort negation 
                    If smMySubtotalsSplitSortOrder <> "" Then
                        'any v slot should be 1 converted to 31
                        'in the sxfield string..
                        sMySubtotalFieldslastfour = ""
                        For inc As Integer = 0 To Len(smMySubtotalsSplitSortOrder) - 1
                            Select Case smMySubtotalsSplitSortOrder.Substring(inc, 1)
                                Case "1" : sMySubtotalFieldslastfour = sMySubtotalFieldslastfour & "31"
                                Case "2" : sMySubtotalFieldslastfour = sMySubtotalFieldslastfour & "32"
                                Case "3" : sMySubtotalFieldslastfour = sMySubtotalFieldslastfour & "33"
                                Case "4" : sMySubtotalFieldslastfour = sMySubtotalFieldslastfour & "34"
                            End Select
                        Next inc
                    End If

            End Select


            ' Every "2\" marker left by the entry check is replaced with the two-digit numbers of
            ' the new fields. These are fixed values 31 to 34 and are not taken from ibeginfield.
            smMySubtotalFields = smMySubtotalFields.Replace("2\", sMySubtotalFieldslastfour)

        End If
        psubmodLVUpdatePbar(3, " ", 0, 0)
        modSortfunAddExtraDescFields = alout


    End Function
    Friend Sub modsubTHRIFTYInitializeMySubtotals(tboxreportname As System.Windows.Forms.TextBox, lboxfields As System.Windows.Forms.ListBox, lblfields As System.Windows.Forms.Label, lblgonow As System.Windows.Forms.Label, labelsubtotals As System.Windows.Forms.Label, tboxmysubtotals As System.Windows.Forms.TextBox, tooltip1 As System.Windows.Forms.ToolTip)
        'bmMysubtotals was tested in initiate push button.
        'tboxmysubtotals is set to visible and loc properly below
        '2009.8 change to one line information message at top of screen only here and remove
        ' msgbox
        lboxfields.Height -= 75
        ' The list box is shrunk by 75 and moved down by 75. This keeps its bottom edge fixed
        ' while making room for the message line and the subtotal box above it.
        lboxfields.Top += 75
        lblfields.Top += 75
        lblgonow.Top = 2

        lblgonow.Left = lblfields.Left + 1

        labelsubtotals.Left = 60
        labelsubtotals.Top = lblgonow.Top + lblgonow.Height + 4

        tboxmysubtotals.Left = labelsubtotals.Left + labelsubtotals.Width + 5
        tboxmysubtotals.Top = lblgonow.Top + lblgonow.Height
        ' Fourteen characters hold up to seven comma-separated single-digit field numbers.
        tboxmysubtotals.MaxLength = 14
        ' This flag makes modSortfunAddExtraDescFields replace the "2\" marker in
        ' smMySubtotalFields.
        bmMySubtotals = True
        With lblgonow
            .Text = ("Enter Subtotal field numbers separated by a comma.  Report will sort and subtotal beginning with leftmost field number.")
            If Trim(tboxmysubtotals.Text) <> "" Then
                .Text += "  Example for Trial Balance: " & tboxmysubtotals.Text
            End If

            .Visible = True
        End With
        tboxmysubtotals.Visible = True
        labelsubtotals.Visible = True
        tooltip1.SetToolTip(lblgonow, " Enter one or more Subtotal fields in the below box. ")
        tooltip1.SetToolTip(tboxmysubtotals, " Enter one or more field numbers to sort and subtotal. " & smFeed & " If blank, report order will be same as Record Listing screen. ")

        tboxreportname.Tag = Nothing 'flag change detection - it could be a save.
        psubModColorSetAControlColor(tboxreportname, "TEXTBOX")

    End Sub
End Module
