Imports System.IO

Partial Module moddata

    '
    '
    '
    Private Function pfunRentalTest(ByVal stest As String) As Boolean
        'stest has been decrypted and contains a string like:
        '<YYYMMDDOptionalmessage\optionalPricesusc40RenewalHtmlpage>  Note - this Is plain text before encryption And decryption.
        imLicenseErrorCode = 0
        ' True means the program may proceed. Only 000, 007, and the upcoming codes outside the
        ' 10-gap window or shown as upcoming return True.
        Dim bTestStatus As Boolean = False

        Dim bPastDue As Boolean = False
        Dim sLineFeed As String
        Try
            If Len(stest) < 3 Then
                imLicenseErrorCode = 1
                Return bTestStatus
            End If
            Dim sa() As String
            sa = Split(stest, "\", , CompareMethod.Text)
            ' Fewer than 13 fields means the vendor string was short, so fifteen empty fields are
            ' appended; every index read below (up to 11) then exists and is blank instead of
            ' throwing.
            If UBound(sa) < 12 Then
                stest = stest & "\\\\\\\\\\\\\\\"
                sa = Split(stest, "\", , CompareMethod.Text)
            End If
            ' Field layout of the split string: 0 code, 1-3 license date/message/page, 4-6
            ' support, 7-9 something else, 10 general message, 11 client code page.
            sLineFeed = smFeed
            sLineFeed = sLineFeed & "0 = Line 1:  3 digit code:" & smFeed
            sLineFeed = sLineFeed & "   000 = OK to proceed" & smFeed
            sLineFeed = sLineFeed & "   001 = License is coming up for renewal, but can proceed" & smFeed
            sLineFeed = sLineFeed & "   002 = License is past due, can NOT proceed.  End program." & smFeed
            sLineFeed = sLineFeed & "   003 = Support fee is due, can proceed" & smFeed
            sLineFeed = sLineFeed & "   004 = Support fee is past due, can NOT proceed.  End program." & smFeed
            sLineFeed = sLineFeed & "   005 = Something else is needed, can proceed.  Perhaps must update the program." & smFeed
            sLineFeed = sLineFeed & "   006 = Something else is needed, can NOT proceed." & smFeed
            sLineFeed = sLineFeed & "   007 = General message, no prices or anything, can proceed." & smFeed
            sLineFeed = sLineFeed & "   008 = General message, no prices or anything, can NOT proceed." & smFeed
            sLineFeed = sLineFeed & "   999 = End program" & smFeed
            sLineFeed = sLineFeed & smFeed
            sLineFeed = sLineFeed & "1 = Line 2:  License fee due date" & smFeed
            sLineFeed = sLineFeed & "2 = Line 3:  License fee optional additional message" & smFeed
            sLineFeed = sLineFeed & "3 = Line 4:  Pricesusc40Renewal   License fee renewal html page (or the FULL path as http ...   )" & smFeed
            sLineFeed = sLineFeed & smFeed
            sLineFeed = sLineFeed & "4 = Line 5:  Support fee due date" & smFeed
            sLineFeed = sLineFeed & "5 = Line 6:  Support fee optional additional message" & smFeed
            sLineFeed = sLineFeed & "6 = Line 7:  SupportCharges   Support fee renewal html page (or the FULL path as http ...   )" & smFeed
            sLineFeed = sLineFeed & smFeed
            sLineFeed = sLineFeed & "7 = Line 8:  Something else is needed due date" & smFeed
            sLineFeed = sLineFeed & "8 = Line 9:  Something else is needed REQUIRED message" & smFeed
            sLineFeed = sLineFeed & "9 = Line 10: WebPage for something else is needed html page (or the FULL path as http ...   )" & smFeed
            sLineFeed = sLineFeed & "10 = Line 11:  Codes 007 and 008 general message." & smFeed
            Dim sBasePayPath As String
            sBasePayPath = "https://www.vendor.example/prices/"
            ' sa(11) always exists after the padding above. A value not starting with HTTP gets
            ' the licenses base path, e.g. "abc" becomes ".../cli/licenses/abc.html".
            If Trim(sa(11)) <> "" Then
                'ignore a null sa(11)
                Try
                    ' Substring(0, 4) throws on values shorter than four characters. The inner
                    ' Catch then leaves the page blank instead of failing the whole check.
                    If UCase(sa(11)).Substring(0, 4) <> "HTTP" Then
                        smRentalclientCodePage = "https://www.vendor.example/cli/licenses/" & Trim(sa(11))
                    Else
                        smRentalclientCodePage = Trim(sa(11))
                    End If
                    ' InStr matches ".HTML" anywhere and in any case, so ".html" is appended only
                    ' when absent.
                    If InStr(UCase(smRentalclientCodePage), ".HTML") = 0 Then
                        smRentalclientCodePage = smRentalclientCodePage & ".html"
                    End If
                Catch ex As Exception
                    smRentalclientCodePage = ""
                End Try
            End If
            'derived from: <YYYYMMDD Optional message \ Optional path to send as renewal web page   
            ' Or a FULL path only if the renewal Is on a different website>
            '(Important!  Must add leading 0 before dates with a single digit:   03/08/2024    05/27/2024    see pattern.)

            'if a message is included, the renewal page * should * exist...this may display nothing ... but the user wants the renewal date to show on the track...

            Dim sTestCode As String
            Dim sSupportMessage As String
            Dim sWebPageToGoTo As String
            Dim sSupportDateDue As String

            Try
                Try
                    ' Rewrites the license date with leading zeros, e.g. "3/8/2024" becomes
                    ' "03/08/2024". Any parse failure returns error 4 before the code is looked
                    ' at, so even a 000 string with a bad date fails.
                    Dim saDateParts() As String = Split(sa(1), "/", , CompareMethod.Text)
                    Dim dMonth As Double = CDbl(saDateParts(0))
                    Dim dDay As Double = CDbl(saDateParts(1))
                    Dim dYear As Double = CDbl(saDateParts(2))
                    sa(1) = Format(dMonth, "00") & "/" & Format(dDay, "00") & "/" & Format(dYear, "0000")
                Catch ex As Exception
                    imLicenseErrorCode = 4
                    bTestStatus = False
                    Return bTestStatus
                End Try
                smLicenseExpirationDate = ShowAnyDate(Trim(sa(1)))
            Catch ex As Exception
                smLicenseExpirationDate = ""
            End Try
            sTestCode = Trim(sa(0))
            If sTestCode = "000" Then
                bTestStatus = True
                Return bTestStatus
            End If
            If sTestCode = "999" Then
                'A genuine code - 999
                Dim sBadCodeMessage As String
                sBadCodeMessage = smFeed
                sBadCodeMessage = sBadCodeMessage & "Client code:   " & cmSplit & smRentalClientCode & smFeed
                sBadCodeMessage = sBadCodeMessage & smFeed
                sBadCodeMessage = sBadCodeMessage & "Message 999.  Software will no longer operate" & smFeed
                ModForm.qsubOK(sBadCodeMessage, "Invalid license")
                imLicenseErrorCode = 6
                bTestStatus = False
                Return bTestStatus
            End If
            ' 007 and 008 only show sa(10), if not blank, and return before any payment logic. 008
            ' always fails with error 3.
            If sTestCode = "007" Or sTestCode = "008" Then
                ' Note use the current smLicenseExpirationDate - not the one in sa(1)
                Dim sMessage As String
                sMessage = Trim(sa(10))
                If sMessage <> "" Then
                    sLineFeed = smFeed
                    sLineFeed = sLineFeed & sMessage & smFeed
                    ModForm.qsubOK(sLineFeed, "Message")
                End If
                If sTestCode = "007" Then
                    bTestStatus = True
                    Return bTestStatus
                End If
                imLicenseErrorCode = 3
                bTestStatus = False
                Return bTestStatus
            End If
            'License fee OR Support charges
            sLineFeed = smFeed
            sSupportMessage = ""
            sWebPageToGoTo = ""
            sSupportDateDue = ""
            ' Each code pair reads its own three fields. A code matching no branch leaves the due
            ' date blank, and its parse below fails with error 4.
            If sTestCode = "001" Or sTestCode = "002" Then
                'Upcoming License fee or past due license fee
                sSupportDateDue = Trim(sa(1))
                ' Note use the current smLicenseExpirationDate - not the one in sa(1)
                sLineFeed = sLineFeed & "Software renewal price "
                If Trim(sa(2)) <> "" Then
                    sSupportMessage = Trim(sa(2))
                End If
                sWebPageToGoTo = Trim(sa(3))
            ElseIf sTestCode = "003" Or sTestCode = "004" Then
                'Upcoming Support charges or Past due Support charges
                sSupportDateDue = Trim(sa(4))
                sLineFeed = sLineFeed & "A charge for software support "
                If Trim(sa(5)) <> "" Then
                    sSupportMessage = Trim(sa(5))
                End If
                sWebPageToGoTo = Trim(sa(6))
            ElseIf sTestCode = "005" Or sTestCode = "006" Then
                'Something else needed
                sSupportDateDue = Trim(sa(7))
                sLineFeed = sLineFeed & "A charge "
                If Trim(sa(8)) <> "" Then
                    sSupportMessage = Trim(sa(8))
                End If
                sWebPageToGoTo = Trim(sa(9))
            End If
            If sWebPageToGoTo <> "" Then
                If UCase(sWebPageToGoTo).Substring(0, 4) <> "HTTP" Then
                    sBasePayPath = sBasePayPath & Trim(sWebPageToGoTo)
                Else
                    sBasePayPath = sWebPageToGoTo
                End If
            End If
            If InStr(UCase(sBasePayPath), ".HTML") = 0 Then
                sBasePayPath = sBasePayPath & ".html"
            End If
            '
            '<YYYYMMDD Optional message \ Optional path to send as renewal web page   
            ' Or a FULL path only if the renewal Is on a different website>
            '(Important!  Must add leading 0 before dates with a single digit:   03/08/2024    05/27/2024    see pattern.)
            Try
                ' Same leading-zero rewrite as the license date. An unreadable or blank due date
                ' returns error 4 before any message is shown.
                Dim saDueParts() As String = Split(sSupportDateDue, "/", , CompareMethod.Text)
                Dim dDueMonth As Double = CDbl(saDueParts(0))
                Dim dDueDay As Double = CDbl(saDueParts(1))
                Dim dDueYear As Double = CDbl(saDueParts(2))
                sSupportDateDue = Format(dDueMonth, "00") & "/" & Format(dDueDay, "00") & "/" & Format(dDueYear, "0000")
            Catch ex As Exception
                imLicenseErrorCode = 4
                bTestStatus = False
                Return bTestStatus
            End Try
            Dim sSupportDueDateAsText As String = ShowAnyDate(sSupportDateDue)    '1.  MM/DD/YYYY when paid

            'These are being paid
            ' ANY past due are CHECKED even ... presumed ...past due are insignificant
            ' FUTURE  due dates are not going to be checked
            If sTestCode = "001" Or sTestCode = "003" Or sTestCode = "005" Then
                'Upcoming License fee or upcoming support charges or something else is needed
                'if date due is before  10 days from todqy, then check them all
                '    If DateValue is before today's date, they are PASSDUE
                '    if DateValue is after today's date, they are go to the appropriate webpage.
                Try
                    ' When the gap from modCalcTime between today and the due date exceeds 10, no
                    ' notice is shown and the check passes. If either date call throws, the notice
                    ' is shown anyway.
                    If modCalcTime(modGetDate(smDate, True), modGetDate(sSupportDateDue, True), 3) > 10 Then
                        'continue with Communication 
                        bTestStatus = True
                        Return bTestStatus
                    End If
                Catch ex As Exception
                End Try
            End If

            '
            Dim sDateAsText As String
            '
            'for All messages upcoming or past due
            'Upcoming license fee
            'Past due license fee
            'Upcoming support charges
            'Past due support charges
            'something else is needed
            '
            'Upcoming license fee -  note use the current smLicenseExpirationDate - not the revised sSupportDueDateAsText
            'Past due license fee
            '
            'Upcoming support charges
            'Past due support charges
            'Something else is still needed (the license fee has been paid)


            '
            sDateAsText = sSupportDueDateAsText 'option 1.  MMM DD, YYYY version
            Try
                ' Relies on the MM/DD/YYYY form built above: Substring(3, 2) is the day and
                ' Substring(6, 4) the year. For "03/08/2024" the day prints as "8" and the year as
                ' "2024", after the month from modFunGetAlphaFullMonth.
                sDateAsText = modFunGetAlphaFullMonth(sSupportDateDue) & " " & Format(CInt(sSupportDateDue.Substring(3, 2)), "0") & ", " & sSupportDateDue.Substring(6, 4)
            Catch ex As Exception
                sDateAsText = sSupportDueDateAsText 'option 1.  MMM DD, YYYY version
            End Try

            'Do I want to check against the due date of the license OR the support?
            If modDateYYYY(sSupportDateDue) < modDateYYYY(smDate) Then
                'Create a pastdue message             'wen past due does not require payment
                bPastDue = True
                If sTestCode = "001" Then
                    ' Note use the current smLicenseExpirationDate - not the one in sa(1)
                    sTestCode = "002"
                ElseIf sTestCode = "003" Then
                    ' For 003, a license date equal to smExpirationDate keeps the upcoming support
                    ' wording. Clearing smLicenseExpirationDate drops the "will not operate" note
                    ' further down.
                    If Trim(sa(1)) = smExpirationDate Then
                        smLicenseExpirationDate = ""
                    Else
                        sTestCode = "004"
                    End If
                ElseIf sTestCode = "005" Then
                    sTestCode = "006"
                End If
            End If
            '
            If sTestCode = "001" Or sTestCode = "003" Or sTestCode = "005" Then
                'upcoming payment or something is required
                'If it is a payment, the upcoming message, force the user to the webpage
                sLineFeed = sLineFeed & "is due on or before " & sDateAsText & "." & smFeed  '1.  MMM DD, YYYY version
                sLineFeed = sLineFeed & smFeed
                sLineFeed = sLineFeed & "If payment was recently made, please ignore this message while we process and update your account." & smFeed
                sLineFeed = sLineFeed & "     Payment transaction updates are not automatic.  We are located in Florida, Eastern Time, with Monday through Friday normal business hours during which credit card payment receipts are updated." & smFeed
                sLineFeed = sLineFeed & smFeed
                If smLicenseExpirationDate <> "" Then
                    sLineFeed = sLineFeed & cmRed & "Note:" & smFeed
                    sLineFeed = sLineFeed & "The software will not operate after the due date if payment has not been made." & smFeed
                    sLineFeed = sLineFeed & "     If payment is made after the due date, your ability to access the software may be delayed due to transaction processing." & smFeed
                    sLineFeed = sLineFeed & smFeed
                End If
                If sSupportMessage <> "" Then
                    sLineFeed = sLineFeed & sSupportMessage & smFeed
                    sLineFeed = sLineFeed & smFeed
                End If
                sLineFeed = sLineFeed & smFeed
                sLineFeed = sLineFeed & cmBold & "Client code:   " & cmSplit & smRentalClientCode & smFeed
                sLineFeed = sLineFeed & smFeed
                sLineFeed = sLineFeed & "If making a payment, please copy the above Client code and paste to the credit card Comments section for proper credit." & smFeed
                If sTestCode = "001" Then
                End If
                sLineFeed = sLineFeed & smFeed
                bTestStatus = True
            ElseIf sTestCode = "002" Or sTestCode = "004" Or sTestCode = "006" Then
                'message 002 004 006 - the payment is passed due
                'due before!
                sLineFeed = sLineFeed & "was due on or before " & sDateAsText & "." & smFeed  '1.  MMM DD, YYYY version
                sLineFeed = sLineFeed & smFeed
                sLineFeed = sLineFeed & cmRed & "Note:" & smFeed
                sLineFeed = sLineFeed & "The software will not operate until payment is made." & smFeed
                sLineFeed = sLineFeed & "If payment was recently made, your account has not yet been updated.  Please try again later." & smFeed
                sLineFeed = sLineFeed & "     Payment transaction updates are not automatic.  We are located in Florida, Eastern Time, with Monday through Friday normal business hours and will update your account as soon as possible." & smFeed
                sLineFeed = sLineFeed & smFeed
                If sSupportMessage <> "" Then
                    sLineFeed = sLineFeed & sSupportMessage & smFeed
                    sLineFeed = sLineFeed & smFeed
                End If
                sLineFeed = sLineFeed & smFeed
                sLineFeed = sLineFeed & cmBold & "Client code:   " & cmSplit & smRentalClientCode & smFeed
                sLineFeed = sLineFeed & smFeed
                sLineFeed = sLineFeed & "If making a payment, please copy the above Client code and paste to the credit card Comments section for proper credit." & smFeed
                If sTestCode = "002" Then
                End If
                sLineFeed = sLineFeed & smFeed
                bPastDue = True
            End If
            Dim sMsgBoxStat As String
            ' Any button result other than "C" opens the payment page. With no page given in the
            ' string, the page is the base pay path plus ".html".
            sMsgBoxStat = ModForm.qfunMsgBox(sLineFeed & ModForm.qfunPadForBiggerMsgBox(400), "Example Vendor LLC     vendor.example", "YC-Payment", "Y", "")
            If sMsgBoxStat <> "C" Then
                ModForm.qsubShell(sBasePayPath, "", False)
            End If
        Catch ex As Exception
            imLicenseErrorCode = 2
            bTestStatus = False
            Return bTestStatus
        End Try
        ' Past due always overrides the status to False with error 5, after the message has been
        ' shown.
        If bPastDue = True Then
            imLicenseErrorCode = 5  'Just a message
            bTestStatus = False
        End If
        Return bTestStatus
    End Function
    '
    Friend Function moddatafunIsFileBusy(ByVal sfilename As String) As Boolean
        '  
        moddatafunIsFileBusy = False
        ' A missing file is never busy.
        If File.Exists(sfilename) = True Then
            Try
                ' FileShare.None fails while any other process holds the file open. Any exception
                ' here, including access denied, is reported as busy.
                File.Open(sfilename, FileMode.Open, FileAccess.Read, FileShare.None).Close()
            Catch excep As Exception
                moddatafunIsFileBusy = True
                Dim s As String
                s = smFeed
                s = s & "File is busy, most likely by a previous populate Excel." & smFeed
                s = s & smFeed
                s = s & "The transfer to Excel occurs by saving rows into a file and then opening that file with Excel." & smFeed
                s = s & "File name: " & smFeed
                s = s & sfilename & smFeed
                s = s & smFeed
                s = s & "Please either" & smFeed
                s = s & "     Close the existing file or" & smFeed
                s = s & "     ""Save as"" the existing file under a unique name before trying again." & smFeed
                s = s & smFeed
                s = s & cmItalic & cmFont08 & "If the existing file is saved using its current name, the file will be overwritten by the next populate." & smFeed
                s = s & smFeed
                ModForm.qsubOK(s & ModForm.qfunPadForBiggerMsgBox(300), "File is busy")
            Finally
            End Try
        End If
    End Function
    '
    Friend Function moddatafunIsPDFFileBusy(ByVal sfilename As String) As Boolean
        'this sub noted in the function and public
        moddatafunIsPDFFileBusy = False
        If File.Exists(sfilename) = True Then

            Try
                File.Open(sfilename, FileMode.Open, FileAccess.Read, FileShare.None).Close()
            Catch excep As Exception
                moddatafunIsPDFFileBusy = True
                Dim s As String
                s = smFeed
                s = s & "File: " & sfilename & smFeed
                s = s & "is currently busy, most likely by a previous pdf export." & smFeed
                s = s & smFeed
                s = s & "The system must create and save data as a pdf file prior to viewing.  In order to minimize the number of pdf files when data may not need to be saved, the system exports data to the same pdf file name each time (an existing file is overwritten with the current data)." & smFeed
                s = s & smFeed
                s = s & "When viewing a pdf file and opting to save the data," & smFeed
                s = s & "     do a ""File, save as"" and save the data under the desired file name." & smFeed
                s = s & smFeed
                s = s & smFeed
                s = s & "At the moment, please either" & smFeed
                s = s & "     Close the existing file or" & smFeed
                s = s & "     ""File, save as"" using a unique file name before trying again." & smFeed
                s = s & smFeed
                s = s & cmItalic & cmFont08 & "If the pdf data being view is not saved under a different file name, the file and data will be overwritten by the next export." & smFeed
                s = s & smFeed
                ModForm.qsubOK(s & ModForm.qfunPadForBiggerMsgBox(300), "File is busy")

            Finally
            End Try
        End If
    End Function
    '
    Friend Function moddatasubInsertBox(ByVal al As ArrayList, ByVal irows As Integer, ByVal iSubtotalWidth As Integer) As ArrayList
        '
        'All version of Excel should have bottom total boxes
        'All blank lines should be indicated.  At least one space.
        'blank lines should "BIG FONT" to accommodate the width of the boxes...

        'irows is the number from the end of the array
        'If there are 10 rows in the array
        'If irows = 3, then raeli ranges from 7 to 9   
        'here the end is 9
        'at 2 would be the bottom right box 

        '
        '3. The  irows=row number above the first blank row
        Try
            ' irows counts from the end of the list. With Count 10 and irows 3, row 7 becomes "3"
            ' & cmBox & row & cmBox & width. irows of 0 indexes past the end; the Catch then
            ' leaves the list unchanged.
            If al.Count >= irows Then
                Dim raeli As Integer
                Dim SRowData As String
                raeli = al.Count - irows    'where else in this code you find: raeli = al.Count - irows
                SRowData = al(raeli)
                ' The list is changed in place; the same instance is returned.
                al(raeli) = irows & cmBox & SRowData & cmBox & iSubtotalWidth
            End If
        Catch ex As Exception
        End Try

        '
        Return al
    End Function

    '
    Friend Function modDataFunReadAnyFileNew(ByVal sFileName As String, ByVal sUserDescription As String) As ArrayList
        'sFileName is the complete file path
        'created for multi-user options
        'user folder overrides our configuration folder.
        'note that User control/test is local within the code of this routine to the STREAM READER READ-THE-FILE... 
        '        we TEST if User files exist and use them instead of 
        '        alays using non-user files 
        'the same directory for the user files...with- modDataFunGetUserFolder() looks for a user subfolder...
        '

        ' now operational 3/26/2022
        '
        '
        If bmWeb = True Then Return modDataFunReadAWebDataFile(sFileName, sUserDescription)
        Dim alData As New ArrayList
        ' Read mode returns the per-user copy only if it exists, otherwise the shared path.
        sFileName = modDataFunGetUserFolder(sFileName, True)
        sqModFullFileName = sFileName
        If File.Exists(sqModFullFileName) Then
            Try
                Dim sTextLine As String
                Dim FS As StreamReader = File.OpenText(sqModFullFileName)
                ' Peek returns -1 at end of file. An empty file gives an empty list.
                Do While FS.Peek <> -1
                    sTextLine = FS.ReadLine()
                    alData.Add(sTextLine)
                Loop
                FS.Close()
            Catch ex As Exception
                Dim s As String
                s = Err.Description & smFeed & ex.ToString & smFeed
                Dim s1 As String
                s1 = "Problem with " & sUserDescription & "   " & smFeed & smFeed
                s1 = s1 & sqModFullFileName & smFeed & smFeed & s & smFeed
                ModForm.qsubFileError(s1)
            Finally
            End Try
        End If
        Return alData
    End Function

    '
    Friend Sub modDatasubSaveAnyFileNew(ByVal sFileName As String, ByVal sUserDescription As String, ByVal sArrayList As ArrayList, ByVal bAddCRLF As Boolean)
        'just combine the 2 methods...
        'sFileName is the complete file path
        'no user files...just it does not matter which version but this version supports the user choice idea.

        '
        If bmWeb = True Then Exit Sub
        ' Write mode creates the per-user folder when needed, so saved files go there for eligible
        ' names.
        sFileName = modDataFunGetUserFolder(sFileName, False)
        Try
            ' CreateText overwrites any existing file.
            Dim objWriter As StreamWriter = File.CreateText(sFileName)
            If sArrayList.Count > 0 Then
                Dim i As Integer
                For i = 0 To sArrayList.Count - 1
                    ' Without CRLF the items are written back to back with no separator.
                    If bAddCRLF = True Then
                        objWriter.WriteLine(sArrayList(i))
                    Else
                        objWriter.Write(sArrayList(i))
                    End If
                Next
            Else
                ' An empty list still produces an empty file, replacing the previous contents.
                objWriter.Write("")
            End If
            'must have an active thread or crashing can occur due to access to an iniVariable or more
            Try
                objWriter.Close()
            Catch
            End Try
        Catch ex As Exception
            Dim s As String
            s = Err.Description & smFeed & ex.ToString & smFeed
            Dim s1 As String
            s1 = "Problem with " & sUserDescription & "   " & smFeed & smFeed
            s1 = s1 & sFileName & smFeed & smFeed & s & smFeed
            ModForm.qsubFileError(s1)
        Finally
        End Try
    End Sub

    '
    Friend Function modDataFunDeleteAFileNew(ByVal sDeleteFileName As String) As Boolean
        'sDeleteFileName is the complete file path
        '
        If bmWeb = True Then Return True

        modDataFunDeleteAFileNew = False
        sDeleteFileName = modDataFunGetUserFolder(sDeleteFileName, True)
        Try
            ' A file that is already missing counts as a successful delete.
            If File.Exists(sDeleteFileName) Then File.Delete(sDeleteFileName)
            modDataFunDeleteAFileNew = True
        Catch
            modDataFunDeleteAFileNew = False
        End Try
    End Function
    '
    Friend Function modDataFunGetUserFolder(ByVal sFileToTest As String, ByVal bRead As Boolean) As String
        'looking to see if we should use a Windows 10 user folder
        'first test if the folder exists - but not the file..maybe in the future?
        '
        'note that User control/test is local within the code of this routine to the STREAM READER READ-THE-FILE... 
        '        we TEST if User files exist and use them instead of 
        '        alays using non-user files 
        'the same directory for the user files...with- modDataFunGetUserFolder() looks for a user subfolder...
        '
        If InStr(sFileToTest, "\") > 0 Then
            If bRead = False Then
                imError = 0
            End If
            Return sFileToTest
        End If
        If bmUseUserFiles = False Then Return ModdataFunGetOurFolderPathAndFileName(sFileToTest)
        'see if it is one of these personal alpha files.  these will be parsed according to the first string after the company number
        Dim UCCompanyFile As String
        Dim UCFileToTest As String  'As uppercase;
        Dim UCTempFile As String
        Dim UCPasteFile As String
        Dim sFileToMatch As String
        UCCompanyFile = UCase(ModCustomer.samCompanies(0, 15))
        UCTempFile = UCase(msTempFile)
        UCPasteFile = UCase(msPasteFile)
        sFileToMatch = sFileToTest
        'every file name starting with PARAMASSIGNID is matched as one
        If Len(sFileToTest) > 12 AndAlso UCase(sFileToTest).Substring(0, 13) = "PARAMASSIGNID" Then
            sFileToMatch = "PARAMASSIGNID"
        End If
        UCFileToTest = UCase(sFileToMatch)
        ' Matching is case-insensitive because both sides are uppercased.
        Select Case UCFileToTest
            ' Only these names may live in a per-user folder. All others always resolve to the
            ' shared folder.
            Case UCCompanyFile, UCPasteFile, UCTempFile, "THRIFTYPPARAMS.TXT", "THRIFTYPFONTPRINT.BIN", "USERPREFS.TXT", "THRIFTYPFONTLV.BIN", "PARAMASSIGNID"
                'these files may be in the user folder
            Case Else
                Return ModdataFunGetOurFolderPathAndFileName(sFileToTest)
                'these files are where we put always put them
        End Select

        'get the folder from our path variables
        Dim sOurFolder As String
        Dim sUserName As String
        Dim sFolder As String
        sOurFolder = modfunGetOurFolder()
        sUserName = System.Environment.UserName.ToString
        ' sOurFolder is joined without a separator, so it must end with a backslash.
        sFolder = "Users\" & sUserName  'these is the desired user folder
        'test if the file is there...then this is it...other wise do the routine the else/end if
        If bRead = True Then
            If File.Exists(sOurFolder & sFolder & "\" & sFileToTest) Then
                Return sOurFolder & sFolder & "\" & sFileToTest
            End If
            Return ModdataFunGetOurFolderPathAndFileName(sFileToTest)
        End If


        ' A failure creating the user folder falls back to the shared path rather than raising.
        If Directory.Exists(sOurFolder & sFolder) = False Then
            Try
                Dim sOurFolderInfo As DirectoryInfo
                sOurFolderInfo = New System.IO.DirectoryInfo(sOurFolder)
                ' The user subfolder is only created under an existing base folder. If the base is
                ' missing, the path is still returned, and the later write fails and is reported
                ' by the caller.
                If sOurFolderInfo.Exists = True Then
                    sOurFolderInfo.CreateSubdirectory(sFolder)
                End If
            Catch ex As Exception
                Return ModdataFunGetOurFolderPathAndFileName(sFileToTest)
            End Try

        End If
        sFileToTest = sOurFolder & sFolder & "\" & sFileToTest
        If bRead = False Then
            imError = 0
        End If
        Return sFileToTest

    End Function


End Module
