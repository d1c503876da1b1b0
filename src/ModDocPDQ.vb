''' <summary>
''' Builds help text for PDQ topics named by short codes such as "B40". pfunModDocPDQ uses the first
''' letter to pick one of four category functions. Each category function may add a header when the
''' module-level counter imDocLoop is 1, then always increments it, then either delegates to the
''' shared PfunModDoc* functions or builds its own text from cm* format markers and smFeed line
''' breaks. Because the counter is shared, a topic that pulls in another topic during the same pass
''' sees a count above 1 and adds no second header. Unknown codes return a "not found" message
''' instead of throwing.
''' </summary>
Module ModDocPDQ

#Region "PDQ Documentation"

    ''' <summary>
    ''' Dispatches on the first character only and passes the full code on, so "B40" reaches
    ''' PfunModPDQDocB("B40"). The match is case-sensitive, so "b40" falls to Case Else. sName must
    ''' have at least one character: Substring(0, 1) throws on an empty string, and a Nothing
    ''' argument fails before any Case is tested.
    ''' </summary>
    Friend Function pfunModDocPDQ(ByVal sName As String) As String
        Select Case sName.Substring(0, 1)
            Case "A" : pfunModDocPDQ = PfunModPDQDocA(sName)
            Case "B" : pfunModDocPDQ = PfunModPDQDocB(sName)
            Case "S" : pfunModDocPDQ = PfunModPDQDocS(sName)
            Case "U" : pfunModDocPDQ = PfunModPDQDocU(sName)
            Case Else : pfunModDocPDQ = "Documentation Category for PDQ not found"
        End Select
    End Function

#Region "A Major Categories"

    ''' <summary>
    ''' Only "A35" has content here, and it comes wholly from PfunModDocA. For any other code the
    ''' result depends on the pass. On the first pass (imDocLoop = 1) the header text is returned on
    ''' its own. On later passes Text is empty, so the not-found message is returned.
    ''' </summary>
    Friend Function PfunModPDQDocA(ByVal sNumber As String) As String
        Dim Text As String = ""

        ' The HS header is built only on the first pass of a help request, so nested lookups do
        ' not repeat it.
        If imDocLoop = 1 Then
            Text = HS()
            Text += smFeed
        End If

        ' The counter rises for every call, whether or not the code is known, so every later call
        ' in the same pass skips the header.
        imDocLoop += 1

        Select Case sNumber

            ' The delegated result replaces the function value, so the header built above is not
            ' part of the A35 output.
            Case "A35" : PfunModPDQDocA = PfunModDocA("A35")

            Case Else
                If Text <> "" Then
                    PfunModPDQDocA = Text
                Else
                    PfunModPDQDocA = "Documentation " & sNumber & " for PDQDocA not found"
                End If

        End Select

    End Function

#End Region

#Region "B Major Categories"

    ''' <summary>
    ''' Header of the PDQ topics outside processing: the application's own help header.
    ''' </summary>
    Private Function PERUNIT() As String
        Return HApplication()
    End Function

    ''' <summary>
    ''' Works in three stages: pick a header by code, bump the shared counter, then append topic
    ''' text or delegate. If nothing was produced, a not-found message is returned. A code that is
    ''' not listed, such as "B99", still returns the PERUNIT header on the first pass because Text
    ''' is non-empty. On later passes the same code returns the not-found message.
    ''' </summary>
    Friend Function PfunModPDQDocB(ByVal sNumber As String) As String
        Dim Text As String = ""

        Select Case sNumber
            ' The processing topics get the HR header instead of the application header that every
            ' other B code receives.
            Case "B04", "B20", "B21"
                If imDocLoop = 1 Then
                    Text = HR()
                    Text += smFeed
                End If
            ' This empty branch keeps B91 out of Case Else, so B91 never gets a header, even on
            ' the first pass, and its text starts with its own "Finalized" title.
            Case "B91"
            Case Else
                If imDocLoop = 1 Then
                    Text = PERUNIT()
                    Text += smFeed
                End If
        End Select

        ' The increment sits after the header choice and before the content. Any topic fetched
        ' from inside the content below therefore runs with a count above 1 and adds no header of
        ' its own.
        imDocLoop += 1

        Select Case sNumber

            ' The bEOM flag chooses between import wording and report wording. bShortFile adds a
            ' red demo note, but only in the bEOM case. For example, with bEOM True and bShortFile
            ' False, no demo note appears, the text says "set Import date", and the B20 section is
            ' appended at the end.
            Case "B04" 'Command Center / processing
                If bEOM Then
                    If bShortFile Then
                        Text += cmBold & cmRed & "Demo note:" & smFeed
                        Text += "If importing a demo file the first time:" & smFeed
                        Text += "   Set the Import date to last month and the system will default to file ImportLastMonth." & smFeed
                        Text += "Otherwise, leave the Import date at the current month to import file ImportThisMonth." & smFeed

                        Text += "When ready," & smFeed
                        Text += "   click the Screen icon (above)" & smFeed
                        Text += "      for Records & Totals" & smFeed

                        Text += smFeed
                        Text += smFeed
                    End If
                    Text += cmBold & "To begin, set Import date, then click" & smFeed

                Else
                    Text += cmBold & "To begin, set Report date, then click" & smFeed
                End If

                ' The icon lines and the report-type notes are common to both modes and always
                ' follow the mode-specific opening line.
                Text += " " & smsquare & " Printer icon: Send to printer." & smFeed
                Text += " " & smsquare & " Screen icon: View on screen, option to print." & smFeed
                Text += smFeed
                Text += "  - Records & Totals display all data." & smFeed
                Text += "  - Totals Only is a shorter report." & smFeed
                Text += "    Often used for quick balancing because record values comprising the totals are not displayed." & smFeed
                Text += smFeed

                ' The same bEOM flag that chose the opening line also chooses the trailing
                ' section, so import wording is always paired with B20 and report wording with
                ' B21.
                If bEOM Then
                    Text += PfunModDoc("B20")
                Else
                    Text += PfunModDoc("B21")
                End If

            ' B20 and B21 return the delegated text directly, which discards the HR header built
            ' above.
            Case "B20" : Return PfunModDocB(sNumber)

            Case "B21" : Return PfunModDocB(sNumber)

            ' B22 is the only delegated B code that keeps the locally built header. On the first
            ' pass it prefixes the PERUNIT header to the shared text.
            Case "B22" : Return Text & PfunModDocB(sNumber)

            ' Each cmLink reference in these texts is followed by a three-character topic code of
            ' this module, then the label to show, as in "B90Finalized".
            Case "B30"
                Text += cmBold & "Deleting records" & smFeed
                Text += "Imported records do not have to be deleted." & smFeed
                Text += "     When a record is no longer included in an Import file, the record will no longer be reported (see Finalized, below)." & smFeed
                Text += "          Should the record reappear at a future date, it will be treated as a new record and Deferral recognized to date." & smFeed
                Text += smFeed
                Text += cmBold & "Full Recognition or Finalized" & smFeed
                Text += "In order for a record's Deferral to be fully recognized, the record MUST be imported at least once with either:" & smFeed
                Text += "     Zero Units balance or" & smFeed
                Text += "     During its final month of the term" & smFeed
                Text += "         If imported Term is 1, Deferral will be fully recognized." & smFeed
                Text += smFeed
                Text += "If the above requirement is not met, the system will Finalize a record when a History file contains a record that does not exist in the import file." & smFeed
                Text += "     For more on this, see: " & cmSplit & cmLink & "B90Finalized" & smFeed
                Text += smFeed

            ' B40 is the longest topic. It is also reached from S02, where it arrives without the
            ' application header.
            Case "B40"
                Text += cmBold & cmFont12 & "Overview - How the software operates" & smFeed
                Text += "Each time a file is imported, the system:" & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Verifies the Import file exists" & smFeed
                Text += "If so, records are read into a memory array." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Determines if a History file exists." & smFeed
                Text += "A History file contains imported records from a previous month.  For more on this, see " & cmSplit & cmLink & "B22History." & smFeed
                Text += smsquare & "   No Histories on file:" & smFeed
                Text += "      If no History files are found, such as during an initial import, all records are treated as New records (see Reads each record ..., below)." & smFeed
                Text += smFeed
                Text += smsquare & "   History found for previous month:" & smFeed
                Text += "      Records are treated as Existing records (see Reads each record ..., below)." & smFeed
                Text += smFeed
                Text += smsquare & "   History found, but for an earlier month:" & smFeed
                ' modAmoType is spliced into the sentence at build time, so the wording follows
                ' whatever value that module-level field holds when the help is requested.
                Text += "      If no History file for the previous month exists, but does for an earlier month, the system uses the earlier History file as if it were the previous month.  Most likely, the amount of " & modAmoType & " recognized for the Import month will represent two or more months." & smFeed
                Text += "        Note: If a History file for the past twelve (12) months can not be found, the system treats imported records as if no Histories are on file." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Imports the General Ledger Table" & smFeed
                Text += "Each imported record is assigned a general ledger debit and credit account number.  For more on this, see " & cmSplit & cmLink & "B50General Ledger Table." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Reads each record in the memory array" & smFeed
                Text += "If any data errors are detected, the record is not imported but instead reported on an error report which, if created, will be displayed." & smFeed
                Text += smFeed
                Text += smsquare & "  New record:" & smFeed
                Text += "A new record is defined as one that does not have a History." & smFeed
                Text += smFeed
                Text += smsquare & "  Existing record:" & smFeed
                Text += "An Existing record is defined as one that has a History." & smFeed
                Text += smFeed
                Text += "The system performs the following tests and calculations using the newly imported record:" & smFeed
                Text += smFeed
                Text += "     If the record's Begin Date is greater than the import month, NO accumulated amortization is calculated.  Any previously recognized amortization will be reversed." & smFeed
                Text += smFeed
                Text += "     If the import month is the final month of the amortization Term, all unrecognized $Deferral is recognized (or the entire $Deferral if no History), regardless of Units activity." & smFeed
                Text += smFeed
                Text += "     Otherwise, the system calculates accumulated amortization for $Deferral on a Straight Line basis." & smFeed
                Text += smFeed
                Text += "     Based on the type of Units value imported, the system calculates the others.  For instance, if the import record contains Units Balance, the system calculates Units Accumulated and Units consumed for the month." & smFeed
                Text += smFeed
                Text += "     It then calculates the percent that accumulated Units is compared to total Units.  This percent is used to calculate a second accumulated $Deferral." & smFeed
                Text += smFeed
                Text += "     The LARGER accumulated $Deferral (Straight Line or Units%) is selected." & smFeed
                Text += smFeed
                Text += "     The system then compares the selected accumulated $Deferral to the History record's $Accumulated (or zero if no History).  The difference between the two represents the amount of the $Deferral to recognize that month." & smFeed
                Text += "         If the result is a negative number, amortization will be reversed.  This typically only happens when accumulated Units has, for some reason, decreased from one month to the next." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Data value changes" & smFeed
                Text += "If any data values in the imported record differ from what is in the History record, the system will adjust accordingly." & smFeed
                Text += "     In other words, if a History record has a Term of 12 months and the imported record has a Term of 24, or 6, the system will accelerate or reverse amortization accordingly.  The same holds true for changes to Begin Date, original Deferral and total Units." & smFeed
                Text += smFeed
                Text += "Tip:  To recognize the complete $Deferral Balance on a record immediately (write it off), change its Term to 1 before importing the next file." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Error Report  " & cmSplit & cmLink & "B90(Error code list)" & smFeed
                Text += "If any errors occur during the Import process, a report is provided." & smFeed
                Text += "     After viewing the error report, you can:" & smFeed
                Text += "        Proceed with the process." & smFeed
                Text += "        Edit the Import file and repeat the Import process." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Trial Balance" & smFeed
                Text += "The Trial Balance report will be displayed, sorted by general ledger accounts." & smFeed
                Text += smFeed
                Text += "The final page of the Trial Balance contains a legend explaining what appears on the report." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Journal Voucher" & smFeed
                Text += "The Journal Voucher recaps Trial Balance debit and credit posting totals in debit/credit column format and serves as the source document to support posting to the general ledger." & smFeed
                Text += smFeed
                Text += cmBold & smdot & "  Upload File" & smFeed
                Text += "The final step of the Import process includes the preparation of a posting file suitable for uploading to most general ledger systems." & smFeed
                Text += smFeed

            ' sFASBGLTableName is read when the text is built. If it is empty, the "Table name:"
            ' line shows nothing after the colon.
            Case "B50"
                Text += cmBold & "General Ledger Table" & smFeed
                Text += "Generally, each imported record has two columns containing a debit and credit general ledger account number.  Alternatively, a table can be created to house this information." & smFeed
                Text += smFeed
                Text += "A General Ledger Table provides the system with account numbers to be used when creating subtotals for the Trial Balance, debit and credit descriptions on the Journal Voucher and formatting a general ledger upload file.  After reading the Table, entries are stored in a separate file." & smFeed
                Text += smFeed
                Text += "Table name:" & sFASBGLTableName & smFeed
                Text += "      a Tab-Delimited text file with three (3) columns, A,B,C." & smFeed
                Text += smFeed
                Text += cmBold & "Column A, Codes" & smFeed
                Text += "D = Debit account" & smFeed
                Text += "     Column B contains the account number to debit." & smFeed
                Text += "C = Credit account" & smFeed
                Text += "     Column B contains the account number to credit." & smFeed
                Text += smFeed
                Text += cmBold & "Column B, Account Number" & smFeed
                Text += "A general ledger account number corresponding to the code in Column A." & smFeed
                Text += smFeed
                Text += cmBold & "Column C, Description" & smFeed
                Text += "The name or chart of accounts description for the account number in Column B." & smFeed
                Text += smFeed
                Text += cmBold & "Enhanced Column A Codes" & smFeed
                Text += "The system uses an Import Table to determine which columns in the Import file contain required information, such as Deferral amount." & smFeed
                Text += smFeed
                Text += "Typically, each Import file has a custom designed Import Table.  If your Import Table provides for importing a general ledger designation, then each designated value should be incorporated within the General Ledger Table's Column A." & smFeed
                Text += smFeed
                Text += "Example:" & smFeed
                Text += "Suppose an Import Table allows for importing a record's originating branch number which is to be used for determining general ledger accounts." & smFeed
                Text += "     If a record's Deferral Amount is Expense," & smFeed
                Text += "     and the record originated in branch 22," & smFeed
                Text += "     the General Ledger Table needs to have a row, wherein" & smFeed
                Text += "     Column A contains a Code of: D22" & smFeed
                Text += "     Column B contains the expense account for Branch 22" & smFeed
                Text += "     Column C contains a Description." & smFeed
                Text += "          Note: If the Table does not contain an entry D22, the system will default to Code D." & smFeed
                Text += smFeed

            ' The table name is read from samCompanies(0, 9), the first row and tenth column of a
            ' two-dimensional array. This line throws if the array is not sized to at least those
            ' bounds.
            Case "B51"
                Text += cmBold & "General Ledger Table" & smFeed
                Text += "Table name: " & samCompanies(0, 9) & smFeed
                Text += "File type: Tab delimited text file." & smFeed
                Text += smFeed
                Text += "This table can store general ledger account names." & smFeed
                Text += "First column:" & smFeed
                Text += "     General ledger account number." & smFeed
                Text += "Second column: " & smFeed
                Text += "     General ledger name." & smFeed
                Text += smFeed

            ' B90 is only a heading plus an intro line. The finalized rules and the error code
            ' list come from B91, which is appended through PfunModDoc.
            Case "B90"
                Text += cmBold & "Import Exception and Error Codes" & smFeed
                Text += "Errors or exceptions that occur during the Import process will be displayed on an import exception list." & smFeed
                Text += smFeed
                Text += PfunModDoc("B91")

            ' B91 holds the finalized-record rules and the full import error code list. Since it
            ' never receives a header, its text can be appended under B90 cleanly.
            Case "B91"
                Text += cmBold & "Finalized" & smFeed
                Text += "If the system finds a record in the History file which is NOT in the import file, it treats the record in one of the follow manners:" & smFeed
                Text += "     1) History record has a zero Original Deferral Balance." & smFeed
                Text += "        The record is ignored." & smFeed
                Text += smFeed
                Text += "     2) History record has a Deferral Balance." & smFeed
                Text += "        The system adds the History record to imported records." & smFeed
                Text += "        ThisPeriod is set to History Deferral Balance." & smFeed
                Text += "        Accumulated is set to Original Deferral." & smFeed
                Text += "        Deferral Balance is set to zero." & smFeed
                Text += "        The record's M code is flagged with ""f"" for Finalized." & smFeed
                Text += "        Records will also be included on the Exception Report." & smFeed
                Text += smFeed
                Text += "     3) History record does not have a Deferral Balance." & smFeed
                Text += "        A count and Original Deferral Balance total is displayed on the import Exception report." & smFeed
                Text += smFeed
                Text += smFeed
                Text += "IMPORT ERROR CODE LISTING" & smFeed
                Text += smFeed
                Text += "ErrorCode 001: Import File does not exist." & smFeed
                Text += "   System could not locate the Import file." & smFeed
                Text += smFeed
                Text += "ErrorCode 002: Import File contains zero records." & smFeed
                Text += "   The Import file was empty." & smFeed
                Text += smFeed
                Text += "Row xx.  ErrorCode 003: No ID Number." & smFeed
                Text += "   The record on this row did not have an ID Number." & smFeed
                Text += smFeed
                Text += "Row xx.  ID xxxx  ErrorCode 004: Duplicate ID Number." & smFeed
                Text += "   A record with an identical ID Number was already imported from a lower numbered row in the same Import file." & smFeed
                Text += smFeed
                Text += "Row xx.  ID xxxx  ErrorCode 005: Invalid Begin Date: " & smFeed
                Text += "   The Begin Date is invalid." & smFeed
                Text += smFeed
                Text += "Row xx.  ID xxxx  ErrorCode 006: Invalid Term in months." & smFeed
                Text += "   The record's Term is an invalid number or negative." & smFeed
                Text += smFeed
                Text += "Row xx.  ID xxxx  ErrorCode 007: Invalid Deferral Amount." & smFeed
                Text += "   The record's Deferral Amount is an invalid number or negative." & smFeed
                Text += smFeed
                Text += "Row xx.  ID xxxx  ErrorCode 008: Invalid Units value." & smFeed
                Text += "   The record's Per Unit Original, ThisPeriod, Accumulated or Balance is an invalid number or negative." & smFeed
                Text += smFeed
                Text += "Row xx.  ID xxxx  ErrorCode 009: Record could not be calculated using regular amortization method. " & smFeed
                Text += "   The record's BeginDate, Deferral Amount or Term is invalid." & smFeed
                Text += smFeed
                Text += "Row xx.  ErrorCode 020: Contains invalid data." & smFeed
                Text += "   The data on this Import file row does not consist of text." & smFeed
                Text += smFeed
                Text += "Row xx.  ErrorCode 021: Contains insufficient number of columns." & smFeed
                Text += "   The import row does not have all required columns of data (perhaps a blank line)." & smFeed
                Text += smFeed
                ' sFASBImportTableName is inserted into the ErrorCode 022 line, so the text names
                ' the Import Table value in effect when the help is built.
                Text += "ErrorCode 022: SYSTEM ERROR. Can't find BELTERA assigned value for sFASBImport: " & sFASBImportTableName & smFeed
                Text += "   The system can't find your custom Import Table.  Please contact us." & smFeed
                Text += smFeed

            Case "B92"
                Text += cmBold & "Exception list report" & smFeed
                Text += "This report lists the following type of records:" & smFeed
                Text += smdot & " Finalized records." & smFeed
                Text += "    For more, see: " & cmSplit & cmLink & "B90Finalized" & smFeed
                Text += smFeed

        End Select

        ' A code with no content yields an empty Text only when no header was added, which means a
        ' later pass or B91. B91 always has content, so in practice the not-found message appears
        ' for unknown codes on nested passes.
        If Text <> "" Then
            PfunModPDQDocB = Text
        Else
            PfunModPDQDocB = "Documentation " & sNumber & " for PDQDocB not found"
        End If

    End Function

#End Region

#Region "S Minor Menu Command Category"

    ''' <summary>
    ''' Mixes locally written topics (S01, S04) with topics delegated to PfunModDocS and one
    ''' borrowed from the B category. sURL is used only by S01.
    ''' </summary>
    Friend Function PfunModPDQDocS(ByVal sNumber As String) As String
        Dim Text As String = ""
        Dim sURL As String

        If imDocLoop = 1 Then
            Text = HS()
            Text += smFeed
        End If

        imDocLoop += 1

        Select Case sNumber
            ' Each delegated S code returns straight away, dropping any HS header built above.
            Case "S00" : Return PfunModDocS(sNumber)
            Case "S01" '  Order the software 
                Text += cmBold & "Prices and how to order this software" & smFeed
                Text += smFeed
                ' The address is shown as plain text in the help output. Nothing here opens it.
                sURL = "www.beltera.example/prices/pricesu01.html"
                Text += "For prices or to order the software, click:" & smFeed
                Text += "     " & sURL & smFeed
                Text += smFeed

            ' S02 reuses the B40 overview. Trace: with imDocLoop at 1, HS is built here and the
            ' count becomes 2. PfunModPDQDocB then sees 2, adds no header, and raises the count to
            ' 3. The Return passes back only the B40 text.
            Case "S02" : Return PfunModPDQDocB("B40")
            Case "S04"
                ' This assigns with = rather than +=, which overwrites the HS header so the S04
                ' topic starts with its own green title on every pass.
                Text = cmBold & cmfont14 & cmGreen & "Help System" & smFeed
                Text += smFeed
                Text += cmBold & cmFont12 & "Help " & cmSplit & "is available on a systemwide basis." & smFeed
                Text += smFeed
                Text += cmBold & "Every screen:" & smFeed
                Text += "     Hovering the cursor over a selection produces a brief explanation of its function." & smFeed
                Text += smFeed
                Text += cmBold & "Menu screens:" & smFeed
                Text += "     " & smMouseRightClick & " the mouse for Help." & smFeed
                Text += "     To open the complete Help system:" & smFeed
                Text += "        On the screen's top row," & smFeed
                Text += "        click Help, Help Topics." & smFeed
                Text += "          (not available here because Help is already open)" & smFeed
                Text += smFeed
            Case "S05" : Return PfunModDocS("S05")
            Case "S20" : Return PfunModDocS("S20")
            Case "S21" : Return PfunModDocS("S21")
            Case "S22" : Return PfunModDocS("S22")
            Case "S30" : Return PfunModDocS("S30")
            Case "S60" : Return PfunModDocS("S60")
            Case "S61" : Return PfunModDocS("S61")
            Case "S99" : Return PfunModDocS("S99")
        End Select

        ' Codes not listed in the Select return the HS header on the first pass and the not-found
        ' message on later passes.
        If Text <> "" Then
            PfunModPDQDocS = Text
        Else
            PfunModPDQDocS = "Documentation " & sNumber & " for PDQDocS not found"
        End If
    End Function
#End Region

#Region "U Major Categories"

    ''' <summary>
    ''' Follows the same pattern as the A category: U01 is the only code with content, and it is
    ''' taken wholly from PfunModDocU.
    ''' </summary>
    Friend Function PfunModPDQDocU(ByVal sNumber As String) As String
        Dim Text As String = ""

        ' Header only on the first pass, as in the other categories.
        If imDocLoop = 1 Then
            Text = HS()
            Text += smFeed
        End If

        ' This increment also runs for unknown codes, so a failed lookup still suppresses the
        ' header for any later call in the same pass.
        imDocLoop += 1

        Select Case sNumber

            ' The delegated text replaces the function value, so the HS header is not part of the
            ' U01 output.
            Case "U01" : PfunModPDQDocU = PfunModDocU("U01")

            Case Else
                ' On the first pass an unknown U code returns the bare header rather than the
                ' not-found message, because Text already holds the header.
                If Text <> "" Then
                    PfunModPDQDocU = Text
                Else
                    PfunModPDQDocU = "Documentation " & sNumber & " for PDQDocU not found"
                End If

        End Select

    End Function

#End Region

#End Region

End Module
