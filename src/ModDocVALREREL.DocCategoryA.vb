' Builds help text for numbered documentation topics such as "A05" or "A17". One function picks a
' case by the code, joins formatted lines into a string and returns it, or returns a "not found"
' line when the chosen case produced nothing. Many topics reuse others by calling the same
' function again with another code, and some take their text from other builders: PfunModDocA,
' PfunModVALRERELDocD, PfunModVALRERELDocF and the pfunModDoc helpers. Which paragraphs appear
' depends on shared module flags and on the code held in smUSCchoice. For its whole run the
' function holds bHasMasterFile at True, puts the caller's value back at the end, and raises
' imDocLoop once per call, nested calls included.
Partial Module ModDocVALREREL
    ''' <summary>
    ''' Returns the text for topic sNumber. Codes with no Case, such as "A07", "A24" or "A33", fall
    ''' to Case Else and get the "not found" line. Cases reuse each other by recursion: A06, A16,
    ''' A19, A51 and A52 append A17, A13 appends A14 and A17, A14 appends A12, and A17 appends A21,
    ''' which appends A28 and A14. No code leads back to itself, so the recursion ends. A new
    ''' cross-reference that closes a loop would recurse until the stack runs out.
    ''' </summary>
    Friend Function PfunModVALRERELDocA(ByVal sNumber As String) As String

        ' Accumulates the result. Whatever case runs, an empty k at the end is turned into the
        ' "not found" line below rather than returned as "".
        Dim k As String = ""

        ' Counts every entry, nested ones included. For example, with bmVALREREL53IsActive,
        ' bmVALREREL72IsOmnibus and bmVALRERELPar2 all False and smUSCchoice "44", a request for
        ' A19 runs A19, A17, A21, A28, A14, A12 and A10. That raises imDocLoop by 7.
        imDocLoop += 1

        'turn off tests for minimum matching data if not Doc5 or Doc12
        Dim bSaveHasMasterFile As Boolean = bHasMasterFile
        ' Nested calls save and restore as well. Each inner call saves True and puts True back, so
        ' the value only changes back to the caller's own value when the outermost call ends. This
        ' holds even if a nested case, such as A01, changes the flag.
        bHasMasterFile = True

        '11/23/2003 Bug found
        ' when selecting no master file to get too many documentations additionally
        ' this value may have been set to false...make sure it is set to true
        Select Case sNumber
            ' A01 is the only case that calls PfunModDocA with bHasMasterFile False. It sets the
            ' flag back to True right after, so later text in this call is built with True.
            Case "A01"

                bHasMasterFile = False
                k = k & PfunModDocA("A01")
                bHasMasterFile = True

            Case "A02"
                ' A02 adds only a line feed. Because k is not empty, it never turns into the "not
                ' found" line.
                k = k & smFeed

            Case "A03"
                ' A03 and A04 pass the same code to PfunModDocA while bHasMasterFile is True.
                k = k & PfunModDocA("A03")

            Case "A04"
                k = k & PfunModDocA("A04")

            Case "A05"
                ' A05 starts from an empty k, so assigning with "=" is the same as appending. A15
                ' appends this whole topic after its own text.
                k = cmBold & "Add a new record" & smFeed
                k = k & "Records can be added or inserted to a worksheet at any time." & smFeed
                k = k & "Amortization and accretion will be calculated based on their column values just as if they had been present all along." & smFeed
                k = k & "     Caution:  " & _
                    "If the record consists of original values, such as a Begin date in the past, calculations for the current month, for example, will treat the " & _
                    "record as if it had been on file the entire time, meaning that current month recognition will consist of just one month (and not include prior months.)" & smFeed
                k = k & smFeed
                k = k & cmBold & "Add an existing record" & smFeed
                k = k & "Existing records can be added to a worksheet at any time." & smFeed
                k = k & "     As mentioned under ""new record"", above, if original values are entered, the record will be calculated as if it had been on file since " & _
                    "the original Begin date (also see ""Retain current book values"", below).  Recognition for prior months should have been or will" & _
                    " have to be addressed outside of this system.  Or, the calendar calculation date can be set to the prior month and this system " & _
                    "will calculate Accumulated Premium and Discount recognition through the prior month." & smFeed
                k = k & smFeed

                k = k & cmBold & "Retain current book values" & smFeed
                k = k & "To retain current book values and general ledger balances when adding an existing record:" & smFeed
                k = k & "     Set Begin date to 1st of current month." & smFeed
                k = k & "     Set Price to prior ending month book value (Par - Discount balance or Par + Premium balance)." & smFeed
                k = k & "     The system will begin amortizing the calculated Premium or Discount from the 1st of the current month to Maturity." & smFeed
                k = k & smFeed

            Case "A06"
                k = k & cmBold & "Delete a record" & smFeed
                k = k & "Records can be deleted from the worksheet at any time." & smFeed
                k = k & smFeed
                ' Appending A17 brings in, depending on the flags, the A21 topic and the
                ' matured-bond text from A10 as well.
                k = k & PfunModVALRERELDocA("A17")


            Case "A09"
                ' A09 and A10 return whatever their helper gives back. If the helper returns "",
                ' the caller sees the "not found" line for that code.
                k = pfunModDocFASBIncludeFutureBegin()

            Case "A10"
                k = pfunModDocFASBBondHasMatured()


            Case "A11"
                ' The examples are written as lines starting with "Group", matching the rule the
                ' text describes for Column A.
                k = cmBold & "Group" & smFeed
                k = k & "The system will create subtotals when a worksheet row begins with ""Group""." & smFeed
                k = k & "Enter ""Group"" followed by any description and the system will generate a Group Total row." & smFeed
                k = k & "     The system will also Skip a row (create a blank line on the schedule after the Group Total)." & smFeed
                k = k & "     Examples for Row A:" & smFeed
                k = k & "         Group the above records" & smFeed
                k = k & "         Group My Premium Bonds" & smFeed
                k = k & "         Group bonds purchased last year" & smFeed
                k = k & smFeed

            Case "A12"
                ' This topic is also appended at the end of A14's detailed branch. Changes here
                ' therefore also show up under "Reductions to Par".
                k = k & cmBold & "Accelerated recognition" & smFeed
                k = k & "A reduction to Par causes the system to accelerate recognition of a premium or discount." & smFeed
                k = k & "     A percentage is derived by dividing the Reduction amount by Par." & smFeed
                k = k & "     The premium or discount balance is multiplied by the derived percentage to determine the accelerated portion." & smFeed
                ' The same NOTE and INTEREST PRO-RATION paragraphs are repeated word for word in
                ' A28. cmBold opens the label and cmSplit comes between the label and its text.
                k = k & cmBold & "NOTE:  " & _
                    cmSplit & "     When a Rate Change or Par Reduction occurs during a month, the premium or discount balance is calculated to, ""as of"", the dd portion of the applicable date.  " & _
                    "When viewing an amortization or accretion schedule, the percent of accelerated recognition for a Reduction may not agree with the same as one derived by applying " & _
                    "the same percentage against the prior month's ending premium or discount balance." & smFeed

                k = k & cmBold & "INTEREST PRO-RATION:  " & _
                cmSplit & "     When a Rate Change or Reduction occurs during a month, interest is pro-rated, meaning interest is calculated on the incoming Par balance for the " & _
                    "number of days TO the applicable date, then on the reduced Par balance and/or rate change for the remainder of the month." & smFeed

                k = k & smFeed
                ' Only the values "44" and "54" add the closing note. Any other smUSCchoice, empty
                ' included, ends A12 after the pro-ration paragraph.
                Select Case smUSCchoice
                    Case "44", "54"
                        '4/26/04 bug 31 fixed
                        'discount or premium doesn't change and goes on as before
                        k = k & cmBold & _
                            "NOTE:  " & _
                            cmSplit & "Accelerated recognition does not cause a change to the Effective Interest Rate because Par and the Premium or Discount balance " & _
                            "are both being reduced by the same percentage." & smFeed
                        k = k & smFeed

                End Select

            Case "A13"
                'Increases to Par
                If bmVALREREL72IsOmnibus = False Then
                    ' This branch runs when bmVALREREL72IsOmnibus is False. The omnibus case
                    ' further down returns only the D60 text from PfunModVALRERELDocD.
                    k = cmBold & "Changes to Par" & smFeed
                    k = k & cmItalic & "Reductions can automatically be handled in the worksheet if you ordered the option." & smFeed
                    k = k & cmItalic & "(any coupon interest received or gain/loss attributable to a reduction must be accounted for outside the system)" & smFeed
                    k = k & smFeed

                    k = k & cmBold & "Increases to Par" & smFeed
                    k = k & smFeed
                    k = k & "Effective December 26, 2017, please view our online version containing worksheet examples (applicable for effective interest method only)." & smFeed
                    k = k & "     Bond Purchasers:" & smFeed
                    k = k & "     https://www.vendor-docs.example/documentation/Doc-VALREREL40-Columns.html" & smFeed
                    k = k & "     Bond Issuers:" & smFeed
                    k = k & "     https://www.vendor-docs.example/documentation/Doc-VALREREL40-Columns-Issuers.html" & smFeed
                    k = k & smFeed


                    ' When bmVALRERELPar2 is set, only the headings and the pointer to the online
                    ' examples are shown, without the step-by-step procedure.
                    If bmVALRERELPar2 = False Then
                        ' The numbered steps start at 2). The line just above tells readers
                        ' already creating prior month files to skip Step 1.
                        k = k & "When Par is increased, we recommend the following." & smFeed
                        k = k & "If you are already creating prior month files, skip Step 1." & smFeed
                        k = k & pfunModDocMyRecords()
                        k = k & smFeed
                        k = k & "In the current ""MyRecords"" June file:" & smFeed
                        k = k & "     2) Set Column C Begin date to June 1, YYYY." & smFeed
                        k = k & "     3) Increase Column B Par value." & smFeed
                        k = k & "     4) Change Column F Price to new Par," & smFeed
                        k = k & "            Plus May Premium deferral balance" & smFeed
                        k = k & "            or" & smFeed
                        k = k & "            Minus May Discount balance" & smFeed

                        ' The Column O step is listed only when the VALREREL53 variant is not active.
                        If bmVALREREL53IsActive = False Then
                            ' This line shows as step 5) only when the VALREREL53 variant is off.
                            ' Otherwise the list ends at step 4).
                            k = k & "     5) If amortizing Column O Costs, change Column O value to May's Deferral balance." & smFeed
                            k = k & smFeed
                        End If


                        k = k & smFeed
                        ' A14 is called while bmVALREREL72IsOmnibus is known to be False, so it
                        ' takes its own non-omnibus path and adds A12. It can do so only because
                        ' bmVALRERELPar2 is False here too.
                        k = k & PfunModVALRERELDocA("A14")
                        k = k & smFeed
                        ' A17 adds its own heading and may pull in A21. A21 can append A14 again
                        ' for four smUSCchoice codes, so A14 and A12 text can occur twice in one
                        ' result.
                        k = k & PfunModVALRERELDocA("A17")

                    End If

                Else
                    ' This assignment replaces anything built so far. With the omnibus flag set,
                    ' A13 returns only the D60 text.
                    k = PfunModVALRERELDocD("D60")
                End If


            Case "A14"
                'Reductions to Par
                If bmVALREREL72IsOmnibus = True Then

                    ' The omnibus test is the reverse of A13's, but it leads to the same result:
                    ' both topics return the D60 text alone.
                    k = PfunModVALRERELDocD("D60")

                Else

                    ' The italic line repeats A13's note on coupon interest and gain or loss, so
                    ' either topic read alone still carries it.
                    k = k & cmBold & "Reductions to Par" & smFeed
                    k = k & cmItalic & "(any coupon interest received or gain/loss attributable to a reduction must be accounted for outside the system)" & smFeed
                    k = k & smFeed
                    k = k & smFeed

                    k = k & "Effective December 26, 2017, please view our online version containing worksheet examples." & smFeed
                    k = k & "     Bond Purchasers:" & smFeed
                    k = k & "     https://www.vendor-docs.example/documentation/Doc-VALREREL40-Columns.html" & smFeed
                    k = k & "     Bond Issuers:" & smFeed
                    k = k & "     https://www.vendor-docs.example/documentation/Doc-VALREREL40-Columns-Issuers.html" & smFeed
                    k = k & smFeed


                    ' The row-format rules for "#" reduction rows are shown only when bmVALRERELPar2 is
                    ' not set.
                    If bmVALRERELPar2 = False Then

                        ' The detailed "#" row rules below appear only in this inner branch. With
                        ' bmVALRERELPar2 set, A14 ends after the online pointer and one more feed.
                        k = k & "There may be times when Par needs to be reduced due to:" & smFeed
                        k = k & "     Early partial call" & smFeed
                        k = k & "     Partial sale" & smFeed
                        k = k & "     Partial repayment of an obligation" & smFeed
                        k = k & "     Other reasons" & smFeed
                        k = k & smFeed

                        'no Common "#" word because this is reporting, not action
                        k = k & "A ""# Par Reduction"" (or # followed by any description) row in the amount of a Par reduction can be created." & smFeed
                        ' cmItalic marks this rule line so that it stands apart from the column
                        ' layout that follows.
                        k = k & cmItalic & "     The # sign or # signs on multiple rows must immediately follow the bond record.  No blank rows between a bond record and a # sign(s)." & smFeed

                        k = k & "The ""#"" on a row following a record flags the row as indicating a reduction to Par (or a Coupon Rate change or both) for the preceding record." & smFeed
                        k = k & "     colA = # Payoff  (or other description after the ""#"" sign)." & smFeed
                        k = k & "     colB = Par reduction value (if greater than Par, the system will use then current Par)." & smFeed
                        k = k & "     colC = Effective date of Reduction." & smFeed
                        k = k & smFeed

                        k = k & "Example:   colA = # Partial sale        colB = 10,000.00     colC = 5/14/yyyy" & smFeed
                        k = k & "     The Par value for the preceding record will be reduced by $10,000.00 on 5/14/yyyy." & smFeed
                        k = k & smFeed

                        k = k & "Multiple ""#ParReduction"" rows can be inserted for/following the same record.  Sequential dating is not required although recommended for clarity." & smFeed
                        k = k & "     Only one ""# Par Reduction"" for the same month is supported.  " & _
                            "If multiple reductions occur in the same month, please combine the reductions and use a common dd portion for the date." & smFeed

                        '5/29/06 build
                        If bmBondsCanHaveCHANGES = True Then
                            ' The CHANGES cross-reference is added only when bmBondsCanHaveCHANGES
                            ' is True.
                            k = k & smFeed
                            k = k & cmBold & "Changes for multiple records" & smFeed
                            k = k & "Also see Help, Topics:  CHANGES rows in Excel" & smFeed
                        End If

                        k = k & smFeed
                        ' Appending A12 here puts the accelerated recognition and pro-ration notes
                        ' directly after the "#" row rules.
                        k = k & PfunModVALRERELDocA("A12")

                    End If

                    k = k & smFeed
                End If

            Case "A15"
                ' The two numbered methods come first. A05's add, existing-record and
                ' retain-book-value guidance follows through recursion.
                k = cmBold & "Convert existing records" & smFeed
                k = k & "Use either of these methods:" & smFeed
                k = k & "1) Preserve existing deferral balance:" & smFeed
                k = k & "Set Column C Begin date to the beginning amortization month with a dd portion of the 1st." & smFeed
                k = k & "Set Column F Price to Par +or- the deferral balance as of the end of the preceding month (this amount might also be referred to as Book Value or Carrying Balance)." & smFeed
                k = k & smFeed

                k = k & "2) Have existing deferral balance calculated:" & smFeed
                k = k & "Set Column C Begin date to the actual Begin date and the system will calculate the current deferral balance." & smFeed
                k = k & smFeed

                k = k & PfunModVALRERELDocA("A05")

            Case "A16"
                'Changes to Par
                k = cmBold & "Changes to Par" & smFeed
                ' Unlike A13, A16 does not check bmVALREREL72IsOmnibus or bmVALRERELPar2, so the
                ' step list is always built. Only the Column O step and the Par-to-zero topic
                ' depend on a flag.
                k = k & "When Par is increased or decreased prior to maturity, we recommend the following." & smFeed
                k = k & "If you are already creating prior month files, skip Step 1." & smFeed
                ' pfunModDocMyRecords supplies the text placed between the "skip Step 1" line and
                ' the list that starts at step 2).
                k = k & pfunModDocMyRecords()
                k = k & smFeed
                k = k & "In the current ""MyRecords"" June file:" & smFeed
                k = k & "     2) Set Column C Begin date to June 1, YYYY." & smFeed
                k = k & "     3) Increase or decrease Column B Par value." & smFeed
                k = k & "     4) Change Column F Price to new Par," & smFeed
                k = k & "            Plus May Premium deferral balance" & smFeed
                k = k & "            or" & smFeed
                k = k & "            Minus May Discount balance" & smFeed

                ' In A16 the Par-to-zero topic is appended only inside this branch. Unlike A13, it
                ' is left out entirely when the VALREREL53 variant is active.
                If bmVALREREL53IsActive = False Then
                    k = k & "     5) If amortizing Column O Costs, change Column O value to May's Deferral balance." & smFeed
                    k = k & smFeed

                    'leads to dropping par to zero when a reduction or increase takes 
                    '100% of par
                    k = k & PfunModVALRERELDocA("A17")
                End If

                ' This trailing feed is added whether or not the A17 section was included.
                k = k & smFeed

            Case "A17"
                'Par to Zero
                '12/29/2017
                k = cmBold & "Par to Zero" & smFeed

                Select Case smUSCchoice
                    ' These four codes get the text about Par reaching zero in the Maturity, Call
                    ' or Sale month. Every other value, empty included, takes Case Else.
                    Case "44", "48", "49", "54"
                        k = k & "Prior to the November, 2017 release, the system did not set Par to zero until reaching the calendar month FOLLOWING Maturity, Call or Sale date " & _
                            "because the Cash amount for Par may or may not have been received." & smFeed

                        k = k & "     With the above release, Par is set to zero in the Maturity, Call or Sale date because the Cash amount for Par" & _
                            " can be obtained from the Cash Due Report." & smFeed
                        k = k & smFeed

                    Case Else


                        ' In the Case Else wording, Par is not dropped to zero in the maturity
                        ' month and matured records are kept in a separate file.
                        k = k & "The system does not drop Par to zero during the Maturity  month." & smFeed
                        k = k & "     It is expected that maturing records will be removed from the current file and placed into a matured records file." & smFeed
                        k = k & "          A matured records file can be imported separately and, because Par does not get set to zero, all features of the system are still available, " & _
                             "most notably the ability to determine ""how much"" Par went to zero in a given month to facilitate general ledger reconciliation." & smFeed
                        k = k & smFeed

                End Select

                '11/8/2016
                If bmVALREREL53IsActive = False Then
                    ' The early-call and matured-records topic is added only when the VALREREL53
                    ' variant is not active. The shared matured-bond text below is always added.
                    k = k & PfunModVALRERELDocA("A21").Replace("Documentation A21 for VALRERELDocA not found", "")
                End If

                ' A10 is appended after the variant check, so its result ends A17 in every case.
                k = k & PfunModVALRERELDocA("A10")


            Case "A18"
                ' A18 starts with the recalculate method. The second method comes from A13 or A16
                ' depending on smUSCchoice.
                k = cmBold & "Changes during term" & smFeed

                k = k & "There may be times when, during the amortization term, initial values are changed, possibly even due to having been entered incorrectly." & smFeed
                k = k & smFeed
                k = k & "1)  To recalculate a record from a Begin Date using new values, merely change the worksheet values and, if necessary, post an adjusting entry to the general ledger." & smFeed
                k = k & "     Import the file, set Calculation Month to the prior month and post the difference between recalculated recognition and what it had been." & smFeed
                k = k & smFeed

                Select Case smUSCchoice
                    ' These four codes point to A13, which speaks of increases only and gives the
                    ' D60 text when the omnibus flag is set. Other codes point to A16, which
                    ' covers increases and decreases with no omnibus check.
                    Case "44", "48", "49", "54"

                        k = k & "2)  To preserve what has already been recognized, follow the same logic as when increasing Par." & smFeed
                        k = k & smFeed
                        k = k & PfunModVALRERELDocA("A13")

                    Case Else
                        k = k & "2)  To preserve what has already been recognized, follow the same logic as when changing Par." & smFeed
                        k = k & smFeed
                        k = k & PfunModVALRERELDocA("A16")

                End Select

            Case "A19"
                ' A19 is a second code for the same text as A17. It adds nothing of its own.
                k = k & PfunModVALRERELDocA("A17")

            Case "A20"
                ' The definition of the rate comes from PfunModVALRERELDocF under code F02.
                k = cmBold & "EIR  Effective Interest Rate" & smFeed
                k = k & PfunModVALRERELDocF("F02")
                k = k & smFeed

                Select Case smUSCchoice
                    ' Only "44" and "54" append the Reductions to Par topic after the definition.
                    Case "44", "54"
                        k = k & PfunModVALRERELDocA("A14")

                End Select


            Case "A21"
                'Matured records
                'if not Maturity Summary Report
                If bmVALREREL53ColumnsAthruGonlyIsActive = False Then
                    ' This section is left out when only columns A through G are active. If the
                    ' choice is also outside the four codes below, nothing is added and A21
                    ' returns the "not found" line, which A17 and A22 leave out of their text.
                    k = cmBold & "Early call, sale, redemption, maturity ...." & smFeed
                    k = k & "There may be times when, for whatever reason (sale, trade, early redemption to name a few), a record is not to be maintained until maturity." & smFeed
                    k = k & "To ""Mature"" a record prior to Column D Maturity date:" & smFeed
                    k = k & "     Set the Early/Call Sale column to the desired date." & smFeed
                    k = k & "          The system will recognize the record's entire deferral balance during this month." & smFeed
                    k = k & smFeed
                End If

                Select Case smUSCchoice
                    ' For these codes, A21 continues with the rate change topic and then the Par
                    ' reduction topic. Both follow the bmVALRERELPar2 rules of A28 and A14.
                    Case "44", "48", "49", "54"


                        k = k & smFeed
                        ' A28 is called directly here rather than through A27, so the A29
                        ' effective-rate follow-up is not included.
                        k = k & PfunModVALRERELDocA("A28")
                        k = k & smFeed
                        k = k & PfunModVALRERELDocA("A14")
                        k = k & smFeed

                End Select

            Case "A22"
                ' The A22 text matches A17's tail but has no "Par to Zero" heading and no
                ' VALREREL53 check. A21 and A10 are always joined here, and a "not found" line
                ' from A21 is stripped.
                k = PfunModVALRERELDocA("A21").Replace("Documentation A21 for VALRERELDocA not found", "")
                k = k & PfunModVALRERELDocA("A10")


            Case "A23"
                ' The heading begins with "$". k += smFeed is the same string concatenation as k =
                ' k & smFeed.
                k = cmBold & "$Weighted rates" & smFeed
                k += smFeed
                k = k & "Dollar weighted rates are calculated by multiplying each record's Par times the applicable rate and, at the " & _
                    "subtotal or total level, then dividing the sum of the multiplication result by total Par." & smFeed
                k = k & "     Matured records are excluded from the above multiplication and division, thus not included within the dollar weighted rate result." & smFeed
                k = k & smFeed

            Case "A25"
                'for report 5 - DISPOSED
                k = cmBold & "Report 5) Disposed report" & smFeed
                k = k & "Recognition = Deferral Balance as of Calculation month" & smFeed
                k = k & smFeed

                k = k & "When the system was first released, there was no provision for a worksheet Early/Call Sale column date to deal with records which, " & _
                    "for whatever reason, were to have deferral balances recognized in full prior to Column D Maturity Date." & smFeed
                k = k & "     Early/Call Sale column was released in May, 2010." & smFeed
                k = k & "     Utilizing Early/Call Sale column instructs the system to notify you that one or more records with an Early Maturity meeting " & _
                    "the Calendar Month have been imported.  The system flags the records and provides a separate, easier method for dealing with them " & _
                    "along with other records which might be maturing in the same month." & smFeed
                k = k & smFeed

                k = k & "Prior to this release, the system recognized deferral balances in full using the following procedures which, " & _
                    "should they be necessary for a reason beneficial to your operation, can still be employed." & smFeed
                k = k & smFeed
                k = k & cmBold & "OLD procedure" & smFeed

                k = k & "Prior to Early/Call Sale column date:" & smFeed
                k = k & "Report 5 is typically run after importing records which need to be finalized, meaning their Deferral Balances are " & _
                    "to be recognized to income and expense.  Typically, and for whatever reason, these records have been ""disposed"" prior to their Column D Maturity Date " & _
                    "(AND Early/Call Sale column date does not exist or the cell is blank)." & smFeed
                k = k & "     Example:" & smFeed
                k = k & "     In May, you ran normal monthly reporting for a master file." & smFeed
                k = k & "     In June, some records were cut from the master file and pasted to a disposed file." & smFeed
                k = k & "     They need to have their deferral balance as of the end of May recognized in full." & smFeed
                k = k & "          To recognize the May deferral balance for records in the disposed file:" & smFeed
                k = k & "                1) Paste the disposed records to this software." & smFeed
                k = k & "                2) Set Calculation month to May so the software can calculate deferral balances as of May." & smFeed
                k = k & "                3) Run this report for a Trial Balance, Journal and Posting file with deferral balances." & smFeed

            Case "A26"

                k = cmBold & "Discounts are Income or Expense (Premiums will be the opposite)" & smFeed
                ' cmItalic and cmFont08 both come before the note on the selection buttons. The
                ' body text comes from pfunModDocFASBDiscount.
                k = k & cmItalic & cmFont08 & "(selection buttons on the Import screen)" & smFeed

                '1/15/2004
                k = k & pfunModDocFASBDiscount()
                k = k & smFeed

            Case "A27"
                ' A27 returns A28 in full. This recursion also raises imDocLoop once more.
                k = PfunModVALRERELDocA("A28")

                ' The rate-change topic is always shown. Its effective-rate follow-up (A29) is
                ' shown only when bmVALRERELPar2 is not set.
                If bmVALRERELPar2 = False Then
                    k = k & PfunModVALRERELDocA("A29")
                End If

            Case "A28"
                ' A28 is reached from A27 and from A21 for four smUSCchoice codes.
                k = k & cmBold & "Coupon Rate changes" & smFeed
                k = k & smFeed
                k = k & "Effective December 26, 2017, please view our online version containing worksheet examples." & smFeed
                k = k & "     Bond Purchasers:" & smFeed
                k = k & "     https://www.vendor-docs.example/documentation/Doc-VALREREL40-Columns.html" & smFeed
                k = k & "     Bond Issuers:" & smFeed
                k = k & "     https://www.vendor-docs.example/documentation/Doc-VALREREL40-Columns-Issuers.html" & smFeed
                k = k & smFeed

                ' As in A14, the detailed "#" row layout is shown only when bmVALRERELPar2 is not set.
                ' Otherwise only the heading and the online pointer remain.
                If bmVALRERELPar2 = False Then
                    ' Convertible bond notes come first, then the "#" row column layout for colA
                    ' through colE.
                    k = k & "There may be times when a Coupon Rate changes." & smFeed
                    k = k & "     Note: The following Rate Change method should not be used for a Convertible bond " & _
                        "with a known Convertible date and rate.  Convertible bonds use imported column values to determine when the coupon rate will become " & _
                        "the Convertible rate (and, for the Effective Interest Method verion, Convertible date and rate instruct " & _
                        "the system to calculate a Constant (blended) rate." & smFeed
                    k = k & "     Note: If a Convertible bond has a Rate Change prior to the Convertible date, the Convertible Rate will not be executed inasmuch as the Convertible feature " & _
                        "has been negated by the existence of a new rate." & smFeed
                    k = k & smFeed

                    k = k & "Rate Changes are handled in much the same way as a Reduction to Par." & smFeed
                    k = k & "A ""# Rate Change"" (followed by any description) row for the new Rate can be created)." & smFeed
                    k = k & cmItalic & "     The # sign or # signs on multiple rows must immediately follow the bond record.  No blank rows between a bond record and a # sign(s)." & smFeed
                    k = k & "The ""#"" on a row following a record flags the row as indicating a Rate change and/or reduction to Par for the preceding record." & smFeed
                    k = k & "     colA = # New rate  (or other description after the ""#"" sign)." & smFeed
                    k = k & "     colB = Optional use and only for a Par reduction value (if greater than Par, the system will use then current Par)." & smFeed
                    k = k & "     colC = Optional use and only for a Par reduction Effective date." & smFeed
                    k = k & "     colD = Effective date of Rate change." & smFeed
                    k = k & "     colE = New coupon rate." & smFeed
                    k = k & smFeed

                    ' The example fills only colD and colE for the rate change. colB and colC are
                    ' shown as blank unless there is also a Par reduction.
                    k = k & "Example:   colA = # Rate Change    colB = blank (or 10,000.00 for Par reduction)   colC = blank (or 5/14/yyyy for Par reduction)" & smFeed
                    k = k & "           colD = Effective date of Rate change, such as 8/12/yyyy      colE = 6.75, new Coupon rate." & smFeed
                    k = k & "           The Coupon rate will be changed to 6.75% on 8/12/yyyy" & smFeed
                    k = k & "                If columns B and C contain values, Par will be reduced by colB amount on colC date." & smFeed
                    k = k & smFeed

                    k = k & "Multiple ""#ParReduction"" or ""#RateChange"" rows can be inserted for/following the same record.  " & _
                        "Sequential dating is not required although recommended for clarity." & smFeed
                    k = k & "     Only one ""# Par Reduction"" and/or ""Rate Change"" for the same month is supported.  " & _
                        "If multiple Reductions or Rate changes occur in the same month, please combine them into a single, common date." & smFeed

                    ' This NOTE and the pro-ration paragraph repeat A12's wording. Keep both
                    ' copies in step when editing.
                    k = k & cmBold & "NOTE:  " & _
                    cmSplit & "     When a Rate Change or Par Reduction occurs during a month, the premium or discount balance is calculated to, ""as of"", the dd portion of the applicable date.  " & _
                        "When viewing an amortization or accretion schedule, the percent of accelerated recognition for a Reduction may not agree with the same as one derived by applying " & _
                        "the same percentage against the prior month's ending premium or discount balance." & smFeed

                    k = k & cmBold & "INTEREST PRO-RATION:  " & _
                    cmSplit & "     When a Rate Change or Reduction occurs during a month, interest is pro-rated, meaning interest is calculated on the incoming Par balance for the " & _
                        "number of days TO the applicable date, then on the reduced Par balance and/or rate change for the remainder of the month." & smFeed


                    '5/29/06 build
                    If bmBondsCanHaveCHANGES = True Then
                        ' This is the same CHANGES cross-reference as in A14, under the same
                        ' bmBondsCanHaveCHANGES test.
                        k = k & smFeed
                        k = k & cmBold & "Changes for multiple records" & smFeed
                        k = k & "Also see Help, Topics:  CHANGES rows in Excel" & smFeed
                    End If

                End If

                ' This feed is appended even when bmVALRERELPar2 skipped the detailed section, so
                ' A28 always ends with a blank line.
                k = k & smFeed

            Case "A29"
                '5/22/09
                k = k & cmBold & "Coupon Rate changes and Effective Interest Rate" & smFeed

                k = k & "If a ""# Rate Change"" occurs, the system will calculate a new Effective Interest Rate for the remainder of the term.  " & _
                    "When a ""Rate Change"" occurs during a month, the system calculates what the Cost Basis should be as of the Rate Change date in order to calculate an Effective " & _
                    "Interest rate that will coincide with the remaining term." & smFeed

                k = k & "     Convertible bonds:  " & _
                    "If a ""# Rate Change"" date is earlier or equal to a Convertible date, the system will negate the use of a Constant (blended) Rate as of the Rate Change " & _
                    "date and switch to calculating amortization and accretion based on the difference between the new Coupon Rate (as the Constant Rate) and newly calculated " & _
                    "Effective Interest Rate.  The Convertible Date and Rate will be ignored." & smFeed
                k = k & smFeed

            Case "A30"
                'RH-Row Headers
                k = cmBold & "RH-Row Headers" & smFeed
                k = k & cmItalic & "Applicable only if you ordered the General Ledger Posting option." & smFeed
                k = k & "Row Headers allow you to import user defined group descriptions and are not required by the system." & smFeed
                k = k & "     Row Headers might consist of:" & smFeed
                k = k & "          Category, such as ""RH-Premiums"" and ""RH-Discounts""." & smFeed
                k = k & "          Broker, such as ""RH-Ted's Bonds"" and ""RH-Mary's Brokerage""." & smFeed
                k = k & "          Other categories as desired." & smFeed
                k = k & smFeed

                k = k & "Sample:" & smFeed
                k = k & "Column A" & smFeed
                k = k & "RH-MyGroup1" & smFeed
                k = k & "MyRecord1 (and other column data required for that record)" & smFeed
                k = k & "MyRecord5" & smFeed
                k = k & "RH-MyGroup2" & smFeed
                k = k & "MyRecord2" & smFeed
                k = k & smFeed
                k = k & "The system will import a worksheet Row Header when the following conditions are met:" & smFeed
                ' These lines list the three letter-case forms of the RH- prefix that the text
                ' names.
                k = k & "     Column A begins with ""RH-"" or ""Rh-"" or ""rh-""" & smFeed
                k = k & "          (inform the system Column A is a Row Header)" & smFeed
                k = k & "     Column B is blank" & smFeed
                k = k & "          (other columns may contain other values which won't be imported)" & smFeed
                k = k & smFeed
                k = k & "When the above conditions are met:" & smFeed
                k = k & "     The system imports Column A as a Row Header." & smFeed
                k = k & "     The system exports Row Headers." & smFeed
                ' The report and graph lines are listed only when the VALREREL53 variant is not active.
                ' Import and export of Row Headers are listed in every case.
                If bmVALREREL53IsActive = False Then
                    ' These two lines are the only part of A30 that depends on the VALREREL53
                    ' variant.
                    k = k & "     A Row Header report can be generated." & smFeed
                    k = k & "     A Row Header Graph can be generated." & smFeed
                End If
                k = k & smFeed

                ' Every A30 result ends with the Column Headers topic from A31.
                k = k & PfunModVALRERELDocA("A31")

            Case "A31"

                '5/16/17
                k = cmBold & "Column Headers - Excel" & smFeed
                k = k & "Column Headers in the Excel template provided with the software contain both a description of Column values and Excel comments " & _
                    "documenting the type of values and, where applicable, the interaction between one column and another." & smFeed
                k = k & smFeed

                ' The line breaks after "&" rely on implicit line continuation, so no "_" is
                ' needed here.
                k = k &
                    "When importing an Excel worksheet, it is best to use the import option." & smFeed
                k = k &
                    "     Or, if need be, open the file, highlight and copy an entire worksheet." & smFeed
                k = k &
                    "     To highlight an entire worksheet, click the upper left corner." & smFeed

                k = k & smFeed

            Case "A32"
                ' A32 opens with "k = k &" on an empty k. This gives the same result as the "k ="
                ' form used in other cases.
                k = k & cmBold & "Import rows only" & smFeed
                k = k & "     The system will accept what is referred to as a ""Row copy""." & smFeed
                k = k & "     To do so:" & smFeed
                k = k & "          Highlight one or more rows." & smFeed
                k = k & "          Copy and paste to the software import screen." & smFeed
                k = k & "          The system expects the first row to be Column Headers and, as such, the first copied row will not be imported." & smFeed

                k = k & smFeed
                ' The rest of the topic comes from modfunVALRERELCopyFromRowText and is appended
                ' after a blank line.
                k = k & modfunVALRERELCopyFromRowText()

            Case "A51"
                ' A51 and A52 both point to File, Print Preferences and then append the Par to
                ' Zero topic.
                k = k & cmBold & "Callable bonds" & smFeed
                k = k & smFeed
                k = k & "When a Callable bond reaches its call date, the system can treat the bond as if it had been called." & smFeed
                k = k & "Or, if the bond isn't called, the system can the ""keep the bond going""." & smFeed

                k = k & smFeed
                k = k & "Along the top row of this screen, click ""File, Print Preferences"" to keep a bond going after the call date if the bond was not called." & smFeed

                k = k & smFeed
                k = k & PfunModVALRERELDocA("A17")

            Case "A52"
                ' Like A51, A52 ends by appending A17.
                k = k & cmBold & "Sale or early redemption of a bond" & smFeed
                k = k & smFeed
                k = k & "When a bond has a Sale Date or Early Redemption Date, the system can recognize any remaining premium or discount balance " & _
                    "in full and reduce Cost Basis/Book Value." & smFeed
                k = k & "Or the system can ""leave"" these values as they were as of the sale month." & smFeed

                k = k & smFeed
                k = k & "Along the top row of this screen, click ""File, Print Preferences"" to elect which method you prefer." & smFeed

                k = k & smFeed
                k = k & PfunModVALRERELDocA("A17")

            Case "A53"
                '1/24/17
                k = k & cmBold & "Constant Rate" & smFeed
                k = k & smFeed

                k = k & "If there is no Convertible rate and no ""#"" change rows in the Excel file, this column is calculated as Par X Coupon." & smFeed
                k = k & smFeed

                k = k & "If there is a Convertible rate or ""#"" change rows in the Excel file, this column is calculated as Par X Constant rate." & smFeed
                k = k & "     Constant rate is calculated by the software using an iterative technique to produce a SINGLE rate which, " & _
                    "when applied to reductions to Par and Coupon rate changes, will generate the same TOTAL as the Coupon Interest column." & smFeed
                k = k & cmItalic & "     (penny differences may occur between Totals due to rounding)" & smFeed

                k = k & "If the Excel file contains ""##"" change rows, which indicate an unforeseen change that occurred at some point during the " & _
                    "bond's term, the system will calculate a NEW Constant rate from that point forward and will be displayed on the bond schedule." & smFeed
                k = k & "     In such a case(s), the Totals for interest at the Coupon rate will not agree with interest at the Constant rate " & _
                    "because the Constant rates have changed.  The first Constant rate never completed its term.  The difference will represent the sum of the first " & _
                    "Constant rate during its term plus the sum of the second Constant rate for its term, minus Coupon interest." & smFeed

                k = k & smFeed

                k = k & "All changes due to a Convertible rate and/or Excel file ""#"" rows occur on the 1st of the month." & smFeed

                k = k & smFeed

            ' An unlisted code leaves k empty, which leads to the "not found" branch below.
            Case Else

        End Select

        'restore value
        bHasMasterFile = bSaveHasMasterFile

        ' A non-empty k is returned as is, even when it holds only line feeds, as in A02.
        If k <> "" Then
            PfunModVALRERELDocA = k
        Else
            ' The message embeds sNumber. A17 and A22 remove the exact text produced for "A21", so
            ' changing this wording would leave the message inside their results.
            PfunModVALRERELDocA = "Documentation " & sNumber & " for VALRERELDocA not found"
        End If

    End Function

End Module
