Partial Module ModDocumentation
    ''' <summary>
    ''' Builds the help text for one "S" topic code and returns it. Several topics call this
    ''' function again for S50, S51, S21 or S22 and append the result, so the order of those calls
    ''' decides where each block appears on the page. An unknown code, or a topic that adds nothing,
    ''' returns "Documentation S not found".
    ''' </summary>
    Friend Function PfunModDocS(ByVal sNumber As String) As String
        ' Each call, nested ones included, builds its own sDoc from an empty string. Text from a
        ' nested PfunModDocS call reaches the caller's page only through the &= that appends its
        ' return value. A nested call therefore never overwrites or clears what its caller has
        ' already built. This is how S00 and S02 place shared blocks such as S50, S21 and S22: the
        ' caller decides where the block goes, and the nested call only supplies its text.
        Dim sDoc As String = ""
        ' The HS() text and a leading feed are added only while imDocLoop is 1. The counter goes
        ' up on every call, nested ones included, so a page built from several nested calls gets
        ' this opening once. Nothing here lowers the counter, so it has to be back at 1 before the
        ' next top-level request, or that page starts without the opening.
        If imDocLoop = 1 Then
            ' HS() is called only on the outermost request, so its text appears at most once per
            ' page, however many nested calls follow. sDoc is still empty here, so assigning and
            ' appending would give the same result. What matters is what each case does later. A
            ' case that assigns sDoc with = discards this opening text, and a case that appends
            ' with &= keeps it above its own title.
            sDoc = HS()
            ' The feed after the opening text makes an appending case start its first heading on a
            ' fresh line. A nested call never adds this feed, so blocks such as S50, S21 or S22
            ' begin exactly where the caller's last feed left off. The caller is responsible for
            ' any spacing in front of them.
            sDoc &= moddata.smFeed
        End If
        ' The counter is raised before the Select so that every nested PfunModDocS call made below
        ' sees a value above 1 and skips the opening text.
        imDocLoop += 1
        ' sL goes between "all" and "records" in later sentences. Most products read "all
        ' records"; FXQ reads "all non-disposed  records", and the double space after
        ' "non-disposed" carries into the output.
        Dim sL As String = " "
        If moddata.smAPPU = "FXQ" Then sL = " non-disposed  "
        ' sNumber is matched against fixed codes. A code with no Case leaves sDoc as it was. On a
        ' nested call sDoc is empty, and the final check turns that into the not-found text. On a
        ' top-level call sDoc already holds the opening text, so the caller gets that opening
        ' alone rather than the not-found message. An unknown code therefore produces the
        ' not-found text only from nested requests, as long as the opening text is present.
        Select Case sNumber
            Case "S00"
                ' Assigning clears the HS() text added above, so S00 never carries it. Demos then
                ' start with a feed, and licensed copies start with the licensee lines in the Else
                ' branch.
                sDoc = ""
                ' qfunTrialDemo splits S00 into two separate layouts. Trial copies get the
                ' evaluation guide, the product walkthrough, the price block and, through a nested
                ' call, the S50 questions block. Licensed copies get the licensee header, an
                ' optional expiry reminder, the S51 feed and then product-specific processing
                ' notes. The two branches share no lines, so a change to one layout does not carry
                ' over to the other.
                If moddata.ModForm.qfunTrialDemo Then
                    ' This follows the assignment just above, so the trial page starts with a
                    ' single feed and the green evaluation heading sits one line below the top.
                    ' The opening text is not shown above it.
                    sDoc = moddata.smFeed
                    ' The heading ends in two spaces and no feed, so the next statement decides
                    ' how the line ends. In a short-file demo the limit notice continues the line
                    ' and its own feed closes it. Any other demo closes the line with the bare
                    ' feed in the Else branch.
                    sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont10 & "How to evaluate the software ....  "
                    ' bShortFile is read again later in this topic. It adds the record-count note
                    ' to the full tour. On the licensed side it decides whether the expiry
                    ' reminder is considered and whether the last-month reminder and the About
                    ' Histories text are added. One flag therefore reshapes several parts of the
                    ' page.
                    If ModCustomer.bShortFile Then
                        ' Only short-file demos get a limit notice. A record limit below 50000
                        ' selects the "maximum number of records" wording, and 50000 or more
                        ' selects the wording that presents a live version with demo notes.
                        If moddata.ibShortCount < 50000 Then
                            ' Example: an ibShortCount of 26 is below 50000 and takes this
                            ' wording, while 60000 takes the wording in the Else branch. The
                            ' threshold only chooses the sentence. Where the count itself is
                            ' printed further on, it is shown one lower than the stored value.
                            sDoc &= moddata.cmSplit & moddata.cmItalic & "(this is a live version of the software, limited to a maximum number of records)" & moddata.smFeed
                        Else
                            sDoc &= moddata.cmSplit & moddata.cmItalic & "(this is a live version of the software although ""Demo notes"" will appear to help guide you through the evaluation)" & moddata.smFeed
                        End If
                    Else
                        ' Demos without a short file get a blank line in place of the limit
                        ' notice, so the spacing before the product text stays the same.
                        sDoc &= moddata.smFeed
                    End If
                    ' This feed is added for every trial copy, after either the limit notice or
                    ' the blank line that replaces it. The product text therefore always starts
                    ' after the same gap.
                    sDoc &= moddata.smFeed

                    ' The product code picks the body of the trial guide. ALQ gets a short
                    ' allocation summary, and ABQ and PDQ share the monthly import walkthrough
                    ' with a price link chosen for them. Every other code falls to Case Else,
                    ' where the demo flags choose between brief import instructions and the full
                    ' tour. After this Select come the price line, printed for five product codes,
                    ' and the S50 block.
                    Select Case moddata.smAPPU
                        Case "ALQ"

                            ' The ALQ text is fixed and tests no flags, so every ALQ trial copy
                            ' sees the same four paragraphs. Its price comes from the block after
                            ' this Select, which gives ALQ the allocation price page whatever tier
                            ' flags are set.
                            sDoc &= moddata.cmBold & moddata.cmFont12 & "Allocate and Format a file" & moddata.smFeed
                            sDoc &= "Allocate and format data for uploading to a general ledger." & moddata.smFeed
                            sDoc &= moddata.smFeed
                            sDoc &= "When allocating, all data rows do not have to be processed.  Those which don't contain an Allocation Method will be bypassed and remain intact." & moddata.smFeed
                            sDoc &= moddata.smFeed
                            sDoc &= "The demo contains sample data for each of the above features.  And you can import your own by copy/pasting spreadsheet rows or reading Excel, Tab-Delimited .txt and other files." & moddata.smFeed
                            sDoc &= moddata.smFeed
                            sDoc &= "To view how a feature operates, click one of the screen selections located in the left panel." & moddata.smFeed
                            sDoc &= moddata.smFeed
                        ' ABQ and PDQ go through this branch together. The previous month's name
                        ' is computed once for both, and then each product builds its own steps. A
                        ' price link chosen by product is added at the end unless the import table
                        ' name is STANDARD1. That last test reads the table name whatever the
                        ' product is.
                        Case "ABQ", "PDQ"
                            Select Case moddata.smAPPU
                                Case "ABQ"
                                Case "PDQ"
                            End Select


                            ' This uses the same expression as sDateLastMonth further down, and
                            ' the text below calls its month "last month". If the date arithmetic
                            ' changes, change both places together.
                            Dim sThisMonthFullMonth As String = moddata.modFunGetAlphaFullMonth(moddata.ChangeDateToMDY(moddata.modAddTime(moddata.modGetDate(moddata.smDate, True), -1, 1)))

                            ' Within this branch, ABQ's text depends on the import table name and
                            ' on bFASBisforLoans. PDQ always gets the same two-file walkthrough.
                            ' No other product reaches this Select.
                            Select Case moddata.smAPPU
                                Case "ABQ"
                                    ' The STANDARD1 name is tested twice: here, and again after
                                    ' this Select to hold back the trial balance note and the
                                    ' price link. Both tests read the same ModFASB value. A change
                                    ' to the table name must therefore be made in both places, or
                                    ' the walkthrough and its ending will disagree.
                                    If ModFASB.sFASBImportTableName = "STANDARD1" Then
                                        ' Assigning replaces everything built so far for S00,
                                        ' including the "How to evaluate" heading. The STANDARD1
                                        ' import table gets only these fixed steps and the S50
                                        ' block appended at the end.
                                        sDoc = "Pat ....." & moddata.smFeed
                                        ' The fixed steps name two spreadsheet files, one for each
                                        ' month, with the month names written out rather than
                                        ' computed. This gives the same two-import pattern as the
                                        ' general walkthrough below.
                                        sDoc &= "Click the first report (above) ""Monthly Import""" & moddata.smFeed
                                        sDoc &= "When the Report Options screen opens:" & moddata.smFeed
                                        ' The month names in these fixed steps are literal text.
                                        ' They do not follow smDate, unlike the general
                                        ' walkthrough, which fills in the month from the computed
                                        ' previous month.
                                        sDoc &= "   Set Calculation Date to November" & moddata.smFeed
                                        sDoc &= "   Import Excel file ""LastMonth.xls" & moddata.smFeed
                                        sDoc &= "   View the reports" & moddata.smFeed
                                        sDoc &= "   The amount to be recognized for November is Accumulated (recognition from day one)" & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                        sDoc &= "Then do everything again, except" & moddata.smFeed
                                        sDoc &= "   Set Calculation Date to December" & moddata.smFeed
                                        sDoc &= "   Import Excel file ""ThisMonth.xls" & moddata.smFeed
                                        sDoc &= "   The December file contains the same loans but at lower balances." & moddata.smFeed
                                        sDoc &= "   December recognition = one month" & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                    Else
                                        ' The general ABQ walkthrough names one sample file and
                                        ' has the user import it twice under different dates. PDQ
                                        ' instead names a separate file for each month.
                                        sDoc &= "The demo imports a file named: " & moddata.cmSplit & moddata.cmBold & "MyImportFile.xls" & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                        sDoc &= moddata.cmBold & "STEP 1:  Import the file the first time" & moddata.smFeed
                                        sDoc &= "Click the first report (above), ""Monthly Import""." & moddata.smFeed
                                        ' Step 1 uses the previous month and step 2 keeps the
                                        ' current month. The two imports form the pair whose
                                        ' difference the text later calls one month of
                                        ' recognition.
                                        sDoc &= "Set the Import date to last month, " & sThisMonthFullMonth & "." & moddata.smFeed
                                        sDoc &= "This step illustrates importing a file for the very first time." & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                        sDoc &= "The system will calculate Effective Interest Rates and Deferral accumulation to establish a point of beginning.  Monthly recognition will equal Accumulated because a comparison History file for an earlier month does not exist." & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                        sDoc &= moddata.cmBold & "STEP  2: Import the file a second time" & moddata.smFeed
                                        ' This line has no feed at its end. The loan sentence
                                        ' (only with bFASBisforLoans) and the recognition sentence
                                        ' run on in the same paragraph, each starting with two
                                        ' spaces.
                                        sDoc &= "Select ""Monthly Import"" again and leave the Import date as the current month."
                                        If ModFASB.bFASBisforLoans Then
                                            sDoc &= "  Normally, the file would contain loans with reduced balances due to payment activity.  The software will still calculate deferral recognition by accruing the interest due."
                                        End If
                                        ' The rule stated here is a subtraction. With 1,000.00
                                        ' accumulated through this month and 900.00 accumulated
                                        ' through last month, 100.00 is booked. On the first
                                        ' import no earlier History exists, which is why step 1
                                        ' says monthly recognition equals Accumulated.
                                        sDoc &= "  The amount to be booked will represent Deferral recognition for one month: Accumulated through this month minus LastMonth's Accumulated." & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                        ' The count shown is one below ibShortCount, so a value of
                                        ' 26 displays "up to a total of 25".
                                        sDoc &= "You can open the import file in Excel and add a few of your records, up to a total of " & moddata.ibShortCount - 1 & "." & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                    End If

                                ' PDQ's walkthrough tests no flags. It always describes two
                                ' monthly files, the letters in the Trial Balance's M column, and
                                ' the three Unit measures the import accepts.
                                Case "PDQ"
                                    sDoc &= "The demo will import files for last month and this month." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & "STEP 1:  ImportLastMonth.xls" & moddata.smFeed
                                    sDoc &= "Click the first report (above), ""Monthly Import""." & moddata.smFeed
                                    sDoc &= "Set the Import date to last month, " & sThisMonthFullMonth & "." & moddata.smFeed
                                    sDoc &= "This file contains existing records and illustrates importing a file the very first time." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "The system will calculate accumulated to date for all records, which will also become the amount to book for the month." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "The Trial Balance has a column labeled ""M"" to indicate the record's calculation Method employed for that month." & moddata.smFeed
                                    ' These letters are fixed text describing the M column.
                                    ' Nothing here reads the codes the reports actually use, so
                                    ' any change to those codes needs the same change in this
                                    ' text.
                                    sDoc &= "    S = Straight line" & moddata.smFeed
                                    sDoc &= "    P = Per Unit" & moddata.smFeed
                                    sDoc &= "    n denotes all records as being New." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & "STEP  2: ImportThisMonth.xls" & moddata.smFeed
                                    sDoc &= "Afterward, select ""Monthly Import"" again and leave the Import date as the current month.  This second file contains the same records but with different Unit balances." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "The system can import any one of three Unit measurements and calculate the other two:" & moddata.smFeed
                                    sDoc &= "    Units Balance or" & moddata.smFeed
                                    sDoc &= "    Units Accumulated or" & moddata.smFeed
                                    sDoc &= "    Units consumed that month" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    ' Unlike the ABQ walkthrough, PDQ's steps state no record
                                    ' limit, so ibShortCount is never shown for PDQ in this topic.
                                    sDoc &= "Both import files can be opened by Excel, allowing you to add some of your own records and repeat the import process." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                            End Select

                            ' sPricePage stays empty for other products, but this branch is
                            ' reached only for ABQ and PDQ, so one of the two links is always set.
                            Dim sPricePage As String = ""
                            Select Case moddata.smAPPU
                                Case "ABQ"
                                    sPricePage = "www.vendor.example/prices/pricesFASB.html"
                                Case "PDQ"
                                    sPricePage = "www.vendor.example/prices/pricesPDQ.html"
                            End Select
                            ' The STANDARD1 walkthrough ends with its own steps. The trial balance
                            ' note and the price link are added only for other import tables.
                            If ModFASB.sFASBImportTableName <> "STANDARD1" Then
                                sDoc &= "After importing, any of the other reports can be run, such as the third on the list, ""Trial Balance for History records""." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                sDoc &= "   For prices or to order, click  " & sPricePage & moddata.smFeed
                                sDoc &= moddata.smFeed
                            End If

                        ' Every product code other than ALQ, ABQ and PDQ arrives here. That
                        ' includes ACR, DEQ, FXQ and PPQ, and any code this Select does not name.
                        ' In the trial guide, bmImport and the record-count note in the tour are
                        ' tested only inside this branch.
                        Case Else
                            ' VB's Or evaluates both flags. Either demo mode gets the short import
                            ' instructions instead of the full tour below.
                            If ModCustomer.bmDemoFuture Or ModCustomer.bmDemoImport Then
                                ' The short form replaces the whole tour. Only the import line is
                                ' shown, plus the list hint when there is more than one
                                ' company/file. After that comes the product-specific contact
                                ' paragraph that follows this If, which demo copies also receive.
                                sDoc &= "To paste spreadsheet data or read data in a file, click:" & moddata.smFeed
                                ' smdot goes in front of every list item in this function, so the
                                ' bullet is set in one place. The italic small-type note is joined
                                ' to the same line through the markers before it. The two feeds at
                                ' the end leave a blank line after it.
                                sDoc &= "   " & moddata.smdot & " Import records from " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(in the left panel)" & moddata.smFeed & moddata.smFeed
                                ' The company/file list at the bottom of the screen exists only
                                ' when there is more than one, so the hint is skipped for a single
                                ' company/file.
                                If ModCustomer.imCompanyCount > 1 Then
                                    sDoc &= "     Fixed Assets is the default system.  Select Prepaid Expenses, Deferred Income or Accrued Expenses by clicking the list at the bottom of this screen." & moddata.smFeed & moddata.smFeed
                                End If
                            Else

                                ' This branch is reached when neither demo flag is set. It gives
                                ' the full tour of posting, records, reports, help, import and
                                ' view settings, in that order.
                                sDoc &= "First, run a report with existing records." & moddata.smFeed
                                ' The tour opens with Monthly Posting because later lines send the
                                ' user back to run it again after adding records. The lines after
                                ' it say there is no close-out, which is what allows that report
                                ' to be run repeatedly.
                                sDoc &= moddata.cmBold & "   " & moddata.smdot & "  In the above panel, click ""Monthly Posting: Trial Balance ....""" & moddata.smFeed
                                sDoc &= "             More instructions will follow.  Run this report as often and whenever desired.  There is no monthly close-out or annual initialization." & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  Reports can be viewed on-screen and also sent to a printer." & moddata.smFeed

                                ' With Additional Reporting, the two export lines end in a blank
                                ' line. Without it, a single feed gives the same blank line before
                                ' "Records".
                                If moddata.bmAdditionalReporting Then
                                    sDoc &= "   " & moddata.smdot & "  Export:  Reports can automatically create, populate and archive an Excel worksheet.  While viewing, click ""Populate Excel"" icon." & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & "  Adobe:  Reports can automatically create, populate and archive an Adobe pdf file.  While viewing, click ""Populate Adobe"" icon." & moddata.smFeed & moddata.smFeed
                                Else
                                    sDoc &= moddata.smFeed
                                End If
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Records" & moddata.smFeed & "Add and edit records in the Master File." & moddata.smFeed
                                ' Row 0, column 2 of samCompanies supplies the record label of the
                                ' first company/file. The same cell is used for the Records text
                                ' later in this topic and in S02.
                                sDoc &= moddata.cmBold & "   " & moddata.smdot & "  Click the icon in the left panel """ & ModCustomer.samCompanies(0, 2) & " record listing: Add, edit, delete""" & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  After adding some records, run ""Monthly Posting"" again showing your records and general ledger accounts." & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  For a quick overview of the entire system, give us a call at 1-800-555-0100.  We have lots of experience with different clients and would be glad to answer any questions." & moddata.smFeed & moddata.smFeed
                                ' The Other Reports section has no conditions, so every product
                                ' that gets the full tour sees it.
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Other Reports" & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  Click and run some of the other reports, too." & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  Most are ""ready to go"" but also allow you to select date range settings, recognition periods and utilize filters to limit output to selected records." & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  Try anything you'd like.  View a report.  See how easy it is to export to Excel, such as providing a quick answer to a question from management." & moddata.smFeed & moddata.smFeed
                                ' The outer bmAdditionalReporting test wraps the DEQ test. Neither
                                ' test has side effects, so the two nested Ifs behave the same as
                                ' a single And of both conditions.
                                If moddata.bmAdditionalReporting Then
                                    ' Only DEQ with Additional Reporting gets the MyReports
                                    ' paragraph.
                                    If moddata.smAPPU = "DEQ" Then
                                        sDoc &= moddata.cmBold & moddata.cmGreen & "MyReports" & moddata.smFeed
                                        sDoc &= "Create a user defined report to run on a repetitive basis." & moddata.smFeed
                                        sDoc &= "   " & moddata.smdot & "  Click the icon in the left panel and run a report that can be used to determine Long Term Income balances." & moddata.smFeed & moddata.smFeed
                                    End If
                                End If
                                ' Help, and View further down, are shown in every tour. The import
                                ' block depends on bmImport, and the record-count note depends on
                                ' bShortFile.
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Help System " & moddata.smFeed
                                sDoc &= "   " & moddata.smdot & "  Help topics are accessible on the top row by clicking, ""Help"", then ""Help Topics""." & moddata.smFeed & moddata.smFeed
                                ' bmImport gates only the import heading and its three purposes.
                                ' The short-file note below stands apart from it. A short-file
                                ' demo without bmImport therefore shows that note directly after
                                ' the Help section.
                                If moddata.bmImport Then
                                    sDoc &= moddata.cmBold & moddata.cmGreen & "Import records from a spreadsheet, such as Excel" & moddata.smFeed
                                    sDoc &= "Add records to the Master File for these purposes:  (many sub-options exist for which we suggest contacting us to review your needs)" & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & "  Convert existing records in Excel to the Master File as additions to or as all records." & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & "  Add new records in Excel (perhaps added at another site or source) to the Master File each month." & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & "  Always replace the Master File with Excel records, wherein Excel contains all records which are imported at any time for calculations and reporting." & moddata.smFeed
                                End If
                                ' The same one-below rule as in the walkthrough: ibShortCount 26
                                ' shows "up to 25 records".
                                If ModCustomer.bShortFile Then
                                    sDoc &= moddata.cmFont08 & "      (the demo holds up to " & moddata.ibShortCount - 1 & " records which can be preserved and rolled into a permanent system)" & moddata.smFeed
                                End If
                                ' This feed is added whether or not the import block or the
                                ' record-count note was included.
                                sDoc &= moddata.smFeed
                                sDoc &= moddata.cmBold & moddata.cmGreen & "View and font size" & moddata.smFeed
                                ' View is the last section of the tour. The contact paragraph and
                                ' the price block that follow are outside the tour and also reach
                                ' demo copies that got the short import instructions.
                                sDoc &= "   " & moddata.smdot & "  Click ""View"" along top row to change the font for listings and reports." & moddata.smFeed & moddata.smFeed
                            End If

                            ' This runs after the tour above, for the Case Else products only, so
                            ' ABQ, PDQ and ALQ never reach it.
                            Select Case moddata.smAPPU
                                ' These four codes are also among the five that get a printed
                                ' price line below. ALQ, the fifth, is missing here because it
                                ' never reaches this Select.
                                Case "ACR", "DEQ", "FXQ", "PPQ"
                                    ' Customers with bmCheapo or bmFortyNineBucks set do not get
                                    ' the importing and allocating contact paragraph.
                                    If Not ModCustomer.bmCheapo And Not ModCustomer.bmFortyNineBucks Then

                                        If moddata.bmAllocate Then
                                        End If
                                        ' Every customer that passes the tier test gets this
                                        ' heading and its first line. The History sentence below
                                        ' depends only on bmCreateHistory, and the closing feed is
                                        ' added either way.
                                        sDoc &= moddata.cmBold & moddata.cmGreen & "Importing and Allocating questions" & moddata.smFeed
                                        sDoc &= "   " & moddata.smdot & "  These are very specific to each client so please contact us for a quick overview on Importing or Allocating" & moddata.smFeed
                                        ' The sentence offers to switch on History, so it is shown
                                        ' only while bmCreateHistory is off.
                                        If Not moddata.bmCreateHistory Then
                                            sDoc &= "          We can also activate the History option and show how to generate the Reconciliation Report." & moddata.smFeed
                                        End If
                                        sDoc &= moddata.smFeed
                                    End If
                            End Select

                    End Select

                    If ModCustomer.bmCheapo Or Not ModCustomer.bmCheapo Then
                        ' The link starts from the customer's web page, and most products append a
                        ' product path to it. With smAPPU "PPQ" the link ends in
                        ' "/prices/pricedppq.html".
                        Dim sPrice As String = ModCustomer.smWebPage
                        Select Case moddata.smAPPU
                            Case "ALQ"
                                ' ALQ always gets the fixed allocation price page, whatever tier
                                ' flags are set.
                                sPrice = "www.vendor.example/prices/pricesallocation.html"
                            Case Else
                                ' The tier flags pick the link. With neither flag set, a
                                ' lower-case product path is appended to the web page.
                                ' bmFortyNineBucks alone replaces the whole link. bmCheapo appends
                                ' a different path built from the code as stored. bmCheapo is
                                ' tested first, so it wins when both flags are set.
                                If Not ModCustomer.bmCheapo Then
                                    If Not ModCustomer.bmFortyNineBucks Then
                                        ' For DEQ this appends "/prices/priceddeq.html" to the web
                                        ' page. LCase makes the path lower case whatever case
                                        ' smAPPU is stored in, and that lower-case form is what
                                        ' the REO replacement below looks for.
                                        sPrice &= "/prices/priced" & LCase(moddata.smAPPU) & ".html"
                                        ' The company name in samCompanies(0, 4) is upper-cased
                                        ' first, so "reo" in any letter case matches. The Replace
                                        ' only acts on the lower-case "ppq" in the link, so it
                                        ' changes the link for PPQ only.
                                        If InStr(UCase(ModCustomer.samCompanies(0, 4)), "REO") > 0 Then 'REO
                                            ' String.Replace changes every occurrence of "ppq" in
                                            ' the link, including any inside the smWebPage part,
                                            ' not only the product path appended above.
                                            sPrice = sPrice.Replace("ppq", "reo")
                                        End If
                                    Else
                                        ' With bmFortyNineBucks the link is a full page name
                                        ' ending in "c.html", not a path on the web page. For FXQ
                                        ' that is "pricesfxqc.html".
                                        sPrice = "www.vendor.example/prices/prices" & LCase(moddata.smAPPU) & "c.html"
                                    End If
                                    ' This test sits inside the non-bmCheapo branch. A bmCheapo
                                    ' PPQ customer therefore keeps the c.html path even when the
                                    ' selected company row mentions a dealer fee.
                                    If moddata.smAPPU = "PPQ" Then 'dealer fee
                                        ' Unlike the REO test, this reads the currently selected
                                        ' company row (imCompanyNumber), not row 0. A match
                                        ' overrides any link chosen above for PPQ.
                                        If InStr(UCase(ModCustomer.samCompanies(ModCustomer.imCompanyNumber, 4)), "DEALER FEE") > 0 Then 'dealer fee
                                            sPrice = "www.vendor.example/prices/pricesdlrsl.html"
                                        End If
                                    End If
                                Else
                                    ' Here smAPPU is appended as stored, without LCase, so "PPQ"
                                    ' gives "/prices/pricesPPQc.html".
                                    sPrice &= "/prices/prices" & moddata.smAPPU & "c.html"
                                End If
                        End Select
                        ' The link is built for every product but printed only for these five. ABQ
                        ' and PDQ already showed their own price page above.
                        Select Case moddata.smAPPU
                            Case "PPQ", "DEQ", "FXQ", "ACR", "ALQ"
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Price" & moddata.smFeed
                                ' The link is printed as built, so for ACR, DEQ, FXQ and PPQ the
                                ' tier and company tests above fully decide what the user sees.
                                sDoc &= "   " & moddata.smdot & "  For prices or to order, click " & sPrice & moddata.smFeed
                        End Select
                    End If
                    ' This feed separates the price block from the S50 block added next. When no
                    ' price line was printed, it separates the product text instead.
                    sDoc &= moddata.smFeed
                    ' Nested call: imDocLoop is already above 1, so only the S50 block is
                    ' appended, not the opening text again.
                    sDoc &= PfunModDocS("S50")
                Else

                    ' With more than one company/file, the licensee name is shown with the first
                    ' company's name indented under it. With a single one, only that name appears,
                    ' in bold.
                    If ModCustomer.imCompanyCount > 1 Then
                        sDoc &= ModCustomer.smLicensee & moddata.smFeed
                        sDoc &= "     " & ModCustomer.samCompanies(0, 4) & moddata.smFeed
                    Else
                        sDoc &= moddata.cmBold & ModCustomer.samCompanies(0, 4) & moddata.smFeed
                    End If
                    If moddata.ModForm.qfunTrialDemo Then
                        If Not ModCustomer.bShortFile Then
                            ' The empty Catch swallows any exception raised while reading or
                            ' comparing the two dates. An unreadable expiration date therefore
                            ' drops only the reminder, and the rest of the licensed page is still
                            ' built.
                            Try
                                ' modCalcTime receives today's date and the expiration date along
                                ' with a mode argument. The reminder is built only when its result
                                ' is below 30. The result itself is never printed; it only decides
                                ' whether the reminder appears.
                                If moddata.modCalcTime(moddata.modGetDate(moddata.smDate, True), moddata.modGetDate(ModCustomer.smExpirationDate, True), 3) < 30 Then
                                    sDoc &= moddata.smFeed
                                    ' A renewal code selects the plain note. Without one, the red
                                    ' reminder is used, and four products also get a price link.
                                    ' Either way the expiration date is shown through ShowAnyDate,
                                    ' not ToLongDateString as in S99.
                                    If ModCustomer.smRenewalCode <> "" Then
                                        sDoc &= "Note:   License expires (will not operate) on " & moddata.ShowAnyDate(ModCustomer.smExpirationDate) & "." & moddata.smFeed
                                        If ModCustomer.smRenewalPricePage <> "then    'ClientCodePricePage <> "" Then" Then
                                        End If
                                    Else
                                        sDoc &= moddata.cmBold & moddata.cmRed & "Expiration reminder:  " & moddata.cmSplit & "The software expires (will not run) on " & moddata.ShowAnyDate(ModCustomer.smExpirationDate) & moddata.smFeed
                                        Select Case moddata.smAPPU
                                            Case "PPQ", "DEQ", "FXQ", "ACR"
                                                ' This link is built from a fixed base and the
                                                ' lower-case code, not from smWebPage as on the
                                                ' trial page. The REO and dealer-fee tests are not
                                                ' applied here, so a PPQ licensee gets the plain
                                                ' priced page whatever the company name holds.
                                                Dim sPrice As String = "www.vendor.example/prices/priced" & LCase(moddata.smAPPU) & ".html"
                                                sDoc &= "For prices or to order, click " & sPrice & moddata.smFeed
                                        End Select
                                    End If
                                    sDoc &= moddata.smFeed
                                End If
                            Catch
                            End Try
                        End If
                    End If
                    ' Appends the S51 block, which is a single feed, through a nested call.
                    sDoc &= PfunModDocS("S51")
                    ' After the header and S51, the product code picks the body. ABQ and PDQ get
                    ' processing steps, and ALQ gets Topics and Tips. Every other code gets the
                    ' History notes and then, unless it is LSQ, the long reporting and filter
                    ' guide.
                    Select Case moddata.smAPPU
                        Case "ABQ", "PDQ"
                            ' With bFASBRatesOnly, the short processing note replaces the monthly
                            ' import steps.
                            If ModFASB.bFASBRatesOnly Then
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Processing" & moddata.smFeed
                                sDoc &= "Click the report in the above listing." & moddata.smFeed
                                sDoc &= "     Then click the screen icon for Records and Totals." & moddata.smFeed
                            Else
                                ' The listed steps follow the order the text gives for a run:
                                ' import, calculate, create the History file, then the Trial
                                ' Balance, the Journal Voucher and the upload file.
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Normal monthly processing" & moddata.smFeed
                                sDoc &= "Click the first report in the above list:" & moddata.smFeed
                                sDoc &= "     Monthly Import: Trial Balance" & moddata.smFeed
                                sDoc &= "When the Report Options screen opens:" & moddata.smFeed
                                sDoc &= "     Set the ""as of"" Import date to match file being imported." & moddata.smFeed
                                sDoc &= "       (Import date is typically set to the previous month)" & moddata.smFeed
                                sDoc &= moddata.smFeed
                                sDoc &= "After choosing a report output display, such as view Records & Totals on the screen, the system will:" & moddata.smFeed
                                sDoc &= moddata.smdot & "  Browse for and import your file." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                ' The general ledger table import step is listed only for ABQ.
                                If moddata.smAPPU = "ABQ" Then
                                    sDoc &= moddata.smdot & "  Import the general ledger table." & moddata.smFeed
                                    sDoc &= "     File name: GLTable.txt" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                End If
                                sDoc &= moddata.smdot & "  Perform the calculations." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                sDoc &= moddata.smdot & "  Create a History file for next month's comparison." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                sDoc &= moddata.smdot & "  Prepare a Trial Balance." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                sDoc &= moddata.smdot & "  Prepare a Journal Voucher." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                sDoc &= moddata.smdot & "  Create a general ledger upload posting file." & moddata.smFeed
                                sDoc &= moddata.smFeed
                                ' The link text starts with a three-character topic code followed
                                ' by the visible label. "S01why..." and "S61Print Preview" follow
                                ' the same pattern and name cases in this Select.
                                sDoc &= "For more on this, click " & moddata.cmSplit & moddata.cmLink & "B40Overview" & moddata.smFeed
                            End If
                        ' ALQ's licensed page ends with Topics and Tips. Unlike the Case Else
                        ' products, it has no History notes, no Records section and no filter
                        ' guide.
                        Case "ALQ"
                            sDoc &= moddata.cmBold & moddata.cmGreen & "Topics" & moddata.smFeed
                            sDoc &= "For more information about a topic, click" & moddata.smFeed
                            sDoc &= "   " & moddata.smdot & " Help, Help Topics " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(top row on this screen)." & moddata.smFeed
                            sDoc &= moddata.smFeed
                            sDoc &= moddata.cmBold & moddata.cmGreen & "Tips" & moddata.smFeed
                            sDoc &= "For Tips about the System Menu and available choices, click" & moddata.smFeed
                            sDoc &= "   " & moddata.smdot & " System Menu Tips " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(located in the right panel)" & moddata.smFeed
                            sDoc &= moddata.smFeed
                        ' Every code other than ABQ, PDQ and ALQ arrives here. The History block
                        ' below is skipped without bmCreateHistory, and LSQ is cut off from the
                        ' rest further down.
                        Case Else
                            ' All of the history reminders depend on the History option. Without
                            ' it, this branch adds nothing before the Topics block.
                            If moddata.bmCreateHistory Then
                                ' sFullFile is reused for two months. It first holds the History
                                ' path for smDate, then the path for the previous month when the
                                ' short-file test allows that second check.
                                Dim sFullFile As String
                                ' This is the "H" history path for smDate. If that file exists,
                                ' posting has already run for this month, and the note warns that
                                ' later edits call for a rerun.
                                sFullFile = moddata.modDataFunFullHistoryFilePath("H", moddata.smDate)
                                ' File.Exists returns False rather than throwing when a path is
                                ' empty, invalid or cannot be checked. An unusable path therefore
                                ' counts as a missing file: the current-month note is skipped, and
                                ' in the previous-month check below the reminder appears.
                                If System.IO.File.Exists(sFullFile) = True Then
                                    sDoc &= moddata.cmRed & moddata.cmBold & "Note: " & moddata.smFeed
                                    ' Substring(6, 4) expects smDate in mm/dd/yyyy form and takes
                                    ' the four-character year. A shorter smDate throws
                                    ' ArgumentOutOfRangeException, and nothing in this function
                                    ' catches it. The same holds for every other Substring(6, 4)
                                    ' on smDate or sDateLastMonth.
                                    sDoc &= "     Monthly Posting has created a History File for the current month " & moddata.modFunGetAlphaFullMonth(moddata.smDate) & ", " & moddata.smDate.Substring(6, 4) & ".  If changes affecting the current month are made to records, Monthly Posting for the current month should probably be run again." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                End If
                                ' Short-file demos skip the last-month reminder and the About
                                ' Histories text.
                                If Not ModCustomer.bShortFile Then
                                    ' ChangeDateToMDY turns the shifted date back into text. The
                                    ' path helper, the month-name helper and the year Substring
                                    ' below all read that text, so all three must accept the same
                                    ' format.
                                    Dim sDateLastMonth As String = moddata.ChangeDateToMDY(moddata.modAddTime(moddata.modGetDate(moddata.smDate, True), -1, 1))
                                    sFullFile = moddata.modDataFunFullHistoryFilePath("H", sDateLastMonth)
                                    ' A missing history file for the previous month produces the
                                    ' reminder. Its own wording tells clients installed during the
                                    ' current month to ignore it.
                                    If System.IO.File.Exists(sFullFile) = False Then
                                        sDoc &= moddata.cmRed & moddata.cmBold & "Reminder: " & moddata.smFeed
                                        ' The year printed here comes from sDateLastMonth, not
                                        ' smDate. This matters in January, when the previous month
                                        ' belongs to the year before and the year in smDate would
                                        ' be one too high.
                                        sDoc &= "     Monthly Posting has not been run for previous month " & moddata.modFunGetAlphaFullMonth(sDateLastMonth) & ", " & sDateLastMonth.Substring(6, 4) & "." & moddata.smFeed
                                        ' The italic note uses the previous month's name once and
                                        ' the current month's name twice, each through
                                        ' modFunGetAlphaFullMonth. These come from the same two
                                        ' date strings that drive the path checks, so the wording
                                        ' always matches the files that were tested.
                                        sDoc &= moddata.cmItalic & moddata.cmFont08 & "     (Monthly Posting needs to be run with a Calculation date of " & moddata.modFunGetAlphaFullMonth(sDateLastMonth) & " in order to create its History File and should be done prior to making changes that affect the current month of " & moddata.modFunGetAlphaFullMonth(moddata.smDate) & ".  New Clients:  If the software was installed during the current month (" & moddata.modFunGetAlphaFullMonth(moddata.smDate) & ") this reminder is not applicable and can be disregarded.)" & moddata.smFeed
                                        sDoc &= moddata.smFeed
                                    End If

                                    ' About Histories follows for every non-demo customer with
                                    ' History, whether or not the reminder above was shown.
                                    sDoc &= moddata.cmGreen & moddata.cmBold & "About Histories ...." & moddata.smFeed
                                    sDoc &= "A History File (an archived copy of the Master File) is created each time Monthly Posting is run." & moddata.smFeed
                                    sDoc &= "The History for each record is ""tied to"" the record's unique IDentification number." & moddata.smFeed
                                    sDoc &= "     The system will assign a unique ID number when a new record is created." & moddata.smFeed
                                    sDoc &= "We recommend the following:" & moddata.smFeed
                                    sDoc &= "     When a record reaches the end of its term, do not ""roll over"" the record and use it again by editing fields to new values.  Instead, create a new record and after the end of your fiscal year, delete the old record. Re-using an IDentification number will cause the History for that ID to be ""jumbled"" as well as invalidate the accuracy of the Posting History reports." & moddata.smFeed
                                    sDoc &= "     If importing new records from a worksheet, either allow the system to assign IDentification numbers or be certain to assign your own unique IDentification numbers." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                End If
                            End If
                            ' LSQ gets no Topics, Tips, Records or filter guidance.
                            Select Case moddata.smAPPU
                                Case "LSQ"
                                Case Else
                                    ' Topics, Tips, Records and the whole filter guide form one
                                    ' run of text. The only flag it tests is
                                    ' bmAdditionalReporting, for the copy/paste hint. sL, smYear,
                                    ' modAmoType and the saFName entries still change its wording.
                                    sDoc &= moddata.cmBold & moddata.cmGreen & "Topics" & moddata.smFeed
                                    sDoc &= "For more information about a topic, click" & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & " Help, Help Topics " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(top row on this screen)." & moddata.smFeed
                                    sDoc &= "     Topics of interest might include:" & moddata.smFeed
                                    sDoc &= "        - Convert existing records." & moddata.smFeed
                                    ' saFName is indexed by the same field number that the text
                                    ' quotes: "Field 26" below pairs with saFName(26), and "Field
                                    ' 09" with saFName(9).
                                    sDoc &= "            Retain current " & moddata.saFName(26) & " or have system calculate it?" & moddata.smFeed
                                    ' Field 4 and field 26 are named through saFName. Changing a
                                    ' name in that table changes every sentence in this guide that
                                    ' uses it.
                                    sDoc &= "        - Adjust " & moddata.saFName(4) & ", " & moddata.saFName(26) & " or Remaining Term." & moddata.smFeed
                                    sDoc &= "            How do I write-off a record?" & moddata.smFeed
                                    sDoc &= "        - Monthly Posting." & moddata.smFeed
                                    sDoc &= "            Can I run Monthly Posting more than once?" & moddata.smFeed
                                    sDoc &= "            Why bother running it at all?" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & moddata.cmGreen & "Tips" & moddata.smFeed
                                    sDoc &= "For Tips about the System Menu and available choices, click" & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & " System Menu Tips " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(located in the right panel)" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & moddata.cmGreen & "Records" & moddata.smFeed
                                    ' The record label is always read from row 0. imCompanyNumber
                                    ' is not consulted, so the label does not follow a different
                                    ' selected company/file.
                                    sDoc &= "To add, edit or delete " & ModCustomer.samCompanies(0, 2) & " records, click" & moddata.smFeed
                                    sDoc &= "   " & moddata.smdot & " " & ModCustomer.samCompanies(0, 2) & " record listing  " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(located in the left panel)" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & moddata.cmGreen & "Reporting flexibility" & moddata.smFeed
                                    ' sL turns "all records" into "all non-disposed  records" for
                                    ' FXQ.
                                    sDoc &= "A report selected from the System Menu determines the order in which records and subtotals will appear, not necessarily the content.  For instance, the General Ledger Trial Balance sorts and subtotals by general ledger account.  By default, all" & sL & "records are included.  However, there may be times when the Trial Balance format is desired, but only for records meeting specific criteria, which is the purpose of Filters." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "With the exception of Monthly Posting, all reports can use one or more Filters to determine which records will comprise the report and subtotals." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "     - Reporting flexibility is dramatically increased because any report can be comprised of any records." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "     - A report listed on the System Menu indicates the order in which records will appear on the report (sorting) and the field upon which subtotal breaks will be provided." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "     - There is no reason why the Trial Balance report can't be used to display all records that have a specific " & moddata.saFName(13) & " value.  Nor is there any reason why the " & moddata.saFName(13) & " report can't display all records that have a specific General Ledger to Debit account.  And were acquired more than two years ago.  And will have a zero " & moddata.saFName(26) & " as of six months from now." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "If Filters are in use, they will be listed at the end of the report as a reminder that the display, and subtotals, may not contain all records." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & "Date Filters  " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(accessible from the Report Options screen)" & moddata.smFeed
                                    sDoc &= moddata.cmBold & "Any Date:  " & moddata.cmSplit & "If all dates are   From: Any Date   Through: Any Date" & moddata.smFeed
                                    sDoc &= "     then any date is acceptable." & moddata.smFeed
                                    sDoc &= "     All records will be included (assuming no Field Filters are in use)." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "Example of using a Date Filter:" & moddata.smFeed
                                    sDoc &= "To only include records added since the first of the year, set" & moddata.smFeed
                                    ' smYear fills the year in all of the example filter dates.
                                    sDoc &= "     BeginDate From: 1/1/" & moddata.smYear & moddata.smFeed
                                    sDoc &= "     BeginDate Through: Any Date" & moddata.smFeed
                                    sDoc &= "To only include records added during the first quarter, set" & moddata.smFeed
                                    ' The first-quarter example fixes both ends, 1/1 and 3/31 of
                                    ' smYear, while the year-to-date example leaves Through at Any
                                    ' Date. Both take the year from smYear rather than from
                                    ' smDate.
                                    sDoc &= "     BeginDate From: 1/1/" & moddata.smYear & moddata.smFeed
                                    sDoc &= "     BeginDate Through: 3/31/" & moddata.smYear & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & "Field Filters  " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(accessible from the Report Options screen)" & moddata.smFeed
                                    sDoc &= "Field Filters can be used in conjunction with Date Filters or on their own." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "Suppose you want a report to only include records meeting a date test AND only if they have either of two General Ledger to Debit account numbers:" & moddata.smFeed
                                    sDoc &= "   Set From-Through Date Filter accordingly." & moddata.smFeed
                                    sDoc &= "   Click Field ""09""" & moddata.saFName(9) & """." & moddata.smFeed
                                    sDoc &= "   Keyin the account numbers desired: "
                                    ' The line started above is finished either by the italic
                                    ' copy/paste hint or by a bare feed. Both branches must end
                                    ' it, or the next example joins the same line.
                                    If moddata.bmAdditionalReporting Then
                                        sDoc &= moddata.cmSplit & moddata.cmItalic & "(or copy/paste them from the Description file)" & moddata.smFeed
                                    Else
                                        sDoc &= moddata.smFeed
                                    End If
                                    sDoc &= "     MyValue1 (the first filter)" & moddata.smFeed
                                    sDoc &= "     MyValue2 (a second filter)" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "Tip:  If your chart of accounts has a base number plus branch/department/etc., keyin:" & moddata.smFeed
                                    sDoc &= "     ? followed by the base number to obtain all that contain the same base number." & moddata.smFeed
                                    ' The ? prefix keeps values that contain the base number
                                    ' anywhere. ?1500 keeps all three samples, because 1500,
                                    ' 001-1500 and 221500999 each contain 1500.
                                    sDoc &= "          ?1500 will include 1500, 001-1500, 221500999." & moddata.smFeed
                                    sDoc &= "     - followed by a branch number to exclude those containing the branch." & moddata.smFeed
                                    ' The - prefix drops values that contain the text after it.
                                    ' -001 removes 001-1500, 1500001 and 1555001888, since each
                                    ' contains 001. A plain 1500 would stay.
                                    sDoc &= "          -001 will exclude 001-1500, 1500001, 1555001888" & moddata.smFeed
                                    sDoc &= "       (tests can be performed multiple times on the same field)" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "To only include records having certain Debit accounts AND, of those selected, only those having zero " & moddata.saFName(26) & "," & moddata.smFeed
                                    sDoc &= "     Click Field 26 " & moddata.saFName(26) & " (Calculated) " & moddata.cmSplit & moddata.cmItalic & "(see ""Calculated Fields"" below)." & moddata.smFeed
                                    sDoc &= "         Keyin:  0" & moddata.smFeed
                                    sDoc &= "     To instead find " & moddata.saFName(26) & "s ranging from 500.00 through 2000.00, keyin:" & moddata.smFeed
                                    ' As written, > and < leave out the bound itself, so each
                                    ' bound sits one cent outside the range. >499.99 together with
                                    ' <2,000.01 selects 500.00 through 2000.00 inclusive.
                                    sDoc &= "         >499.99" & moddata.smFeed
                                    sDoc &= "         <2,000.01" & moddata.smFeed
                                    sDoc &= "     Or just " & moddata.saFName(26) & "s less than 10,000.00, keyin:" & moddata.smFeed
                                    sDoc &= "         <10000" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= "You can Search as many fields as required." & moddata.smFeed
                                    sDoc &= moddata.smFeed
                                    sDoc &= moddata.cmBold & "Calculated Fields" & moddata.smFeed
                                    ' modAmoType supplies the word for the calculated amount here,
                                    ' as it does in S02, S22, S96 and S98. The wording in all of
                                    ' these topics changes together with that one value.
                                    sDoc &= "For fields labeled ""Calculated"", values are as of the Calculate " & ModCustomer.modAmoType & " Through Date." & moddata.smFeed
                                    sDoc &= "   Thus, to only include records that will have a zero " & moddata.saFName(26) & " as of end-of-year:" & moddata.smFeed
                                    ' Setting the Through date to December of smYear ties the zero
                                    ' test on field 26 to the end of that year. The date-filter
                                    ' examples above also take their year from smYear.
                                    sDoc &= "      Set Calculate Through Date to Dec " & moddata.smYear & moddata.smFeed
                                    sDoc &= "      Click Field 26 " & moddata.saFName(26) & " (Calculated)" & moddata.smFeed
                                    sDoc &= "      Keyin: 0" & moddata.smFeed
                                    sDoc &= moddata.smFeed
                            End Select
                    End Select
                End If

            ' S01 covers posting, the Reversal Box and the reasons to run posting. Only the
            ' History/Archive section at its end depends on a flag.
            Case "S01"
                ' S01 appends, so on a top-level call the opening text stays in front of this
                ' title.
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Monthly Posting" & moddata.smFeed
                sDoc &= moddata.smFeed
                ' sL again: FXQ reads "all non-disposed  records".
                sDoc &= "Monthly Posting includes all" & sL & "records." & moddata.smFeed
                sDoc &= "Due to auditing considerations, there are no Date or Field Filter options." & moddata.smFeed
                sDoc &= "The Calculation Date can be set to the applicable Month/Year." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "To set the Journal Voucher display option:" & moddata.smFeed
                sDoc &= "  From the Report Options Menu top row:" & moddata.smFeed
                sDoc &= "    click File, Set Journal Voucher Display." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Monthly Posting updates the Master File.  However, there is no permanent write-back." & moddata.smFeed
                sDoc &= "   Each time either of the Monthly Posting report choices is run, the system performs completely new calculations using record field values as they exist at the time of the report." & moddata.smFeed
                sDoc &= "     Accordingly, Monthly Posting may be run as frequently and as often as required although the general ledger should not be updated until after the final Monthly Posting report." & moddata.smFeed
                sDoc &= "     Records can be added, edited or deleted between report runs." & moddata.smFeed
                sDoc &= "        (the system performs a fresh set of calculations using then current field values each time ANY report is run unless noted differently on the report)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Reversal Box" & moddata.smFeed
                ' The Reversal Box text describes a second posting file with debits and credits
                ' swapped. S96 describes the same feature again in its Monthly Posting list, so
                ' the two descriptions should be kept consistent.
                sDoc &= "In the event a general ledger upload file is accidentally posted twice, the Reversal Box can be checked and another posting file created." & moddata.smFeed
                sDoc &= "If checked:" & moddata.smFeed
                sDoc &= "     The Trial Balance will appear normal, with the exception of a Reversal message." & moddata.smFeed
                sDoc &= "     The Journal Voucher and postings in the upload file will be reversed:" & moddata.smFeed
                sDoc &= "         Debits will be credits." & moddata.smFeed
                sDoc &= "         Credits will be debits." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Should Monthly Posting be run?" & moddata.smFeed
                sDoc &= "Yes.  Monthly Posting should be run each month for several reasons." & moddata.smFeed
                ' Reasons 1 and 2 concern the record editor and the F8 Adjustment program. Reason
                ' 3 depends on the History option, which the section below describes to everyone
                ' except bmCheapo customers.
                sDoc &= "     1) When viewing a record in the Field Editing screen, the record's Current " & moddata.saFName(26) & " and other calculated fields will be 'current' because they are updated only by Monthly Posting and the F8 Adjustment program." & moddata.smFeed
                sDoc &= "     2) The F8 Adjustment program can function correctly only if the system can determine whether Monthly Posting was run this month or last month." & moddata.smFeed
                sDoc &= "     3) If you have the History/Archive option, reports can be generated afterward that consist of record values ""as of"" that month (see History/Archive below)." & moddata.smFeed
                sDoc &= "        You can also run an Audit Report that will appear on the System Menu Reports Listing to provide net change activity between two or more months." & moddata.smFeed
                sDoc &= "          Failure to run Monthly Posting each month can have a negative impact on the ability to produce the Audit Report and other reports relying upon accurate, intact History Files." & moddata.smFeed
                sDoc &= moddata.smFeed
                ' Only bmCheapo skips the History/Archive section. Every other customer sees it,
                ' even without the History option.
                If ModCustomer.bmCheapo Then
                Else
                    sDoc &= moddata.cmBold & moddata.cmFont12 & "History/Archive" & moddata.smFeed
                    sDoc &= "The History option creates a History/Archive file during Monthly Posting." & moddata.smFeed
                    sDoc &= "For non Monthly Posting reports:" & moddata.smFeed
                    sDoc &= "   History files allow reports to be created using records as they existed for the month requested." & moddata.smFeed
                    sDoc &= "     If a History file exists for the Calculation 'From date' selected, a message will appear on the Report Options screen allowing the report to be comprised of records from the current Master File or the ""Calculate From date"" Monthly Posting History file." & moddata.smFeed
                    sDoc &= moddata.cmItalic & moddata.cmFont08 & "         (additional Help information regarding History files will also be made available)" & moddata.smFeed
                    sDoc &= moddata.smFeed
                End If

            Case "S02"
                ' S02 opens with the S35 settings text from PfunModDoc. Then come reports and the
                ' record listing, followed by the S21 and S22 blocks from nested calls, in that
                ' order.
                sDoc &= PfunModDoc("S35")
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Reports" & moddata.smFeed

                ' R04 has no Case in this function. S01, which is linked a few lines further down,
                ' is the Monthly Posting case of this same function.
                sDoc &= "Click a report in the System Menu's top panel to open the " & moddata.cmSplit & moddata.cmLink & "R04Report Options Screen." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Monthly Posting:" & moddata.smFeed

                sDoc &= "Either of the first two reports labeled Monthly Posting signify that general ledger posting (updating) has or will be done for the selected month." & moddata.smFeed
                sDoc &= "   1)There is no permanent monthly close-out or closing.  Monthly Posting could be run as of two years from now, then for the current month, without harm.  Monthly Posting can be run as often as needed.  If any error is detected (wrong month, field value error, etc.), merely address the error and rerun." & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "   2) At least one Monthly Posting report should be run each month, at any time during the month, to assist with general ledger posting and verify the system is in balance with your general ledger at that time.  Balances displayed on the Record Listing screen will, therefore, agree with your general ledger." & moddata.smFeed
                sDoc &= "     Click here for more reasons " & moddata.cmSplit & moddata.cmLink & "S01why Monthly Posting should be run." & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "   3) Reports and output use current field values to calculate new " & ModCustomer.modAmoType & " as of the Calculation date(s) selected on the Report Options screen." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Tip: Using the Printer to display Monthly Posting will print all reports in an unattended mode, without interruption, if Print Preferences for Default Printer are set accordingly." & moddata.smFeed

                ' The History tip appears only with bmCreateHistory.
                If moddata.bmCreateHistory Then
                    sDoc &= moddata.smFeed
                    sDoc &= "Tip: Monthly Posting creates a History file, further discussed below." & moddata.smFeed
                End If
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Record Listing Screen" & moddata.smFeed
                ' The record label again comes from row 0, column 2, as in S00. The C00 link label
                ' starts with a space after its three-character code.
                sDoc &= "In the System Menu's left panel, click " & ModCustomer.samCompanies(0, 2) & " " & moddata.cmSplit & moddata.cmLink & "C00 Record Listing " & moddata.cmSplit & "to Create new, Edit or Delete records." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Tip: Records on the listing screen can be sorted using different field values.  Sort by " & moddata.saFName(26) & " to group zero-" & moddata.saFName(26) & " records which have completed their " & ModCustomer.modAmoType & " term." & moddata.smFeed
                sDoc &= moddata.smFeed

                ' Description Files appears only with bmAdditionalReporting. The two feeds after
                ' it are added either way, so the spacing before the Company/File block does not
                ' depend on the flag.
                If moddata.bmAdditionalReporting Then
                    sDoc &= moddata.cmBold & "Description Files" & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= "Click a Description file to add, edit or delete user defined field value descriptions." & moddata.smFeed
                    sDoc &= "     Descriptions make report subtotals more meaningful." & moddata.smFeed
                    sDoc &= "        Example: A Trial Balance subtotal will display a general ledger account number and, if a description exists, its name." & moddata.smFeed
                    sDoc &= "     Description files also maintain field consistency because a value in the Description File can be copied to a new record." & moddata.smFeed
                End If
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                ' Nested call for the Company/File block. The S22 Print Preferences block is added
                ' at the end of this topic.
                sDoc &= PfunModDocS("S21")
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                ' H01 and U01, the two links in this section, have no Case in this function. Only
                ' their codes and labels are written out here.
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Other items of interest:" & moddata.smFeed
                If ModCustomer.bShortFile Then
                End If
                sDoc &= "Click here regarding " & moddata.cmSplit & moddata.cmLink & "H01Histories" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Click here regarding " & moddata.cmSplit & moddata.cmLink & "U01General Ledger uploading" & moddata.smFeed

                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                ' imDocLoop is already above 1 here, so S22 contributes only its Print Preferences
                ' text. A top-level request for S22 would show the opening text above the same
                ' heading.
                sDoc &= PfunModDocS("S22")
                sDoc &= moddata.smFeed

            ' S03 appends its title after the opening text and tests no flags. Its four links,
            ' I02, I01, E00 and U01, use the same code-plus-label form as the links elsewhere in
            ' this function.
            Case "S03"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Spreadsheets" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "The system offers several spreadsheet interfaces:" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "     " & moddata.smdot & "  " & moddata.cmSplit & moddata.cmLink & "I02Edit records " & moddata.cmSplit & "using a spreadsheet will copy all records in the Master File to the Clipboard.  Paste records to your favorite spreadsheet program for editing and deleting.  When done, highlight/copy those records which are to represent the new Master File and paste them back to this software." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "     " & moddata.smdot & "  " & moddata.cmSplit & moddata.cmLink & "I01Import records " & moddata.cmSplit & "from a spreadsheet allows new records to be pasted to the Master File.  Import new records has two options:" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmGreen & "           Add to end " & moddata.cmSplit & "of Master File will add new records.  Existing and new records are to be maintained in this system." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmGreen & "           Replace " & moddata.cmSplit & "Master File allows all records to be maintained elsewhere and pasted to this system for Monthly Posting, Future Projections, Allocating or other needs." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "     " & moddata.smdot & "  " & moddata.cmSplit & moddata.cmLink & "E00Export records " & moddata.cmSplit & "to a spreadsheet will copy all or selected records with all or selected fields to the Clipboard.  Paste records to a spreadsheet for whatever purpose, normally to facilitate external reporting requirements." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "     " & moddata.smdot & "  " & moddata.cmSplit & moddata.cmLink & "U01Upload " & moddata.cmSplit & "Monthly Posting journal results to a general ledger system.  Journal voucher debits and credits are saved in a disk file.  They are also copied to the Clipboard, available for pasting to a spreadsheet or other external source for uploading to a general ledger.  The system offers a generic format (format means what data goes into which columns) and also supports custom formatting." & moddata.smFeed
                sDoc &= moddata.smFeed

            Case "S04"
                ' Assigning here instead of appending throws away the HS() text added at the top,
                ' so this topic always opens with its own title. S30, S31, S36, S70, S80 to S84,
                ' S96 and S99 do the same, while the other topics keep the opening text in front
                ' of their title.
                sDoc = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Help System" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Help " & moddata.cmSplit & "is available on a systemwide basis." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Every screen:" & moddata.smFeed
                sDoc &= "     Hovering the cursor over a selection produces a brief explanation of its function." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Menu screens:" & moddata.smFeed
                ' smMouseRightClick supplies the action word in this sentence. The same value is
                ' used in S60's report-text tip, so both sentences change together.
                sDoc &= "     " & moddata.smMouseRightClick & " the mouse for Help." & moddata.smFeed
                sDoc &= "     To open the complete Help system:" & moddata.smFeed
                sDoc &= "        On the screen's top row," & moddata.smFeed
                sDoc &= "        click Help, Help Topics." & moddata.smFeed
                sDoc &= "          (not available here because Help is already open)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "During data entry:" & moddata.smFeed
                sDoc &= "     F1 Help furnishes specific information about that entry." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "When/where it appears on a processing screen, click the Help image:" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmBlue & "         ?" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Tip:    When screen options include a F key, click the option where displayed or press the corresponding keyboard Function key." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S05 is fixed text with no tests. On a top-level call it keeps the opening text above
            ' its bold title.
            Case "S05"
                sDoc &= moddata.cmBold & "Cursor Movement" & moddata.smFeed
                sDoc &= "There are times when you might notice the cursor being moved a short distance from where you last clicked the mouse.  This is done intentionally although we appreciate it can, at times, be somewhat disconcerting." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "The system repositions the cursor because subsequent screens, whether being opened or reopened upon a closing, may offer an activation option located in the same position where the cursor had been." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "By not moving the cursor, an unnecessary double or unintentional repetitive click could initiate an unknown and, quite possibly, undesired action." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' The methods are listed in the order 1, 7, 2, 3, 4, 5 and then 6, so the page order
            ' is not numeric. Method 6 is the only conditional entry.
            Case "S10"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Calculation Methods" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "A Calculation Method is entered in each record's Field 6.  Values:" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "1=Straight Line:" & moddata.smFeed
                ' The stated rule as numbers: 1,200.00 over 12 months is 100.00 a month. With
                ' 1,000.00, eleven months get 83.33 and the first month takes the odd 0.04, giving
                ' 83.37.
                sDoc &= "     Same amount each month, any odd amount taken in first month." & moddata.smFeed
                sDoc &= "        1,200.00 over 12 months = 100.00 per month." & moddata.smFeed
                sDoc &= moddata.smFeed
                ' Under the 360-day rule, a date on the 31st counts as the 30th, so every month is
                ' 30 days long.
                sDoc &= "7=Begin Date TO " & moddata.saFName(12) & ":  All months are 360 day basis (internally, a date of the 31st is changed to the 30th)." & moddata.smFeed
                sDoc &= "     Partial first month and partial last month recognition supported.  Any odd amount may be taken in first and/or final month." & moddata.smFeed
                ' Because the end date is TO rather than Through, the end day itself earns
                ' nothing. Equal dates give zero. A begin date on the 1st with the end date on the
                ' 1st of the next month gives one 30-day month under method 7.
                sDoc &= "     Begin Date is included.  " & moddata.saFName(12) & " is TO, not Through.  If dates are the same, nothing will be recognized." & moddata.smFeed
                sDoc &= "     Half Month convention:  Set Begin Date to 16th.  For a 12 month term, set " & moddata.saFName(12) & " to 1st of the month following the 12th month." & moddata.smFeed
                sDoc &= "     For ""in service"" period of one year, set " & moddata.saFName(12) & " to the 16th of the Begin Date month plus 1 year." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "2=Accelerated/Sum-of-the-years digits (S-Y-D):" & moddata.smFeed
                sDoc &= "     More taken in first month, then declines.  Odd at end." & moddata.smFeed
                ' The denominator is 1 + 2 + ... + 12 = 78. For 1,200.00 the first month is 12/78
                ' = 184.62, and the second is 11/78 = 169.23.
                sDoc &= "        1,200.00 over 12 months = 12/78, then 11/78, then 10/78 and so forth." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "3=Begin Date TO Review/Maturity Date:" & moddata.smFeed
                sDoc &= "     Actual 365/366 days, partial first and last month.  Odd at end." & moddata.smFeed
                sDoc &= "     Begin Date is included.  Review/Maturity Date is TO, not Through." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "4=Take " & moddata.saFName(4) & " into Accumulated immediately:" & moddata.smFeed
                sDoc &= "     Never book anything for " & moddata.saFName(24) & "." & moddata.smFeed
                sDoc &= "     Typically used to reflect an accrual disbursement because the system will calculate Accumulated as a negative value." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "5=Don't perform any calculations." & moddata.smFeed
                sDoc &= "     Use Calculated field values which you enter." & moddata.smFeed
                sDoc &= "     Typically represents a record created for balancing purposes or a recurring amount if " & moddata.saFName(24) & " contains a value." & moddata.smFeed
                sDoc &= moddata.smFeed
                ' The method 6 text and its F46 details appear only when ModDaily.bmPPQMethod6 is
                ' set. Otherwise the list stops at method 5.
                If ModDaily.bmPPQMethod6 Then
                    sDoc &= "6=Recognize " & moddata.saFName(4) & " based upon Percentage or Units consumed each month or an other than monthly frequency." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    ' F46 comes from PfunModDoc, not from a case in this function. It is appended
                    ' directly after the method 6 line and its feed.
                    sDoc &= PfunModDoc("F46")
                End If

            ' S20 prints smWebPage as the contact, the same value the trial price link in S00
            ' starts from.
            Case "S20"
                sDoc &= moddata.cmBold & moddata.cmFont12 & moddata.cmGreen & "Network Installation" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Please contact us to install the software to a Network." & moddata.smFeed
                sDoc &= "Contact us at " & ModCustomer.smWebPage & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S21 is both its own topic and a block inside S02. SMenu() supplies text between the
            ' heading and the description, and the same helper is called in S97 and S98.
            Case "S21"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Company/File" & moddata.smFeed
                sDoc &= SMenu()
                sDoc &= moddata.smFeed
                sDoc &= "If more than one Company or File exists, a listing will appear at the bottom of the System Menu.  To select, click the desired Company/File." & moddata.smFeed
                sDoc &= "Multiple Company/Files typically reflect:" & moddata.smFeed
                sDoc &= "  " & moddata.smdot & " Subsidiary companies" & moddata.smFeed
                sDoc &= "  " & moddata.smdot & " Additional software products of ours" & moddata.smFeed
                sDoc &= "        Prepaid Expenses" & moddata.smFeed
                sDoc &= "        Fixed Assets" & moddata.smFeed
                sDoc &= "        Deferred Income" & moddata.smFeed
                sDoc &= "        Accruals" & moddata.smFeed
                sDoc &= "  " & moddata.smdot & " Combinations of the above" & moddata.smFeed
                sDoc &= moddata.smFeed

            Case "S22"
                ' bNotFASB starts True, so any product not singled out below gets the full Print
                ' Preferences text.
                Dim bNotFASB As Boolean = True
                Select Case moddata.smAPPU
                    Case "SLQ", "ABQ"
                        bNotFASB = False
                End Select
                ' Substring(0, 1) throws on an empty smAPPU, so the product code must hold at
                ' least one character here, in S60 and in S99. Every product code starting with
                ' "U" counts as not bNotFASB, along with SLQ and ABQ.
                If moddata.smAPPU.Substring(0, 1) = "U" Then bNotFASB = False
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Print Preferences" & moddata.smFeed
                If bNotFASB Then
                    ' The SMenuReport() block and the user-level note appear only for bNotFASB
                    ' products.
                    sDoc &= SMenuReport()
                    sDoc &= moddata.cmFont08 & moddata.cmItalic & "(Preferences can be maintained at the User Name level by clicking ""System"" on the top row of the System Menu)" & moddata.smFeed
                End If
                sDoc &= moddata.smFeed
                ' The font and Default Printer sections are shown for every product. Only the
                ' preference notes, the printer prompt note and the spacing and view sections
                ' depend on bNotFASB.
                sDoc &= moddata.cmBold & " " & moddata.smdot & " Font face and size  " & moddata.cmSplit & "for printer print preview and print." & moddata.smFeed
                sDoc &= "     Suggested font face: Calibri" & moddata.smFeed
                sDoc &= "     Suggested size:  7" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Tip:    Many clients have thousands of records.  To minimize report pages when record count is high, use a small font." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & " " & moddata.smdot & " Default Printer  " & moddata.cmSplit & "(click boxes to change)" & moddata.smFeed
                sDoc &= moddata.cmBold & "1st box: Always use Landscape" & moddata.smFeed
                sDoc &= "     A) Use default printer's Portrait/Landscape setting:" & moddata.smFeed
                sDoc &= "           Uses default printer property setting of Portrait or Landscape." & moddata.smFeed
                sDoc &= "        or" & moddata.smFeed
                sDoc &= "     B) Always use Landscape:" & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "             (Landscape recommended for fonts 9 and 10 or if individual record amounts are in the millions)" & moddata.smFeed
                sDoc &= "         Overrides default printer settings only for printed reports and only if sent directly to default printer." & moddata.smFeed
                sDoc &= "         Otherwise, printer selection and properties will be available prior to printing (with default orientation set to landscape)." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "2nd box:  Send reports to default printer" & moddata.smFeed
                sDoc &= "     A) A printed report is sent directly to default printer:" & moddata.smFeed
                sDoc &= "         The default printer is immediately selected.  You are not asked to select a printer." & moddata.smFeed
                sDoc &= "        or" & moddata.smFeed
                sDoc &= "     B) A printed report asks which printer to use:" & moddata.smFeed
                sDoc &= "         Provides the opportunity to select a printer and properties." & moddata.smFeed
                ' The printer prompt note and the spacing and view-format preferences below are
                ' all limited to bNotFASB products.
                If bNotFASB Then
                    sDoc &= moddata.cmItalic & moddata.cmFont08 & "             (If multiple reports are strung together, such as the Monthly Posting Trial Balance and Journal Voucher, you are asked only once.  To be asked each time, select a screen display)" & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= moddata.cmBold & " " & moddata.smdot & " Pixels between lines  " & moddata.cmSplit & "(vertical spacing)" & moddata.smFeed
                    sDoc &= "Increases distance between lines on printer output." & moddata.smFeed
                    ' At 100 pixels per inch, the suggested 20 adds a fifth of an inch between
                    ' lines, and 30 adds three tenths.
                    sDoc &= "     100 pixels = one inch." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= "Tip:    To allow room for writing on a report, temporarily set a high pixel count of 20 or 30." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= moddata.cmBold & " " & moddata.smdot & " Extra pixels after a subtotal  " & moddata.cmSplit & "(vertical spacing)" & moddata.smFeed
                    sDoc &= "     Printed report and Print preview format:  Increases vertical blank space after a subtotal before next print line begins." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    ' By this text, a value of 10 or more gives a blank spreadsheet row after each
                    ' subtotal. A value of 5 adds spacing to printed output only.
                    sDoc &= "     Report View Spreadsheet Format:  Set value to 10 or higher to generate a blank line after each subtotal." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= moddata.cmBold & " " & moddata.smdot & " Report View Format  " & moddata.cmSplit & "(click box to change)" & moddata.smFeed
                    sDoc &= "A format option exists that will apply for most reports when viewed on the screen." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= moddata.cmBold & "Print preview format:  " & moddata.cmSplit & "Displays the report identically to how the printer will print the report.  Pages are accessed via page numbers." & moddata.smFeed
                    sDoc &= "     If you frequently print reports after viewing them on the screen, this option is slightly faster because a report is formatted only once." & moddata.smFeed
                    If bNotFASB Then
                        sDoc &= moddata.cmSplit & moddata.cmFont08 & moddata.cmItalic & "     (the system defaults to this format for certain output, such as field change activity for the Audit Report)" & moddata.smFeed
                    End If
                    sDoc &= moddata.smFeed
                    sDoc &= moddata.cmBold & "Spreadsheet format:  " & moddata.cmSplit & "Displays the report in a spreadsheet format.  A vertical scroll bar replaces pagination." & moddata.smFeed
                    sDoc &= "     If you typically first view reports on the screen, select this format." & moddata.smFeed
                    If bNotFASB Then
                        sDoc &= "     This format is required in order to view future " & ModCustomer.modAmoType & " on a column by column basis." & moddata.smFeed
                    End If
                    sDoc &= moddata.cmItalic & moddata.cmFont08 & "     (also see ""Extra pixels after a subtotal"", above)" & moddata.smFeed
                End If
                sDoc &= moddata.smFeed

                ' Bond settings are described only for these smUSCchoice values, and only while
                ' bmVALREREL574 is off. Any other value adds nothing here.
                Select Case ModDocVALREREL.smUSCchoice
                    Case "76", "176", "276", "77", "78", "79", "179", "71", "73", "72", "172", "74", "171", "271", "44", "49"
                        ' The two bond paragraphs appear together or not at all, because no other
                        ' test separates them. The final feed is added whatever smUSCchoice holds.
                        If Not ModFASB.bmVALREREL574 Then
                            sDoc &= moddata.cmBold & "Bond software - sale of a bond" & moddata.smFeed
                            sDoc &= "Typically checked for bond purchasers who are individuals (so as to retain premium or discount balance within Cost Basis)." & moddata.smFeed
                            sDoc &= "Typically unchecked for business and bond issuers." & moddata.smFeed
                            sDoc &= "If unchecked, the system recognizes the premium or discount balance in full in the month a bond has an Early Sale or Redemption date." & moddata.smFeed
                            sDoc &= "     Check this box if you do not want full recognition to occur during an Early Sale or Redemption date.  The unrecognized portion will be retained within Cost Basis Book Value." & moddata.smFeed
                            sDoc &= "     If you do not want any recognition in the month when the day portion is greater than the 1st, set the Sale/Early Redemption date to the 1st." & moddata.smFeed
                            sDoc &= moddata.smFeed
                            sDoc &= moddata.cmBold & "Bond software - keep a callable bond going" & moddata.smFeed
                            sDoc &= "Typically checked for all." & moddata.smFeed
                            sDoc &= "If unchecked, a callable bond is considered to have been called in its call month." & moddata.smFeed
                            sDoc &= "     Check this box if, when a bond reaches its call month but is not called, you want the bond to keep going." & moddata.smFeed
                            sDoc &= "     If this box is checked, and a callable bond IS actually called on the call date, you must ALSO enter a Sale/Early Redemption date which MUST equal the call date." & moddata.smFeed
                            sDoc &= moddata.cmItalic & moddata.cmFont08 & "Whether this box is checked or not, a premium or discount will be fully amortized as of the Call Date." & moddata.smFeed
                        End If
                End Select
                sDoc &= moddata.smFeed

            ' S30 tests no flags. Its two numbered output forms are fixed text.
            Case "S30"
                sDoc = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Clipboard Data" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Output results are available as export data in two forms." & moddata.smFeed
                sDoc &= "1)  Output is saved in a disk file name that is displayed on the screen." & moddata.smFeed
                sDoc &= "   Disk file output is Tab-Delimited." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "2) Output can also be copied to the Clipboard for pasting to an external program such as a spreadsheet." & moddata.smFeed
                sDoc &= "   If a significant amount of data is copied to the Clipboard, the system will, upon closing the screen, ask if that data should be retained or the Clipboard cleared to free up system resources." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' sURL is used once here. The same address is written out again as literal text in
            ' S99's support lines, so the two must be changed together.
            Case "S31"
                sDoc = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Screen animation - fade in" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "With Windows 7 and later, Microsoft further enhanced the animated ""fade in"" feature upon opening a new screen." & moddata.smFeed
                sDoc &= "Some people prefer the effect, which is typically the default setting." & moddata.smFeed
                sDoc &= "     For business purposes, however, we found the added visual effects somewhat distracting." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "To disable the animation feature on your system, simple instructions can be found on our Technical Support web page at:" & moddata.smFeed
                Dim sURL As String = "https://www.vendor.example/techsupport.html"
                sDoc &= "     " & sURL & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Screen resolution" & moddata.smFeed
                sDoc &= "The Technical Support page also discusses Windows 7 sreeen resolutions which you may want to change in order to optimize performance." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S35 places the S36 settings text from PfunModDoc between its own heading and closing
            ' sentence. S02 in turn requests S35 through the same helper.
            Case "S35"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "System settings from the System Menu" & moddata.smFeed
                sDoc &= "On the top row, click ""View"" to access." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= PfunModDoc("S36")
                sDoc &= "You can switch back and forth between settings, thereby having System common settings for one purpose and User Name private settings for another." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' bmExport is the only flag S36 tests. The System and User level paragraphs follow in
            ' every case.
            Case "S36"
                sDoc = "The following settings can be maintained at the System level or at a User Name level." & moddata.smFeed
                sDoc &= "     Printer:" & moddata.smFeed
                sDoc &= "          Font style and size, page orientation, Pixel count and others." & moddata.smFeed
                sDoc &= "     Screens:  Record Listing, Reports and other spreadsheet style displays:" & moddata.smFeed
                sDoc &= "          Column widths (also maintained separately for each company/file)." & moddata.smFeed
                sDoc &= "          Font style and size." & moddata.smFeed
                ' The export file location line appears only with bmExport.
                If moddata.bmExport Then
                    sDoc &= "     Export file location:  Start up folder or User subfolder." & moddata.smFeed
                End If
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmGreen & "System level settings:" & moddata.smFeed
                sDoc &= "Settings are common, shared by everyone who is set for System level." & moddata.smFeed
                sDoc &= "     Changing a setting affects everyone." & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmGreen & "User level settings:" & moddata.smFeed
                sDoc &= "Personal settings are maintained in User Name folders." & moddata.smFeed
                sDoc &= "     Changing a setting affects only the User." & moddata.smFeed
                sDoc &= moddata.smFeed

            Case "S40"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "File Names" & moddata.smFeed
                ' The Export and Print Preferences headings end in "(personal folder)." when
                ' bmUseUserFiles is set, and in "(shared)." otherwise.
                Dim sGrouped As String = " (shared)."
                If ModCustomer.bmUseUserFiles Then
                    sGrouped = " (personal folder)."
                End If
                sDoc &= "Some File Names are applicable only if you have obtained the software option." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "All files are located within folder:" & moddata.smFeed

                ' sPath is read once and reused in the History Files section, so both sections
                ' show the same folder.
                Dim sPath As String = moddata.ModForm.qfunGetWorkingFolder(ModRENLAVO.smProgram)
                sDoc &= sPath & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "   (History Files are in subfolders within the above)" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Shared" & moddata.smFeed
                sDoc &= "Shared comes into play if you have Multiple Company/Files, evidenced at the bottom of the System Menu by having a list of Company/Files from which to choose." & moddata.smFeed
                sDoc &= "   - Multiple Company generally means separate entities, such as parent, subsidiary, and so forth." & moddata.smFeed
                sDoc &= "   - Multiple Files typically refers to having more than one software application Master File, such as Prepaid Expenses and Fixed Assets, etc." & moddata.smFeed
                sDoc &= "   - Combinations of Companies and software application Master Files." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "In the following list, Shared means the File is shared by Multiple Company/Files." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Master File" & moddata.smFeed
                ' sqFileMaster is printed as stored. Unlike most of the files listed below, it is
                ' not passed through qsubFullFileName first.
                sDoc &= ModCustomer.sqFileMaster & moddata.smFeed
                sDoc &= "Contains Master File records, including the Default Record." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Export File" & sGrouped & moddata.smFeed
                ' The export location comes from modDataFunGetUserFolder with row 0, column 15. It
                ' does not go through qsubFullFileName, and this line does not read
                ' sqModFullFileName.
                sDoc &= moddata.modDataFunGetUserFolder(ModCustomer.samCompanies(0, 15), True) & moddata.smFeed
                sDoc &= "Contains:" & moddata.smFeed
                sDoc &= "   - Exported records" & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "     (also see Export Records Options, below)" & moddata.smFeed
                sDoc &= "   - Exported reports" & moddata.smFeed
                sDoc &= "   - Report rows copied while on the Report View screen" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Upload File" & moddata.smFeed
                ' Each path below is read from moddata.sqModFullFileName straight after the
                ' qsubFullFileName call for that file. Keep each call directly in front of its
                ' read, or a line will show the path of the file before it.
                moddata.ModForm.qsubFullFileName(ModCustomer.samCompanies(0, 17))
                sDoc &= moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "Contains Monthly Posting general ledger upload entries." & moddata.smFeed
                sDoc &= "   Formatting of entries in this file varies depending upon whether or not a custom upload option was ordered." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Description Files" & moddata.smFeed
                sDoc &= "   General Ledger Names (sometimes Shared)" & moddata.smFeed
                ' Columns 9 to 12 of row 0 hold the four Description file names that every product
                ' lists. Column 13 adds a fifth name for FXQ only. All of them are read from the
                ' first company/file row.
                moddata.ModForm.qsubFullFileName(ModCustomer.samCompanies(0, 9))
                sDoc &= "       " & moddata.sqModFullFileName & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "   " & moddata.saFName(13) & " (sometimes Shared)" & moddata.smFeed
                moddata.ModForm.qsubFullFileName(ModCustomer.samCompanies(0, 10))
                sDoc &= "       " & moddata.sqModFullFileName & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "   " & moddata.saFName(14) & " (sometimes Shared)" & moddata.smFeed
                moddata.ModForm.qsubFullFileName(ModCustomer.samCompanies(0, 11))
                sDoc &= "       " & moddata.sqModFullFileName & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "   " & moddata.saFName(15) & " (sometimes Shared)" & moddata.smFeed
                moddata.ModForm.qsubFullFileName(ModCustomer.samCompanies(0, 12))
                sDoc &= "       " & moddata.sqModFullFileName & moddata.smFeed
                sDoc &= moddata.smFeed
                ' The fifth Description file (samCompanies column 13) is listed only for FXQ.
                If moddata.smAPPU = "FXQ" Then
                    sDoc &= "   " & moddata.saFName(17) & " (sometimes Shared)" & moddata.smFeed
                    moddata.ModForm.qsubFullFileName(ModCustomer.samCompanies(0, 13))
                    sDoc &= "       " & moddata.sqModFullFileName & moddata.smFeed
                    sDoc &= moddata.smFeed
                End If
                sDoc &= moddata.cmBold & "Print Preferences " & moddata.cmSplit & sGrouped & moddata.smFeed
                ' The Print Preferences name comes from smPrintPrefFile rather than from
                ' samCompanies, so it does not depend on the company rows.
                moddata.ModForm.qsubFullFileName(ModRENLAVO.smPrintPrefFile)
                sDoc &= moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "Contains Print Preference selections." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "MyReports  " & moddata.cmSplit & "(Shared by all)" & moddata.smFeed
                ' MyReports.txt and the two .alq files are fixed names. They are listed for every
                ' product, whether or not allocating is in use.
                moddata.ModForm.qsubFullFileName("MyReports.txt")
                sDoc &= moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "Contains user created report names with sort and subtotal fields." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Export Records Export Options" & moddata.smFeed
                ' The name joins the lower-case product code and the company number, so FXQ with
                ' company 2 gives "ParamExportfxq2.txt".
                moddata.ModForm.qsubFullFileName("ParamExport" & LCase(moddata.smAPPU) & ModCustomer.imCompanyNumber & ".txt")
                sDoc &= moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "Contains a list of field numbers to export and other options when exporting records." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Allocations  " & moddata.cmSplit & "(Shared by all)" & moddata.smFeed
                moddata.ModForm.qsubFullFileName("MasterMethods1.alq")
                sDoc &= "   " & moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "   Contains the names of all Methods." & moddata.smFeed
                sDoc &= moddata.smFeed
                moddata.ModForm.qsubFullFileName("MasterCostCenters1.alq")
                sDoc &= "   " & moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "   Contains all Recipients, Names, Units and Percentages." & moddata.smFeed

                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "History Files" & moddata.smFeed
                sDoc &= "Histories are created during Monthly Posting.  Files are located in subfolders within primary working folder:" & moddata.smFeed
                sDoc &= sPath & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "A History subfolder contains up to 1 calendar year of Monthly Posting Histories." & moddata.smFeed
                sDoc &= "Subfolder Name for current year:" & moddata.smFeed

                ' The folder name is "EOM", the four-digit year from smDate, "File" and the
                ' company number. For company 3 it ends in "File3".
                Dim sHistoryFolder As String = "EOM" & moddata.smDate.Substring(6, 4) & "File" & ModCustomer.imCompanyNumber
                sDoc &= sHistoryFolder & moddata.smFeed
                ' The actual company number is printed before "=", so company 3 reads "3=
                ' Company/File list position...". The Import section below repeats the same
                ' sentence.
                sDoc &= "      where " & ModCustomer.imCompanyNumber & "= Company/File list position on the System Menu (only displayed in a Multiple Company/File environment)." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Within each History EOM(year) subfolder, up to 12 Monthly Posting History Files may be found, each with the following name convention:" & moddata.smFeed
                ' The pattern shown to the user is the year, the literal "mm", then the Master
                ' File name.
                sDoc &= moddata.smDate.Substring(6, 4) & "mm" & ModCustomer.sqFileMaster & moddata.smFeed
                sDoc &= "   where mm represents the two digit calendar month." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Full path for this month:" & moddata.smFeed
                ' The same helper with "M" and "R" gives the two allocation paths below. The
                ' letter is the only difference between the three calls.
                sDoc &= moddata.modDataFunFullHistoryFilePath("H", moddata.smDate) & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "If Allocating, the system also stores Master Methods and Recipients as they existed when the History File was created." & moddata.smFeed
                sDoc &= "   Methods:" & moddata.smFeed
                ' The allocation patterns use the same year-plus-mm form as the History file name,
                ' followed by fixed file names.
                sDoc &= "   " & moddata.smDate.Substring(6, 4) & "mmMasterMethodNames1.alq" & moddata.smFeed
                sDoc &= "     where mm = month" & moddata.smFeed
                sDoc &= "Full path for this month:" & moddata.smFeed
                sDoc &= moddata.modDataFunFullHistoryFilePath("M", moddata.smDate) & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "   Recipients:" & moddata.smFeed
                sDoc &= "   " & moddata.smDate.Substring(6, 4) & "mmMasterCostCenters1.alq" & moddata.smFeed
                sDoc &= "     where mm = month" & moddata.smFeed
                sDoc &= "Full path for this month:" & moddata.smFeed
                sDoc &= moddata.modDataFunFullHistoryFilePath("R", moddata.smDate) & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Import from a Spreadsheet" & moddata.smFeed
                ' Company number 2 gives "ImportColumns2.txt".
                moddata.ModForm.qsubFullFileName("ImportColumns" & ModCustomer.imCompanyNumber & ".txt")
                sDoc &= moddata.sqModFullFileName & moddata.smFeed
                sDoc &= "      where " & ModCustomer.imCompanyNumber & "= Company/File list position on the System Menu (only displayed in a Multiple Company/File environment)." & moddata.smFeed
                sDoc &= "Contains spreadsheet column letters maintained in the Field Table." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S50 is the closing block that S00's trial page appends through a nested call. It is
            ' fixed text with no tests.
            Case "S50"
                sDoc &= moddata.cmBold & moddata.cmGreen & "Questions?" & moddata.smFeed
                sDoc &= "Our Customer Support department will gladly answer them.  Sample Ledger Company, Inc. is located in Sample County (Eastern Time)." & moddata.smFeed
                sDoc &= moddata.cmBold & "    1-800-555-0100" & moddata.smFeed
                sDoc &= "     mailto:Support@vendor.example" & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S51 adds a single feed. As long as smFeed holds text, a nested S51 call never
            ' returns the not-found message.
            Case "S51"
                sDoc &= moddata.smFeed

            Case "S60"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Report View" & moddata.smFeed
                ' Products starting with "U" skip the PrintPrefs notes and the report-text
                ' paragraph. SLQ gets the Export Report note instead.
                If moddata.smAPPU.Substring(0, 1) <> "U" Then
                    If moddata.smAPPU <> "SLQ" Then
                        sDoc &= moddata.cmItalic & moddata.cmFont08 & "(this format for viewing reports is set and can be changed in PrintPrefs which is located on both the System Menu and Report Options screen)" & moddata.smFeed
                        sDoc &= moddata.cmItalic & moddata.cmFont08 & "(to generate or not generate a blank row following a subtotal, also see Print Prefs ""Extra pixels after a subtotal"")" & moddata.smFeed
                    Else
                        sDoc &= moddata.cmItalic & moddata.cmFont08 & "(this format is displayed when selecting Export Report on the Report Options screen)" & moddata.smFeed
                    End If
                    sDoc &= moddata.smFeed


                    sDoc &= "The text portion of a report, including its title and pertinent information referring to report contents, is displayed on the upper portion of the screen." & moddata.smFeed
                    sDoc &= moddata.smFeed
                    sDoc &= "Tip:  To view Report text on a larger screen, place cursor over text area, " & moddata.smMouseRightClick & " the mouse and select ""View this on the Help screen""." & moddata.smFeed
                    sDoc &= moddata.smFeed
                End If

                ' The F2, Escape, F4, F6 and F7 entries appear for every product. Only the option
                ' note on F6 and F7 and the edit paragraph at the end vary.
                sDoc &= moddata.cmBold & "Screen choices:" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Print Preview F2:" & moddata.smFeed
                sDoc &= "     The system will generate a Print Preview, afterwhich selected or all pages can be sent to the printer." & moddata.smFeed
                ' S61 is the Print Preview case of this same function.
                sDoc &= "     Click here for more about " & moddata.cmSplit & moddata.cmLink & "S61Print Preview" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Escape:" & moddata.smFeed
                sDoc &= "     If this report is within a series of reports, Escape will close the screen, terminate the process and return to the calling screen." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Finished  F4:" & moddata.smFeed
                sDoc &= "     Closes this screen and continues, either with the next report in a series or completion." & moddata.smFeed
                sDoc &= moddata.smFeed
                ' This line has no feed. The branch below ends it, either with the option-required
                ' note or with a bare feed. The F7 line works the same way.
                sDoc &= "Copy Selected Rows  F6  "
                ' VB's And evaluates both sides, so the Substring runs even when the option is
                ' present. The note shows only when Additional Reporting is off and the product
                ' code does not start with "U".
                If Not moddata.bmAdditionalReporting And moddata.smAPPU.Substring(0, 1) <> "U" Then
                    sDoc &= moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(Additional Reporting Option required)" & moddata.smFeed
                Else
                    sDoc &= moddata.smFeed
                End If
                sDoc &= "Column headings plus selected (highlighted) rows are copied to the Clipboard for pasting elsewhere." & moddata.smFeed
                sDoc &= "     1) To select or unselect randomly: Hold Control key down while clicking rows." & moddata.smFeed
                sDoc &= "     2) To select a range: Click a row.  Hold Shift key down.  Click another row to mark end of range." & moddata.smFeed
                sDoc &= "        To select multiple ranges, keep Control key down." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Copy All Rows  F7  "
                ' This is the same test as for F6. Keep the two conditions identical so that both
                ' entries agree about the option.
                If Not moddata.bmAdditionalReporting And moddata.smAPPU.Substring(0, 1) <> "U" Then
                    sDoc &= moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(Additional Reporting Option required)" & moddata.smFeed
                Else
                    sDoc &= moddata.smFeed
                End If
                sDoc &= "Column headings plus all rows are copied to the Clipboard for pasting elsewhere." & moddata.smFeed
                sDoc &= moddata.smFeed

                ' ModID.bmOkayToEditAReportRecord decides whether the double-click editing
                ' paragraph appears.
                If ModID.bmOkayToEditAReportRecord Then
                    sDoc &= moddata.cmBold & "Edit a record" & moddata.smFeed
                    sDoc &= "To edit a record, double click the row." & moddata.smFeed
                    sDoc &= "     Additional instructions will then be provided." & moddata.smFeed
                    sDoc &= moddata.smFeed
                End If

            ' S61 tests no flags. On a top-level call it appends after the opening text.
            Case "S61"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Report View - Print Preview Format" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Displays a report on the screen prior to sending it to a printer." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Choices:" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Page number (upper right corner):" & moddata.smFeed
                sDoc &= "     Select the desired page to view by clicking the up/down buttons in the upper right corner or the page, or enter a page number." & moddata.smFeed
                sDoc &= moddata.cmFont08 & moddata.cmItalic & "     (enter a very high page number to get to the last page)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Printer icon:" & moddata.smFeed
                sDoc &= "     Click to print." & moddata.smFeed
                sDoc &= "     The print dialogue screen will open, allowing for a page range or all pages to be printed, as well as the selection of a printer." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Caution:  Canceling a Print Preview may result in a partially completed display." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S70 tests no flags, so its red caution line is always shown.
            Case "S70"
                sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Accounting Period" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "To set or view Accounting Period information," & moddata.smFeed
                sDoc &= "   from the System Menu," & moddata.smFeed
                sDoc &= "      click File (upper left hand corner)" & moddata.smFeed
                sDoc &= "         click Set Accounting Period" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmRed & "Note:  Once the date and time periods have been properly set, they should only be changed by someone having a good understanding of how the system functions.  Or, contact us first." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S80 names the three general ledger fields through saFName 9, 10 and 11. It then
            ' appends the S85 guidance through PfunModDoc.
            Case "S80"
                sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "General Ledger Descriptions" & moddata.smFeed
                ' SD() is added directly after the heading in every Description topic from S80 to
                ' S84.
                sDoc &= SD()
                sDoc &= moddata.smFeed
                sDoc &= "A General Ledger Description is the name of the account number in fields " & moddata.saFName(9) & ", " & moddata.saFName(10) & " and " & moddata.saFName(11) & "." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Descriptions are not required by the system and may be entered at any time." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "If General Ledger descriptions exist:" & moddata.smFeed
                sDoc &= "     - Numbers can be copy/pasted into fields when creating or editing a record, thus simplifying and verifying an entry at the same time." & moddata.smFeed
                sDoc &= "     - A description will appear on the Field Editing screen." & moddata.smFeed
                sDoc &= "     - General Ledger names will appear on reports that subtotal on general ledger numbers." & moddata.smFeed
                sDoc &= moddata.smFeed
                ' S85 comes last in every Description topic. The general guidance, and the
                ' copy/paste steps it brings in, therefore always follow the topic-specific lines.
                sDoc &= PfunModDoc("S85")

            Case "S81"
                ' S81 to S83 share one layout and differ only in the field index (13, 14 or 15)
                ' used with saFName and saShortFName.
                sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & moddata.saFName(13) & " Descriptions" & moddata.smFeed
                sDoc &= SD()
                sDoc &= moddata.smFeed
                ' saShortFName comes from ModCustomer, while saFName comes from moddata. Both are
                ' indexed by the same field number, 13 here.
                sDoc &= "Alphanumeric " & moddata.saFName(13) & "s allow you to group records associated with the same " & ModCustomer.saShortFName(13) & "." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Descriptions are not required by the system and may be entered at any time." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "If " & moddata.saFName(13) & " Descriptions exist:" & moddata.smFeed
                sDoc &= "     - Codes can be copy/pasted into the " & moddata.saFName(13) & " field when creating or editing a record." & moddata.smFeed
                sDoc &= "     - A description will appear on the Field Editing screen." & moddata.smFeed
                sDoc &= "     - Descriptions will appear at " & moddata.saFName(13) & " Report subtotals." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= PfunModDoc("S85")

            Case "S82"
                sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & moddata.saFName(14) & " Descriptions" & moddata.smFeed
                sDoc &= SD()
                sDoc &= moddata.smFeed
                sDoc &= "Alphanumeric " & moddata.saFName(14) & "s allow you to group records associated with the same " & ModCustomer.saShortFName(14) & "." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Descriptions are not required by the system and may be entered at any time." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "If " & moddata.saFName(14) & " Descriptions exist:" & moddata.smFeed
                sDoc &= "     - Codes can be copy/pasted into the " & moddata.saFName(14) & " field when creating or editing a record." & moddata.smFeed
                sDoc &= "     - A description will appear on the Field Editing screen." & moddata.smFeed
                sDoc &= "     - Descriptions will appear at " & moddata.saFName(14) & " Report subtotals." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= PfunModDoc("S85")

            Case "S83"
                sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & moddata.saFName(15) & " Descriptions" & moddata.smFeed
                sDoc &= SD()
                sDoc &= moddata.smFeed
                sDoc &= "Alphanumeric " & moddata.saFName(15) & "s allow you to group records associated with the same " & ModCustomer.saShortFName(15) & "." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Descriptions are not required by the system and may be entered at any time." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "If " & moddata.saFName(15) & " Descriptions exist:" & moddata.smFeed
                sDoc &= "     - Codes can be copy/pasted into the " & moddata.saFName(15) & " field when creating or editing a record." & moddata.smFeed
                sDoc &= "     - A description will appear on the Field Editing screen." & moddata.smFeed
                sDoc &= "     - Descriptions will appear at " & moddata.saFName(15) & " Report subtotals." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= PfunModDoc("S85")

            ' Only FXQ, PPQ and DEQ produce text. For any other product a nested call returns
            ' "Documentation S not found". A top-level call returns just the opening text from the
            ' first call, because sDoc is then not empty.
            Case "S84"
                ' FXQ gets fixed Location Code wording, while PPQ and DEQ take their names from
                ' field 17. S40 also uses saFName(17), for FXQ's fifth Description file.
                Select Case moddata.smAPPU
                    Case "FXQ"

                        ' The FXQ heading is fixed text rather than a saFName entry, so renaming
                        ' field 17 does not change this topic for FXQ.
                        sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Location Code Descriptions" & moddata.smFeed
                        sDoc &= SD()
                        sDoc &= moddata.smFeed
                        sDoc &= "Alphanumeric Location Codes allow you to group records located in the same physical area, such as a branch or department." & moddata.smFeed
                        sDoc &= moddata.smFeed
                        sDoc &= "Descriptions are not required by the system and may be entered at any time." & moddata.smFeed
                        sDoc &= moddata.smFeed
                        sDoc &= "If Location Code descriptions exist:" & moddata.smFeed
                        sDoc &= "     - Codes can be copy/pasted into the Location Code field when creating or editing a record." & moddata.smFeed
                        sDoc &= "     - A description will appear on the Field Editing screen." & moddata.smFeed
                        sDoc &= "     - Descriptions will appear at Location Code Report subtotals." & moddata.smFeed
                        sDoc &= moddata.smFeed
                        sDoc &= PfunModDoc("S85")

                    Case "PPQ", "DEQ"

                        sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & moddata.saFName(17) & " Descriptions" & moddata.smFeed
                        sDoc &= SD()
                        sDoc &= moddata.smFeed
                        sDoc &= "Alphanumeric " & moddata.saFName(17) & "s allow you to group records associated with the same " & ModCustomer.saShortFName(17) & "." & moddata.smFeed
                        sDoc &= moddata.smFeed
                        sDoc &= "Descriptions are not required by the system and may be entered at any time." & moddata.smFeed
                        sDoc &= moddata.smFeed
                        sDoc &= "If " & moddata.saFName(17) & " Descriptions exist:" & moddata.smFeed
                        sDoc &= "     - Codes can be copy/pasted into the " & moddata.saFName(17) & " field when creating or editing a record." & moddata.smFeed
                        sDoc &= "     - A description will appear on the Field Editing screen." & moddata.smFeed
                        sDoc &= "     - Descriptions will appear at " & moddata.saFName(17) & " Report subtotals." & moddata.smFeed
                        sDoc &= moddata.smFeed
                        sDoc &= PfunModDoc("S85")

                End Select

            Case "S85"
                sDoc &= "Descriptions allow the subtotal portion of a report to be more meaningful because, in additional to displaying the field value which generated the subtotal, an alphanumeric description informs the viewer what the value represents.  For instance, when looking at a report subtotal for a general ledger account number, the name of the account (its description), can also appear." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "The following provide some guidance when using fields with codes and descriptions." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Numeric codes:" & moddata.smFeed
                ' Sorting as text compares characters from the left, so "7" sorts after "10"
                ' because "7" is greater than "1". Filled to "007" and "010", the text order
                ' becomes the numeric order.
                sDoc &= "In order to assure proper sorting when using numeric codes, it is best to zero fill lower valued numbers to the number of characters of the highest value." & moddata.smFeed
                sDoc &= "   Ex: Codes 7, 89, 999" & moddata.smFeed
                sDoc &= "       Enter as 007, 089 and 999" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Hyphens:" & moddata.smFeed
                sDoc &= "Field values with a hyphen(s) can retrieve multiple Descriptions, one for each value separated by a hyphen." & moddata.smFeed
                sDoc &= "A General Ledger number with a hyphen often separates a Cost Center from a base account." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "For other Descriptions, a hyphen can be used to separate a major value from a minor value.  The system will retrieve a description for each (both)." & moddata.smFeed
                sDoc &= "Example for General Ledger number:" & moddata.smFeed
                sDoc &= "     001-770058" & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "(001=cost center, 770058=base number)" & moddata.smFeed
                sDoc &= "     Description entries could be either:" & moddata.smFeed
                sDoc &= moddata.cmBold & "       1) Entire account number" & moddata.smFeed
                sDoc &= moddata.cmGreen & "     001-770058  MainOffice My58Description" & moddata.smFeed
                sDoc &= moddata.cmGreen & "     001-770059  MainOffice My59Description" & moddata.smFeed
                sDoc &= moddata.cmGreen & "     001-770060  MainOffice My60Description" & moddata.smFeed
                sDoc &= moddata.cmGreen & "     002-770058  Branch2 My58Description" & moddata.smFeed
                sDoc &= moddata.cmGreen & "     002-770059  Branch2 My59Description" & moddata.smFeed
                sDoc &= moddata.cmGreen & "     002-770060  Branch2 My60Description" & moddata.smFeed
                sDoc &= "       or" & moddata.smFeed
                sDoc &= moddata.cmBold & "       2) Cost center and base number" & moddata.smFeed
                sDoc &= moddata.cmBlue & "     001 MainOffice" & moddata.smFeed
                sDoc &= moddata.cmBlue & "     002 Branch2" & moddata.smFeed
                sDoc &= moddata.cmBlue & "     770058 My58Description" & moddata.smFeed
                sDoc &= moddata.cmBlue & "     770059 My59Description" & moddata.smFeed
                sDoc &= moddata.cmBlue & "     770060 My60Description" & moddata.smFeed
                sDoc &= "Using the second method can dramatically reduce the number of Description File entries." & moddata.smFeed
                ' The hyphen gives two lookups, 001 and 770058. This is why the five entries of
                ' the second method cover the six accounts that the first method lists one by one.
                sDoc &= "     Field value 001-770058 will display two Descriptions: 001 and, due to the hyphen, 770058:" & moddata.smFeed
                sDoc &= moddata.cmBlue & "     MainOffice My58Description" & moddata.smFeed
                sDoc &= moddata.smFeed
                ' S85 ends by appending the S86 copy/paste text through PfunModDoc, so every
                ' Description topic that pulls in S85 also gets S86.
                sDoc &= PfunModDoc("S86")

            ' S86's three numbered steps are the paste procedure that the copy paragraph points
            ' to. The topic tests no flags.
            Case "S86"
                sDoc &= moddata.cmBold & "Copy Descriptions to a spreadsheet" & moddata.smFeed
                sDoc &= "Click to copy existing Description file entries to the Clipboard." & moddata.smFeed
                sDoc &= "     Then paste to your favorite spreadsheet program to add, edit or delete." & moddata.smFeed
                sDoc &= "          (when done in the spreadsheet, use the following procedure)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.cmBold & "Paste Descriptions from a spreadsheet" & moddata.smFeed
                sDoc &= "To insert the contents of an existing spreadsheet file into a Description file:" & moddata.smFeed
                sDoc &= "     1) Verify the first two columns in your file match our data layout." & moddata.smFeed
                sDoc &= "          (additional columns are OK - they'll be ignored)." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "     2) In the spreadsheet, highlight/copy the rows and columns." & moddata.smFeed
                sDoc &= "          (spreadsheet data is copied to the Clipboard)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "     3) In this system:" & moddata.smFeed
                sDoc &= "          click Paste Descriptions from a spreadsheet." & moddata.smFeed
                sDoc &= "            Then choose whether pasted Descriptions are to replace all existing Descriptions or be added/appended to." & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S96 is long fixed release text under five "What's new with" headings. The FXQ note
            ' in the MySubtotals part is its only flag test, although saFName and modAmoType
            ' values change some of the wording.
            Case "S96"
                sDoc = moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "What's New in this current release" & moddata.smFeed
                sDoc &= moddata.cmFont08 & moddata.cmItalic & "(some enhancements are predicated upon having obtained the applicable software option)" & moddata.smFeed
                sDoc &= moddata.smFeed
                ' These four feeds separate the opening note from the first section. Each later
                ' section is set off by three feeds before its "What's new with" line.
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "What's new with" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmfont14 & moddata.cmBlue & "SCREEN DISPLAYS" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Column width retention" & moddata.smFeed
                sDoc &= "Screen displays utilizing a spreadsheet column layout now retain changes to column widths from one viewing session to the next." & moddata.smFeed
                sDoc &= "     Column width changes are automatically saved by the system upon exiting the screen." & moddata.smFeed
                sDoc &= "          If a column is reduced to zero width, its width will be restored to a minimum value during the next session to remind the viewer the column does, indeed, exist." & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Font style" & moddata.smFeed
                sDoc &= "Set your own font style for spreadsheet layout screens." & moddata.smFeed
                sDoc &= "     While on a viewing screen, click ""View"" along the top row, then ""Font:  Set display style""." & moddata.smFeed
                sDoc &= "Font size, which has been a ""View"" choice for many years, can be changed using the Font style routine or simply clicking a size on the ""View"" dropdown." & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "(font size and selection for reports sent to the printer are maintained separately by clicking the ""Print Preferences"" label on the System Menu and Report Options screen)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "A few of the screens utilizing both Font style and column width retention are the Record Listing screen, Trial Balance report, Journal Voucher and Field Editing History/Projection view." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "What's new with" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmfont14 & moddata.cmBlue & "RECORDS" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Notes" & moddata.smFeed
                sDoc &= "Maintain reminder and other important information about a record" & moddata.smFeed
                sDoc &= "     Click ""Notes"" or F2 on the Field Editing screen to open the Notes screen" & moddata.smFeed
                sDoc &= "     Notes are displayed when viewing a record and History" & moddata.smFeed
                sDoc &= "     Notes can also be included on reports" & moddata.smFeed
                sDoc &= "          On the Report Options screen, click the ""Display Notes"" box" & moddata.smFeed
                sDoc &= "          To always include Notes on reports as a default, click ""File"" along the top row and set the parameter" & moddata.smFeed
                sDoc &= "     Export Notes to Excel as a single cell or to multiple cells" & moddata.smFeed
                sDoc &= "     Import Excel records along with Notes" & moddata.smFeed
                sDoc &= "          Import Notes from a single cell or append multiple cells" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Record Listing Screen" & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "(additional labels and choices along the top row of the screen have been added)" & moddata.smFeed

                sDoc &= moddata.cmBold & "New view formats" & moddata.smFeed
                sDoc &= "Display abbreviated number of column field values (as had been) or" & moddata.smFeed
                sDoc &= "Display all column field values and/or" & moddata.smFeed
                sDoc &= "Display Notes (available for either of the above)" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Display your own columns" & moddata.smFeed
                sDoc &= "Override all of the above view formats and select your own set of field value columns and the order in which columns appear." & moddata.smFeed
                sDoc &= "     On the Record Listing screen, click ""View"" along the top row, then ""Columns: Display your own""." & moddata.smFeed
                sDoc &= "          Display any field and Notes in any column" & moddata.smFeed
                sDoc &= "          Display the same choice more than once" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Sorting" & moddata.smFeed
                sDoc &= "After selecting a sort column, sort choices are:" & moddata.smFeed
                sDoc &= "     Low value to high value" & moddata.smFeed
                sDoc &= "     High value to low value" & moddata.smFeed
                sDoc &= "     Within the values of another column" & moddata.smFeed
                sDoc &= "          Example: Sort by Debit GL with Credit GL" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Edit several" & moddata.smFeed
                sDoc &= "Select a beginning record to edit (typically after sorting the list)" & moddata.smFeed
                sDoc &= "     System then ""walks you through"" subsequent records" & moddata.smFeed
                sDoc &= "     Go forward and backward" & moddata.smFeed
                sDoc &= "     Sort the list first to ""group"" sequential records" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "AutoPaste" & moddata.smFeed
                sDoc &= "Select a field and assign a new value to that field" & moddata.smFeed
                sDoc &= "     When editing a record (and Edit several), click AutoPaste to insert new value" & moddata.smFeed
                sDoc &= "     AutoPaste one field value.  AutoPaste multiple fields." & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Trial Balance" & moddata.smFeed
                sDoc &= "Run the Trail Balance report directly from the Record Listing screen" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Copy records" & moddata.smFeed
                sDoc &= "Paste to Excel or another spreadsheet" & moddata.smFeed
                sDoc &= "     Copy abbreviated columns: ID number, Description, Date and Balance" & moddata.smFeed
                sDoc &= "     Copy all displayed columns" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "IDentification numbers" & moddata.smFeed
                sDoc &= "System will assign consecutive ID numbers or" & moddata.smFeed
                sDoc &= "ID numbers can be assigned by you" & moddata.smFeed
                sDoc &= "Change existing ID number" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Delete several" & moddata.smFeed
                sDoc &= "Select and flag or unflag multiple records for deletion at a single time" & moddata.smFeed
                sDoc &= "     (records are still not deleted until verified to do so by saving the file)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Field Editing screen" & moddata.smFeed
                sDoc &= moddata.cmBold & "Notes" & moddata.smFeed
                sDoc &= "Maintain important information for each record" & moddata.smFeed
                sDoc &= "     Put Notes in Default Record" & moddata.smFeed
                sDoc &= "     Copy Notes for a new record" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Editing" & moddata.smFeed
                sDoc &= "Edit using AutoPaste" & moddata.smFeed
                sDoc &= "     Set values for one or more fields" & moddata.smFeed
                sDoc &= "     AutoPaste those field value into selected records" & moddata.smFeed
                sDoc &= "Edit multiple records in sequential order" & moddata.smFeed
                sDoc &= "     Select ""EditSeveral"" on the Record Listing screen" & moddata.smFeed
                sDoc &= "     Edit the first record.  Clicking Finished automatically gets the next record" & moddata.smFeed
                sDoc &= "Edit a record while viewing a report by double clicking the report row" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Data insertion" & moddata.smFeed
                sDoc &= "Double click any field to select from a list field values in all records" & moddata.smFeed
                sDoc &= "     For Description fields, choose between above list or Description File entries" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "History/Projections" & moddata.smFeed
                sDoc &= "Click the above Field Editing screen icon to view:" & moddata.smFeed
                sDoc &= "     All current field values for the record" & moddata.smFeed
                sDoc &= "     Historical field changes by/for each month" & moddata.smFeed
                sDoc &= "     Historical posting amount, accumulated and balance for each month" & moddata.smFeed
                sDoc &= "     Future calculation projections through end of term" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Adjustments" & moddata.smFeed
                sDoc &= "Simplified Adjustment screen for handling partial refund, disbursement, term increase, decreasee and immediate write-off" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                ' Field 2's name comes from saFName(2). The backslash example shows four values:
                ' the first value plus the three additional subtotal values the text allows.
                sDoc &= moddata.cmBold & "Field 2, " & moddata.saFName(2) & moddata.smFeed
                sDoc &= "This field can contain three additional reporting subtotal values." & moddata.smFeed
                sDoc &= "     Separate each with a backslash (""\"")." & moddata.smFeed
                sDoc &= "          Ex:  Value1\Value2\Value3\Value4" & moddata.smFeed
                sDoc &= "     MySubtotals report will automatically place each in a uniquely named column." & moddata.smFeed
                sDoc &= "          Additionally, if a MySubtotals field value to subtotal is ""2\"", the report will group and subtotal accordingly." & moddata.smFeed
                sDoc &= "     MyReports also allows for a subtotal value of ""2\""." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Importing Records" & moddata.smFeed
                sDoc &= "When importing records from Excel or another spreadsheet, Notes can be Imported from" & moddata.smFeed
                sDoc &= "     A single column and" & moddata.smFeed
                sDoc &= "     From multiple columns (columns are appended to one another as separate Note lines)" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "What's new with" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmfont14 & moddata.cmBlue & "REPORTS" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Output selections" & moddata.smFeed
                sDoc &= "Screen and CRT output display choices have been relabeled and rearranged to make their selection an easier process." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "Trial Balance Report" & moddata.smFeed
                sDoc &= "Single line view format for records and subtotals" & moddata.smFeed
                sDoc &= "     Alternate fields and other second row values were moved up to first row" & moddata.smFeed
                sDoc &= "ID, Description and Additional Description are separate columns" & moddata.smFeed
                sDoc &= "Subtotal value, description and field name are all on the same row" & moddata.smFeed
                sDoc &= "All of the above enhance:" & moddata.smFeed
                sDoc &= "     Viewing a report" & moddata.smFeed
                sDoc &= "     Copy/pasting a report to Excel or other spreadsheet" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & moddata.cmGreen & moddata.cmFont12 & "All Reports (including Historical periods)" & moddata.smFeed
                sDoc &= moddata.cmBold & "Record editing" & moddata.smFeed
                sDoc &= "Double clicking a report row opens the Field Editing screen" & moddata.smFeed
                sDoc &= "     Edit values.  View complete history." & moddata.smFeed
                sDoc &= "     Edit, view other records" & moddata.smFeed
                sDoc &= "     When Finished editing, the report is rerun, evidencing any changes made" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Multiple month calculation options" & moddata.smFeed
                sDoc &= "When spanning multiple months (historical and projected), output options appear:" & moddata.smFeed
                sDoc &= "     1) Display a single column as the sum of all monthly " & moddata.saFName(24) & moddata.smFeed
                sDoc &= "     2) Display each month on separate rows" & moddata.smFeed
                sDoc &= "     3) Display monthly " & moddata.saFName(24) & " in multiple columns with " & moddata.saFName(25) & " and " & moddata.saFName(26) & " at end of period" & moddata.smFeed
                sDoc &= "     4) Display as above except omit subtotals (records only) and include additional reporting fields as columns, normally used when copying records for pasting elsewhere" & moddata.smFeed
                sDoc &= "     5) Allow 3 and 4 (above) to display " & moddata.saFName(25) & " and " & moddata.saFName(26) & " as multiple columns" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Notes" & moddata.smFeed
                sDoc &= "Include Notes on reports by checking a box on Report Options screen" & moddata.smFeed
                sDoc &= "Another new option allows a report to consist of only records with Notes" & moddata.smFeed
                sDoc &= "Notes are retained for and retrievable from monthly History files" & moddata.smFeed
                sDoc &= "View, print and even copy Notes along with reports for pasting elsewhere" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmFont12 & moddata.cmGreen & moddata.cmBold & "MySubtotals Report" & moddata.smFeed

                sDoc &= "Create a report ""on the fly""" & moddata.smFeed
                sDoc &= "     Generate subtotals for up to five separate field values" & moddata.smFeed
                sDoc &= "     Use filters to report all or selected records only" & moddata.smFeed
                sDoc &= "     View records and subtotals or subtotals only" & moddata.smFeed
                sDoc &= "     Select records from a monthly History File or current Master File" & moddata.smFeed
                sDoc &= "     Calculate for a prior month, current month, future month or any range of months" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "MySubtotals with subtotal field = 2\" & moddata.smFeed
                sDoc &= "     If you maintain multiple value types in Field 2, " & moddata.saFName(2) & ", that are separated by a backward slash (""\""), MySubtotals can now create a report with records grouped and subtotaled by each value." & moddata.smFeed
                sDoc &= "     To do so, enter ""2\"" as the Subtotal field." & moddata.smFeed
                sDoc &= "     These Subtotal values will also be made available for graphing." & moddata.smFeed
                ' The Disposal Through Date note in the release text applies only to FXQ.
                If moddata.smAPPU = "FXQ" Then
                    sDoc &= moddata.smFeed
                    sDoc &= "When changing the Disposal Through Date filter has been set to other than ""1/1/1901"", MySubtotals will ask whether the report should use the Trial Balance format or the Disposal Report format." & moddata.smFeed
                End If
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmFont12 & moddata.cmGreen & moddata.cmBold & "Monthly Posting" & moddata.smFeed
                sDoc &= "Added these features to the Report Options screen:" & moddata.smFeed
                sDoc &= "     Journal Voucher report and upload file format choices:" & moddata.smFeed
                sDoc &= "          Postings represent Trial Balance general ledger account subtotals" & moddata.smFeed
                sDoc &= "          Postings are created for each record, offsets are subtotals" & moddata.smFeed
                sDoc &= "          Postings are created for each record and subtotal" & moddata.smFeed
                sDoc &= "     Maintain a Monthly Posting note to remind yourself of something" & moddata.smFeed
                sDoc &= "     Reversal, to undo a general ledger posting file that was uploaded in error" & moddata.smFeed
                sDoc &= "          Reversal creates another posting file but debits are credits, credits are debits" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "What's new with" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmfont14 & moddata.cmBlue & " HISTORY AND AUDIT REPORTING" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "Audit Reporting" & moddata.smFeed
                sDoc &= "Two separate choices now appear in the Reports Listing." & moddata.smFeed
                sDoc &= "1) History Audit Report: Postings" & moddata.smFeed
                sDoc &= "     View historical posting activity to general ledger accounts" & moddata.smFeed
                sDoc &= "     Analyze a single or all general ledger accounts" & moddata.smFeed
                sDoc &= "     Select a single month or a from-through range of months" & moddata.smFeed
                sDoc &= "     Include future months to incorporate historical (actual) and projected" & moddata.smFeed
                sDoc &= "     Copy an entire fiscal year report, paste to Excel and send to your auditor" & moddata.smFeed
                sDoc &= "     Include Notes on these reports, too" & moddata.smFeed
                sDoc &= "2) History Audit Report: Changes" & moddata.smFeed
                sDoc &= "     View all editing changes that would impact general ledger reconciliation" & moddata.smFeed
                sDoc &= "     Isolate NET impact of dollar amount changes for each account" & moddata.smFeed
                sDoc &= "          Identify changes due to new records, deleted records, editing activity" & moddata.smFeed
                sDoc &= "     Request activity for all or a specific general ledger account" & moddata.smFeed
                sDoc &= "     Readily determine the cause of an out-of-balance situation" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= moddata.cmBold & "System Menu notation" & moddata.smFeed
                sDoc &= "If a History File does not exist for the previous month, a reminder message is displayed indicating Monthly Posting for last month has not yet been run." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "What's new with" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmfont14 & moddata.cmBlue & "GRAPHS" & moddata.smFeed
                sDoc &= moddata.smFeed

                sDoc &= "A new icon labeled ""Graph"" appears on many screens.  Clicking the icon opens the ""Graph Input"" screen for selecting what you want to graph and then viewing the graphed data." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "The Graph icon can be found on:" & moddata.smFeed
                sDoc &= "     System Menu - Graph records using any field values" & moddata.smFeed
                sDoc &= "     Trial Balance report - Graph general ledger account subtotal values" & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "       (except for Monthly Posting, which is a continuous process)" & moddata.smFeed
                sDoc &= "     MySubtotals - Graph one or more field subtotal values" & moddata.smFeed
                sDoc &= "          Set From and Through Calculation dates to:" & moddata.smFeed
                sDoc &= "               Graph historical " & ModCustomer.modAmoType & moddata.smFeed
                sDoc &= "               Graph future period " & ModCustomer.modAmoType & moddata.smFeed
                sDoc &= "     Quick Totals - Graph selected field subtotal values" & moddata.smFeed

                sDoc &= moddata.smFeed

            Case "S97"
                ' Demos read "How to order this software", and licensed copies read "How to order
                ' Options".
                Dim sS As String = "this software"
                If Not ModCustomer.bShortFile Then sS = "Options"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "How to order " & sS & moddata.smFeed
                ' SMenu() is also called in S21 and S98, so its text appears under each of these
                ' headings.
                sDoc &= SMenu()
                sDoc &= moddata.smFeed
                sDoc &= "From the right panel on the System Menu," & moddata.smFeed
                sDoc &= "     click How to order " & sS & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "A new screen will display descriptions and prices." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Instructions are provided as to how to copy/paste your order to an email addressed to us." & moddata.smFeed
                sDoc &= "     An order is typically processed and a system sent within 24 to 72 hours from receipt." & moddata.smFeed
                sDoc &= moddata.cmItalic & moddata.cmFont08 & "       (shipped as an email attachment or mailed on a CD-Rom)" & moddata.smFeed
                sDoc &= moddata.smFeed

            ' S98 tests no flags. SMenu() and modAmoType are its only varying parts.
            Case "S98"
                sDoc &= moddata.cmBold & moddata.cmFont12 & "Tailor Software Options" & moddata.smFeed
                sDoc &= SMenu()
                sDoc &= moddata.smFeed
                sDoc &= "Many clients find the Basic System more than adequate to maintain their records, calculate monthly " & ModCustomer.modAmoType & " and furnish posting totals summarized by general ledger.  Two clicks and their monthly processing is done!" & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "Other clients require additional capabilities, such as allocating, general ledger uploading and exporting, all of which the system can do, and then some." & moddata.smFeed
                sDoc &= "        Each additional feature is a Software Option." & moddata.smFeed
                sDoc &= moddata.smFeed
                sDoc &= "The Demo provides for one, some or all Software Options to be evaluated." & moddata.smFeed
                sDoc &= "     To view information about and/or enable an Option," & moddata.smFeed
                sDoc &= "          from the right panel on the System Menu:" & moddata.smFeed
                sDoc &= "          click Tailor Software Options." & moddata.smFeed
                sDoc &= moddata.smFeed

            Case "S99"
                ' sUpdateTarget first acts only as a flag. It is set when the program path has a
                ' parent folder, and is replaced further down with the full folder path.
                Dim sUpdateTarget As String = ""
                ' Web installs skip the path lookup, so they never show the Path and Target folder
                ' lines.
                If Not ModCustomer.bmWeb Then
                    ' The code reads bqFullFileNameOkay and sqFullFileName from ModForm directly
                    ' after this call, treating them as its results. sqFullFileName is read again
                    ' for the Path line further down, so nothing between here and there may change
                    ' it.
                    moddata.ModForm.qsubFullFileName(ModRENLAVO.smProgram)
                    If moddata.ModForm.bqFullFileNameOkay Then
                        ' Any failure while splitting the path leaves sUpdateTarget empty. The
                        ' path lines are then skipped, and the help text is still produced.
                        Try
                            Dim sVariable() As String
                            ' Split on the backslash: for "D:\A\B\prog.exe" it gives four parts
                            ' and UBound is 3, so index 2 yields "B", the folder that holds the
                            ' program.
                            sVariable = Split(moddata.ModForm.sqFullFileName, "\", -1, CompareMethod.Text)
                            ' A path with no backslash leaves sUpdateTarget empty, which also
                            ' hides the Path and Target folder lines.
                            If UBound(sVariable) > 0 Then
                                Dim iVariable As Integer
                                ' With a single backslash, as in a file at a drive root such as
                                ' "C:\prog.exe", UBound is 1 and index 0 gives "C:". That value is
                                ' not empty, so the Path and Target folder lines are still shown.
                                iVariable = UBound(sVariable) - 1
                                sUpdateTarget = sVariable(iVariable)
                            End If
                        Catch
                        End Try
                    End If
                End If

                ' Assigning drops the HS() text, so S99 always opens with the program title.
                sDoc = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen
                ' The year range ends at smYear, so it moves with the program's current year value
                ' rather than a fixed year.
                sDoc &= "Thrifty System  " & moddata.cmSplit & Chr(169) & " 1995 - " & moddata.smYear & moddata.smFeed
                sDoc &= moddata.smFeed
                ' ToLongDateString uses the current culture, so the wording of this date follows
                ' the Windows regional settings. The expiry dates further down behave the same
                ' way.
                sDoc &= "Software Revision date: " & moddata.modGetDate(ModCustomer.smSoftwareUpdate, True).ToLongDateString & moddata.smFeed
                ' GetRuntimeDirectory returns the folder where the runtime is installed, not a
                ' version number.
                sDoc &= ".NET Framework: " & System.Runtime.InteropServices.RuntimeEnvironment.GetRuntimeDirectory.ToString & moddata.smFeed
                sDoc &= "Visual Studio Development Version 17.7.0" & moddata.smFeed
                Dim bIs64bit As Boolean = Environment.Is64BitProcess
                ' Any exception while reading the Environment values skips the bitness note, and
                ' the rest of the page is still built.
                Try
                    If Environment.Is64BitOperatingSystem Then 'this is not okay - .Is64BitProcess is employed to determine if 64 bit
                        sDoc &= "  x64"
                    End If
                    ' The OLEDB components have to match the bitness of the process, not of
                    ' Windows. A 32-bit process on 64-bit Windows therefore prints "  x64
                    ' requiring 32bit OLEDB components".
                    If Not Environment.Is64BitProcess Then
                        sDoc &= "  requiring 32bit OLEDB components"
                    Else
                        sDoc &= "  requiring 64bit OLEDB components"
                    End If
                Catch
                End Try
                sDoc &= moddata.smFeed
                sDoc &= moddata.smFeed
                ' Client code, licence description, licensee and ordered-by lines are shown only
                ' for non-demo copies.
                If Not ModCustomer.bShortFile Then
                    ' Trim makes a client code made only of spaces count as absent.
                    If Trim(moddata.smRentalClientCode) <> "" Then
                        sDoc &= moddata.cmBold & "Client code:  " & moddata.cmSplit & moddata.smRentalClientCode & moddata.smFeed
                        ' The validity and page lines are nested under the client code test.
                        ' Neither appears when the code is blank, even if its own value is set.
                        If moddata.smLicenseExpirationDate <> "" Then
                            sDoc &= "     License is valid through: " & moddata.smLicenseExpirationDate & moddata.smFeed
                        End If
                        If moddata.smRentalclientCodePage <> "" Then
                            sDoc &= "Page: " & moddata.smRentalclientCodePage & moddata.smFeed
                        End If
                        sDoc &= moddata.smFeed
                    End If

                    ' Row 0 of samCompanies supplies the company name (column 4) and the
                    ' ordered-by line (column 5), whichever company/file is selected.
                    sDoc &= ModCustomer.samCompanies(0, 4) & moddata.smFeed
                    sDoc &= ModCustomer.smLicenseDescription & moddata.smFeed

                    Dim bNetwork As Boolean = ModCustomer.bmNetworkVersion
                    sDoc &= moddata.smFeed
                    ' smLicensee is also used in S00's licensed header, but only when there is
                    ' more than one company/file. Here it appears for every non-demo copy.
                    sDoc &= "Licensed to and for use only by " & ModCustomer.smLicensee & moddata.smFeed
                    sDoc &= "Ordered by " & ModCustomer.samCompanies(0, 5) & moddata.smFeed
                    sDoc &= moddata.smFeed
                End If

                sDoc &= "Developed and supported by:" & moddata.smFeed
                sDoc &= moddata.cmBold & moddata.cmGreen & "Sample Ledger Company, Inc." & moddata.smFeed

                sDoc &= "          PO Box 100" & moddata.smFeed
                sDoc &= "          Sampletown, ST  00000-0000" & moddata.smFeed
                sDoc &= "          " & ModCustomer.smWebPage
                If ModCustomer.bmNetworkVersion Then
                    sDoc &= moddata.smFeed
                Else
                    sDoc &= moddata.smFeed
                End If
                sDoc &= "          mailto:Support@vendor.example" & moddata.smFeed
                ' The phone number and the price-page link appear only for trial demos that are
                ' not annual licences.
                If ModCustomer.bmThisIsAnAnnualLicense = False Then
                    If moddata.ModForm.qfunTrialDemo Then
                        sDoc &= "          1-800-555-0100" & moddata.smFeed
                        sDoc &= moddata.smFeed
                        If Trim(moddata.smPricePageLink) <> "" Then
                            sDoc &= "Price page link: " & moddata.smPricePageLink & moddata.smFeed
                            sDoc &= moddata.smFeed
                        End If
                    End If
                End If

                ' Non-demo copies without a renewal code get the list of changes that require
                ' contacting support.
                If Not ModCustomer.bShortFile Then
                    If ModCustomer.smRenewalCode = "" Then
                        sDoc &= "Contact us to:" & moddata.smFeed
                        sDoc &= "     Change your displayed name." & moddata.smFeed
                        sDoc &= "     Add a Company/File to the System Menu." & moddata.smFeed
                        sDoc &= "     Change a System Menu Company/File name." & moddata.smFeed
                    End If
                End If

                sDoc &= moddata.smFeed
                sDoc &= "Technical Support web page:" & moddata.smFeed
                sDoc &= "         https://www.vendor.example/techsupport.html" & moddata.smFeed
                sDoc &= "         NET Framework questions." & moddata.smFeed
                sDoc &= "         Windows 7, 8, 8.1, 10 and 11 screen resolution issues and controlling ""animation fade in"" (page flickering between screens)." & moddata.smFeed

                sDoc &= moddata.smFeed
                ' smProgram is also the name removed when the Target folder is derived below. It
                ' must match the last part of sqFullFileName for that folder to come out right.
                sDoc &= moddata.cmBold & "Executable Program: " & ModRENLAVO.smProgram & moddata.smFeed
                ' From here on, sUpdateTarget holds the folder path; being non-empty only showed
                ' that the split above found a parent folder.
                If sUpdateTarget <> "" Then
                    ' The Path line shows sqFullFileName exactly as the lookup at the top of this
                    ' case left it.
                    sDoc &= "Path: " & moddata.ModForm.sqFullFileName & moddata.smFeed
                    Dim sSearch As String = "\" & ModRENLAVO.smProgram
                    ' Removes "\" plus the program name to leave the containing folder, so
                    ' "D:\A\B\prog.exe" becomes "D:\A\B". Replace removes every occurrence of that
                    ' text, not only the last one.
                    sUpdateTarget = moddata.ModForm.sqFullFileName.Replace(sSearch, "")
                    sDoc &= moddata.smFeed
                    sDoc &= "     Target folder:  " & sUpdateTarget & moddata.smFeed
                    ' Products whose code starts with U show only the Path and Target folder
                    ' lines. The file names and the update hint are for the other products.
                    If moddata.smAPPU.Substring(0, 1) <> "U" Then
                        Select Case moddata.smAPPU
                            ' ABQ, ALQ and PDQ do not list a Master File name.
                            Case "ABQ", "ALQ", "PDQ" 'FASB, Allocating
                            Case Else
                                sDoc &= "     The Master File: " & ModCustomer.sqFileMaster & moddata.smFeed
                        End Select
                        ' The export and upload names come straight from row 0, columns 15 and 17,
                        ' as stored. S40, by contrast, shows the upload name after passing it
                        ' through qsubFullFileName.
                        If moddata.bmExport Then
                            sDoc &= "     Export File: " & ModCustomer.samCompanies(0, 15) & moddata.smFeed
                        End If
                        If moddata.bmUpload Then
                            sDoc &= "     General Ledger Upload File: " & ModCustomer.samCompanies(0, 17) & moddata.smFeed
                            sDoc &= "     Other files are also located in the Target folder." & moddata.smFeed
                        End If
                        If Not ModCustomer.bmCheapo Then
                            ' The hint about pasting updates into the Target folder is omitted for
                            ' bmCheapo.
                            sDoc &= moddata.cmItalic & "     (software updates should be pasted to the Target folder)" & moddata.smFeed
                        End If
                    End If
                    sDoc &= moddata.smFeed
                    Select Case moddata.smAPPU
                        Case "XXXX"
                            If Not ModCustomer.bmCheapo And Not ModCustomer.bmFortyNineBucks Then
                                If ModCustomer.bShortFile Then
                                    sDoc &= moddata.cmBold & "About this demo's Software Options ...." & moddata.smFeed
                                    If Not ModCustomer.bmCheapo Then
                                        sDoc &= moddata.cmItalic & moddata.cmFont08 & "     (to activate an Option, from the System Menu click: Tailor Software Options)" & moddata.smFeed
                                    End If
                                Else
                                    sDoc &= moddata.cmBold & "About the Software Options for" & moddata.smFeed
                                    sDoc &= ModCustomer.samCompanies(0, 4) & moddata.smFeed
                                End If
                            Else
                                sDoc &= moddata.smFeed
                                sDoc &= "The following features which are included in the documentation are Software Options and can be obtained for an additional charge.  If you are interested in any of them, please contact us regarding their cost." & moddata.smFeed
                            End If
                            sDoc &= moddata.smFeed
                            If Not ModCustomer.bmCheapo And Not ModCustomer.bmFortyNineBucks Then
                                sDoc &= moddata.cmBold & moddata.cmGreen & "Active Software Options:" & moddata.smFeed
                                If moddata.bmCreateHistory Then
                                    sDoc &= moddata.cmLink & "H01History/archive file creation" & moddata.smFeed
                                End If
                                If moddata.bmAdditionalReporting Then
                                    sDoc &= moddata.cmLink & "F96Additional Reporting fields" & moddata.smFeed
                                End If
                                If moddata.bmUpload Then
                                    sDoc &= moddata.cmLink & "U01General ledger Monthly Posting upload file creation" & moddata.smFeed
                                End If
                                If moddata.bmImport Then
                                    sDoc &= moddata.cmLink & "I01Spreadsheet: Import records from" & moddata.smFeed
                                End If
                                If moddata.bmExport Then
                                    sDoc &= moddata.cmLink & "E00Spreadsheet: Export records to" & moddata.smFeed
                                End If
                                If moddata.bmEditUsing Then
                                    sDoc &= moddata.cmLink & "I02Spreadsheet: Edit records using" & moddata.smFeed
                                End If
                                If moddata.bmAllocate Then
                                    sDoc &= moddata.cmLink & "A01Allocating" & moddata.smFeed
                                End If
                                If moddata.bmFutureProjections Then
                                    sDoc &= moddata.cmLink & "P01Future Projections" & moddata.smFeed
                                End If
                                sDoc &= moddata.smFeed
                                sDoc &= moddata.cmBold & moddata.cmRed & "Inactive Software Options:" & moddata.smFeed
                            End If
                            If Not moddata.bmCreateHistory Then
                                sDoc &= moddata.cmLink & "H01History/archive file creation" & moddata.smFeed
                            End If
                            If Not moddata.bmAdditionalReporting Then
                                sDoc &= moddata.cmLink & "F96Additional Reporting fields" & moddata.smFeed
                            End If
                            If Not moddata.bmUpload Then
                                sDoc &= moddata.cmLink & "U01General ledger Monthly Posting upload file creation" & moddata.smFeed
                            End If
                            If Not moddata.bmImport Then
                                sDoc &= moddata.cmLink & "I01Spreadsheet: Import records from" & moddata.smFeed
                            End If
                            If Not moddata.bmExport Then
                                sDoc &= moddata.cmLink & "E00Spreadsheet: Export records to" & moddata.smFeed
                            End If
                            If Not moddata.bmEditUsing Then
                                sDoc &= moddata.cmLink & "I02Spreadsheet: Edit records using" & moddata.smFeed
                            End If
                            If Not moddata.bmAllocate Then
                                sDoc &= moddata.cmLink & "A01Allocating" & moddata.smFeed
                            End If
                            If Not moddata.bmFutureProjections Then
                                sDoc &= moddata.cmLink & "P01Future Projections" & moddata.smFeed
                            End If
                            sDoc &= moddata.smFeed
                            sDoc &= moddata.smFeed
                    End Select
                End If

                ' The renewable licence line is shown whenever that date is stored, for demos and
                ' licensed copies alike.
                If ModCustomer.smRenewableLicenseExpirationDate <> "" Then
                    sDoc &= "Software license expires on " & moddata.modGetDate(ModCustomer.smRenewableLicenseExpirationDate, True).ToLongDateString & moddata.smFeed
                    sDoc &= moddata.smFeed
                End If

                ' Demos always show their expiry date. Licensed copies go through the renewal
                ' checks below instead.
                If ModCustomer.bShortFile Then
                    sDoc &= "Demo expires on " & moddata.modGetDate(ModCustomer.smExpirationDate, True).ToLongDateString & moddata.smFeed
                    sDoc &= moddata.smFeed
                Else
                    ' This is a text comparison, so only this exact string skips the renewal
                    ' block; the same date stored in another format would still show it. When the
                    ' string matches, the annual payment page is shown instead, if one is set.
                    If ModCustomer.smExpirationDate <> "12/31/2199" Then
                        sDoc &= moddata.smFeed
                        sDoc &= moddata.cmBold & "License renewal" & moddata.smFeed
                        sDoc &= "Software expires (will not operate) on " & moddata.modGetDate(ModCustomer.smExpirationDate, True).ToLongDateString & moddata.smFeed
                        If ModCustomer.smRenewalPricePage <> "" Then
                            sDoc &= "     License renewal page: " & ModCustomer.smRenewalPricePage & moddata.smFeed
                        End If
                        sDoc &= moddata.smFeed
                        ' Annual licences add the text from pfunAnnualLicenseRenewalMessage under
                        ' the expiry line.
                        If ModCustomer.bmThisIsAnAnnualLicense Then
                            sDoc &= ModCustomer.pfunAnnualLicenseRenewalMessage
                            sDoc &= moddata.smFeed
                        End If
                        If ModCustomer.smRenewalCode <> "" And ModCustomer.smRenewalPricePage <> "" Then
                        End If
                    ElseIf ModCustomer.smAnnualLicenseRenewalPricePage <> "" Then
                        sDoc &= "Payment page:" & moddata.smFeed
                        sDoc &= ModCustomer.smAnnualLicenseRenewalPricePage & moddata.smFeed
                    End If
                End If

                ' The import limit is printed only when it is below 9999999.
                If ModCustomer.imMaxImport < 9999999 Then
                    ' Any count below 9999999 is printed as stored, including zero or a negative
                    ' value.
                    sDoc &= "Maximum import records count: " & ModCustomer.imMaxImport & moddata.smFeed
                End If


        End Select

        ' An empty result means the code matched no case or the case added nothing. The caller
        ' then gets this fixed text instead of an empty string.
        If sDoc <> "" Then
            PfunModDocS = sDoc
        Else
            PfunModDocS = "Documentation S not found"
        End If
    End Function

End Module
