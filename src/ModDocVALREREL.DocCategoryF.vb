Partial Module ModDocVALREREL

    ''' <summary>
    ''' Returns the help section named by sNumber, such as "F10" or "F52". Larger sections are built
    ''' by calling this function again for their sub-sections. Those calls must never loop back:
    ''' F01→F02→F03, F10→F52, F30→F31→F32, F40→F52, F41→F42→F43, F45→F42→F43, and F50→F43 plus
    ''' F51→F52. A key that leads back up its own chain would recurse until the stack overflows.
    ''' </summary>
    Friend Function PfunModVALRERELDocF(ByVal sNumber As String) As String
        ' imDocLoop grows by one on every entry, nested entries included, and nothing in this
        ' function lowers it. A request for F50 therefore adds four: F50 itself, then F43, F51 and
        ' the F52 that F51 appends. F41 adds three (F41, F42, F43). F01 adds three when
        ' bmVALREREL574 is set and two otherwise, because F02 calls F03 only on that branch.
        imDocLoop += 1
        ' The caller's value is captured before the flag is forced, and it is written back once
        ' the Select has finished. Because it is a local of this frame, a nested request cannot
        ' disturb the copy that this frame will restore.
        Dim bSaveHasMaster As Boolean = ModCustomer.bHasMasterFile
        ' The flag is held True for this call and for every nested one. Nested calls see True,
        ' save True and restore True, so only the outermost call puts back the caller's original
        ' value.
        ModCustomer.bHasMasterFile = True
        ' OutStr stays empty only when sNumber matches no Case, and the test after the Select
        ' relies on that to choose between the built text and the not-found message. Cases that
        ' open with a plain assignment overwrite this initial value. The others append to it,
        ' which gives the same result because nothing has been added yet in this frame.
        Dim OutStr As String = ""
        ' Each Case builds one section by concatenation. A section that includes another calls
        ' this function again and appends the returned string, so the nested text lands exactly
        ' where the call sits in the sequence, and its own formatting and trailing feeds come with
        ' it.
        Select Case sNumber
            ' F01 heads the F01, F02, F03 chain. It adds only a leading smFeed, the heading and
            ' one more smFeed. Everything after that comes from F02 and, on the bmVALREREL574
            ' branch, from F03 through F02.
            Case "F01"
                ' F01 opens with smFeed before its heading, as do F72, F73 and F74. The other
                ' headed sections begin their first line directly with cmBold.
                OutStr = smFeed
                ' This uses the same switch as F02, so the heading always matches the body that
                ' F02 produces.
                If bmVALREREL574 Then
                    OutStr = OutStr & cmBold & cmfont14 & cmGreen & "EIR Effective Interest and Constant Rates" & smFeed
                Else
                    ' In this branch the body from F02 is the IRR text, optionally followed by the
                    ' paragraphs chosen by smUSCchoice. Nothing about constant rates follows, so
                    ' the shorter heading covers all of it.
                    OutStr = OutStr & cmBold & cmfont14 & cmGreen & "EIR Effective Interest Rate" & smFeed
                End If
                ' This smFeed separates the heading from the body, since the first line F02
                ' produces has no leading feed of its own on either branch.
                OutStr = OutStr & smFeed
                ' F02 supplies the whole body of F01 after the heading.
                OutStr = OutStr & PfunModVALRERELDocF("F02")
            ' F02 can also be requested without F01's heading. Its text is the same either way,
            ' because it depends only on bmVALREREL574, smUSCchoice, sDebt, the F03 text and the
            ' markers, not on which frame asked for it.
            Case "F02"
                ' bmVALREREL574 chooses the constant-rate wording and pulls in F03. Otherwise the IRR
                ' text and the smUSCchoice paragraphs are used, and F03 is not included.
                If bmVALREREL574 Then
                    ' Only the label line carries cmBold. The explanatory lines after it are plain
                    ' strings ending in smFeed, and the same pattern is used for the Constant Rate
                    ' label further down.
                    OutStr = OutStr & cmBold & "Effective interest rate:" & smFeed
                    ' sDebt is spliced in here and several more times in F03, so whatever wording
                    ' it holds appears throughout the constant-rate text. This branch never uses
                    ' the word Par, unlike the iteration text in the smUSCchoice block below.
                    OutStr = OutStr & "The system creates a series of monthly buckets containing the amount of " & sDebt & " interest earned each month using actual days at the Constan rate (see below)." & smFeed
                    ' The target described here is the debt plus premium or minus discount. For
                    ' example, a debt of 1,000,000.00 with a 20,000.00 premium means solving for
                    ' the rate whose monthly earnings amortize a starting value of 1,020,000.00
                    ' over the term.
                    OutStr = OutStr & "It then ""iterates"" through the monthly earning buckets, solving for a rate which will satisfy (" & sDebt & " + Premium) or (" & sDebt & " - Discount) over the same term, a somewhat time consuming process capable of producing an exact result." & smFeed
                    ' This blank line separates the effective-rate paragraph from the Constant
                    ' Rate label and the text appended from F03.
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & cmBold & "Constant Rate:" & smFeed
                    ' The whole F03 text is appended after the label, including its recognition
                    ' paragraph and closing smFeed. On this branch F02 therefore ends with
                    ' whatever F03 ends with, and nothing from the smUSCchoice block is ever
                    ' added.
                    OutStr = OutStr & PfunModVALRERELDocF("F03")
                Else
                    ' OutStr is still empty in this frame, so assigning here instead of appending
                    ' loses nothing. That stops being true if text is ever added above the If.
                    OutStr = "Calculated Using an Internal Rate Of Return (IRR) formula.  If the beginning And ending months encompass all days In the month, this IRR should come close To Or match the result Of Excel's IRR formula.  Otherwise, Excel's result will normally be lower because Excel considers each interest amount to represent a full month whereas this system adjusts the exponentiation factor for partial month earnings accordingly." & smFeed
                    ' The leading five spaces mark this as a continuation paragraph, the
                    ' indentation convention used for follow-on lines throughout these sections.
                    OutStr = OutStr & "     Payments and Effective Interest Rate are established on the basis of monthly earned income (accrual basis), calculated by the system, as opposed to cash flow.  Carrying Amount Book Value is also adjusted monthly, thus providing a more level amortization of the deferral amount." & smFeed
                    ' For an smUSCchoice value outside the list below, this blank line is the last
                    ' thing F02 returns on this branch.
                    OutStr = OutStr & smFeed
                    ' Only these smUSCchoice values get the iteration and yield paragraphs. For
                    ' any other value, the F02 text ends after the two IRR paragraphs.
                    Select Case smUSCchoice
                        ' Thirteen values are listed, and each is matched as a whole string. A
                        ' value such as "05" or " 5" does not qualify and gets only the two IRR
                        ' paragraphs.
                        Case "5", "55", "56", "13", "40", "54", "44", "70", "170", "270", "71", "171", "271"
                            ' This paragraph describes the same bucket-then-iterate approach as
                            ' the bmVALREREL574 branch, but it states it in terms of Par and the
                            ' earnings rate rather than sDebt.
                            OutStr = OutStr & "The system first creates a series of monthly buckets containing the amount of interest earned each month using actual days at the earnings rate." & smFeed
                            OutStr = OutStr & "     It then ""iterates"" through the sum of monthly earnings, solving for a rate which will satisfy (Par + Premium) or (Par - Discount) over the same term, a process which can be somewhat time consuming but capable of producing an exact result." & smFeed
                            ' smUSCchoice is read a second time here rather than saved. Nothing
                            ' between the two tests changes it, so both Selects see the same
                            ' value.
                            Select Case smUSCchoice
                                ' This Select is nested inside the outer list, so the
                                ' convertible-rate note appears only for "54" and "44". A value
                                ' added here but not to the outer Case would never be reached.
                                Case "54", "44"
                                    ' This describes the same blended-rate arithmetic as F03. For
                                    ' example, 50,000.00 of interest over 730 days on a 365 basis
                                    ' and a 1,000,000.00 principal gives 50,000 / 730 × 365 /
                                    ' 1,000,000 = 2.5%.
                                    OutStr = OutStr & "     Note:  When a Convertible or other new rate is involved, the ""interest earned each month"" in the above section is replaced with a constant earnings or blended rate, calculated by adding all interest to be received (taking any rate change into account).  This sum is then divided by the number of days in the term, then annualized on the 360 or 365 day basis, then divided by Par to derive an annualized constant or blended rate.  When using a 366 day basis and the amortization period spans non leap years (i.e. 365 day years), the system utilizes a proportional method to determine the closest constant rate that can be obtained when the basis changes from year to year and partial years are involved." & smFeed
                            End Select
                            ' Every listed value reaches this smFeed, whether or not the
                            ' convertible note was added, so the spacing before the final-month
                            ' paragraph is the same in both cases.
                            OutStr = OutStr & smFeed
                            ' The final-month caution is shown for all thirteen listed values, not
                            ' only for "54" and "44".
                            OutStr = OutStr & "Small deferral amounts over a long period of time and large deferral amounts over a short period of time can cause recognition during a final month to be somewhat out of proportion with respect to prior month recognition." & smFeed
                            OutStr = OutStr & smFeed
                            ' The yield comparison closes the listed-value block. All of it sits
                            ' inside the outer Case, so values outside the list never see it.
                            OutStr = OutStr & cmBold & "Yield vs. Effective interest rate" & smFeed
                            OutStr = OutStr & "Yield is typically calculated taking interest payment frequency into account." & smFeed
                            OutStr = OutStr & "Our software was written for those who require monthly recognition.  Therefore, interest is calculated monthly, as an accrual, disregarding the frequency at which interest is actually paid." & smFeed
                            ' The twelve-periods setting suggested here matches the monthly
                            ' accrual described above. For example, a 6% nominal yield with
                            ' monthly periods corresponds to a 0.5% monthly rate, the same
                            ' per-month basis the effective rate uses.
                            OutStr = OutStr & "     If you have a bond calculator, run a Yield calculation using an interest payment of 12 periods per year.  The result will more closely correspond to the Effective interest rate." & smFeed
                            ' This closing blank line is where F02 ends for the thirteen listed
                            ' values. F01, when it is the caller, appends nothing after it.
                            OutStr = OutStr & smFeed
                    End Select
                End If
            ' F03 has no heading of its own. Requested directly, it starts with the KNOWN and
            ' UNKNOWN definition. Reached through F02, it follows the Constant Rate label.
            Case "F03"
                ' OutStr is empty in this frame, so this first append produces the same string an
                ' assignment would.
                OutStr = OutStr & "In the following, KNOWN refers to changes which were known when the " & sDebt & " was incurred, whereas UNKNOWN is a change that might happen at an unknown future date." & smFeed
                OutStr = OutStr & "     Costs are premiums." & smFeed
                ' By this rule, a 5% debt with no scheduled rate changes or reductions shows a
                ' constant rate of exactly 5%, and the blended calculation described next is not
                ' needed.
                OutStr = OutStr & "If there are no ""KNOWN"" Rate Changes or Reductions to " & sDebt & " the Constant Rate will equal the Interest Rate." & smFeed
                OutStr = OutStr & "If ""KNOWN"" Rate Changes or Reductions exist, the system calculates a Constant Rate similar to a $Dollar Weighted:" & smFeed
                OutStr = OutStr & "     It first determines the Sum of total interest to be earned taking ""KNOWN"" Rate Changes and Reductions into account." & smFeed
                ' Worked number for this rule: 50,000.00 total interest over a 730-day term,
                ' annualized on 365 days and divided by an original 1,000,000.00, gives 2.5%.
                OutStr = OutStr & "     Sum is divided by the number of days in the term utilizing a 360 or 365 day basis, then divided by original " & sDebt & " to derive an annualized rate over the Term.  When using a 366 day basis and the amortization period spans non leap years (i.e. 365 day years), the system utilizes a proportional method to determine the closest constant rate that can be obtained when the basis changes from year to year and partial years are involved." & smFeed
                ' For an unknown change, the calculation restarts from the change date over the
                ' remaining term. For example, a change in month 13 of a 60-month term reruns the
                ' blend over months 13 through 60 only.
                OutStr = OutStr & "If ""UNKNOWN"" Rate Changes or Reductions occur, the system repeats the above over the remaining Term starting as of the ""UNKNOWN"" change date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "GAAP" & smFeed
                ' Worked number for this rule: 1,000,000.00 at a 5% constant rate earns 50,000.00
                ' a year, and a carrying value of 1,020,000.00 at a 4.5% effective rate earns
                ' 45,900.00. The difference is 4,100.00 a year, roughly 341.67 a month.
                OutStr = OutStr & "GAAP recognition is the monthly difference between interest on Debt at the Constant Rate and interest on Net Present Value at the Effective rate." & smFeed
                ' Net present value moves every month. With a 20,000.00 premium, recognizing
                ' 300.00 in a month lowers it from 1,020,000.00 to 1,019,700.00, and the next
                ' month's effective interest is taken on that lower figure.
                OutStr = OutStr & "Net Present Value = " & sDebt & " + Premium or " & sDebt & " - Discount and changes each month based on premium or discount recognition." & smFeed
                ' The trailing blank line gives the Constant Rate block its closing space, since
                ' F02 appends nothing after this call.
                OutStr = OutStr & smFeed
            ' No other case appends F05, so this text appears only when F05 is requested by its
            ' own key.
            Case "F05"
                ' The section starts by assignment, discarding the empty initial value. It has
                ' bold labels but no cmfont14 or cmGreen heading, unlike the headed sections such
                ' as F20.
                OutStr = cmBold & "Add a record" & smFeed
                OutStr = OutStr & "Records can be added to a worksheet at any time." & smFeed
                OutStr = OutStr & "Amortization will be calculated based on their column values just as if they had been present all along." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Delete a record" & smFeed
                OutStr = OutStr & "Records can be deleted from the worksheet at any time." & smFeed
                OutStr = OutStr & smFeed
            ' F06 keeps its own copy of the formatting and "In General" paragraphs instead of
            ' calling F42/F43, so wording changes have to be made in both places. The copies
            ' already differ: only F43 has the rule about the first word of a header.
            Case "F06"
                ' No other case appends F06 either. Its output is this text plus, depending on
                ' smUSCchoice and bmVALREREL53IsActive, sections A11 and A30 from the companion
                ' function.
                OutStr = cmBold & "Worsheet info and formatting" & smFeed
                OutStr = OutStr & "Cell formats with respect to Number and Date display should remain consistent with the provided template, particularly Percent% columns." & smFeed
                OutStr = OutStr & "     Column width and height along with cell colors, fonts and other settings may be set to desired preferences.  The system is concerned with cell values only." & smFeed
                OutStr = OutStr & smFeed
                ' This heading paragraph also differs from F42's copy. Here the advice is to leave
                ' row 1 headings unchanged, while F42 says headings are used on reports and kept
                ' in rows 1 and 2 at New Year.
                OutStr = OutStr & "Column headings on row 1 can be edited to suit your operation but we recommend leaving them as they are in order to coincide with documentation and screen messages." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Insert rows, delete rows, move rows as desired.  The system pays no attention to the existence of or the order of records from one paste session to the next." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell comments can be inserted anywhere.  Comments that came with the template can be edited." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "In General" & smFeed
                ' This matches item 1 of F43 except for its ending. This copy mentions monetary
                ' totals on any row, while F43 says column totals elsewhere.
                OutStr = OutStr & "1)  If column C cell value is blank, the row will not be treated as a record, meaning that other columns will not be tested for proper values.  This allows subheadings to exist in column A and monetary column totals on any row (so long as Column C is blank)." & smFeed
                OutStr = OutStr & smFeed
                ' F06 numbers three items and F43 numbers four, because the header-word rule is
                ' not in this copy. Items 2 and 3 here correspond to items 3 and 4 there.
                OutStr = OutStr & "2)  Do not ""close"" any columns.  Excel doesn't copy a closed column, thus errors will be generated during the paste process because the system won't find expected values within expected columns.  Freezing panes does not seem to cause this same problem so should be okay." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "3)  When pasting cell data values from one worksheet to an import worksheet, it is recommended that pure data values only be copied.  Try to avoid data derived from cell formulas, particularly those referencing another worksheet or file.  When pasting, select Excel ""Edit, Paste special, Values only""." & smFeed
                OutStr = OutStr & smFeed
                ' The companion sections come after the three numbered items, A11 before A30, so
                ' their order is fixed when both apply.
                Select Case smUSCchoice
                    ' Only these smUSCchoice values add section A11 from PfunModVALRERELDocA.
                    Case "44", "48", "49", "54"
                        ' PfunModVALRERELDocA runs while ModCustomer.bHasMasterFile is still
                        ' forced to True, because the restore happens only after this Select ends.
                        OutStr = OutStr & PfunModVALRERELDocA("A11")
                End Select
                ' Section A30 is added unless bmVALREREL53IsActive is set.
                If Not bmVALREREL53IsActive Then OutStr = OutStr & PfunModVALRERELDocA("A30")
            ' F10 is requested only by its own key. It describes the whole column layout from A
            ' through BY, then ends by appending F52 for column BZ.
            Case "F10"
                OutStr = cmBold & cmfont14 & cmGreen & "Overview" & smFeed
                OutStr = OutStr & smFeed
                ' This paragraph opens the body of the overview. Everything from here down to the
                ' Monthly Operation list is fixed text, except for the three saFName lookups in
                ' the month-one column descriptions.
                OutStr = OutStr & "This software is intended to automate monthly recognition of deferred income, expense, premiums and discounts utilizing the FASB 91 Effective Interest method." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "The software will:" & smFeed
                OutStr = OutStr & "     Accept data from an Excel worksheet or file using copy/paste" & smFeed
                OutStr = OutStr & "     Calculate an EIR Effective Interest Rate" & smFeed
                OutStr = OutStr & "     Determine monthly recognition" & smFeed
                OutStr = OutStr & "     Provide a complete set of account reports" & smFeed
                OutStr = OutStr & "     Initialize data for pasting to Excel" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "The software requires Excel columns to adhere to a specific layout and comes with an Excel template." & smFeed
                OutStr = OutStr & "     The template consists of formatted columns and cell comments in Row 1 defining the expected column values." & smFeed
                OutStr = OutStr & "     The first two rows consist of Header data." & smFeed
                ' By this line, a multi-word header is mostly shown by its first word on reports.
                ' A header of "Interest Rate" would appear as "Interest", which is the same rule
                ' that F43 item 2 states.
                OutStr = OutStr & "          The software will utilize worksheet header values and incorporate them within applicable reports and other displays.  Most will consist of the first word when a header consists of multiple words." & smFeed
                OutStr = OutStr & "     Subsequent rows consist of data records or, if occupying the first few columns only, interim header or other user required text." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Excel worksheet" & smFeed
                OutStr = OutStr & "Data for up to one fiscal or calendar year can be maintained in a single worksheet (or file)." & smFeed
                ' The twelve months here match the column groups listed below: R through V for
                ' month one, W through AA for month two, and ten more groups of five, twelve
                ' groups in all.
                OutStr = OutStr & "     When 12 months have elapsed, the software has a ""New Year"" function which will copy original data values along with new beginning of year values plus the next 12 months worth of column headers to a new worksheet." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Excel columns" & smFeed
                OutStr = OutStr & "The template contains specific column value definitions." & smFeed
                OutStr = OutStr & "    The following is an overview of how each set of columns functions" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Columns A through G" & smFeed
                OutStr = OutStr & "     ORIGINAL information for each record." & smFeed
                OutStr = OutStr & "     These values should never change." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Columns H through I" & smFeed
                OutStr = OutStr & "     General ledger information." & smFeed
                OutStr = OutStr & "     These values may and can be changed at any time." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Columns J through Q" & smFeed
                ' Eight is the count of J, K, L, M, N, O, P and Q inclusive. F51 describes each of
                ' them separately.
                OutStr = OutStr & "     These 8 columns serve two purposes:" & smFeed
                OutStr = OutStr & "     Initially, they may contain conversion values in order to preserve existing deferral balances and other changes from original values that have occurred." & smFeed
                OutStr = OutStr & "     Then, on an on-going basis, the software will initialize these column values during the ""New Year"" function in order to establish a beginning of year status." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Columns R through V" & smFeed
                ' R, S, T, U and V are five columns. The same five-column pattern repeats for
                ' every later month, so one description covers all twelve groups.
                OutStr = OutStr & "     These 5 columns are dedicated to the FIRST month of the worksheet year." & smFeed
                OutStr = OutStr & "     They contain changes which may occur during the first month." & smFeed
                ' These saFName indexes must match the ones used in F51. Index 1 names the rate in
                ' columns E and R, 22 the maturity in D and S, and 2 the amount in B and V.
                OutStr = OutStr & "     R = a new " & saFName(1) & "." & smFeed
                OutStr = OutStr & "     S = a new " & saFName(22) & "." & smFeed
                OutStr = OutStr & "     T = a new fee as income or, if negative, a new expense." & smFeed
                ' U holds the day the R, S, T or V change takes effect. F51 gives the fuller rule,
                ' including the error above 31 and the clamp to the month's last day.
                OutStr = OutStr & "     U = a day of the month when the change ro R, S, T or V occurred." & smFeed
                ' A blank day is treated as the 1st, so a change entered with no day applies for
                ' the whole month. This matches the column U rule spelled out in F51.
                OutStr = OutStr & "         If blank, the software inserts ""1"", for the 1st." & smFeed
                OutStr = OutStr & "     V = a paydown to " & saFName(2) & " or, if negative, an increase." & smFeed
                OutStr = OutStr & smFeed
                ' W through AA is again five columns, W, X, Y, Z and AA, in the same order as R
                ' through V.
                OutStr = OutStr & "Columns W through AA" & smFeed
                OutStr = OutStr & "     These 5 columns are dedicated to the SECOND month of the worksheet year." & smFeed
                OutStr = OutStr & "     They contain changes which may occur during the second month." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Columns AB through BY" & smFeed
                ' Ten groups of five make fifty columns, running from AB to BY. AB is column 28
                ' and BY is column 77, and 77 − 28 + 1 = 50.
                OutStr = OutStr & "10 more sets of 5 columns, where each group of 5 columns are dedicated to months 3 through 12 of the worksheet year." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Monthly Operation" & smFeed
                OutStr = OutStr & "     1. A Calendar Month is selected to determine the month for which deferral recognition calculation is to be performed." & smFeed
                OutStr = OutStr & "     2. All worksheet columns and rows are copied from Excel and pasted to the software." & smFeed
                OutStr = OutStr & "     3. The software:" & smFeed
                OutStr = OutStr & "          Calculates an EIR Effective Interest Rate for each record." & smFeed
                ' The scan reads monthly groups up to the calendar month. With the calendar on
                ' month three, groups R–V, W–AA and AB–AF are read, and later groups are not.
                OutStr = OutStr & "          Scans monthly columns R through V and subsequent groups of monthly columns through the calendar date month to determine what changes have occurred." & smFeed
                OutStr = OutStr & "          Recalculates an EIR when necessary." & smFeed
                OutStr = OutStr & "          Calculates the amount of deferral to be recognized." & smFeed
                OutStr = OutStr & "          Prepares accounting reports." & smFeed
                ' This blank line is the only separation before the appended F52 text, which
                ' starts with its own bold Column BZ label.
                OutStr = OutStr & smFeed
                ' The overview ends with the Delay Start (column BZ) text from F52.
                OutStr = OutStr & PfunModVALRERELDocF("F52")
            ' F20 calls nothing and reads no flag or shared value other than the markers and
            ' smFeed, so its text never varies.
            Case "F20"
                OutStr = cmBold & cmfont14 & cmGreen & "Graphs" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Record values can be viewed in graph format." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Following a successful paste of one or more records, the Graph icon will appear along the top row of the screen." & smFeed
                OutStr = OutStr & "     Click the icon to open the Graph Input screen." & smFeed
                OutStr = OutStr & "          The Graph Input screen allows you to establish the exact data to be graphed." & smFeed
                OutStr = OutStr & smFeed
            ' F30 adds a heading and an italic note, then hands the rest to F31, which in turn
            ' appends F32.
            Case "F30"
                OutStr = cmBold & cmfont14 & cmGreen & "New Year" & smFeed
                ' F30 adds only the heading and the italic note. F31 can be requested on its own
                ' to show the procedure without them.
                OutStr = OutStr & cmItalic & cmFont08 & "(the following is displayed upon clicking the New Year icom)" & smFeed
                OutStr = OutStr & smFeed
                ' F31 starts with an assignment in its own frame, so it cannot wipe out F30's
                ' heading. That heading is kept in this frame and joined to the returned text
                ' here.
                OutStr = OutStr & PfunModVALRERELDocF("F31")
            ' F31 derives an old and a new file name from the year in smDate and uses both
            ' throughout the numbered steps. It always ends by appending F32.
            Case "F31"
                ' The characters from index 6 onward are taken as the year. With "12/31/2011" the
                ' old name is FASB2011. Substring throws when smDate is shorter than 6 characters.
                Dim sOldFilename As String = "FASB" & smDate.Substring(6)
                ' CDbl throws when that tail is empty or not numeric, for example when smDate is
                ' exactly 6 characters long.
                Dim dNum As Double = CDbl(smDate.Substring(6))
                ' Adding one is plain arithmetic on the parsed number, so a tail of "99" becomes
                ' 100 and prints as FASB100 rather than wrapping to FASB00.
                dNum += 1 '(converts 2011 value to 2012)
                ' "###0" prints the whole number with no grouping and no decimals, so 2012 gives
                ' "FASB2012" rather than "FASB2,012" or "FASB2012.00".
                Dim sNewFileName As String = "FASB" & Format(dNum, "###0")
                ' This assignment loses nothing, because OutStr is empty in this frame.
                OutStr = "Use this procedure to initialize an Excel file for a new year." & smFeed
                OutStr = OutStr & cmItalic & cmFont08 & "(while intended for annual use, this procedure can be performed as frequently as quarterly and even monthly)" & smFeed
                OutStr = OutStr & smFeed
                ' Both names appear exactly as built. With smDate of "12/31/2011" the reader sees
                ' FASB2011 here and FASB2012 on the next line.
                OutStr = OutStr & "For this discussion, assume the name of your existing file is " & sOldFilename & smFeed
                OutStr = OutStr & "Now you need to initialize a new file for next year, perhaps named " & sNewFileName & smFeed
                OutStr = OutStr & smFeed
                ' The warning label adds cmRed to cmBold. It is the only red marker in this
                ' function, and it sits before the first step.
                OutStr = OutStr & cmBold & cmRed & "PRIOR TO CONTINUING" & smFeed
                OutStr = OutStr & "     Be certain a copy of " & sOldFilename & " has been saved in a separate, permanent location for future reference." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "After making certain a copy of " & sOldFilename & " has been saved elsewhere:" & smFeed
                OutStr = OutStr & "     1)  Verify this software contains all records (meaning you have pasted " & sOldFilename & " data to this software)." & smFeed
                OutStr = OutStr & "     2)  Verify the calendar date in this software is set to the final month of your fiscal year (or other ending period)." & smFeed
                OutStr = OutStr & "     3)  In Excel, verify file " & sOldFilename & " is still open.  If so," & smFeed
                ' Step 4 is indented further because it continues step 3's "If so". The Save As
                ' name it gives is the sNewFileName computed above.
                OutStr = OutStr & "     4)       do an Excel File ""Save as"", naming the new file " & sNewFileName & " " & smFeed
                OutStr = OutStr & "     5)  Verify Excel is then displaying " & sNewFileName & smFeed
                ' This parenthetical under step 5 carries cmSplit ahead of the other markers. It
                ' has no step number, so the steps still run 1 to 8.
                OutStr = OutStr & "         " & cmSplit & cmFont08 & cmItalic & "(if uncertain, close Excel, reopen Excel and open file " & sNewFileName & ")" & smFeed
                OutStr = OutStr & "     6)  Click ""Yes"" to proceed." & smFeed
                OutStr = OutStr & "     7)  Click cell A1 in Excel " & sNewFileName & smFeed
                OutStr = OutStr & "     8)  Click Excel Paste icon to overwrite existing data with New Year data." & smFeed
                OutStr = OutStr & smFeed
                ' This paragraph refers back to steps 3 and 4 by number, so renumbering the steps
                ' above means editing this sentence as well.
                OutStr = OutStr & "Basically, steps 3 and 4 are to maintain existing worksheet column and row formats plus comments within a blank worksheet prior to copy/pasting cell data values.  Copy/paste includes cell data only, not formats or, if they've been added, formulas." & smFeed
                OutStr = OutStr & cmItalic & cmFont08 & "(if unsure what to expect, continue the procedure and paste to cell A1 in a temporary worksheet)" & smFeed
                OutStr = OutStr & smFeed
                ' The F32 note follows the procedure here and can also be requested alone.
                OutStr = OutStr & PfunModVALRERELDocF("F32")
            ' F32 is a short note with a bold label but no heading size or color. F31 appends it,
            ' and it can also be requested alone.
            Case "F32"
                OutStr = cmBold & "NOTE:" & smFeed
                OutStr = OutStr & "The system does not maintain any information within the software with respect to recognition that occurred in the past." & smFeed
                ' Because no recognition history is kept, everything before the new Start date is
                ' rebuilt from columns A through Q on each paste. Changing those values therefore
                ' changes the derived history.
                OutStr = OutStr & "All deferral recognition and other activity prior to the new Start date that will appear in cell A2 after pasting will be derived solely from Original and Current values being pasted to columns A through Q." & smFeed
                OutStr = OutStr & smFeed
            ' F40 builds the conversion instructions around the year taken from smDate, which it
            ' reads three times with Substring(6), and it closes with F52.
            Case "F40"
                OutStr = cmBold & cmfont14 & cmGreen & "Convert existing records" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Existing records can be converted to the worksheet template at any time." & smFeed
                OutStr = OutStr & "     Row 1 cells contain comments regarding data types and how columns interact with one another when pasted to the software." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Start date" & smFeed
                ' This takes the same smDate.Substring(6) year as F31, so it throws in the same
                ' way on a short smDate. The cell example reads StartFeb followed by that year.
                OutStr = OutStr & "If records are ""as of"" the end of January, " & smDate.Substring(6) & "," & smFeed
                ' With smDate of "12/31/2011" this prints StartFeb2011, the Startmmmyyyy form that
                ' F45 describes. The month is fixed text, and only the year varies.
                OutStr = OutStr & "     Set cell A2 in the Excel template = StartFeb" & smDate.Substring(6) & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Columns A through I" & smFeed
                OutStr = OutStr & "Enter or paste appropriate data to columns A thru I" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Columns J through Q." & smFeed
                ' Leaving J through Q blank lets the system compute everything from column C up to
                ' the A2 date. Filling M is the alternative that keeps an existing carrying
                ' balance instead.
                OutStr = OutStr & "To have the system calculate deferral recognition and carrying balance book values from column C date to cell A2 Start date, leave columns J thru Q blank." & smFeed
                OutStr = OutStr & "or" & smFeed
                ' The fallback from J to B stated here matches the column J rule in F51, where a
                ' blank J is set to column B's original value.
                OutStr = OutStr & "To preserve carrying balance book value, enter it in column M and, if applicable, a column J balance (if J is blank, column B is used)" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If other changes have occurred, enter current values columns J and L." & smFeed
                OutStr = OutStr & "     To preserve statistical information for system reporting, enter amounts in columns P, Q and R." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "To convert" & smFeed
                OutStr = OutStr & "Copy columns A thru I or A thru Q and paste to the software." & smFeed
                OutStr = OutStr & smFeed
                ' The same year as the A2 example above keeps the two lines consistent.
                OutStr = OutStr & "Be certain the calendar calculation month is set to the Start month (February, " & smDate.Substring(6) & " in this example)." & smFeed
                OutStr = OutStr & smFeed
                ' A second feed puts extra space before the green heading, so the
                ' conversion-after-start part reads as a separate section before the F52 text.
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & cmfont14 & cmGreen & "Convert an existing record AFTER cell A2 Start date" & smFeed
                ' F40 ends with F52 under the "AFTER cell A2" heading, because Delay Start is how
                ' a record is converted after the start date.
                OutStr = OutStr & PfunModVALRERELDocF("F52")
            ' F41 runs F41, then F42, then F43, so one request returns the delete text, the
            ' formatting text and the In General rules in that order.
            Case "F41"
                OutStr = cmBold & cmfont14 & cmGreen & "Delete a record" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Records may be deleted from a worksheet at any time." & smFeed
                OutStr = OutStr & "Records may be moved from any row to any row." & smFeed
                OutStr = OutStr & smFeed
                ' Two feeds separate the delete text from F42's green heading, which starts the
                ' appended text without any leading feed.
                OutStr = OutStr & smFeed
                ' F41 continues with F42, which in turn appends F43.
                OutStr = OutStr & PfunModVALRERELDocF("F42")
            ' F42 is both a section and a shared tail. F41 and F45 append it, and it always
            ' appends F43 itself.
            Case "F42"
                OutStr = cmBold & cmfont14 & cmGreen & "Worsheet formatting" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell formats with respect to Number and Date display should remain consistent with the provided template, particularly Percent% columns." & smFeed
                OutStr = OutStr & "     Column width and height along with cell colors, fonts and other settings may be set to desired preferences.  The system concerns itself with cell values only." & smFeed
                OutStr = OutStr & smFeed
                ' Unlike F06's copy, this version says headings feed reports and are kept at New
                ' Year, which ties in with item 2 of the F43 rules that follow.
                OutStr = OutStr & "Column headings on row 1 can be edited to suit your operation.  The system will utilize worksheet column headings on reports and other displays.  When initializing a New Year, the system will retain and export column headings in rows 1 and 2." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Insert rows, delete rows, move rows as desired.  The system pays no attention to the existence of or the order of records from one paste session to the next." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell comments can be inserted anywhere.  Comments that came with the template can be edited." & smFeed
                OutStr = OutStr & smFeed
                ' The smFeed just before this call leaves a blank line above F43's In General
                ' heading.
                OutStr = OutStr & PfunModVALRERELDocF("F43")
            ' F43 calls nothing, so it is where the F41, F42, F45 and F50 chains stop.
            Case "F43"
                ' This appends to an empty OutStr. When reached through F42 or F50, the caller's
                ' heading comes first.
                OutStr = OutStr & cmBold & cmBlue & "In General" & smFeed
                OutStr = OutStr & "1)  If column C cell value is blank, the row will not be treated as a record, meaning that other columns will not be tested for proper values.  This allows subheadings to exist in column A and column totals elsewhere." & smFeed
                OutStr = OutStr & smFeed
                ' For example, a header of "Net Carrying Value" would appear as "Net" on reports,
                ' which is why this rule asks for a meaningful first word.
                OutStr = OutStr & "2)  The system will use the first single word of a column header value when preparing reports and schedules.  Therefore, change column headers so they are meaningful to your operation." & smFeed
                OutStr = OutStr & smFeed
                ' A closed column is skipped by the copy, so every later column shifts left by
                ' one. The values then land under the wrong expected columns, which is the cause
                ' of the paste errors described here.
                OutStr = OutStr & "3)  Do not close any columns.  Excel doesn't copy a closed column, thus errors will be generated during the paste process because the system won't find expected values in expected columns.  Freezing panes is okay." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "4)  If pasting cell data values from one worksheet to another worksheet, it is recommended that only pure data values be copied.  Try to avoid data derived from cell formulas, particularly those referencing another worksheet or file.  Paste using ""Edit, Paste special, Values only""." & smFeed
                OutStr = OutStr & smFeed
            ' F45 combines the Start date format, the rules for adding new and existing records,
            ' and then F42 and F43 through its call to F42.
            Case "F45"
                OutStr = cmBold & cmfont14 & cmGreen & "Cell A2 Start date" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Start Date is the month and year calculations should commence." & smFeed
                OutStr = OutStr & smFeed
                ' The format is literal: "Start", a three-letter month and a four-digit year with
                ' no spaces, so January 2012 is written StartJan2012.
                OutStr = OutStr & "Format must be ""Startmmmyyyy"" where" & smFeed
                OutStr = OutStr & "     mmm = alpha month such as Jan or May or Sep" & smFeed
                ' The sample year comes from smDate, so it follows the current calculation date.
                OutStr = OutStr & "     yyyy = 4 digit year, such as " & smDate.Substring(6) & smFeed
                ' Each New Year run moves this Start date forward, so the sample year printed
                ' above follows smDate rather than any date stored in a worksheet.
                OutStr = OutStr & "The system advances the Start date appropriately during a ""New Year"" procedure when initializing a new worksheet." & smFeed
                OutStr = OutStr & "     Row 2 column headers can be generated at any time for any month on the software paste screen by clicking ""File"" on the top row." & smFeed
                OutStr = OutStr & smFeed
                ' A second green heading within the same section starts the record rules. Its bold
                ' subheadings separate the NEW case, with column C on or after the Start date,
                ' from the EXISTING case, with column C before it.
                OutStr = OutStr & cmBold & cmfont14 & cmGreen & "ADD RECORDS" & smFeed
                OutStr = OutStr & cmBold & "NEW Record" & smFeed
                OutStr = OutStr & "Column C date equal to or later than the Start date:" & smFeed
                OutStr = OutStr & "Add or insert new records at any time.  Calculations will begin on the date in column C.  Columns J through Q should be blank." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "EXISTING Record" & smFeed
                OutStr = OutStr & "Column C date earlier than the Start date:" & smFeed
                OutStr = OutStr & "     1) Deferral recognition and Carrying balance to the Start date will be calculated by the system if columns J through Q are blank." & smFeed
                ' Option 2 connects to column BZ. A conversion as of a month after the Start date
                ' needs both the balances and a Delay Start count, as the F52 text appended at the
                ' end of F51 explains.
                OutStr = OutStr & "     2) Preserve existing Start date balances by entering a Carrying balance in column M and, if applicable, a column J balance.  To preserve conversion balances as of a month that is AFTER the Start date, enter column M (and J) balance and also enter a Delay Start number of months in column BZ." & smFeed
                OutStr = OutStr & smFeed
                ' Two feeds separate the record rules from F42's green heading.
                OutStr = OutStr & smFeed
                ' F45 ends with the shared formatting text from F42, and F43 follows through F42.
                OutStr = OutStr & PfunModVALRERELDocF("F42")
            ' F50 produces its heading, then the F43 rules, two blank lines, then F51 and the F52
            ' that F51 appends.
            Case "F50"
                OutStr = cmBold & cmfont14 & cmGreen & "Row and Column Record Values" & smFeed
                OutStr = OutStr & smFeed
                ' The general rules from F43 come before the per-column text from F51.
                OutStr = OutStr & PfunModVALRERELDocF("F43")
                OutStr = OutStr & smFeed
                ' These feeds separate F43's last rule from F51's Column A label, on top of the
                ' smFeed that F43 already ends with.
                OutStr = OutStr & smFeed
                ' F51 ends by appending F52, so F50 covers every column from A through BZ.
                OutStr = OutStr & PfunModVALRERELDocF("F51")
            ' F51 gives each column from A to V a bold label, a title, and its rules. Columns U
            ' and V switch on bmOmnibusPaydownsAreBalances, and the section ends with F52.
            Case "F51"
                OutStr = cmBold & "Column A" & smFeed
                ' The saFName indexes in this section are 30, 2, 3, 22, 1, 27, 9, 10, 31, 33 and
                ' 34 for columns A, B, C, D, E, F, H, I, J, L and M. G, K, N, P and Q use fixed
                ' titles, and O, R, S and V build theirs from index 1, 22 or 2.
                OutStr = OutStr & saFName(30) & smFeed
                OutStr = OutStr & "Any type of alpha/numeric record identifier." & smFeed
                OutStr = OutStr & "If blank, the system will assign Row number as the identifier." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column B" & smFeed
                OutStr = OutStr & saFName(2) & smFeed
                OutStr = OutStr & "Dollar value of the investment at the time of purchase." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Must be a positive number." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Subsequent columns can decrease and increase this amount." & smFeed
                OutStr = OutStr & smFeed
                ' Worked number: 1,000,000.00 in B with paydowns totalling 1,000,000.00 brings the
                ' balance to 0.00. At that point any deferral balance left is recognized in full.
                OutStr = OutStr & "Once it reaches 0.00 or less, the record is considered to have matured and any deferral balance at that point will be recognized in full." & smFeed
                OutStr = OutStr & smFeed
                ' For example, B of 10,000,000.00 and F of 10,250,000.00 give an original deferral
                ' of 250,000.00, carried as a premium.
                OutStr = OutStr & "The original deferral balance is the difference between columns B and F." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Changing an original cell value in this column after deferral recognition has begun can lead to inaccurate calculations." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column C" & smFeed
                OutStr = OutStr & saFName(3) & smFeed
                OutStr = OutStr & "Date of purchase." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "The date premium and discount amortization is to begin." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Calculations are from and including this date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Changing an original cell value in this column after deferral recognition has begun can lead to inaccurate calculations." & smFeed
                OutStr = OutStr & smFeed
                ' This is the same blank-C rule as item 1 of F43, repeated where column C itself
                ' is described.
                OutStr = OutStr & "If a cell in this column is blank, the row will not be processed, thus allowing column A, B and others on the same row to serve for purposes other than a record, such as subheaders and column subtotals." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column D" & smFeed
                OutStr = OutStr & saFName(22) & smFeed
                ' C is included and D is not. With C of January 1 and D of January 31, the days
                ' counted are January 1 through 30, thirty days.
                OutStr = OutStr & "Calculations are TO this date, not through." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Subsequent columns can extend or shorten this date." & smFeed
                OutStr = OutStr & smFeed
                ' Maturity is tested against the month being processed, so any activity for a
                ' later month needs a new record rather than an edit to this one.
                OutStr = OutStr & "Once this date matches the month being processed,  the record is considered to have matured and any deferral balance at that point will be recognized in full.  Subsequent month fee activity requires the creation of a new record." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Changing an original cell value in this column after deferral recognition has begun can lead to inaccurate calculations." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column E" & smFeed
                OutStr = OutStr & saFName(1) & smFeed
                OutStr = OutStr & "Rate at which interest is being calculated for column B amount." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "This rate can be increased and decreased in subequent columns." & smFeed
                OutStr = OutStr & smFeed
                ' Percentage format is required because the rate is read as a cell value. A rate
                ' typed as 5 instead of 5% would be read as 500%.
                OutStr = OutStr & "Cell format must be % percentage." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Changing an original cell value in this column after deferral recognition has begun can lead to inaccurate calculations." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column F" & smFeed
                OutStr = OutStr & saFName(27) & smFeed
                ' Column F accepts either form, and the rule below decides which one applies by
                ' size alone.
                OutStr = OutStr & "The price paid, as a dollar or percent." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Examples:" & smFeed
                OutStr = OutStr & "10,000,000.00" & smFeed
                ' By the rule stated here, a price below 200 is a percent of column B and a price
                ' of 200 or more is dollars. For example, 99.75 on 10,000,000.00 gives
                ' 9,975,000.00, a discount of 25,000.00.
                OutStr = OutStr & "If the value is less than 200, price is treated as a percent and the system will derive a dollar amount." & smFeed
                OutStr = OutStr & "102.5 means 102.5% of the value in column B.  If column B = 10,000,000.00, the derived dollar price would be 10,250,000.00." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Must be a positive value." & smFeed
                OutStr = OutStr & smFeed
                ' The carrying balance starts at that dollar figure. A price of 102.5 on
                ' 10,000,000.00 starts carrying at 10,250,000.00 and amortizes down toward B.
                OutStr = OutStr & "The entered or derived dollar amount represents the initial carrying balance." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "The original deferral balance is the difference between columns B and F." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Changing an original cell value in this column after deferral recognition has begun can lead to inaccurate calculations." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column G" & smFeed
                OutStr = OutStr & "Days in year" & smFeed
                ' From here on, the column G lines put smFeed both before and after their text, so
                ' each basis option stands between blank lines. The rest of F51 only ends lines
                ' with smFeed.
                OutStr = OutStr & smFeed & "Interest calculation basis:" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed & "360 = 30 day months" & smFeed
                ' Worked number for the three bases: 100,000.00 at 6% for a 31-day month gives
                ' 500.00 on 360, 509.59 on 365, and 508.20 on 366 in a leap year.
                OutStr = OutStr & smFeed & "365 = Actual days, ignore leap year" & smFeed
                OutStr = OutStr & smFeed & "366 = Actual days, leap year has 366 base" & smFeed
                OutStr = OutStr & smFeed
                ' Any value other than 360, 365 or 366, such as 364, falls back to 360 under this
                ' rule.
                OutStr = OutStr & smFeed & "If blank or other than listed, default = 360" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed & "Changing an original cell value in this column after deferral recognition has begun can lead to inaccurate calculations." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column H" & smFeed
                OutStr = OutStr & saFName(9) & smFeed
                OutStr = OutStr & "A general ledger income or expense account number." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If blank, system will assign an appropriate value based on the difference between column F and column B." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "A value in this column can be changed at any time." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column I" & smFeed
                OutStr = OutStr & saFName(10) & smFeed
                OutStr = OutStr & "A general ledger asset or liability account number." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If blank, system will assign an appropriate value based on the difference between column F and column B." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "A value in this column can be changed at any time." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column J" & smFeed
                OutStr = OutStr & saFName(31) & smFeed
                OutStr = OutStr & "Columns J through Q are used for two purposes:" & smFeed
                ' The two purposes are the one-time conversion and the yearly New Year hand-off.
                ' The same eight columns serve both, so a New Year run overwrites any conversion
                ' values with computed ones.
                OutStr = OutStr & "     1) For an initial conversion to the system, these columns can contain conversion values in order to maintain existing balances.  Otherwise, if columns J through M are blank, the system will establish current values using Original values and column N Effective Rate which, if also blank, will be calculated." & smFeed
                OutStr = OutStr & "     2) On a forward basis, a New Year function initializes these column values as they exist at the end of an accounting period for copying to a new worksheet with a new Start date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If the cell is blank (contains no value), the system will set this to column B original value." & smFeed
                OutStr = OutStr & smFeed
                ' Worked number: with A2 of StartJan2012, J holds the balance as of December 31,
                ' 2011. With a BZ of 2, it holds the balance as of the end of February instead.
                OutStr = OutStr & "Otherwise, column J is current column B balance as of the BEGINNING of the Start month in cell A2.  If cell A2 Start month is Janyyyy, then the value in this column should be ""as of""  Dec 31, prior yyyy (or the month prior to a Delay Start entered in column BZ)." & smFeed
                OutStr = OutStr & smFeed
                ' Worked number: J of 1,000,000.00 and M of 1,012,000.00 leave a 12,000.00 premium
                ' still to recognize from the start month.
                OutStr = OutStr & "Deferral balance as of the BEGINNING of the Start month is the difference between columns J and M." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If not blank, must be a positive amount or 0.00." & smFeed
                ' A J of 0.00 ends the record before the worksheet year begins, so every monthly
                ' group from R onward is skipped for that row.
                OutStr = OutStr & "If 0.00, any deferral is considered to have been fully recognized prior to the start month in cell A2.  Values in columns R and above will be ignored." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column K" & smFeed
                ' K can only extend maturity relative to D. For example, a D of 2015 with a
                ' two-year extension gives a K of 2017, and calculations then run to the K date.
                OutStr = OutStr & "Maturity Date as of the Start month, normally the same value as cell D but can be a date greater than cell D if maturity has been extended." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Calculations are TO this date, not through." & smFeed
                OutStr = OutStr & smFeed
                ' A K before the A2 month marks the record as already matured, and R and later are
                ' ignored, the same outcome as a J or M of 0.00.
                OutStr = OutStr & "If this date falls earlier than the Start month in cell A2, the record is considered to have matured.  Any New values in columns R and above will be ignored." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If the cell is blank (contains no value), the system will set this to column D original value." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column L" & smFeed
                OutStr = OutStr & saFName(33) & smFeed
                ' L is the rate at the start of the worksheet year. If a change was entered in an
                ' earlier year, L holds the changed rate while E keeps the original.
                OutStr = OutStr & "The rate at the beginning of the Start month in cell A2." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If the cell is blank (contains no value), the system will set this to column E original value." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell format must be % percentage" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column M" & smFeed
                OutStr = OutStr & saFName(34) & smFeed
                OutStr = OutStr & "Carrying balance is often referred to as Book Value (Par + Premium balance or Par - Discount balance)." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "This column contains the carrying balance as of the BEGINNING of the Start month in cell A2.  If cell A2 Start month is Janyyyy, then the value in this column should be ""as of""  Dec 31, prior yyyy (or the month prior to a Delay Start entered in column BZ)." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Deferral balance as of the BEGINNING of the Start month is the difference between columns J and M." & smFeed
                OutStr = OutStr & smFeed
                ' A blank M makes the system rebuild the carrying balance from F and a computed
                ' rate, so the result depends on columns B through F being unchanged since
                ' origination.
                OutStr = OutStr & "If the cell is blank (contains no value), the system will set this to the value derived from column F, calculate an Effective Interest Rate, then calculate what this column value should be as of the BEGINNING of the Start date." & smFeed
                OutStr = OutStr & smFeed
                ' A positive M with a blank N triggers a new rate calculated from the Start month,
                ' or the Delay Start month, to maturity rather than from column C.
                OutStr = OutStr & "If not blank, the value in this column must be positive or 0.00.  If greater than 0.00 AND column N Effective Rate is blank, a new column N Effective Rate will be calculated from the 1st of the Start month in cell A2 to Maturity (or from the 1st of the applicable month if a Delay Start exists in column BZ)." & smFeed
                OutStr = OutStr & smFeed
                ' An M of 0.00 gives the same result as a J of 0.00: the deferral counts as fully
                ' recognized and R onward is ignored.
                OutStr = OutStr & "If 0.00, any deferral is considered to have been fully recognized prior to the start month in cell A2.  Values in columns R and above will be ignored." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If not 0.00, Carrying Balance in column M must also contain a a balance." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column N" & smFeed
                OutStr = OutStr & "Start date EIR Effective Interest Rate" & smFeed
                OutStr = OutStr & "The effective interest rate as of the beginning of the Start month in cell A2." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If column N is blank, the system will calculate this rate as follows:" & smFeed
                ' Case 1 uses only original columns B through F. Case 2, in the next line, uses
                ' the current columns J through M, so which case applies depends on whether M
                ' holds a value.
                OutStr = OutStr & "     1) If all columns J through M are blank, the effective interest rate and values for columns J through P will be determined using Original values in columns B through F." & smFeed
                OutStr = OutStr & "     2) If column M, Carrying Balance, contains a value greater than 0.00, the effective interest rate will be determined using columns J through M from the 1st of the Start month in cell A2 to Maturity." & smFeed
                OutStr = OutStr & smFeed
                ' A typed 0 in N is taken as a real rate, not as blank. Only an empty cell
                ' triggers the calculation.
                OutStr = OutStr & "If column N is not blank, including 0, the system will consider this to be the effective interest rate at the beginning of the Start month or, if column M is blank, from the Original date in column C." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell format must be % percentage." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column O" & smFeed
                ' O's title is built from saFName(1), so it names the same rate as columns E and
                ' R.
                OutStr = OutStr & "Start date Life to Date Interest at " & saFName(1) & smFeed
                OutStr = OutStr & "For statistical purposes only." & smFeed
                OutStr = OutStr & smFeed
                ' O and P only fill schedule columns before the Start date. They play no part in
                ' the monthly recognition amounts.
                OutStr = OutStr & "When displaying a schedule for an individual record, the system will place this value in the column for Interest Calculated at the interest rate in column E prior to the Start date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column P" & smFeed
                OutStr = OutStr & "Start date Life to Date EIR Interest" & smFeed
                OutStr = OutStr & "For statistical purposes only." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "When displaying a schedule for an individual record, the system will place this value in the column for Interest Calculated on the carrying balance at the effective interest rate prior to the Start date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column Q" & smFeed
                OutStr = OutStr & "Start date Life to Date New Fees" & smFeed
                OutStr = OutStr & "The cumulative amount of New Fees Income or (Expense) up to the Start date in cell A2." & smFeed
                OutStr = OutStr & smFeed
                ' Q is reported separately, but the fees it holds must already be included in M,
                ' or they would be missing from the carrying balance.
                OutStr = OutStr & "Carrying Balance in column M must also have been previously adjusted by a value in this column." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell format for negative can be ""-"" or ( ) when indicating net expense." & smFeed
                OutStr = OutStr & smFeed
                ' This note is built once and appended after columns R, S, T, U and V, so a change
                ' here reaches all five column descriptions.
                Dim sSimilarNote As String = smFeed
                ' The note begins with smFeed, so each column's text gets a blank line before it.
                ' The note ends with smFeed, and each use adds one more after it.
                sSimilarNote = sSimilarNote & "This comment is applicable for corresponding columns in subsequent New monthly group columns W through BY." & smFeed
                sSimilarNote = sSimilarNote & smFeed
                sSimilarNote = sSimilarNote & "When the worksheet is initialized for the New Year, values in this column are set to blank." & smFeed
                OutStr = OutStr & cmBold & "Column R" & smFeed
                OutStr = OutStr & "New " & saFName(1) & smFeed
                OutStr = OutStr & "Cells in this column are normally blank (contain no value)." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If, however, the rate for a record changed during this month, enter the new rate." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Calculations will incorporate a new value beginning on the day entered in the Paydown Day(dd) cell." & smFeed
                OutStr = OutStr & smFeed
                ' R2 is the month-one header cell. With A2 of StartJan2012 it names January 2012,
                ' in the form row 2 uses.
                OutStr = OutStr & "Cell format must be % percentage.  Cell R2 month and year should coincide with cell A2 month and year, despite the slight difference in appearance." & smFeed
                ' R's text is followed directly by the shared note and then a blank line. S, T, U
                ' and V follow the same pattern.
                OutStr = OutStr & sSimilarNote
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column S" & smFeed
                OutStr = OutStr & "New " & saFName(22) & smFeed
                OutStr = OutStr & "Cells in this column are normally blank (contain no value)." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If, however, the maturity date for a record changed during this month, enter the new date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Calculations will incorporate a new value beginning on the day entered in the Paydown Day(dd) cell." & smFeed
                OutStr = OutStr & sSimilarNote
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column T" & smFeed
                OutStr = OutStr & "New Fees Income or (Expense)" & smFeed
                OutStr = OutStr & "Cells in this column are normally blank (contain no value)." & smFeed
                OutStr = OutStr & smFeed
                ' The sign decides income or expense: 2,500.00 is fee income, and -2,500.00 or
                ' (2,500.00) is expense.
                OutStr = OutStr & "If, however, additional fee income was received, enter the new income.  For expense, enter as negative amount." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Calculations will incorporate a new value beginning on the day entered in the Paydown Day(dd) cell." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cell format for negative can be either ""-"" or ( ) to indicate expense." & smFeed
                OutStr = OutStr & sSimilarNote
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Column U" & smFeed
                OutStr = OutStr & "Paydown dd of month" & smFeed
                OutStr = OutStr & "Cells in this column are normally blank (contain no value)." & smFeed
                ' What follows depends on bmOmnibusPaydownsAreBalances, and the V description
                ' below reads the same flag.
                OutStr = OutStr & smFeed
                ' bmOmnibusPaydownsAreBalances switches columns U and V between paydown amounts
                ' and end-of-month balances. The two U branches differ only in "Paydown" versus
                ' "Balance", so edits to one should be mirrored in the other.
                If Not bmOmnibusPaydownsAreBalances Then
                    ' In this mode U dates both the New value columns and the Paydown amount in
                    ' column V.
                    OutStr = OutStr & "If a New column or the Paydown column within this monthly group contains a value, that value will be incorporated as of the day entered in this column." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "If blank or ""1"", the assumption is that a New value or Paydown should become effective for the entire month." & smFeed
                    OutStr = OutStr & smFeed
                    ' Worked number: with 15, days 1 to 14 use the old values and day 15 onward
                    ' uses the new ones. A value of 1, or a blank cell, makes the new values apply
                    ' for the whole month.
                    OutStr = OutStr & "If, for instance, a cell contained ""15"", meaning the 15th of the month, then 14 days of the month would be calculated using the old values and the remaining days of the month using the New value(s) and/or Paydown." & smFeed
                    OutStr = OutStr & smFeed
                    ' Worked number: 32 is reported as an error in any month, while 31 in a 28-day
                    ' February becomes 28.
                    OutStr = OutStr & "If a value exceeds 31, an error is reported.  Otherwise, if a value exceeds actual number of days for this month, the value is reduced to the highest day (in April, a value of 31 would be reduced to 30)." & smFeed
                    OutStr = OutStr & sSimilarNote
                    OutStr = OutStr & smFeed
                Else
                    ' This branch keeps the same day rule but pairs it with V read as a balance,
                    ' which the Balance wording in the next lines reflects.
                    OutStr = OutStr & "If a New column or the Paydown column within this monthly group contains a value, that value will be incorporated as of the day entered in this column." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "If blank or ""1"", the assumption is that a New value or Balance should become effective for the entire month." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "If, for instance, a cell contained ""15"", meaning the 15th of the month, then 14 days of the month would be calculated using the old values and the remaining days of the month using the New value(s) and/or Balance." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "If a value exceeds 31, an error is reported.  Otherwise, if a value exceeds actual number of days for this month, the value is reduced to the highest day (in April, a value of 31 would be reduced to 30)." & smFeed
                    OutStr = OutStr & sSimilarNote
                    OutStr = OutStr & smFeed
                End If
                ' The label is always Column V. Only its title and rules change with the mode.
                OutStr = OutStr & cmBold & "Column V" & smFeed
                ' This is the same flag as for column U, so the U and V texts always describe the
                ' same mode.
                If Not bmOmnibusPaydownsAreBalances Then
                    ' In paydown mode the title is built from saFName(2), tying V to the amount in
                    ' column B.
                    OutStr = OutStr & "Paydowns of " & saFName(2) & smFeed
                    OutStr = OutStr & "Cells in this column are normally blank (contain no value)." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "If, however, a reduction to the value in column B was received this month, enter the reduction.  If an increase, enter as negative amount to indicate funds were disbursed with format of either ""-"" or ()." & smFeed
                    OutStr = OutStr & smFeed
                    ' Worked number: column B of 1,000,000.00 with a paydown of 100,000.00 is a
                    ' 10% drop. That means 10% of a 20,000.00 deferral balance, or 2,000.00, is
                    ' recognized that month.
                    OutStr = OutStr & "If an amount in this column causes column B value to decrease, the percent derived by dividing this column by column B balance will then be applied to the deferral balance for recognition this month.  In other words, if column B drops by 10%, then 10% of the deferral balance will be recognized." & smFeed
                    OutStr = OutStr & smFeed
                    ' An increase entered as a negative amount, such as -50,000.00, raises B
                    ' without any recognition that month.
                    OutStr = OutStr & "If an amount in this column causes column B value to increase, the deferral balance will not change." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "Calculations will incorporate a new value beginning on the day entered in the Paydown Day(dd) cell." & smFeed
                    OutStr = OutStr & smFeed
                    ' Worked number: a B balance of 50,000.00 and a paydown of 60,000.00 set this
                    ' value to 50,000.00 and B to 0.00, so the record matures this month.
                    OutStr = OutStr & "If the value in this column causes the current column B balance to drop below zero, this column value will be set to column B balance and column B balance will be set to 0.00, effectively maturing the record this month.  Values in subsequent New monthly groups W and beyond will be ignored." & smFeed
                    OutStr = OutStr & sSimilarNote
                    OutStr = OutStr & smFeed
                Else
                    ' In balance mode V holds an end-of-month balance rather than an amount, so
                    ' the title is fixed text instead of saFName(2).
                    OutStr = OutStr & "Balance at end of month" & smFeed
                    OutStr = OutStr & smFeed
                    ' The day in U moves the point the balance applies to. A U of 15 makes V the
                    ' balance as of the 15th rather than the month end.
                    OutStr = OutStr & "If a (dd) exists in Paydown Day column, this column is the Balance as of that day." & smFeed
                    OutStr = OutStr & smFeed
                    ' The same percentage rule applies to balances. A prior Balance of 500,000.00
                    ' and a current one of 450,000.00 is a 10% decrease, so 10% of the deferral
                    ' balance is recognized.
                    OutStr = OutStr & "If Balance goes down, the system will determine the amount of the decrease and the a percentage decrease between prior month Balance and current Balance.  The system will then apply the percent to the deferral balance for recognition this month.  In other words, if Balance drops by 10%, then 10% of the deferral balance will be recognized." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & "If Balance increases, the deferral balance will not change." & smFeed
                    OutStr = OutStr & smFeed
                    ' A blank V keeps the prior balance, so no decrease and no recognition follow.
                    ' An entered 0.00 is different, as the next paragraph says.
                    OutStr = OutStr & "If this column is "" (blank value), the system will retain the prior month Balance." & smFeed
                    OutStr = OutStr & smFeed
                    ' 0.00 here matures the record, the same end result as a paydown that takes B
                    ' to zero in the other mode.
                    OutStr = OutStr & "If this column is ""0.00"", Balance will become zero, effectively maturing the record this month.  The remaining deferral balance will be recognized.  Values in subsequent New monthly groups W and beyond will be ignored." & smFeed
                    OutStr = OutStr & smFeed
                    OutStr = OutStr & sSimilarNote
                    OutStr = OutStr & smFeed
                End If
                OutStr = OutStr & cmBold & "Column W through AA plus" & smFeed
                OutStr = OutStr & cmBold & "subsequent monthly groups AB through BY" & smFeed
                ' Later groups are described only by this reference. Any rule added for R through
                ' V therefore applies to them without further text.
                OutStr = OutStr & "Refer to respective column R through V, above." & smFeed
                OutStr = OutStr & smFeed
                ' F51 hands off to F52 for column BZ, which is also used on its own by F10 and
                ' F40.
                OutStr = OutStr & PfunModVALRERELDocF("F52")
            ' F52 calls nothing and is appended by F10, F40 and F51. An edit here shows up in all
            ' three as well as in a direct request.
            Case "F52"
                ' OutStr is empty in this frame, so this first append produces the same string an
                ' assignment would.
                OutStr = OutStr & cmBold & "Column BZ" & smFeed
                OutStr = OutStr & "Delay Start" & smFeed
                OutStr = OutStr & "This column is normally blank." & smFeed
                OutStr = OutStr & smFeed
                ' Worked number: with a Start of Jan and a value of 2, amortizing begins in March,
                ' and column M holds the balance as of the end of February. The 1 to 11 range
                ' keeps the start inside the 12 months a worksheet covers.
                OutStr = OutStr & "Otherwise, this column can contain a value of 1 through 11 to instruct the system that the record should begin amortizing 1 through 11 months after the Start date in cell A2." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "If a 1 through 11 is present, columns M must contain a conversion Carrying balance as of the beginning of cell A2 Start date PLUS this value of 1 through 11." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "When might this column be needed?" & smFeed
                ' The example assumes a January Start date, so the conversion values refer to the
                ' end of the preceding December.
                OutStr = OutStr & "Assume cell A2 has a Start date of Janyyyy.  Conversion values in column J and M would be ""as of"" the end of the preceding December." & smFeed
                OutStr = OutStr & "Deferral recognition for records with a column C date earlier than cell A2 Start date will commence as of the Start date, January." & smFeed
                OutStr = OutStr & "But what if you hadn't been able to convert ALL records at the same time?  And now, in March, you want to add another existing record?" & smFeed
                ' January plus 2 gives March because the count runs forward from the Start month.
                ' A value of 11 would start the record in December, the last month of a January
                ' worksheet year.
                OutStr = OutStr & "To do so, enter Febyyyy conversion balances in column M and, if applicable, column J.  Also enter a 2 in this column.  Doing so instructs the system to begin amortizing the record in Janyyyy PLUS 2 months, resulting in a start date of March." & smFeed
                OutStr = OutStr & smFeed
                ' BZ is cleared at New Year like the monthly change columns, so a Delay Start
                ' never carries into the next worksheet.
                OutStr = OutStr & "When the worksheet is initialized for the New Year, values in this column are set to blank." & smFeed
                OutStr = OutStr & smFeed

            ' F72, F73 and F74 are standalone sections that no other case appends. Each opens with
            ' smFeed and uses cmFont10, not cmfont14, for its green heading.
            Case "F72"
                OutStr = smFeed
                OutStr = OutStr & cmBold & cmFont10 & cmGreen & "General Ledger Features" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "On the software import screen, click ""File"" dropdown to select:" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Add General Ledger account name descriptions" & smFeed
                OutStr = OutStr & "     Enter account numbers and descriptions to appear on report subtotals." & smFeed
                OutStr = OutStr & "     Paste account numbers and descriptions from another source, such as Excel." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Set Journal Voucher postings option" & smFeed
                OutStr = OutStr & "Monthly Posting reports include a debit, credit column Journal Voucher plus a Posting file which can be imported to your general ledger." & smFeed
                OutStr = OutStr & "Journal and Postings can consist of:" & smFeed
                ' The three options differ in detail. Option 1 posts one subtotal per account,
                ' option 2 posts each record against account subtotals, and option 3 posts each
                ' record with its own offset.
                OutStr = OutStr & "     1)  General ledger account number subtotal amounts for all records falling within each account number." & smFeed
                OutStr = OutStr & "     2)  Posting for each record.  Offsets for General ledger account number subtotal amounts." & smFeed
                OutStr = OutStr & "     3)  Posting for each record.  Posting for each offset." & smFeed
                OutStr = OutStr & smFeed
            ' F73 describes the T and F parameter files. The text is fixed, and nothing in this
            ' function reads those files.
            Case "F73"
                OutStr = smFeed
                OutStr = OutStr & cmBold & cmFont10 & cmGreen & "Parameter files" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "The system comes with parameter files which can override the manner in which the software normally operates." & smFeed
                OutStr = OutStr & "     The parameter files contain ""F"" values meaning, False." & smFeed
                OutStr = OutStr & "     ""T"" instructs the system To incorporate the override instruction." & smFeed
                ' By this text, a missing file counts as "F", so the default behavior holds unless
                ' a file exists and contains "T".
                OutStr = OutStr & cmItalic & "     (If a file does not exist, the system sets value to ""F"")" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Parameter files can be modified using Notepad or other text editor." & smFeed
                ' The order in this line is close the program, edit the file, then reopen it,
                ' because the text ties a change to the next start.
                OutStr = OutStr & "     If modified, the software should first be closed, then modify the file, then reopen the softwae." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Y-UseStraightLine.txt" & smFeed
                OutStr = OutStr & "The default amortization method is GAAP effective interest method." & smFeed
                OutStr = OutStr & "GAAP can be overridden by placing ""T"" for True in this file, instructing the software To use the Straight Line method For ALL C And N records." & smFeed
                OutStr = OutStr & "     If Straight Line method is desired For selected records only, see   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#C" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & cmBold & "Y-TakeAdditionalRecognition.txt" & smFeed
                OutStr = OutStr & "Take Additional Recognition is applicable when an UNKNOWN Paydown Reduction occurs, see   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#P" & smFeed
                OutStr = OutStr & "     False (the default):  The system will NOT recognize any additional premium or discount." & smFeed
                ' Worked number: a paydown of 250,000.00 on a 1,000,000.00 debt is 25%, so with
                ' the option set to "T", a 40,000.00 premium balance drops by 10,000.00.
                OutStr = OutStr & "     True:  The system will recognize a portion of premium or discount balance equal to the percentage of (Paydown Reduction / " & sDebt & ")." & smFeed
                OutStr = OutStr & "          A 25% reduction to " & sDebt & " will reduce premium or discount balance by 25%" & smFeed
                OutStr = OutStr & smFeed
            ' F74 lists references to record types. The only value it inserts is sDebt, used in
            ' three of its lines.
            Case "F74"
                OutStr = smFeed
                OutStr = OutStr & cmBold & cmFont10 & cmGreen & "Excel import file Columns and Rows definitions and samples" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Click a link to desired on line documentation:" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Overview for Column A codes DNPCRA   https://www.amortdocs.example/documentation/Doc-VALREREL574.html" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & sDebt & " record   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#D" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Net Present Value premium or discount record   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#N" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Cost, expense, estimated or adjustment to estimated record   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#C" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                ' The KNOWN and UNKNOWN definition is worded differently from F03's, but it draws
                ' the same line: known at the time the debt was incurred versus possible later.
                OutStr = OutStr & cmBold & "In the following, KNOWN and UNKNOWN refer to whether the change was known when the " & sDebt & " was incurred, such as contractual, or might happen later at a yet unknown future date." & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Paydown reduction to " & sDebt & ":  KNOWN or UNKNOWN amount record   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#P" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Rate change:  KNOWN or UNKNOWN record   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#R" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "Accrued interest adjustment record when an interim interest payment accompanies an UNKNOWN Paydown reduction  https://www.amortdocs.example/documentation/Doc-VALREREL574.html#A" & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & smFeed
                OutStr = OutStr & "SubGroup and Group reporting subtotals   https://www.amortdocs.example/documentation/Doc-VALREREL574.html#G" & smFeed
                ' Each entry is followed by two or three blank lines, and this final feed closes
                ' the list.
                OutStr = OutStr & smFeed
        End Select

        ' This runs only when the Select finishes. An exception that escapes it, such as from the
        ' CDbl in F31, leaves bHasMasterFile set to True.
        ModCustomer.bHasMasterFile = bSaveHasMaster
        ' Every matched case puts literal text into OutStr. Only a key not listed in the Select,
        ' such as "F04", reaches the not-found message, so callers never receive an empty string.
        If OutStr <> "" Then
            ' The result is set by assigning to the function name. Execution then reaches End
            ' Function with nothing else left to run.
            PfunModVALRERELDocF = OutStr
        Else
            ' The key is embedded exactly as given, so a request such as "F1" or "F100" is
            ' reported with that spelling, which helps locate the caller that built it.
            PfunModVALRERELDocF = "Documentation " & sNumber & " for VALRERELDocF not found"
        End If
    End Function

End Module
