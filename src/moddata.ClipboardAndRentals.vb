Imports System.Net
Imports System.IO

Partial Module moddata

    Friend Function modfunGetSSColumnNumber(ByVal sLet As String) As Integer
        'alphabetic letters to ColNumber get "A" to end

        Dim sCol As String
        Dim sNew As String
        Dim iPos As Integer
        Dim iAsc As Integer

        ' Trimming stops surrounding spaces from ending the scan. An empty or all-blank input
        ' returns 0.
        sCol = Trim(sLet)

        sNew = ""
        iPos = 0
        iAsc = 0

        modfunGetSSColumnNumber = 0

        If sCol <> "" Then
            'handle Excel format A, AA, BC, etc.
            For iPos = 0 To Len(sCol) - 1
                ' Upper-casing makes "bc" map to the same number as "BC".
                sLet = UCase(sCol.Substring(iPos, 1))
                ' Any character outside A to Z stops the scan. Only that one character is
                ' converted, so a digit gives its own value, any other character gives 0, and
                ' letters already read are discarded.
                If sLet < "A" Or sLet > "Z" Then 'something other than the alpha characters
                    'it's probably a number
                    Try
                        modfunGetSSColumnNumber = CInt(sLet)
                    Catch
                        modfunGetSSColumnNumber = 0
                    End Try
                    Exit Function
                End If
                iAsc = AscW(sLet)
                If iPos = 0 Then
                    ' AscW of "A" is 65, so subtracting 64 maps A to 1 and Z to 26.
                    modfunGetSSColumnNumber = iAsc - 64
                Else
                    ' Letters are read as base 26 with A = 1 and no zero digit. For example, "BC"
                    ' gives 2 * 26 + 3 = 55 and "AA" gives 1 * 26 + 1 = 27.
                    modfunGetSSColumnNumber = (modfunGetSSColumnNumber * 26) + (iAsc - 64)
                End If
            Next iPos
        End If
    End Function


    Friend Function moddatafunSortWorkName() As String
        'file name for sort/merge work
        'the reason for the complicated names for the sort and print file work is to allow for multiple user access to one FOCUS server
        'with different companies from the same server folder being processed simultaneously by different users in different device locations
        'so essentially the file names should be unique for the combination of user and company
        'the main user picks the user folder name according to processing data needs
        'subusers are separate due to possibility that 2 users use the same company and process at the same time
        'If there is a subuser AND ABQ_lc then the case of admnr = 4 or 5 should work just as well as admnr = 1 or 2

        If smAPPU = smAPPSubU Then
            Select Case smAPPU
                'special cases
                'If there is a subuser AND ABQ_lc then the case of admnr = 4 or 5 should work just as well as admnr = 1 or 2
                Case "ABQ"
                    ' For ABQ the name comes from company entry (0,14) with "Reports" replaced by
                    ' "Sort". If the entry has no "Reports", the entry itself is returned
                    ' unchanged.
                    moddatafunSortWorkName = samCompanies(0, 14).Replace("Reports", "Sort")
                    Exit Function
            End Select
            ' There is no extension here. For example, subuser "Xyz" gives "Sort.xyz".
            moddatafunSortWorkName = "Sort." & LCase(smAPPSubU)
        Else
            'working folder is company sub-folder.
            'smAPPSubU = smAPPU because if special case of ABQ and ABQ_lc used SORT_abq_lc.txt as the sort/merge name.
            moddatafunSortWorkName = "Sort" & smAPPU & "-" & CStr(imCompanyNumber) & ".txt"
        End If
    End Function

    Friend Function moddatafunPrintWorkName() As String
        'file name for sort/merge work
        'the reason for the complicated names for the sort and print file work is to allow for multiple user access to one FOCUS server
        'with different companies from the same server folder being processed simultaneously by different users in different device locations
        'so essentially the file names should be unique for the combination of user and company
        'the main user picks the user folder name according to processing data needs
        'subusers are separate due to possibility that 2 users use the same company and process at the same time
        'If there is a subuser AND ABQ_lc then the case of admnr = 4 or 5 should work just as well as admnr = 1 or 2

        If smAPPU = smAPPSubU Then
            Select Case smAPPU
                'special cases
                'If there is a subuser AND ABQ_lc then the case of admnr = 4 or 5 should work just as well as admnr = 1 or 2
                Case "ABQ"
                    ' For ABQ, "Reports" in company entry (0,14) is replaced by "Print". An entry
                    ' without "Reports" is returned unchanged.
                    moddatafunPrintWorkName = samCompanies(0, 14).Replace("Reports", "Print")
                    Exit Function
            End Select
            moddatafunPrintWorkName = "Print." & LCase(smAPPSubU)
        Else
            'working folder is company sub-folder.
            'smAPPSubU = smAPPU because if special case of ABQ and ABQ_lc used SORT_abq_lc.txt as the sort/merge name.
            moddatafunPrintWorkName = "Print" & smAPPU & "-" & CStr(imCompanyNumber) & ".txt"
        End If
    End Function

    Friend Function modDataFunReadAWebDataFile(ByVal sFileName As String, ByVal sUserDescription As String) As ArrayList
        'assumes cr-lf are used on the Internet between records to be returned

        Dim sMsg As String
        Dim sLine As String
        Dim aLine As String()
        Dim iPos As Integer
        Dim tArray As ArrayList
        Dim oWeb As WebClient = Nothing
        Dim e As Exception

        Try
            tArray = New ArrayList
            sLine = Trim(sFileName)
            oWeb = New WebClient
            ' Records are split on smFeed with a text comparison. An empty download gives one
            ' empty record.
            aLine = Split((oWeb.DownloadString(sLine)), smFeed, -1, CompareMethod.Text)
            For iPos = 0 To UBound(aLine)
                tArray.Add(aLine(iPos))
            Next iPos
            modDataFunReadAWebDataFile = tArray

        Catch ex As Exception
            e = ex
            ' Any failure returns an empty list, so callers cannot tell an error apart from a
            ' missing file.
            modDataFunReadAWebDataFile = New ArrayList
            sMsg = Err.Description & smFeed & e.ToString & smFeed
            sMsg = "Problem" & smFeed & smFeed & sqModFullFileName & smFeed & smFeed & sMsg & smFeed 'do not change this line, is used to allow serving of data by web in read of web renewal data
        Finally
            If oWeb IsNot Nothing Then oWeb.Dispose()
        End Try
    End Function

    Friend Function modDatafunGetClipboardAndSaveToPasteFile(ByVal sfilename As String) As Boolean
        'returns false if the clipboard does not have text on it
        If bmWeb = True Then
            modDatafunGetClipboardAndSaveToPasteFile = modDatafunGetClipboardFromWeb()
        Else
            Dim aText() As String
            Dim iRows As Integer = 0
            Dim iCols As Integer = 0
            Dim bError As Boolean = True
            Try
                Try
                    aText = Split(ModForm.qfunGetClipboardArray(), smFeed, -1, CompareMethod.Text)
                    If UBound(aText) = 0 Then
                        If UCase(aText(0)) = "PASTE ERROR" OrElse UCase(aText(0)) = "PASTE NOT TEXT" Then
                            modDatafunGetClipboardAndSaveToPasteFile = False
                            Exit Function
                        End If
                        If UCase(aText(0)) <> "PASTE ERROR" Then
                            If UCase(aText(0)) <> "PASTE NOT TEXT" Then
                                'is not a multi-string array
                            End If
                        End If
                    End If
                Catch
                    bError = False
                    ReDim aText(1)
                    aText(0) = "Paste error"
                    modDatafunGetClipboardAndSaveToPasteFile = bError
                    Exit Function
                End Try

                sfilename = modDataFunGetUserFolder(sfilename, False)
                Try
                    ' CreateText overwrites any existing paste file of the same name.
                    Dim writer As StreamWriter = File.CreateText(sfilename)
                    For iRows = 0 To UBound(aText)
                        ' Each row must become one line in the file, so embedded feed, CR and LF
                        ' characters are turned into spaces first.
                        aText(iRows) = aText(iRows).Replace(smFeed, " ").Replace(Chr(13), " ").Replace(Chr(10), " ")
                        writer.WriteLine(modfunRemoveMOSTExcelCharacters(aText(iRows)))
                    Next
                    ' Closing is wrapped in its own Try so that a failure while closing is not
                    ' reported as a failed write.
                    Try
                        writer.Close()
                    Catch
                        ' Nothing to do if writer is already closed
                    End Try

                Catch ex As Exception
                    Dim sMsg As String = Err.Description & smFeed & ex.ToString & smFeed
                    Dim sHeader As String = "Problem with saving pasted data to disk file: " & sfilename & smFeed & smFeed
                    sHeader += smFeed & sMsg & smFeed
                    ModForm.qsubFileError(sHeader)
                    bError = False
                Finally
                End Try
            Catch ex As Exception
                bError = False
            End Try
            modDatafunGetClipboardAndSaveToPasteFile = bError
        End If
    End Function

    Friend Function modDatafunGetClipboardFromWeb() As Boolean

        Dim aText() As String
        Dim iRows As Integer = 0
        Dim iCols As Integer = 0
        Dim bError As Boolean = True
        Try
            Try
                aText = Split(ModForm.qfunGetClipboardArray(), smFeed, -1, CompareMethod.Text)
                If UBound(aText) = 0 Then
                    If UCase(aText(0)) <> "PASTE ERROR" Then
                        If UCase(aText(0)) <> "PASTE NOT TEXT" Then
                            'is not a multi-string array
                        End If
                    End If
                End If
            Catch
                bError = False
                ReDim aText(1)
                aText(0) = "Paste error"
                modDatafunGetClipboardFromWeb = bError
                Exit Function
            End Try
            ' Each call replaces the earlier paste. If a row fails, the rows added before it are
            ' kept.
            alPasteWeb = New ArrayList
            Try
                For iRows = 0 To UBound(aText)
                    aText(iRows) = aText(iRows).Replace(smFeed, " ").Replace(Chr(13), " ").Replace(Chr(10), " ")
                    alPasteWeb.Add(modfunRemoveMOSTExcelCharacters(aText(iRows)))
                Next
            Catch ex As Exception
                Dim sMsg As String = Err.Description & smFeed & ex.ToString & smFeed
                Dim sHeader As String = "Problem with paste routine" & smFeed & smFeed
                sHeader += smFeed & sMsg & smFeed
                ModForm.qsubFileError(sHeader)
            End Try

        Catch ex As Exception
            bError = False
        End Try
        modDatafunGetClipboardFromWeb = bError
    End Function

    Friend Sub psubTestingLocally(ByVal slicenseinfo As String, ByVal bAlwaysShowMessage As Boolean)
        ' This runs once per session when no licence text is given. Explicit licence text always
        ' runs the test again.
        If bmRentalCodeHasBeenCheckedThisSession = False OrElse slicenseinfo <> "" Then
            Dim aText As ArrayList
            Dim smeg As String
            Dim bOK As Boolean

            ' The flag is set before the test runs, so psubRentals later skips the web check for
            ' this session even if this test fails.
            bmRentalCodeHasBeenCheckedThisSession = True
            If slicenseinfo = "" Then
                'local testing
                smRentalClientCode = "COMMUNITY"
                Dim samfilehold As String = "C:\clients\clients-fds\licenses\" & smRentalClientCode & ".txt"
                aText = New ArrayList
                aText = modDataFunReadAnyFile(samfilehold, "Testing client rentals")
                ' Only the first line of the local licence file is used.
                slicenseinfo = Trim(CStr(aText.Item(0)))
            Else
                'web testing routine
                smRentalClientCode = "BELTERA-client testing"
            End If
            'testing

            smeg = "Did not find an error and returned True = OK"
            bOK = pfunRentalTest(slicenseinfo)
            If bOK = False Then
                ' The error codes come from pfunRentalTest. Codes 3, 5 and 6 are deliberate exits,
                ' not faults.
                Select Case imLicenseErrorCode
                    Case 1
                        smeg = "Less than 3 characters in license - fatal error"
                    Case 2
                        smeg = "Try error in the BIG try - fatal error"
                    Case 3
                        smeg = "OK - must exit due to code being 008"
                    Case 4 'invalid date
                        smeg = "Invalid date format - fatal error"
                    Case 5 'set bKill to True because one of the codes saying Program must End
                        smeg = "OK - bKill was set to True due to one of the codes saying Program must End"
                    Case 6 'fatal error
                        smeg = "OK - bOK was set to False due to code 999"
                    Case Else
                        smeg = "Case else:  Unknown imLicenseErrorCode value = " & imLicenseErrorCode
                End Select
            End If
            ' This message only reports the result. The testing path never ends the program.
            If bOK = False Or bAlwaysShowMessage Then
                Dim sMsg As String = "Pat, testing resuts" & smFeed
                If bOK Then
                    sMsg += "bOK = True, meaning OK" & smFeed
                Else
                    sMsg += "bOK = False, meaning an error OR valid exit due to codes forcing an exit" & smFeed
                End If
                sMsg += "     Remember, these testing routines don't exit the program." & smFeed
                sMsg += "imLicenseErrorCode = " & Format(imLicenseErrorCode, "#0") & smFeed
                sMsg += smeg & smFeed
                sMsg += ModForm.qfunPadForBiggerMsgBox(200)
                ModForm.qsubOK(sMsg, "License testing results")
            End If
        End If
    End Sub

    Friend Sub psubRentals()
        'if production operation and a rental code is present - often the normal case - let's verify the rental code
        'CRITICAL - only proceed if we are to rental test this instance of the program
        If smRentalClientCode <> "" AndAlso bmRentalCodeHasBeenCheckedThisSession = False Then

            Dim alRental As New ArrayList
            Dim sFileName As String = "https://www.beltera.example/cli/licenses/" & smRentalClientCode & ".txt"

            Try
                Dim sRental As String = ""
                Dim iPos As Integer = 0
                Dim iConnect As Integer = 0
                'must do something to protect against no Internet or server being down and such.
                ' We do want the program to run if the web server is down and stuff
                ' but that seems to be extremely rare to the point of never
                ' although once there was a 2 minute Internet failure this year.
                ' Note that the calls to the rental server are when the np2 program runs
                ' so if the new pickup routine was run during an Internet failure, all the other programs would not run
                ' but that is rare also.
                ' Trying to get the file multiple times handles that rare Internet failure problem really well if there
                ' is a failure on the first or subsequent calls
                For iConnect = 1 To 5
                    sRental = pfunRentalGetFile(sFileName)
                    ' An empty result counts as a failed attempt, because pfunRentalGetFile
                    ' returns "" on any exception. A licence file with no content is therefore
                    ' treated the same as no connection.
                    If sRental <> "" Then Exit For
                    'pause for several seconds to try to give a quick Internet failure time to be resolved
                    'when the failure first occurs, it may take a few seconds for the service to restore
                    For iPos = 1 To 200000000
                        'don't exit on a desktop timer system
                        '64 bit program
                    Next iPos
                Next iConnect
                If Trim(sRental) = "" Then
                    'program cannot read the web sites with the needed rental information file
                    'either no Internet connection or the site is down
                    psubRentalDisplayDownloadProblem()
                    End
                End If
                ' If the program makes it here, it was able to read the rental data file
                ' it may or may not have needed to be resent because of a timing error
                ' and this gives lots of cases of varying results and time.

                Dim aline() As String
                aline = Split((sRental), smFeed, -1, CompareMethod.Text)
                For iPos = 0 To UBound(aline)
                    alRental.Add(aline(iPos))
                Next iPos

                ' Only the first line of the downloaded file is tested. A failing test ends the
                ' program with no message.
                If pfunRentalTest(aline(0)) = False Then
                    ' rental date check has expired, set date to long time ago
                    smExpirationDate = "01/01/2000"
                    End
                End If

            Catch ex As Exception
                ' Any exception while splitting or testing shows the same download message and
                ' ends the program.
                Dim sMsg As String = ex.Message & smFeed
                psubRentalDisplayDownloadProblem()
                End
            Finally
            End Try


        End If ' If not a sub
    End Sub

    Private Function pfunRentalGetFile(ByVal sfile As String) As String
        Dim sHold As String = ""
        Try
            Dim stmp As String
            Dim oReq As HttpWebRequest
            oReq = CType(WebRequest.Create(sfile), HttpWebRequest)
            oReq.Timeout = 10000 'milliseconds
            Dim oWeb As New WebClient
            Dim resytxt As String = oWeb.DownloadString(sfile)
            sHold = resytxt
        Catch ex As Exception
            ' Every failure becomes "", which the caller treats as "retry".
            sHold = ""
        End Try
        Return sHold
    End Function

    ''' <summary>
    ''' This routine ends the process itself, so code after any call to it never runs. The
    ''' expiration date is pushed into the past before the program ends.
    ''' </summary>
    Private Sub psubRentalDisplayDownloadProblem()
        Dim sMsg As String = smFeed
        sMsg += "An Internet connection is required to operate this software." & smFeed
        sMsg += smFeed
        sMsg += "The software is unable to obtain a client parameters file at this time due to web server being down or an Internet connection problem." & smFeed
        sMsg += smFeed
        sMsg += "Please try again later." & smFeed
        sMsg &= smFeed
        ModForm.qsubOK(sMsg, "Unable to obtain parameters file")
        smExpirationDate = "01/01/2000"
        End
    End Sub
End Module
