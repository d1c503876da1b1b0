''' <summary>
''' Holds the shared record layout and the text helpers for one customer record: a 30-field
''' accounts-receivable record whose values live in samRecord, with names, short names, types and
''' lengths in parallel arrays. psubModBELTERAGetFieldNames must run first, since it sizes those
''' arrays, fills the field table, builds the ModsFieldType code string and then calls
''' psubModFDSSIzeroSam to blank the record. The other functions read fixed slots of samRecord: slot
''' 2 is Name and slot 12 is MntMonth. modfunMultiLinePack and modfunMultiLineUnpack convert between
''' smFeed-separated multi-line text and a single line with backslash separators.
''' </summary>
Module ModFDSSInew

    Friend smFieldUnpack() As String
    Friend smMaintUnpack() As String
    Friend smMaintenanceMonth As String = ""
    Friend sscopies As Short = 2
    Friend bmIHaveAskedKenAboutDefaultEmail As Boolean = False
    Friend smMyGLPostingDate As String = ""
    Friend smInvoiceDate As String = ""

    ''' <summary>
    ''' Returns the Name field, prefixed with "* " when the MntMonth field holds exactly "N/A".
    ''' </summary>
    Friend Function modfunDelinquent() As String
        modfunDelinquent = samRecord(2)
        If samRecord(12) = "N/A" Then modfunDelinquent = "* " & samRecord(2)
    End Function

    ''' <summary>
    ''' Any exception from Split falls back to the three elements "0", "Error", "0", so
    ''' smMaintUnpack is still set after a failed split.
    ''' </summary>
    Friend Sub modMaintenanceUnpack(ByVal sUnpack As String)
        Try
            smMaintUnpack = Split(sUnpack, "/", -1, CompareMethod.Text)
        Catch
            smMaintUnpack = Split("0/Error/0", "/", -1, CompareMethod.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Puts a two-digit prefix on the MntMonth code so that plain text order matches calendar
    ''' order, with "MON" as "00MON" sorting before "01JAN". Any value not listed, such as "N/A", is
    ''' returned unchanged.
    ''' </summary>
    Friend Function modfunMaintMonth() As String
        modfunMaintMonth = samRecord(12)
        Select Case modfunMaintMonth
            Case "MON"
                modfunMaintMonth = "00MON"
            Case "JAN"
                modfunMaintMonth = "01JAN"
            Case "FEB"
                modfunMaintMonth = "02FEB"
            Case "MAR"
                modfunMaintMonth = "03MAR"
            Case "APR"
                modfunMaintMonth = "04APR"
            Case "MAY"
                modfunMaintMonth = "05MAY"
            Case "JUN"
                modfunMaintMonth = "06JUN"
            Case "JUL"
                modfunMaintMonth = "07JUL"
            Case "AUG"
                modfunMaintMonth = "08AUG"
            Case "SEP"
                modfunMaintMonth = "09SEP"
            Case "OCT"
                modfunMaintMonth = "10OCT"
            Case "NOV"
                modfunMaintMonth = "11NOV"
            Case "DEC"
                modfunMaintMonth = "12DEC"
        End Select
    End Function

    ''' <summary>
    ''' Expects the layout MM?DD?YYYY, reading the month from characters 0-1, the day from 3-4 and
    ''' the year from 6-9. For example, "03/07/yyyy" becomes "March 7, yyyy". Input shorter than 10
    ''' characters makes Substring throw, and a non-numeric day makes CInt throw.
    ''' </summary>
    Friend Function modfunWrittenDate(ByVal sDateToDo As String) As String
        ' "01" and any month text not matched below both stay as January.
        modfunWrittenDate = "January"
        Select Case sDateToDo.Substring(0, 2)
            Case "02"
                modfunWrittenDate = "February"
            Case "03"
                modfunWrittenDate = "March"
            Case "04"
                modfunWrittenDate = "April"
            Case "05"
                modfunWrittenDate = "May"
            Case "06"
                modfunWrittenDate = "June"
            Case "07"
                modfunWrittenDate = "July"
            Case "08"
                modfunWrittenDate = "August"
            Case "09"
                modfunWrittenDate = "September"
            Case "10"
                modfunWrittenDate = "October"
            Case "11"
                modfunWrittenDate = "November"
            Case "12"
                modfunWrittenDate = "December"
        End Select
        ' CInt drops the leading zero, so "07" is written as 7.
        Dim imDate As Integer = CInt(sDateToDo.Substring(3, 2))
        modfunWrittenDate = modfunWrittenDate & " " & CStr(imDate) & ", " & sDateToDo.Substring(6, 4)
    End Function

    Friend Sub psubModBELTERAGetFieldNames()
        '***** Field Names and Field types (Accounts Receivable) ****
        imMaxFields = 30
        ReDim samRecord(0 To imMaxFields)
        ReDim saShortFName(0 To imMaxFields)
        ReDim iaFLen(0 To imMaxFields)
        ReDim saFName(0 To imMaxFields + 5)
        ReDim saFType(0 To imMaxFields + 5)
        saFType(0) = "A"
        ' This ReDim has no Preserve, so it replaces the iaFLen array sized three lines above with
        ' a 36-element one.
        ReDim iaFLen(0 To imMaxFields + 5)
        samRecord(0) = " "
        Dim ilI As Integer
        ilI = 0
        ilI = ilI + 1
        saFName(ilI) = "OldID"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 30
        ilI = ilI + 1
        saFName(ilI) = "Name"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Attention"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Address"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "City/State"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Zip code"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 10
        ilI = ilI + 1
        saFName(ilI) = "Phone"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Email"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Original"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "D"
        iaFLen(ilI) = 10
        ilI = ilI + 1
        saFName(ilI) = "Updated"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "D"
        iaFLen(ilI) = 10
        ilI = ilI + 1
        saFName(ilI) = "Custom"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "MntMonth"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 3
        ilI = ilI + 1
        saFName(ilI) = "Maintenance PO, etc."
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Software folders, etc."
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 100
        ilI = ilI + 1
        saFName(ilI) = "Software - PPQ, etc"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 100
        ilI = ilI + 1
        saFName(ilI) = "Maintenance Info"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 100
        ilI = ilI + 1
        saFName(ilI) = "$Maint"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "M"
        iaFLen(ilI) = 16
        ilI = ilI + 1
        saFName(ilI) = "$Purchase"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "M"
        iaFLen(ilI) = 16
        ilI = ilI + 1
        saFName(ilI) = "$1stYearMaint"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "M"
        iaFLen(ilI) = 16
        ilI = ilI + 1
        saFName(ilI) = "UploadStuff"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "CC Payment page"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "A"
        iaFLen(ilI) = 90
        ilI = ilI + 1
        saFName(ilI) = "Next Due Date"
        saShortFName(ilI) = saFName(ilI)
        saFType(ilI) = "D"
        iaFLen(ilI) = 10
        ' Slots 23 to 29 are placeholder fields named "Open" with length 0, which keeps ID at slot
        ' 30.
        For ilI = 23 To 29 Step 1
            saFName(ilI) = "Open"
            saShortFName(ilI) = saFName(ilI)
            saFType(ilI) = "A"
            iaFLen(ilI) = 0
        Next ilI
        saFName(30) = "ID"
        saShortFName(30) = saFName(30)
        saFType(30) = "N"
        iaFLen(30) = 10
        ' After the leading "9", one digit is added per field in order: A=1, D=2, M=3, N=5, R=6.
        ' This gives 31 characters, so character k describes field k. Fields 9 and 10 give "2" and
        ' field 30 gives "5". A type with no case here would add no digit and shift every later
        ' position.
        ModsFieldType = "9"

        For ilI = 1 To imMaxFields Step 1
            Select Case saFType(ilI)
                Case "A"
                    ModsFieldType = ModsFieldType & "1"
                Case "D"
                    ModsFieldType = ModsFieldType & "2"
                Case "M"
                    ModsFieldType = ModsFieldType & "3"
                Case "N"
                    ModsFieldType = ModsFieldType & "5"
                Case "R"
                    ModsFieldType = ModsFieldType & "6"
            End Select
        Next ilI
        ' Blanking the record relies on saFType, which was just filled.
        psubModFDSSIzeroSam()

    End Sub

    ''' <summary>
    ''' Resets every field to its type's empty value: "" for text and dates, "0" for N, "0.00000"
    ''' for R and "0.00" for M.
    ''' </summary>
    Friend Sub psubModFDSSIzeroSam()
        Dim ilI As Integer
        For ilI = 1 To imMaxFields Step 1
            Select Case saFType(ilI)
                Case "A"
                    samRecord(ilI) = ""
                Case "N"
                    samRecord(ilI) = "0"
                Case "D"
                    samRecord(ilI) = ""
                Case "R"
                    samRecord(ilI) = "0.00000"
                Case "M"
                    samRecord(ilI) = "0.00"
            End Select
        Next ilI
        ' ID is type N and would otherwise be "0". It is left blank instead.
        samRecord(30) = ""
    End Sub

    ''' <summary>
    ''' Turns multi-line text into one line. First one trailing smFeed, which is compared as two
    ''' characters, is removed and the rest is trimmed. Then each remaining smFeed becomes "\". Text
    ''' of 0 or 1 characters comes back unchanged.
    ''' </summary>
    Friend Function modfunMultiLinePack(ByVal sPack As String) As String
        modfunMultiLinePack = sPack
        If sPack <> "" Then
            If Len(sPack) > 1 Then
                If sPack.Substring(Len(sPack) - 2, 2) = smFeed Then
                    Dim slTo As String
                    slTo = ""
                    ' When the input is exactly smFeed, slTo stays "" and the result is empty.
                    If Len(sPack) > 2 Then slTo = sPack.Substring(0, Len(sPack) - 2)
                    sPack = Trim(slTo)
                End If
                If InStr(sPack, smFeed) >= 0 Then
                    sPack = Replace(sPack, smFeed, "\")
                End If
            End If
            modfunMultiLinePack = sPack
        End If
    End Function

    ''' <summary>
    ''' Undoes modfunMultiLinePack. For example, "A\B" becomes "A" &amp; smFeed &amp; "B" &amp;
    ''' smFeed, with a feed after every kept line. Pieces that are blank after trimming are left
    ''' out, so "A\\B" gives the same result.
    ''' </summary>
    Friend Function modfunMultiLineUnpack(ByVal sUnpack As String) As String
        modfunMultiLineUnpack = ""
        smFieldUnpack = Split(sUnpack, "\", -1, CompareMethod.Text)
        If UBound(smFieldUnpack) >= 0 Then
            Dim ilI As Integer
            For ilI = 0 To UBound(smFieldUnpack) Step 1
                If Trim(smFieldUnpack(ilI)) <> "" Then
                    modfunMultiLineUnpack = modfunMultiLineUnpack & smFieldUnpack(ilI) & smFeed
                End If
                Dim slTstX As String = ""
                slTstX = Replace(smFieldUnpack(ilI), smFeed, " ")
                ' It also leaves each piece trimmed, with any embedded smFeed turned into a space,
                ' in the shared smFieldUnpack array so callers can read the lines one by one.
                smFieldUnpack(ilI) = Trim(slTstX)
            Next ilI
        Else
            modfunMultiLineUnpack = sUnpack
        End If
    End Function

End Module
