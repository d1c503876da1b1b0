''' <summary>
''' Holds the shared state and routines for RTQ General Ledger accounts and reconciliation records:
''' the chosen GL row, its posting and note lists, and the master and temp file names.
''' modsubRTQFillGLListView loads the GL accounts file, seeding it when empty, lists the rows, and
''' passes the first row to modsubRTQAssignGLStuff. That routine parses the row into smRTQGLStuff
''' and imRTQGLNumber, loads that GL's report code names into field names 6 to 9, and derives the
''' master file path. psubRTQ must run before that step, because its ReDim resets every field name,
''' including the report code names. modfunRTQCreateDisplayRecord reads samRecord, the current GL
''' and a transaction ListView to build display or print lines, while the Pfun...Doc functions
''' return help text chosen by the first letter of a topic code.
''' </summary>
Module ModRTQ

    Friend RTQFiller As ListViewItem
    ''' <summary>
    ''' The Temp backup beside the GL's master file, set with sqFileMaster by modfunRTQGetMasterFileName.
    ''' </summary>
    Friend sqFileTemp As String = ""
  
    ''' <summary>
    ''' Filled by modsubRTQBreakOutPostings with the leading note-file lines that contain cmChar. It
    ''' is replaced by an empty list at the end of modfunRTQCreateDisplayRecord, so its contents do
    ''' not carry over to the next record.
    ''' </summary>
    Friend alRTQPostingTransactions As ArrayList
    ''' <summary>
    ''' Filled by modsubRTQBreakOutPostings with every line from the first line without cmChar
    ''' onward, even if later lines contain cmChar again.
    ''' </summary>
    Friend alRTQPostingNotes As ArrayList

    ''' <summary>
    ''' Stays -1 until a GL row with at least six pieces is assigned. After that it holds the File#
    ''' column. It is used in the report code file name, the RTQFiles subfolder name and the master
    ''' file name, so changing it changes which files are read.
    ''' </summary>
    Friend imRTQGLNumber As Integer = -1
    ''' <summary>
    ''' Has six slots, indices 0 to 5, filled by modsubRTQAssignGLStuffOnly. Slots 0 and 1 feed the
    ''' GL line of the display record, slots 2 and 3 the offset line, and slot 2 the offset text in
    ''' the Upload Code help.
    ''' </summary>
    Friend smRTQGLStuff(5) As String
    ''' <summary>
    ''' Places in smRTQGLStuff, a row of the GL file: 0 GL Account, 1 Description, 2 Offset Account,
    ''' 3 Offset Description, 4 RCFile (the GL number whose report code files this GL shares),
    ''' 5 File#.
    ''' </summary>
    Friend Enum ENUMRTQGLSTUFF
        ''' <summary>
        ''' Its value, 4, is the RCFile place in the list above.
        ''' </summary>
        iRTQGLNumberOfGLNumbers = 4
    End Enum
    ''' <summary>
    ''' Set to the number of rows in the GL file on each list fill. A value over 99 widens the zero
    ''' fill of the RCFile and File# columns from 2 to 3.
    ''' </summary>
    Friend imRTQGLFilesCount As Integer = 0
    ''' <summary>
    ''' Returns how far the balance has passed the warning limit, formatted, or "0.00". A nonzero
    ''' result is possible only when both values have the same sign and the balance is larger in
    ''' size. For example, balance -1500 and limit -1000 become 1500 and 1000 and return "500.00",
    ''' while a balance of 800 against a limit of 1000 returns "0.00". CDec throws on text that is
    ''' not numeric.
    ''' </summary>
    Friend Function modfunRTQGetWarningAmount(ByVal sCurr As String, ByVal sWarn As String) As String

        Dim dCurr As Decimal = CDec(sCurr)
        Dim dWarn As Decimal = CDec(sWarn)

        ' A zero limit means no limit is set, as the Warning Limit help says, and a zero balance
        ' cannot exceed anything.
        If dCurr = 0 Or dWarn = 0 Then
            Return "0.00"
        End If

        ' Credit limits are entered with a leading minus sign. Flipping both signs lets credit
        ' balances use the same "larger than the limit" test as debit balances.
        If dWarn < 0 And dCurr < 0 Then
            dWarn = dWarn * -1
            dCurr = dCurr * -1
        End If

        ' After the flip, the Else branch is reached only when the signs differ. Each path through
        ' it returns "0.00".
        If dWarn > 0 And dCurr > 0 Then
            'warning in plus and account in plus
            If dCurr <= dWarn Then
                Return "0.00"
            End If
        Else
            'warning in minus and account in minus
            If dWarn < 0 Then
                ' Here dWarn is negative and dCurr positive, so this test is true and zero is
                ' returned.
                If dCurr >= dWarn Then
                    Return "0.00"
                End If
            Else
                Return "0.00"
            End If
        End If

        ' Reached only from the same-sign case with the balance beyond the limit. The format adds
        ' thousands separators and two decimals, for example 1234.5 becomes "1,234.50".
        Return Format(dCurr - dWarn, "#,##0.00")

    End Function
    ''' <summary>
    ''' Returns how much room is left before the warning limit is reached, or "0.00" when no limit
    ''' is set or the limit is already met. For example, limit 1000 and balance 250 returns
    ''' "750.00", and limit -1000 with balance -1200 flips to 1000 and 1200 and returns "0.00". A
    ''' balance on the opposite side of the limit adds to the room: limit 1000 with balance -200
    ''' gives "1,200.00".
    ''' </summary>
    Friend Function modfunRTQGetAvailableAmount(ByVal sCurr As String, ByVal sWarn As String) As String

        Dim dCurr As Decimal = CDec(sCurr)
        Dim dWarn As Decimal = CDec(sWarn)


        ' Unlike the warning amount, a zero balance is allowed through here, so a fresh record
        ' shows the whole limit as available.
        If dWarn = 0 Then
            Return "0.00"
        End If

        If dWarn < 0 And dCurr < 0 Then
            dWarn = dWarn * -1
            dCurr = dCurr * -1
        End If

        ' A zero balance fails this test and falls into the Else branch, which returns the full
        ' size of the limit for either sign.
        If dWarn > 0 And dCurr > 0 Then
            'warning in plus and account in plus
            If dCurr >= dWarn Then
                Return "0.00"
            End If
        Else
            'warning in minus and account in minus
            If dWarn < 0 Then
                ' Reached when the limit is negative and the balance is zero or positive. For
                ' example, limit -1000 and balance 0 gives 0 - (-1000), which is "1,000.00".
                If dCurr <= dWarn Then
                    Return "0.00"
                End If
                Return Format(dCurr - dWarn, "#,##0.00")
            Else
                ' Reached when the limit is positive and the balance is zero or negative. For
                ' example, limit 1000 and balance -200 gives "1,200.00".
                Return Format(dWarn - dCurr, "#,##0.00")
            End If
        End If

        ' Reached only from the same-sign case with the balance still under the limit.
        Return Format(dWarn - dCurr, "#,##0.00")

    End Function
    ''' <summary>
    ''' Builds a five-column list item from elements 0 to 4: element 0 is the item text and elements
    ''' 1 to 4 are subitems. The array must have at least five elements, or the loop throws an index
    ''' error.
    ''' </summary>
    Friend Function modfunRTQCreateLV1Filler(ByVal sFiller() As String) As ListViewItem

        Dim lvlist As New ListViewItem(sFiller(0))
        Dim i As Integer = 1


        Do Until i > 4
            lvlist.SubItems.Add(sFiller(i))
            i = i + 1
        Loop

        Return lvlist

    End Function
    ''' <summary>
    ''' Reads the GL accounts file, whose path comes from samCompanies(0, 9). Each returned string
    ''' is one row of six cmChar-separated pieces in the column order of the GL list.
    ''' </summary>
    Friend Function modfunRTQGetGeneralLedger() As ArrayList

        Dim alist As New ArrayList

        alist = modData.modDataFunReadAnyFile(samCompanies(0, 9), "General Ledger Accounts")

        Return alist

    End Function
    ''' <summary>
    ''' Writes the rows back to the same samCompanies(0, 9) path that modfunRTQGetGeneralLedger
    ''' reads.
    ''' </summary>
    Friend Sub modsubRTQSaveGeneralLedger(ByVal alist As ArrayList)

        modData.modDatasubSaveAnyFile(samCompanies(0, 9), "General Ledger Accounts", alist, True)

    End Sub
    ''' <summary>
    ''' Turns one GL row into a six-column list item. A row with fewer than six pieces, or any
    ''' exception, returns an item whose text is a single space. The caller's Trim test drops that
    ''' item from the list.
    ''' </summary>
    Friend Function modfunRTQGetGeneralLedgerLVFiller(ByVal sRow As String, ByVal ifillzeros As Integer) As ListViewItem

        Dim lvItem As New ListViewItem(" ")

        Dim sSplit() As String
        Dim i As Integer

        Try
            sSplit = Split(sRow, cmChar, -1, CompareMethod.Text)
            If UBound(sSplit) < 5 Then
                Return lvItem
            End If

            Dim lvItem1 As New ListViewItem(sSplit(0))
            With lvItem1.SubItems

                'length up to 8
                For i = 1 To UBound(sSplit)
                    ' Only the RCFile (4) and File# (5) columns are passed through modZeroFill,
                    ' using the width chosen by the caller. Blank values stay blank.
                    If i = 4 Or i = 5 Then
                        If Trim(sSplit(i)) <> "" Then
                            sSplit(i) = modZeroFill(sSplit(i), ifillzeros)
                        End If
                    End If
                    .Add(sSplit(i))
                Next
            End With

            Return lvItem1
        Catch
            Return lvItem
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the GL list from the GL accounts file and makes the first file row the current GL.
    ''' The column order here matches the six pieces of each row, so a new column needs a matching
    ''' piece in every row.
    ''' </summary>
    Friend Sub modsubRTQFillGLListView(ByVal lView As ListView)

        Dim i As Integer
        Dim ifillzeros As Integer = 2

        ModInvokeDelegates.ModInvokeListViewItemsClear(lView)
        ModInvokeDelegates.ModInvokeListViewColumnsClear(lView)

        ModInvokeDelegates.ModInvokeListViewAddColumn(lView, "GL Account", 100, HorizontalAlignment.Left)
        ModInvokeDelegates.ModInvokeListViewAddColumn(lView, "Description", 200, HorizontalAlignment.Left)

        ModInvokeDelegates.ModInvokeListViewAddColumn(lView, "Offset Account", 100, HorizontalAlignment.Left)
        ModInvokeDelegates.ModInvokeListViewAddColumn(lView, "Offset Description", 200, HorizontalAlignment.Left)

        ModInvokeDelegates.ModInvokeListViewAddColumn(lView, "RCFile", 50, HorizontalAlignment.Left)
        ModInvokeDelegates.ModInvokeListViewAddColumn(lView, "File#", 40, HorizontalAlignment.Left)

        ' salPage is a shared buffer. It holds the GL rows only during this routine and is emptied
        ' at the end.
        salPage = modfunRTQGetGeneralLedger()

        i = 0

        Dim sFiller As String
        ' An empty file is seeded with 99 rows, each with RCFile and File# equal to its number 1
        ' to 99. Only the first row has the account text "EmptyFile"; sFiller is blanked after it,
        ' so rows 2 to 99 have a blank account. The seeded rows are saved at once.
        If salPage.Count = 0 Then
            sFiller = "EmptyFile"
            For i = 1 To 99
                salPage.Add(sFiller & cmChar & cmChar & cmChar & cmChar & i & cmChar & i)
                sFiller = ""
            Next
            modsubRTQSaveGeneralLedger(salPage)
        End If

        imRTQGLFilesCount = salPage.Count
        ' For example, 120 rows switch the zero fill width from 2 to 3, so File# values line up as
        ' 3 digits.
        If imRTQGLFilesCount > 99 Then
            ifillzeros = 3
        End If

        For i = 0 To salPage.Count - 1
            Dim lvItem As ListViewItem = modfunRTQGetGeneralLedgerLVFiller(salPage(i), ifillzeros)
            ' Rows with a blank GL Account are kept in the file but not shown. With the seeded
            ' file, only the "EmptyFile" row is listed, although all 99 file numbers exist.
            If Trim(lvItem.SubItems(0).Text) <> "" Then
                ModInvokeDelegates.ModInvokeListViewAddItem(lView, lvItem)
            End If
        Next

        ' Assigns the first row of the file and selects the first list item. Errors, such as an
        ' empty list, are ignored, and the GL state from any earlier call stays in place.
        Try
            modsubRTQAssignGLStuff(salPage(0))
            lView.Items(0).Selected = True
        Catch
        End Try



        ' Replacing the buffer keeps the GL rows from lingering in the shared variable after the
        ' list is filled.
        salPage = New ArrayList

    End Sub
    ''' <summary>
    ''' Makes a GL row current and refreshes what depends on it. It loads the report code names for
    ''' this company and GL, copies them into field names 6 to 9, and computes the master and temp
    ''' file names, creating the master file if it is missing. Every step is inside one Try with an
    ''' empty Catch, so a failure stops the remaining steps without notice.
    ''' </summary>
    Friend Sub modsubRTQAssignGLStuff(ByVal srow As String)

        Try

            modsubRTQAssignGLStuffOnly(srow)
            ' The file name is the folder value followed directly by company, "-", GL number and
            ' ".txt". For example, company 1 and GL 7 append "1-7.txt". Each GL therefore has its
            ' own report code names.
            smSLQReportCodeFileName = modData.ModdataFunGetOurFolderPathAndFileName("RTQReportCodes")
            smSLQReportCodeFileName = smSLQReportCodeFileName & imCompanyNumber & "-" & imRTQGLNumber & ".txt"
            alSLQReportCodeNames = New ArrayList
            alSLQReportCodeNames = modData.modDataFunReadAnyFile(smSLQReportCodeFileName, "Report Code Names")
            ' A missing or empty names file is seeded with the four default names and saved, so
            ' the next read finds them.
            If alSLQReportCodeNames.Count = 0 Then
                With alSLQReportCodeNames
                    .Add("ReportCodeA")
                    .Add("ReportCodeB")
                    .Add("ReportCodeC")
                    .Add("Purpose Code")
                End With
                modData.modDatasubSaveAnyFile(smSLQReportCodeFileName, "Report Code Names", alSLQReportCodeNames, True)
            End If
            ' Field names 6 to 9 take the first four entries. A file with fewer lines has the
            ' missing entries taken from the defaults.
            Dim sDefaultNames() As String = {"ReportCodeA", "ReportCodeB", "ReportCodeC", "Purpose Code"}
            Do While alSLQReportCodeNames.Count < 4
                alSLQReportCodeNames.Add(sDefaultNames(alSLQReportCodeNames.Count))
            Loop
            ' Both the long and short names are set, so lists that show short names also use the
            ' GL-specific names. psubRTQ resets them to the defaults.
            saFName(6) = alSLQReportCodeNames(0)
            saShortFName(6) = saFName(6)
            saFName(7) = alSLQReportCodeNames(1)
            saShortFName(7) = saFName(7)
            saFName(8) = alSLQReportCodeNames(2)
            saShortFName(8) = saFName(8)
            saFName(9) = alSLQReportCodeNames(3)
            saShortFName(9) = saFName(9)

            ' Runs after imRTQGLNumber is set, because the folder and master names include it.
            modfunRTQGetMasterFileName(True)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Copies the pieces of one GL row into smRTQGLStuff and takes the GL number from piece 5. A
    ''' row with five or fewer pieces changes nothing. CInt throws on a non-numeric File#; only
    ''' modsubRTQAssignGLStuff catches that.
    ''' </summary>
    Friend Sub modsubRTQAssignGLStuffOnly(ByVal srow As String)

        Dim sSplit() As String = Split(srow, cmChar, -1, CompareMethod.Text)

        If UBound(sSplit) > 4 Then
            Dim i As Integer

            For i = 0 To UBound(sSplit)
                smRTQGLStuff(i) = sSplit(i)


            Next

            imRTQGLNumber = CInt(sSplit(5))
        End If

    End Sub
    ''' <summary>
    ''' Reads the notes file of record sID as if GL sGL were current, then splits it into the
    ''' posting lists. The GL number and slot 5 are saved first and put back after the read, so the
    ''' current GL is unchanged for later calls.
    ''' </summary>
    Friend Sub modsubRTQGetNotesForAnyone(ByVal sComp As String, ByVal sGL As String, ByVal sID As String)

        Dim sCompanyNumber As String = imCompanyNumber
        Dim srcglc As String = smRTQGLStuff(5)
        Dim rtqint As Integer = imRTQGLNumber

        smRTQGLStuff(5) = sGL
        imRTQGLNumber = CInt(sGL)

        ' The GL is switched before this call, so modfunSLQReadNotesFile runs while sGL is the
        ' current GL.
        modsubRTQBreakOutPostings(modfunSLQReadNotesFile(sID, True))

        smRTQGLStuff(5) = srcglc
        imRTQGLNumber = rtqint

    End Sub
    ''' <summary>
    ''' Splits note-file lines into posting transactions and free notes. The leading lines that
    ''' contain cmChar are transactions, and the first line without it starts the notes. For
    ''' example, with "|" standing for cmChar, ["a|1", "b|2", "text", "c|3"] gives 2 transactions
    ''' and the notes ["text", "c|3"]. Both lists are replaced first, so an empty input leaves them
    ''' empty.
    ''' </summary>
    Friend Sub modsubRTQBreakOutPostings(ByVal alarray As ArrayList)

        alRTQPostingTransactions = New ArrayList
        alRTQPostingNotes = New ArrayList

        If alarray.Count > 0 Then
            Dim i As Integer
            ' istart counts the transactions, so it is also the index of the first note line.
            Dim istart As Integer = 0
            For i = 0 To alarray.Count - 1
                If InStr(alarray(i), cmChar) <= 0 Then
                    Exit For
                End If
                alRTQPostingTransactions.Add(alarray(i))
                istart = istart + 1
            Next

            If alarray.Count > istart Then
                For i = istart To alarray.Count - 1
                    alRTQPostingNotes.Add(alarray(i))
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the per-company, per-GL folder under the current directory. For example, company 2
    ''' and GL 15 give the current directory followed by "\RTQFiles2-15". The folder is created when
    ''' asked, even when the function then returns "".
    ''' </summary>
    Friend Function modfunRTQReturnFullSubFolder(ByVal bCreate As Boolean) As String

        Dim sFolder As String = Environment.CurrentDirectory.ToString & "\RTQFiles" & imCompanyNumber & "-" & imRTQGLNumber

        If bCreate Then
            moddatasubCreateASubfolder(sFolder)
        End If

        ' An empty return tells modfunRTQGetMasterFileName to use bare file names with no folder.
        If bShortFile Then
            Return ""
        End If

        Return sFolder

    End Function

    ''' <summary>
    ''' Sets sqFileMaster and sqFileTemp for the current company and GL. When asked to create, it
    ''' also creates the folder and writes a master file holding one default record if no master
    ''' file exists. For example, company 2, GL 15 and extension value "dat" give "Master2-15.dat"
    ''' and "TempMaster2-15.dat" inside the RTQFiles2-15 folder.
    ''' </summary>
    Friend Sub modfunRTQGetMasterFileName(ByVal bCreateFile As Boolean)

        Dim sSF As String = modfunRTQReturnFullSubFolder(bCreateFile)
        ' The extension comes from samCompanies(0, 1).
        Dim sMaster As String = "Master" & imCompanyNumber & "-" & imRTQGLNumber & "." & samCompanies(0, 1)

        If sSF = "" Then
            sqFileMaster = sMaster
            sqFileTemp = "Temp" & sMaster
        Else
            sqFileMaster = sSF & "\" & sMaster
            sqFileTemp = sSF & "\Temp" & sMaster
        End If

        If bCreateFile Then
            ' An existing master file is never overwritten here. Only a missing file gets the
            ' default record.
            If IO.File.Exists(sqFileMaster) = False Then
                Dim alist As New ArrayList
                alist.Add(modfundataReturnADefaultRecord())
                modDatasubSaveAnyFile(sqFileMaster, "New Master File", alist, True)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds the lines of one record's display or print page. The sources are samRecord, the
    ''' current GL, the notes in alSLQIDNotes and the transaction rows in MyListView. When bUs is
    ''' True, each line is a list of column-spec tokens such as "L25" and "R20" joined by LB.
    ''' Otherwise the lines are plain text. The shared posting lists are filled here and emptied
    ''' before return.
    ''' </summary>
    Friend Function modfunRTQCreateDisplayRecord(ByVal MyListView As ListView, ByVal bUs As Boolean) As ArrayList


        Dim alist As New ArrayList
        Dim sFldData As String = ""

        ' The two headers differ: one uses cmLineOne, an underline marker and cmPageNumber, the
        ' other uses the company name with the current time.
        If bUs Then
            alist.Add(cmLineOne)
            alist.Add("<Underline>")
            alist.Add("ID " & samRecord(30) & cmPageNumber)
            alist.Add(" ")

        Else

            alist.Add(samCompanies(0, 4) & "             " & Trim(modfunTodayTime()))
            alist.Add("ID " & samRecord(30))
        End If
        alist.Add(samRecord(1))


        ' Field names 4 and 18 label the GL lines. The values come from the current GL row, so
        ' modsubRTQAssignGLStuff must have run for the right GL.
        alist.Add(saFName(4) & ": " & smRTQGLStuff(0) & "  " & smRTQGLStuff(1))
        alist.Add(saFName(18) & ": " & smRTQGLStuff(2) & "  " & smRTQGLStuff(3))

        alist.Add(" ")

        Dim i As Integer

        For i = 2 To 13

            ' Skips fields 5, 9, 10, 11 and 13, so the loop shows fields 2, 3, 4, 6, 7, 8 and 12
            ' in that order. Field 5 is shown with the balance after field 4, and field 13 is
            ' added as a raw line after field 12.
            If i = 5 Or i = 9 Or i = 10 Or i = 11 Or i = 13 Then
                Continue For
            End If
            If i = 6 Or i = 12 Then
                alist.Add(" ")
            End If
            sFldData = samRecord(i)
            ' Acquired, Disposed and Review dates are passed through ShowAnyDate for display. The
            ' overdue test below uses the raw stored value.
            If i = 2 Or i = 3 Or i = 12 Then
                sFldData = ShowAnyDate(sFldData)
            End If

            If i = 12 Then
                If modfunSLQIsThisDateOverdue(samRecord(i), smDate) = True Then
                    sFldData = sFldData & "  * OVERDUE *"
                End If
            End If
            If bUs Then
                alist.Add("L25" & LB & saFName(i) & LB & "L90" & LB & sFldData)
            Else
                alist.Add(saFName(i) & ":  " & sFldData)
            End If


            ' The review reason, field 13, follows the review date as a bare line in both layouts.
            If i = 12 Then
                alist.Add(samRecord(i + 1))
            End If

            ' For GL and ReportCodeA to C, the lookup result is expected to start with the value.
            ' The text after the first Len(value) characters is the description. For example,
            ' value "A1" and result "A1  Office rent" give "Office rent". A result no longer than
            ' the value adds no line.
            Select Case i
                Case 4, 6, 7, 8
                    sFldData = Trim(samRecord(i))
                    If sFldData <> "" Then
                        Dim sApp As String = modfunSLQXapplicationData(i, sFldData)
                        If Len(sApp) > Len(sFldData) Then
                            sFldData = Trim(sApp.Substring(Len(sFldData)))
                            ' Values containing "&" are passed through qfunampersand before they
                            ' are added.
                            If InStr(sFldData, "&", CompareMethod.Text) > 0 Then
                                sFldData = modForm.qfunampersand(sFldData)
                            End If
                            If bUs Then
                                alist.Add("L25" & LB & " " & LB & "L90" & LB & sFldData)
                            Else
                                alist.Add("     Description:  " & sFldData)
                            End If

                        Else
                            sFldData = ""
                        End If
                    End If
            End Select

            ' The balance block goes right after the GL field: the balance, then the limit, then
            ' either the over-limit amount or the available amount.
            If i = 4 Then
                alist.Add(" ")
                If bUs Then
                    alist.Add("L25" & LB & saFName(21) & LB & "R20" & LB & samRecord(21) & LB & "L70" & LB & " ")
                Else
                    alist.Add(saFName(21) & ":  " & samRecord(21))
                End If

                ' These tests compare the exact text "0.00", which psubRTQField sets as the
                ' default for money fields. Any other text, such as "0", counts as set.
                If samRecord(5) <> "0.00" Then
                    If bUs Then
                        alist.Add("L25" & LB & saFName(5) & LB & "R20" & LB & samRecord(5) & LB & "L70" & LB & " ")
                    Else
                        alist.Add(saFName(5) & ":  " & samRecord(5))
                    End If

                    If samRecord(22) <> "0.00" Then
                        sFldData = "      " & saFName(5) & " * EXCEEDED *"
                        If bUs Then
                            alist.Add("L25" & LB & saFName(22) & LB & "R20" & LB & samRecord(22) & LB & "L70" & LB & sFldData)
                        Else
                            alist.Add(saFName(22) & ":  " & samRecord(22) & "   " & sFldData)
                        End If
                    Else

                        sFldData = samRecord(23)
                        If bUs Then
                            alist.Add("L25" & LB & saFName(23) & LB & "R20" & LB & sFldData & LB & "L70" & LB & " ")
                        Else
                            alist.Add(saFName(23) & "  " & sFldData)
                        End If
                    End If
                End If

            End If

        Next

        'do notes
        modsubRTQBreakOutPostings(alSLQIDNotes)
        If alRTQPostingNotes.Count > 0 Then
            alist.Add(" ")
            alist.Add("Notes:")
            Dim n As Integer

            For n = 0 To alRTQPostingNotes.Count - 1

                alist.Add(CStr(alRTQPostingNotes(n)))
            Next
        End If

        'do transactions
        alist.Add(" ")

        ' Each list item is read as purpose code (0), date (1), amount (2), description (3) and
        ' upload code (4). Amounts must be numeric text for CDec.
        If MyListView.Items.Count > 0 Then

            alist.Add("Transactions:")
            If bUs Then
                alist.Add("L20" & LB & saFName(9) & LB & "R08" & LB & "Date" & LB & "R18" & LB & "Amount" & LB & "L40" & LB & "Description" & LB & "L15" & LB & saFName(17) & LB & "R10" & LB & " ")
            Else
                alist.Add(saFName(9) & "     Date     Amount     Description     " & saFName(17))
            End If


            Dim iTrans As Integer = 0
            Dim dTrans As Decimal = 0
            Dim iPurpose As Integer = 0
            Dim alPurposeCodes As New ArrayList
            Dim alPurposeCount As New ArrayList
            Dim alPurposeAmount As New ArrayList

            For i = 0 To MyListView.Items.Count - 1

                ' sText has six slots, indices 0 to 5, so at most six subitems per row are copied.
                Dim sText(5) As String
                Dim n As Integer
                For n = 0 To MyListView.Items(i).SubItems.Count - 1
                    sText(n) = MyListView.Items(i).SubItems(n).Text
                Next

                iTrans = iTrans + 1
                dTrans = dTrans + CDec(sText(2))
                If bUs Then
                    alist.Add("L20" & LB & sText(0) & LB & "R08" & LB & sText(1) & LB & "R18" & LB & sText(2) & LB & "L40" & LB & sText(3) & LB & "L15" & LB & sText(4) & LB & "R10" & LB & " ")
                Else
                    alist.Add(sText(0) & "     " & sText(1) & "     " & sText(2) & "     " & sText(3) & "     " & sText(4))
                End If
                ' Purpose codes are grouped regardless of case. Three parallel lists hold each
                ' code, its running amount as formatted text, and its count. For example, rows A
                ' 100, a 50 and B 20 give A with count 2 and "150.00", and B with count 1 and
                ' "20.00".
                iPurpose = alPurposeCodes.IndexOf(UCase(sText(0)))
                If iPurpose < 0 Then
                    alPurposeCodes.Add(UCase(sText(0)))
                    alPurposeAmount.Add(sText(2))
                    alPurposeCount.Add("1")
                Else
                    'trans amount
                    Dim dAmount As Decimal = CDec(alPurposeAmount(iPurpose))
                    ' The stored amount is formatted text with thousands separators. It is parsed
                    ' back with CDec before each addition.
                    alPurposeAmount(iPurpose) = Format(dAmount + CDec(sText(2)), "#,##0.00")

                    'trans count
                    alPurposeCount(iPurpose) = CStr(CInt(alPurposeCount(iPurpose)) + 1)
                End If


            Next


            ' The totals and the purpose code breakdown appear only when there are at least two
            ' transactions. A single transaction is shown without a summary.
            If iTrans > 1 Then
                If bUs Then
                    alist.Add("L20" & LB & "Count: " & iTrans & LB & "R08" & LB & "Total:" & LB & "R18" & LB & Format(dTrans, "#,##0.00") & LB & "L40" & LB & " " & LB & "L15" & LB & " " & LB & "R10" & LB & " ")
                Else
                    alist.Add("Transactions:  Count=" & iTrans & "  Amount=" & Format(dTrans, "#,##0.00"))
                End If

                If alPurposeCodes.Count > 0 Then
                    For i = 0 To alPurposeCodes.Count - 1
                        Dim sPurp As String = alPurposeCodes(i)
                        If Trim(sPurp) <> "" Then
                            ' Blank purpose codes skip the field 9 description lookup and print as
                            ' blank.
                            sPurp = modfunSLQXapplicationData(9, sPurp)
                        End If
                        If i = 0 Then
                            alist.Add("Count and Amount by Purpose Code:")
                        End If
                        If bUs Then
                            alist.Add("L8" & LB & CStr(alPurposeCount(i)) & LB & "R12" & LB & CStr(alPurposeAmount(i)) & LB & "L40" & LB & " for Code " & sPurp & LB & "L50" & LB & " ")
                        Else
                            alist.Add(CStr(alPurposeCount(i)) & "   " & CStr(alPurposeAmount(i)) & " for Code " & sPurp)
                        End If
                    Next
                End If
            End If
        End If

       

        ' The posting lists are emptied before return, so later callers do not see this record's
        ' notes and transactions.
        alRTQPostingNotes = New ArrayList

        alRTQPostingTransactions = New ArrayList
        Return alist

    End Function
    ''' <summary>
    ''' Routes a help topic code to its category function by the first character, for example "R04"
    ''' to PfunModRTQDocR. An empty name throws from Substring, and an unknown letter returns the
    ''' not-found text.
    ''' </summary>
    Friend Function pfunModDocRTQ(ByVal sName As String) As String

        Select Case sName.Substring(0, 1)

            Case "C"
                Return PfunModRTQDocC(sName)
            Case "E"
                Return PfunModRTQDocE(sName)
            Case "F"
                Return PfunModRTQDocF(sName)
            Case "M"
                Return PfunModRTQDocM(sName)
            Case "R"
                Return PfunModRTQDocR(sName)
            Case "S"
                Return PfunModRTQDocS(sName)
        End Select

        Return "Documentation Category for RTQ not found"

    End Function
    ''' <summary>
    ''' This and the other category functions add a category header only when imDocLoop is 1, and
    ''' each call increments imDocLoop, so only the first call in a sequence gets the header. Cases
    ''' that Return directly drop that header. A code with no matching case still returns the header
    ''' alone on the first call, and the not-found text after that.
    ''' </summary>
    Friend Function PfunModRTQDocC(ByVal sNumber As String) As String

        Dim s As String = ""
        If imDocLoop = 1 Then
            s = ModDocumentation.HC()
            s = s & smFeed
        End If
        imDocLoop += 1

        Select Case sNumber

            Case "C00"
                Return ModDocumentation.PfunModDocC(sNumber)
            Case "C01"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C03"

                s = s & "Tip: To display newest records first, click ID column to sort by ID, high to low." & smFeed
                s = s & smFeed
            Case "C04"
                Return ModDocumentation.PfunModDocC(sNumber)
            Case "C05"
                Return ModDocumentation.PfunModDocC(sNumber)


            Case "C10"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C20"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C31"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C32"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C33"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C34"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C35"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C36"
                Return ModSLQ.PfunModSLQDocC(sNumber)

            Case "C50"
                Return ModDocumentation.PfunModDocC(sNumber)

            Case "C99"

                ' C99 returns only a line feed, with no header.
                Return smFeed

        End Select

        If s <> "" Then
            Return s
        End If
        Return "Documentation C for RTQ not found"

    End Function
    ''' <summary>
    ''' E00 is taken whole from the shared documentation. E01 is appended after any header.
    ''' </summary>
    Friend Function PfunModRTQDocE(ByVal sNumber As String) As String

        Dim s As String = ""
        If imDocLoop = 1 Then
            s = ModDocumentation.HE()
            s = s & smFeed

        End If
        imDocLoop += 1

        Select Case sNumber

            Case "E00"
                Return ModDocumentation.PfunModDocE(sNumber)
            Case "E01"
                s = s & ModSLQ.PfunModSLQDocE("E01")

        End Select

        If s <> "" Then
            Return s
        End If
        Return "Documentation " & sNumber & " for RTQ not found"

    End Function
    ''' <summary>
    ''' Field help for the F codes. F99 builds a field listing and discards any header.
    ''' </summary>
    Friend Function PfunModRTQDocF(ByVal sNumber As String) As String

        Dim s As String = ""
        If imDocLoop = 1 Then
            s = ModDocumentation.HF()
            s = s & smFeed

        End If
        imDocLoop += 1

        Select Case sNumber

            Case "F00"

                s = s & ModSLQ.PfunModSLQDocF("F00")

            Case "F60"

                s = s & ModSLQ.PfunModSLQDocF("F60")

            Case "F61"

                s = s & ModSLQ.PfunModSLQDocF("F61")

            Case "F99"

                ' s is reassigned, so the HF header added on the first call is replaced by the
                ' application header.
                s = ModDocumentation.HApplication()
                s = s & smFeed

                s = s & cmBold & cmFont12 & cmGreen & "Field Listing" & smFeed
                s = s & smFeed
                Dim i As Integer
                For i = 1 To imMaxFields
                    Select Case i
                        ' Only fields that have edit help are listed. Their lengths come from
                        ' iaFLen and their descriptions from modfunRTQFieldDescription.
                        Case 1, 2, 3, 5, 6, 7, 8, 12, 13

                            s = s & cmBold & cmGreen & cmFont12 & i & "-"
                            Dim sGet As String = saFName(i)
                            'default
                            s = s & UCase(sGet) & "    " & cmSplit & "Length up to " & iaFLen(i) & smFeed

                            'now any specific instructions
                            s = s & modfunRTQFieldDescription(i)

                            ' ModsFieldType starts with a "9" at position 0, so character i is
                            ' field i's type digit from pfunRTQTypeDigit. For example, field 2, a
                            ' date, reads "2".
                            s = s & moddata.moddataType(CInt(ModsFieldType.Substring(i, 1)))
                            s = s & smFeed
                            s = s & smFeed
                        Case Else

                            'no edit lines,skip until later
                    End Select
                Next
                s = s & smFeed
        End Select

        If s <> "" Then
            Return s
        End If
        Return "Documentation " & sNumber & " for RTQ not found"

    End Function
    ''' <summary>
    ''' M02 returns the shared text alone, while M01, M03 and M10 are appended after any header.
    ''' </summary>
    Friend Function PfunModRTQDocM(ByVal sNumber As String) As String

        Dim s As String = ""
        If imDocLoop = 1 Then
            s = ModDocumentation.MR()
            s = s & smFeed

        End If
        imDocLoop += 1

        Select Case sNumber

            Case "M01"
                s = s & ModSLQ.PfunModSLQDocM("M01")
            Case "M02"
                Return ModDocumentation.PfunModDocM(sNumber)
            Case "M03"
                s = s & ModSLQ.PfunModSLQDocM("M03")
            Case "M10"
                s = s & ModDocumentation.PfunModDocM("M10")

        End Select

        If s <> "" Then
            Return s
        End If
        Return "Documentation " & sNumber & " for RTQ not found"

    End Function
    ''' <summary>
    ''' Report help. R04 depends on bEOM: when it is False, the plain selection help is used; when
    ''' it is True, the upload-to-GL help is added. Both then end with the GL account choices.
    ''' </summary>
    Friend Function PfunModRTQDocR(ByVal sNumber As String) As String

        Dim s As String = ""
        If imDocLoop = 1 Then
            s = ModDocumentation.HR()
            s = s & smFeed

        End If
        imDocLoop += 1

        Select Case sNumber

            Case "R01"

                s = s & ModSLQ.PfunModSLQDocR("R01")

            Case "R03"

                s = s & ModSLQ.PfunModSLQDocR("R06")

            Case "R04"

                If bEOM = False Then
                    s = s & ModSLQ.PfunModSLQDocR("R04")
                Else
                    'this is uploading to the general ledger
                    s = s & ModSLQ.PfunModSLQDocR("R06")

                    s = s & cmBold & "Uploading to the general ledger" & smFeed
                    s = s & "     Set the Posting dates to the date or range of dates containing desired transactions." & smFeed
                    s = s & smFeed
                    s = s & "     Enter one or more Batch Numbers containing desired transactions." & smFeed
                    s = s & smFeed
                    s = s & cmItalic & cmFont08 & "(both of the above conditions must be met for a posting transaction to be uploaded to the general ledger)" & smFeed
                    s = s & smFeed
                End If

                s = s & cmBold & "Which GL Account records" & smFeed

                s = s & "     " & cmSplit & cmFont08 & cmItalic & "(click a box to change check mark)" & smFeed

                s = s & "     This GL Account only" & smFeed
                s = s & "          Only records belonging to the selected GL Account will be included." & smFeed

                s = s & "     All GL Accounts" & smFeed
                s = s & "          All records for all GL Accounts will be included." & smFeed

                s = s & "     All GLs sharing same RC File#" & smFeed
                s = s & "          Records for all GL Accounts sharing the same GL File number will be included." & smFeed

                s = s & smFeed

            Case "R06"
                s = s & ModSLQ.PfunModSLQDocR("R06")

            Case "R10"
                s = s & smFeed
            Case "R21"
                s = s & cmFont12 & cmBold & "Posting transactions" & smFeed
                s = s & smFeed
                s = s & "Posting transactions, selected from the first two report choices on the System Menu, can be uploaded to the general ledger at any time.  The system creates a file of Posting transactions meeting the criteria for both date(s) and batch number(s) requested." & smFeed
                s = s & smFeed
                ' bEOM is set to True only for the nested R04 call and then put back. Because
                ' imDocLoop has already been incremented, the nested call adds no second header.
                Dim b As Boolean = bEOM
                bEOM = True
                s = s & PfunModRTQDocR("R04")
                bEOM = b

            Case "R51"

                s = s & ModDocumentation.PfunModDocR("R51")


        End Select

        If s <> "" Then
            Return s
        End If
        Return "Documentation " & sNumber & " for RTQ not found"

    End Function
    ''' <summary>
    ''' Start-page and system help. S00 starts from an empty string, so it never carries the header,
    ''' and its text differs between the demo build (bShortFile) and the full build.
    ''' </summary>
    Friend Function PfunModRTQDocS(ByVal sNumber As String) As String

        Dim s As String = ""
        If imDocLoop = 1 Then
            s = ModDocumentation.HS()
            s = s & smFeed

        End If
        imDocLoop += 1

        Select Case sNumber

            Case "S00"
                s = ""
                Dim sWebsite As String
                If bShortFile Then
                    s = s & "Thank you for trying our software." & smFeed
                    sWebsite = "www.softwarevendor.example/prices/pricesrtq.html"
                    s = s & "   For prices or to order, click " & sWebsite & smFeed
                    s = s & smFeed
                Else
                    ' With more than one company, the licensee line is followed by the indented
                    ' company name. With one company, only the name is shown, in bold.
                    If imCompanyCount > 1 Then
                        s = s & smLicensee & smFeed
                        s = s & "     " & samCompanies(0, 4) & smFeed
                    Else
                        s = s & cmBold & samCompanies(0, 4) & smFeed
                    End If
                    s = s & ModDocumentation.PfunModDocS("S51")
                End If
                s = s & cmBold & cmGreen & "General Ledger accounts" & smFeed
                s = s & "Select a General Ledger account to work with by clicking the list of GL Accounts." & smFeed
                s = s & "     Add or edit an account by clicking the General Ledger Accounts icon located in the left panel." & smFeed
                s = s & smFeed

                s = s & cmBold & cmGreen & "Records" & smFeed
                s = s & "To add, edit or delete " & samCompanies(0, 2) & " records for the selected General Ledger account, click" & smFeed

                s = s & "   " & smdot & " " & samCompanies(0, 2) & " record listing  " & cmSplit & cmItalic & cmFont08 & "(located in the left panel)" & smFeed
                If bShortFile Then
                    s = s & "       The demo contains a few records and holds up to " & ibShortCount - 1 & "." & smFeed
                    s = s & "       MyReportCodeA thru C names can be unique for each General Ledger account and the name changed while editing " & samCompanies(0, 2) & " records." & smFeed
                End If
                s = s & smFeed

                s = s & cmBold & cmGreen & "Reports" & smFeed
                s = s & "To run a report, click a selection listed in the above panel." & smFeed
                s = s & smFeed

                If bShortFile Then
                    s = s & ModDocumentation.PfunModDocS("S50")

                End If

                s = s & cmBold & cmGreen & "Tips" & smFeed
                s = s & "For Tips about the System Menu and available choices, click" & smFeed
                s = s & "   " & smdot & " System Menu Tips " & cmSplit & cmItalic & cmFont08 & "(located in the right panel)" & smFeed
                s = s & "   " & smdot & " Help, Help Topics " & cmSplit & cmItalic & cmFont08 & "(top row of this screen)." & smFeed
                s = s & "     Topics of interest might include:" & smFeed
                s = s & "        " & cmSplit & cmLink & "F60Report Code fields" & smFeed
                s = s & "        " & cmSplit & cmLink & "C50ID Numbers" & smFeed
                s = s & "        " & cmSplit & cmLink & "M01MyReports" & smFeed
                s = s & "        " & cmSplit & cmLink & "E01Export records" & smFeed
                s = s & smFeed

                s = s & cmBold & cmGreen & "Reporting flexibility" & smFeed
                s = s & "A report selected from the System Menu determines the order in which records and subtotals will appear, not necessarily the content.  For instance, the Trial Balance sorts and subtotals by general ledger account.  By default, all records are included.  However, there may be times when the Trial Balance format is desired, but only for records meeting specific criteria, which is the purpose of Filters." & smFeed
                s = s & smFeed

                s = s & "All reports can use one or more Filters to determine which records will comprise the report and subtotals." & smFeed
                s = s & smFeed

                s = s & "     - Reporting flexibility is dramatically increased because any report can be comprised of any records." & smFeed
                s = s & smFeed

                s = s & "     - A report listed on the System Menu indicates the order in which records will appear on the report (sorting) and the field upon which subtotal breaks will be provided." & smFeed
                s = s & smFeed

                s = s & "     - There is no reason why the Trial Balance report can't be used to display all records that have a specific Report Code.  Nor is there any reason why a Report Code report can't display all records that have a specific Asset account.  And were setup during the first quarter." & smFeed
                s = s & smFeed

                s = s & "If Filters are in use, they will be listed at the end of the report as a reminder that the display, and subtotals, may not contain all records." & smFeed
                s = s & smFeed

                ' The demo build returns here, so only the full build appends S51 again.
                If bShortFile Then
                    Return s
                End If
                s = s & ModDocumentation.PfunModDocS("S51")

            Case "S02"
                s = s & ModSLQ.PfunModSLQDocS("S02")
            Case "S04"
                Return ModDocumentation.PfunModDocS(sNumber)
            Case "S05"
                Return ModDocumentation.PfunModDocS(sNumber)

            Case "S20"
                Return ModDocumentation.PfunModDocS(sNumber)

            Case "S21"

                s = s & cmBold & cmFont12 & "Company/File" & smFeed
                s = s & ModDocumentation.SMenu()
                s = s & smFeed
                s = s & "If more than one Company or File exists, a listing will appear at the bottom of the System Menu.  To select, click the desired Company/File." & smFeed

            Case "S22"
                Return ModDocumentation.PfunModDocS(sNumber)

            Case "S30", "S35"
                Return ModDocumentation.PfunModDocS(sNumber)

            Case "S40"
                ' Export and print preference files are labelled personal when bmUseUserFiles is
                ' True, and shared otherwise.
                Dim smyself As String = "(shared)."
                If bmUseUserFiles = True Then
                    smyself = "(personal folder)."
                End If

                s = s & cmBold & cmFont12 & "File Names" & smFeed
                s = s & smFeed

                s = s & "All files are located within subfolders within folder:" & smFeed

                Dim spf As String = modForm.qfunGetWorkingFolder(smProgram)
                s = s & spf & smFeed
                s = s & cmItalic & cmFont08 & "   (Notes files are in subfolders)" & smFeed
                s = s & smFeed

                s = s & cmBold & "Shared" & smFeed
                s = s & "Shared comes into play if you have Multiple Company/Files, evidenced at the bottom of the System Menu by having a list of Company/Files from which to choose." & smFeed
                s = s & "   - Multiple Company generally means separate entities, such as parent, subsidiary, and so forth." & smFeed
                s = s & "   - Multiple Files typically refers to having more than one software application." & smFeed
                s = s & "   - Combinations of both." & smFeed
                s = s & smFeed

                s = s & cmBold & "Master File" & smFeed
                ' Shows sqFileMaster as it is now, so it names the current GL's master file only
                ' after modsubRTQAssignGLStuff has run.
                s = s & sqFileMaster & smFeed
                s = s & "Contains Master File records, including the Default Record." & smFeed
                s = s & smFeed

                s = s & cmBold & "Export File" & smyself & smFeed
                s = s & ModdataFunGetOurFolderPathAndFileName(samCompanies(0, 15)) & smFeed
                s = s & "Contains:" & smFeed
                s = s & "   - Exported records" & smFeed
                s = s & cmItalic & cmFont08 & "     (also see Export Records Options, below)" & smFeed
                s = s & "   - Report rows copied while on the Report View screen" & smFeed
                s = s & smFeed

                s = s & cmBold & "Report Code Names" & smFeed
                s = s & ModdataFunGetOurFolderPathAndFileName("RTQReportCodes") & smFeed
                s = s & smFeed

                s = s & cmBold & "Description Files" & smFeed
                s = s & "Descriptions for Report Codes and Purpose Codes" & smFeed
                s = s & ModdataFunGetOurFolderPathAndFileName("RTQReportCodes") & smFeed
                s = s & smFeed

                Dim i As Integer = 0
                ' Fields 6 to 9 each have a description file. Their current names, which can be
                ' GL-specific, label each path.
                For i = 6 To 9

                    s = s & saFName(i) & " (sometimes Shared)" & smFeed
                    s = s & modSLQ.modfunSLQXapplicationGetFileName(i) & smFeed
                    s = s & smFeed

                Next

                s = s & cmBold & "Notes" & smFeed
                s = s & "Each record ID has its own Notes File in a permanent and folder and, while using the Field Editing screen, a temporary folder." & smFeed
                s = s & "The permanent file path for ID 101 would be:" & smFeed
                ' Uses ID "101" as a worked example of a permanent notes path.
                s = s & modSLQ.modfunSLQGetNotesFullFilePath(False, True, "101") & smFeed

                s = s & smFeed

                s = s & cmBold & "Print Preferences  " & cmSplit & smyself & smFeed
                s = s & modDataFunGetUserFolder(smPrintPrefFile, True) & smFeed
                s = s & "Contains Print Preference selections." & smFeed
                s = s & smFeed

                s = s & cmBold & "MyReports  " & cmSplit & "(Shared by all)" & smFeed
                s = s & ModdataFunGetOurFolderPathAndFileName("MyPReports.txt") & smFeed
                s = s & "Contains user created report names with sort and subtotal fields." & smFeed
                s = s & smFeed

                s = s & cmBold & "Export Records Export Options" & smFeed
                s = s & ModdataFunGetOurFolderPathAndFileName("ParamExport") & smFeed
                s = s & "Contains a list of field numbers to export and other options when exporting records." & smFeed
                s = s & smFeed




            Case "S60"
                Return ModDocumentation.PfunModDocS(sNumber)

            Case "S61"
                Return ModDocumentation.PfunModDocS(sNumber)


            Case "S70"
                'nothing for this yet

            Case "S80"
                ' S80 replaces any header with its fixed message.
                s = "Nothing found for GL Descriptions" & smFeed

            Case "S81"

                s = s & ModSLQ.PfunModSLQDocS("S81")

            Case "S85"
                s = s & ModSLQ.PfunModSLQDocS("S85")


            Case "S97", "S98"
                'no documentation yet

            Case "S99"
                Return ModDocumentation.PfunModDocS(sNumber)

        End Select

        If s <> "" Then
            Return s
        End If
        Return "Documentation " & sNumber & " for RTQ not found"

    End Function
    ''' <summary>
    ''' Returns the help paragraph for one record field, using the current field names from saFName.
    ''' Fields 4, 6 to 9 and 10 also get the shared description-file paragraph. Numbers with no
    ''' case, such as 11 or 14, return "".
    ''' </summary>
    Friend Function modfunRTQFieldDescription(ByVal iDo As Integer) As String

        Dim s As String = ""
        Dim sLookup As String = "This field has a Description file into which field values and their definitions can be entered.  When editing the field, a value can be copied from its Description file by clicking or pressing F7." & smFeed
        Select Case iDo

            Case 1
                s = s & "Information about this record to adequately describe it on reports and other displays." & smFeed
                s = s & smFeed

                s = s & "If more room is required or reports are to be restricted to a single Description line, insert any additional information into the Notes file." & smFeed
                s = s & smFeed

            Case 2
                s = s & "The date this record was acquired or monitoring commenced." & smFeed
                s = s & smFeed

            Case 3

                s = s & "Disposed date contains a blank value while the record is active and requires monitoring." & smFeed
                s = s & smFeed

                s = s & "Once a Disposed date is entered, the record will cease appearing on reports unless a report specifically requests records using a Disposed date range." & smFeed
                s = s & smFeed

                s = s & "Upon entering a new fiscal year, records with Disposed dates for the previous year should be deleted." & smFeed
                s = s & smFeed

            Case 4

                s = s & "The general ledger account number containing this record's " & saFName(21) & "." & smFeed
                s = s & smFeed

                s = s & sLookup
                s = s & smFeed

            Case 5
                s = s & "A maximum amount, or zero." & smFeed
                s = s & "If other than zero, the system will:" & smFeed
                s = s & "     Compare " & saFName(21) & " to this value and, if exceeded, display an appropriate message." & smFeed
                s = s & "     Display an ""available"" amount, i.e., how much remains before this field's value is exceeded." & smFeed
                s = s & smFeed

                s = s & "If " & saFName(21) & " is building a debit balance, enter this field unsigned." & smFeed
                s = s & "If " & saFName(21) & " is building a credit balance, enter a leading minus (-) sign." & smFeed
                s = s & smFeed


            ' iDo - 5 numbers the four report code fields, so field 6 is number 1 and field 9 is
            ' number 4.
            Case 6 To 9
                s = s & "This is number " & iDo - 5 & " of four user defined reporting fields that will create subtotals when the respective report is run." & smFeed
                s = s & smFeed
                s = s & "The field contains user defined values correlating to whatever purpose is desired." & smFeed
                s = s & smFeed
                s = s & sLookup
                s = s & smFeed

                s = s & "The name of this field can be changed on the Field Editing screen when editing the field by clicking or pressing F8." & smFeed
                s = s & smFeed

            Case 10

                s = s & "A user defined value to further describe the transaction.  The system retains the most recent value for a subsequent entry." & smFeed
                s = s & smFeed
                s = s & sLookup
                s = s & smFeed

            Case 12

                s = s & "A review date which can be used as a reminder as to when something must be acted upon in the future." & smFeed
                s = s & smFeed
                s = s & "The next field is a review reason to describe what action is to be taken." & smFeed
                s = s & smFeed

            Case 13
                s = s & "A review reason to explain why a review date was established." & smFeed
                s = s & smFeed


            Case 20

                s = s & "The Notes file can be used to log critical events concerning a record.  Insert new Notes at the top to keep them readily visible." & smFeed
                s = s & smFeed

            Case 21

                Dim sN As String = saFName(21)
                s = s & "The total amount of debits and credits posted for this record's " & sN & "." & smFeed
                s = s & smFeed
                s = s & "When on the field editing screen:" & smFeed
                s = s & "An entry increases or decreases this record's " & sN & " balance." & smFeed
                s = s & "To change a balance, enter an amount, followed by:" & smFeed
                s = s & "     + to indicate a debit entry." & smFeed
                s = s & "          Increase Asset or Expense " & saFName(21) & "." & smFeed
                s = s & "          Decrease Liability, Reserve, Income " & saFName(21) & "." & smFeed

                s = s & "     - to indicate a credit entry." & smFeed
                s = s & "          Decrease Asset or Expense " & saFName(21) & "." & smFeed
                s = s & "          Increase Liability, Reserve, Income " & saFName(21) & "." & smFeed
                s = s & smFeed

        End Select

        Return s

    End Function
    ''' <summary>
    ''' Returns help for the posting-transaction fields 14, 15, 17 and 21. Field 16 and any other
    ''' number return "".
    ''' </summary>
    Friend Function modfunRTQPostingDescription(ByVal iDo As Integer) As String

        Dim s As String = ""

        Select Case iDo

            Case 14
                s = s & "The posting date for this transaction." & smFeed
                s = s & "     If blank, the system inserts the current date." & smFeed
                s = s & smFeed

            Case 15
                s = s & "An explanation for this transaction." & smFeed
                s = s & "     If blank, the system inserts ""Regular posting""." & smFeed
                s = s & smFeed

            Case 17

                s = s & saFName(17) & " is required to upload a posting transaction to the general ledger." & smFeed
                s = s & "     If this contains a blank value, the transaction will NOT be uploaded." & smFeed
                s = s & smFeed
                s = s & "An alphanumeric " & saFName(17) & " is required to upload a transaction (perhaps a journal voucher number or the ""day"" portion of the date)." & smFeed
                s = s & "     During the upload process, the system will search for posting transactions meeting TWO criteria:" & smFeed
                s = s & "          1) A " & saFName(17) & " requested to upload.  Upper/lower case is ignored, meaning JV123 and jv123 are identical." & smFeed
                s = s & "          2) A posting date falling within a requested date range." & smFeed
                s = s & "     Requiring a unique " & saFName(17) & " and date range allows multiple general ledger uploads on the same day." & smFeed
                s = s & smFeed

                ' The default offset account is slot 2 of the current GL row, so this text
                ' reflects whichever GL was assigned last.
                s = s & "An offsetting transaction will be generated to offset account " & smRTQGLStuff(2) & "." & smFeed
                s = s & "     To generate the offset to an alternate account, follow the " & saFName(17) & " with ""\"" and the alternate account number." & smFeed
                s = s & "     Example:" & smFeed
                s = s & "     " & saFName(17) & ": 123" & smFeed
                s = s & "     Alternate offset account: 4400-2215" & smFeed
                s = s & "     Enter as  123\4400-2215" & smFeed
                s = s & smFeed
                s = s & "Tip:  Alternate offset number when pasting spreadsheet transactions:" & smFeed
                s = s & "         If a " & saFName(17) & " exists and a value also exists in the next column, the system will append a backslash ""\"" and the next column value." & smFeed
                s = s & smFeed


            Case 21
                s = s & "Enter the transaction amount, followed by:" & smFeed
                s = s & "     + to indicate a debit." & smFeed
                s = s & "          Increase Asset or Expense " & saFName(21) & "." & smFeed
                s = s & "          Decrease Liability, Reserve, Income " & saFName(21) & "." & smFeed

                s = s & "     - to indicate a credit." & smFeed
                s = s & "          Decrease Asset or Expense " & saFName(21) & "." & smFeed
                s = s & "          Increase Liability, Reserve, Income " & saFName(21) & "." & smFeed
                s = s & smFeed

            Case 16


        End Select

        Return s

    End Function
    ''' <summary>
    ''' Returns fixed help on copying, editing, deleting, pasting and undoing posting transactions.
    ''' The bold green title is added only when asked.
    ''' </summary>
    Friend Function modfunRTQPostingExplanation(ByVal bIncludeTitle As Boolean) As String

        Dim s As String = ""

        If bIncludeTitle Then
            s = cmBold & cmFont12 & cmGreen & "Posting Transactions" & smFeed
        End If
        s = s & cmBold & "Existing" & smFeed
        s = s & smMouseRightClick & " an existing transaction to:" & smFeed
        s = s & "     Copy the transaction" & smFeed
        s = s & "          Can then be pasted to this or another record using Paste F6 (which will be displayed)." & smFeed
        s = s & "     Edit the transaction" & smFeed
        s = s & "            The edited transaction can then be saved from the Amount field using + or - ." & smFeed
        s = s & "          " & saFName(21) & " will be adjusted accordingly." & smFeed

        s = s & "     Delete the transaction." & smFeed
        s = s & "           The transaction is deleted immediately." & smFeed
        s = s & "          " & saFName(21) & " will be adjusted accordingly." & smFeed
        s = s & smFeed
        s = s & cmBold & "Paste a new transaction  F6" & smFeed
        s = s & "If visible, click or press F6 to paste a previously copied transacation." & smFeed
        s = s & "     The transaction will be pasted to the boxes.  The transaction can then be added from the Amount field using + or - ." & smFeed
        s = s & smFeed
        s = s & cmBold & "Undo" & smFeed
        s = s & "To undo a previous delete, right click for Undo." & smFeed
        s = s & "     Otherwise, Escape from the Field Editing screen." & smFeed
        s = s & smFeed

        Return s


    End Function

    ''' <summary>
    ''' Field names, short names, types and lengths of the RTQ reconciliation record as the field
    ''' and posting help (modfunRTQFieldDescription, modfunRTQPostingDescription) describe them;
    ''' field 30 is the ID. Fields 6 to 9 take the report code names of the GL chosen on the list
    ''' (modsubRTQAssignGLStuff); fields no code names stay "Open" with length 0.
    ''' </summary>
    Friend Sub psubRTQ()
        ' Indices run 0 to 30 for values and short names. The name, type and length arrays have
        ' five more slots, 31 to 35, which are left empty here.
        imMaxFields = 30
        ' ReDim without Preserve clears every earlier value. Running this after
        ' modsubRTQAssignGLStuff brings back the default report code names, so it must come first.
        ReDim samRecord(0 To imMaxFields)
        ReDim saShortFName(0 To imMaxFields)
        ReDim saFName(0 To imMaxFields + 5)
        ReDim saFType(0 To imMaxFields + 5)
        ReDim iaFLen(0 To imMaxFields + 5)
        saFType(0) = "A"
        samRecord(0) = " "
        ' Every field is first set to an "Open" placeholder with length 0. Fields 11, 16, 19 and
        ' 24 to 29 keep it because no later call names them.
        For i As Integer = 1 To imMaxFields
            psubRTQField(i, "Open", "Open", "A", 0)
        Next
        psubRTQField(1, "Description", "Desc", "A", 90)
        psubRTQField(2, "Acquired Date", "Acquired", "D", 10)
        psubRTQField(3, "Disposed Date", "Disposed", "D", 10)
        psubRTQField(4, "General Ledger", "GL", "A", 20)
        psubRTQField(5, "Warning Limit", "Limit", "M", 16)
        psubRTQField(6, "ReportCodeA", "ReportCodeA", "A", 20)
        psubRTQField(7, "ReportCodeB", "ReportCodeB", "A", 20)
        psubRTQField(8, "ReportCodeC", "ReportCodeC", "A", 20)
        psubRTQField(9, "Purpose Code", "Purpose Code", "A", 20)
        psubRTQField(10, "Transaction Description", "TranDesc", "A", 40)
        psubRTQField(12, "Review Date", "Review", "D", 10)
        psubRTQField(13, "Review Reason", "Reason", "A", 40)
        psubRTQField(14, "Posting Date", "PostDate", "D", 10)
        psubRTQField(15, "Explanation", "Explain", "A", 40)
        psubRTQField(17, "Upload Code", "Upload", "A", 20)
        psubRTQField(18, "Offset Account", "Offset", "A", 20)
        psubRTQField(20, "Notes", "Notes", "A", 0)
        psubRTQField(21, "Balance", "Balance", "M", 16)
        psubRTQField(22, "Over Limit", "OverLimit", "M", 16)
        psubRTQField(23, "Available", "Available", "M", 16)
        psubRTQField(30, "ID", "ID", "A", 12)
        ' The leading "9" takes position 0, so the digit for field i sits at position i. The first
        ' fields give "912213", from the types A, D, D, A and M, and the string ends up 31
        ' characters long.
        ModsFieldType = "9"
        For i As Integer = 1 To imMaxFields
            ModsFieldType = ModsFieldType & pfunRTQTypeDigit(saFType(i))
        Next
    End Sub

    ''' <summary>
    ''' Sets the name, short name, type and length of field i, and resets its value to the empty
    ''' value for its type.
    ''' </summary>
    Private Sub psubRTQField(ByVal i As Integer, ByVal sName As String, ByVal sShortName As String, ByVal sType As String, ByVal iLength As Integer)
        saFName(i) = sName
        saShortFName(i) = sShortName
        saFType(i) = sType
        iaFLen(i) = iLength
        Select Case sType
            Case "M"
                ' Money fields start as "0.00", the exact text the display record compares against
                ' when deciding whether to show the limit lines.
                samRecord(i) = "0.00"
            Case "N"
                samRecord(i) = "0"
            Case Else
                samRecord(i) = ""
        End Select
    End Sub

    ''' <summary>The ModsFieldType digit of a field type: 1 A, 2 D, 3 M, 5 N, 6 R.</summary>
    Friend Function pfunRTQTypeDigit(ByVal sType As String) As String
        Select Case sType
            Case "D"
                Return "2"
            Case "M"
                Return "3"
            Case "N"
                Return "5"
            Case "R"
                Return "6"
            ' "A" and any other unlisted type, including blank, map to "1".
            Case Else
                Return "1"
        End Select
    End Function

End Module
