''' <summary>
''' Checks and reshapes the rows of an imported, cmChar-delimited file.
''' modfunVALREREL141ModifyImportFile resets the shared key lists, sets the history file names, and
''' treats the first row as a header that must have at least fifteen fields and supplies column
''' titles to saFName/saShortFName slots. Each later row has column A screened by
''' pfunVALREREL141RemoveCharactersFromColumnA; rows whose column A is blank are dropped, and the
''' rest go through pfunVALRERELCleanUpColumnData141 for unpacking and duplicate-ID checks before
''' being kept. Problems collect in alFASBErrors, which starts with a heading line.
''' </summary>
Module ModVALREREL141

    ''' <summary>
    ''' Each call to modfunVALREREL141ModifyImportFile sets this to 14 before use.
    ''' </summary>
    Private iMaxColumns As Integer = 16

    ''' <summary>
    ''' Returns the header row plus each kept data row, rejoined with cmChar. Empty input returns
    ''' alin itself. A short row or a cancel ends the scan early, returning only the rows collected
    ''' so far.
    ''' </summary>
    Friend Function modfunVALREREL141ModifyImportFile(ByVal sFileName As String, _
                                                 ByVal alin As ArrayList, _
                                                ByVal MyCallingForm As System.Windows.Forms.Form, ByVal sFileNameOnly As String) As ArrayList

        alVALREREL72ReportViewBondKeys = New ArrayList
        alVALREREL72ReportViewBondSamRecords = New ArrayList
        ' The file's IDs, for its duplicate check.
        al310ServiceBureauLoansKeys = New ArrayList

        modsubVALREREL584SetHistoryFileNames(sFileName, sFileNameOnly)

        ' ReDim to 8 gives nine empty slots, 0 through 8.
        ReDim smVALREREL10GeneralLedgerColumnHeaderNames(8)
        bmVALREREL10CreateMultipleRecordsForMultipleFees = False
        bmVALREREL10ImportMultipleFees = False

        alFASBErrors = New ArrayList
        ' The heading entry goes in first, so the list is never empty after this call, even when
        ' nothing is wrong.
        alFASBErrors.Add("Error with verifying File import values:")

        If alin.Count = 0 Then
            alFASBErrors.Add("File " & sFileName & " contains 0 records.")
            Return alin
        End If

        Dim i As Integer = 0
        Dim alUpdate As New ArrayList

        ' Compared against UBound, 14 means the header row needs fifteen fields.
        iMaxColumns = 14

        ModForm.qsubPBar(-1, alin.Count, "Verifying  values for " & Format(alin.Count, "#,##0") & " records")

        Dim iextra As Integer = 0
        Dim b As Boolean = True

        ' Exit For in the row loop ends that loop, and this single outer pass then ends too, so no
        ' later row is read.
        For j = 1 To 1
            For i = 0 To alin.Count - 1

                ' The bar updates, and the cancel check runs, every qfunBumpPbar(alin.Count) rows.
                If (i + 1) Mod ModForm.qfunBumpPbar(alin.Count) = 0 Then
                    ModForm.qsubPBar(i + 1)
                    If bmCancelPBar Then
                        Exit For
                    End If
                End If

                b = True

                Dim sa() As String
                sa = Split(alin(i), cmChar, -1, CompareMethod.Text)

                ' A short header stops everything, with nothing in alUpdate.
                If i = 0 Then    ' Must have certain number of columns
                    If UBound(sa) < iMaxColumns Then
                        alFASBErrors.Add("File had insufficient number of columns (or data elements)")
                        Exit For
                    End If

                    '- change the file names from existing to new TF++ file names
                    saFName(30) = Trim(sa(0))  ' loan number
                    saShortFName(30) = saFName(30)
                    saFName(1) = Trim(sa(6))  ' book value (Beginning Principal)
                    saShortFName(1) = saFName(1)
                    saFName(3) = Trim(sa(1))  ' security number
                    saShortFName(3) = saFName(3)
                    saFName(7) = Trim(sa(2))  ' customer number
                    saShortFName(7) = saFName(7)
                    saFName(4) = Trim(sa(3))  ' security name
                    saShortFName(4) = saFName(4)

                    saFName(5) = Trim(sa(4))  ' fixed rate
                    saShortFName(5) = saFName(5)

                    ' Slots 19, 38, 69 and 70 get fixed titles instead of header cells.
                    saFName(19) = "Current CPR Balance"
                    saShortFName(19) = saFName(19)

                    saFName(36) = Trim(sa(9))
                    saShortFName(36) = saFName(36)

                    saFName(38) = "Original Pool Balance"
                    saShortFName(38) = saFName(38)

                    saFName(46) = Trim(sa(8)) ' remaining # of mos
                    saShortFName(46) = saFName(46)

                    saFName(48) = Trim(sa(7)) ' seas # of mos
                    saShortFName(48) = saFName(48)

                    saFName(69) = "Pool Current P&I"
                    saShortFName(69) = saFName(69)

                    saFName(70) = "Pool Remaining Term"
                    saShortFName(70) = saFName(70)
                End If


                Try
                    If i > 0 Then    ' since beginning data has less cols
                        If b = True Then
                            Try
                                ' A marked row comes back with "|" leading column A, so it is not
                                ' blank and still goes through the checks below.
                                sa(0) = Trim(pfunVALREREL141RemoveCharactersFromColumnA(sa(0)))   ' R or P or #'s with stuff after are treated as comments
                                If Trim(sa(0)) <> "" Then

                                    ' Both tests hold only when UBound is below 8, so a data row
                                    ' needs at least nine fields; a row of ten fields passes even
                                    ' though the header needs fifteen.
                                    If UBound(sa) < iMaxColumns And UBound(sa) < 8 Then
                                        alFASBErrors.Add("File had insufficient number of columns (or data elements) on Row " & (i + 1).ToString)
                                        alFASBErrors.Add("If Column A is a blank value, the row is skipped.  Otherwise,")
                                        alFASBErrors.Add("a row must have at least " & iMaxColumns.ToString & " columns A through L (or data elements) per row.")
                                        Exit For
                                    Else

                                        ' The return value is unused; the call matters for its
                                        ' error logging and key registration, and the row is added
                                        ' as it stands.
                                        pfunVALRERELCleanUpColumnData141(i + 1, sa(0), Join(sa, cmChar))
                                        alUpdate.Add(Join(sa, cmChar))
                                    End If
                                End If
                            Catch ex As Exception
                                alFASBErrors.Add("The following data error occurred while verifying File import values")
                                alFASBErrors.Add(ex.Message.ToString)
                            End Try

                        End If
                    Else
                        Try
                            ' The header row stays the first entry of the result.
                            alUpdate.Add(Join(sa, cmChar))
                        Catch exx As Exception

                        End Try
                    End If
                Catch exSystem As Exception
                    alFASBErrors.Add("The following SYSTEM error occurred while reading the import file")
                    alFASBErrors.Add(exSystem.Message.ToString)
                End Try
            Next
        Next

        alFASBOtherKey = New ArrayList
        alFASBOtherData = New ArrayList

        ModForm.qsubPBar(alin.Count + 1)

        Return alUpdate

    End Function
    ''' <summary>
    ''' The history file names of a month's import file, whose name starts with the year and month
    ''' (YYYYMM): this month's, which the stream writes, and last month's, against which it compares.
    ''' </summary>
    Friend Sub modsubVALREREL584SetHistoryFileNames(ByVal sFileName As String, ByVal sFileNameOnly As String)
        ' Any failure, such as sFileNameOnly shorter than six characters or not starting with a
        ' date, is swallowed, and the names keep their earlier values.
        Try
            ' The platform's separator first: the file dialog gives a path of its own kind.
            Dim saFName() As String = Split(System.IO.Path.GetFileName(sFileName), "\", -1, CompareMethod.Text)
            Dim sFN As String
            sFN = saFName(UBound(saFName))

            ' Only the part before the first "." is kept as the base name.
            saFName = Split(Trim(sFN), ".", -1, CompareMethod.Text)
            Dim sT As String = "Master"
            ' The suffix is "1" unless a fee number above zero is set; fee 3 gives "3".
            Dim s As String = "1"
            If imVALREREL584FeeToImport > 0 Then
                s = imVALREREL584FeeToImport.ToString
            End If
            ' For the file 202405Loans.txt with no fee, this gives Master202405Loans1.txt.
            smVALREREL584CurrentHistoryMonthFileName = sT & saFName(0) & s & ".txt"
            ' The first six characters of sFileNameOnly are read as YYYYMM; "202405…" becomes
            ' "05/01/2024" before modAddTime. The MDY result supplies the year from position 7 and
            ' the month from position 1, so 04/01/2024 gives Master202404Loans1.txt for the same
            ' file.
            Dim dThisMonth As String = ChangeDateToMDY(modAddTime(modGetDate(sFileNameOnly.Substring(4, 2) & "/01/" & sFileNameOnly.Substring(0, 4), True), -1, 1))
            smVALREREL584PriorHistoryMonthFileName = sT & dThisMonth.Substring(6, 4) & dThisMonth.Substring(0, 2) & saFName(0).Substring(6) & s & ".txt"

            moddatasubCreateASubfolder(ModForm.qfunGetWorkingFolder(smProgram) & "\" & smVALREREL310ExcelMasterFilesFolder)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Returns column A trimmed and in upper case. A value that is "R" or "P", starts with "#",
    ''' "GROUP" or "CHANGES" comes back as "|" plus the original trimmed text in its own case: "#
    ''' note" gives "|# note", "12345" gives "12345".
    ''' </summary>
    Friend Function pfunVALREREL141RemoveCharactersFromColumnA(ByVal sColumnA As String) As String

        Dim s As String = UCase(Trim(sColumnA))
        Try

            If s <> "" Then

                Dim b As Boolean = False
                If s = "R" Or s = "P" Then
                    b = True
                End If
                If Trim(sColumnA.Substring(0, 1)) = "#" Then
                    b = True
                End If
                ' The length checks guard the Substring calls, which would throw on shorter
                ' values.
                If Len(s) > 4 Then
                    If s.Substring(0, 5) = "GROUP" Then
                        b = True
                    End If
                End If
                If Len(s) > 6 Then
                    If s.Substring(0, 7) = "CHANGES" Then
                        b = True
                    End If
                End If
                If b Then
                    s = "|" & Trim(sColumnA)
                End If

            End If
        Catch ex As Exception
            ' The full exception text is logged, and s is returned as it stood.
            alFASBErrors.Add(ex.ToString)
        End Try
        Return s
    End Function

    ''' <summary>
    ''' Always returns sData unchanged; its effects are the unpack, which sets bUnpackedOkay and may
    ''' log errors, and the key list.
    ''' </summary>
    Private Function pfunVALRERELCleanUpColumnData141(ByVal irow As Integer, ByVal sLoan As String, ByVal sData As String) As String

        Dim sMessage As String = " File import Row " & irow & ", Record: " & sLoan & " "

        modsubVALRERELUnpackFASBRecord141(sData, sMessage, True)

        ' A record that fails to unpack is not registered, so it takes no part in the duplicate
        ' check.
        If bUnpackedOkay = False Then
            Return sData
        End If


        ' Keys are compared in upper case, so "ab1" and "AB1" count as duplicates. A duplicate is
        ' only logged, and the caller still keeps the row.
        If al310ServiceBureauLoansKeys.IndexOf(UCase(sLoan)) < 0 Then
            al310ServiceBureauLoansKeys.Add(UCase(Trim(sLoan)))
        Else
            alFASBErrors.Add(sMessage & "Duplicate Column A Record Identifiers not allowed")
        End If

        Return sData
    End Function

End Module
