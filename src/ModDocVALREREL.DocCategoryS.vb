' Builds help-screen text for this module from a key: each Select branch either joins its own
' lines, using moddata formatting codes and smFeed line breaks, or passes the key to PfunModDocS.
' Some keys reuse others through recursive calls, so S00 wraps S02, and S02 in turn appends S03.
' The shared counter imDocLoop decides whether a header from HS() opens the text, and it is
' increased on every call, nested ones included, so the header can only appear when the outermost
' call finds it at 1. Flags such as bShortFile, bmMarketing and smPricePageLink turn demo and
' ordering lines on or off. A key that produces no text returns a not-found message that names the
' key.
Partial Module ModDocVALREREL

    ''' <summary>
    ''' Returns formatted help text for sNumber. Branches that Return directly bypass both the
    ''' header handling and the not-found check at the end, while every other branch, including the
    ''' empty ones, reaches that check.
    ''' </summary>
    Friend Function PfunModVALRERELDocS(ByVal sNumber As String) As String
        'called from ModDoc subroutines to create module Help screens 01 thru 99
        Dim smStatus As String = ""
        ' The text starts with HS() plus a feed only when imDocLoop is exactly 1. Branches that
        ' begin by assigning smStatus with = replace this header, so it survives only in branches
        ' that append, such as S03 and S43. It also survives in the empty keys S01, S60 and Case
        ' Else, where it makes smStatus non-empty, so the header alone is returned instead of the
        ' not-found message.
        If imDocLoop = 1 Then smStatus = HS() : smStatus = smStatus & moddata.smFeed
        ' The counter is increased before dispatching, so nested calls see a larger value.
        ' Entering S00 with imDocLoop 1 leaves it at 2 when S02 runs and 3 when S02 asks for S03,
        ' so neither nested call adds a header. Nothing in this function sets it back.
        imDocLoop = imDocLoop + 1
        Select Case sNumber
            Case "S00" 'screen#20 add product
                ' Starts from the full overview by assignment; that overview is S02, which already
                ' ends with S03. This screen is therefore the overview followed by the left-panel
                ' instructions, and any header set above is discarded.
                smStatus = PfunModVALRERELDocS("S02")
                smStatus = smStatus & "Click the label in the left panel to select and display amortization schedules for various methods." & moddata.smFeed
                smStatus = smStatus & "     (If you have only one product the screen will automatically open)" & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
            ' S01 has no body and falls through to the end, which gives the not-found message
            ' unless the header was set above.
            Case "S01"
            Case "S02" 'screen#2 overview
                ' When bmVALREREL310IsActive is set, the overview comes from
                ' pfunVALREREL310Overview instead of the built list below. Both paths still
                ' receive the S03 text at the end of this branch.
                If bmVALREREL310IsActive Then
                    smStatus = pfunVALREREL310Overview("")

                Else
                    ' Assigns rather than appends, so the list overview begins with its own green
                    ' 14-point heading and drops any header.
                    smStatus = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Overview" & moddata.smFeed
                    smStatus = smStatus & moddata.smFeed
                    smStatus = smStatus & "The software is a perfect solution to many different accounting requirements." & moddata.smFeed
                    smStatus = smStatus & moddata.smFeed
                    smStatus = smStatus & "Depending upon what you order, the software handles:" & moddata.smFeed
                    smStatus = smStatus & moddata.smFeed
                    ' Walks indices 1 to 70 in order but writes a line only for the listed ones,
                    ' so output follows the index order, not the grouping of the Case clauses: 1,
                    ' 2, 3, 5, 6, 7, 8, 12, 13, 14, 15, 16, 20, 30, 31, 40, 44, 60, 61, which is
                    ' nineteen entries. Every other index, and every index above 61, adds nothing.
                    For i = 1 To 70
                        Select Case i
                            ' These indices, like 30 and 31 below, print the bare name from
                            ' modfunUSCname with no prefix. Each entry, in every group, is
                            ' followed by a blank line.
                            Case 20, 60
                                smStatus = smStatus & "     " & modfunUSCname(i) & "." & moddata.smFeed
                                smStatus = smStatus & moddata.smFeed
                            Case 30, 31
                                smStatus = smStatus & "     " & modfunUSCname(i) & "." & moddata.smFeed
                                smStatus = smStatus & moddata.smFeed
                            ' This group gets the FASB 91 prefix; for i = 5 the line is five
                            ' spaces, "FASB 91 amortization for ", then modfunUSCname(5) and a
                            ' period.
                            Case 1, 2, 3, 5, 13, 40, 44
                                smStatus = smStatus & "     FASB 91 amortization for " & modfunUSCname(i) & "." & moddata.smFeed
                                smStatus = smStatus & moddata.smFeed
                            ' This group gets the monthly amortization prefix. Index 61 alone gets
                            ' the depreciation wording below.
                            Case 6, 7, 8, 12, 14, 15, 16
                                smStatus = smStatus & "     Monthly amortization for " & modfunUSCname(i) & "." & moddata.smFeed
                                smStatus = smStatus & moddata.smFeed
                            Case 61
                                smStatus = smStatus & "     Monthly depreciation for " & modfunUSCname(i) & "." & moddata.smFeed
                                smStatus = smStatus & moddata.smFeed
                        End Select
                    Next
                End If
                ' Appended after either overview path, so the S02 screen always ends with the
                ' results list. The recursive call finds imDocLoop above 1, so it adds no second
                ' header.
                smStatus = smStatus & PfunModVALRERELDocS("S03")
            Case "S03" 'screen#3 display results
                ' Appends rather than assigns, so when S03 is the outermost request with imDocLoop
                ' 1, the HS() header stays in front. When it is reached from S02, it starts from
                ' an empty string.
                smStatus = smStatus & "Calculation results can be:" & moddata.smFeed
                smStatus = smStatus & "     Viewed" & moddata.smFeed
                smStatus = smStatus & "     Sent to a printer" & moddata.smFeed
                smStatus = smStatus & "     Copied for pasting elsewhere, such as Excel" & moddata.smFeed
                smStatus = smStatus & "     Sent directly to and automatically open Excel" & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
            Case "S04" 'screen#2 help system
                ' Starts fresh with the bold green heading, replacing any header set above.
                smStatus = moddata.cmBold & moddata.cmfont14 & moddata.cmGreen & "Help System" & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & moddata.cmBold & moddata.cmFont12 & "Help " & moddata.cmSplit & "is available on a systemwide basis." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & moddata.cmBold & "Every screen:" & moddata.smFeed
                smStatus = smStatus & "     Hovering the cursor over a selection produces a brief explanation of its function." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                ' The doubled quotes place literal quotation marks around the menu item name in
                ' the displayed text.
                smStatus = smStatus & "     Each screen contains its own Help text which can be enlarged by right clicking the mouse and selecting ""View on Help screen""." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & moddata.cmBold & "Menu screens:" & moddata.smFeed
                smStatus = smStatus & "     " & moddata.smMouseRightClick & " the mouse for Help." & moddata.smFeed
                smStatus = smStatus & "     To open the complete Help system:" & moddata.smFeed
                smStatus = smStatus & "        From a screen's upper left corner," & moddata.smFeed
                smStatus = smStatus & "        click Help, Help Topics." & moddata.smFeed
                smStatus = smStatus & "          (not available here because Help is already open)" & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                'region-cultureNumbers
                If Not modCultureIsOurCulture Then
                    ' The regional-settings note is added only when modCultureIsOurCulture is
                    ' False.
                    smStatus = smStatus & moddata.cmBold & "Dates and Numbers - Regional Settings" & moddata.smFeed
                    smStatus = smStatus & "Much of the documentation examples for date and numbers utilize US English regional settings." & moddata.smFeed
                    smStatus = smStatus & "     When entering data, substitute your Regional date and number formats." & moddata.smFeed
                    smStatus = smStatus & "     Example:  A documentation Date example might show m/d/yyyy" & moddata.smFeed
                    smStatus = smStatus & "     whereas your Regional setting might require a date format of d/m/yyyy." & moddata.smFeed
                    smStatus = smStatus & moddata.smFeed
                End If
            Case "S05" 'screen#5 hardware
                ' These keys are answered entirely by PfunModDocS and returned as they come, so
                ' neither the header nor the not-found fallback applies to them.
                Return PfunModDocS("S05")
            Case "S22" 'screen#22 save data
                Return PfunModDocS("S22")
            Case "S30" 'screen#30 dates
                Return PfunModDocS("S30")
            Case "S31"
                Return PfunModDocS("S31")
            Case "S40"
                ' Assigns, so the allocation overview starts at its own heading, followed by a
                ' small italic line on how to reopen it.
                smStatus = moddata.cmBold & moddata.cmFont12 & moddata.cmGreen & "Overview for importing and allocating records for general ledger posting" & moddata.smFeed
                smStatus = smStatus & moddata.cmItalic & moddata.cmFont08 & "To view these steps again, click ""Help, Help topics, Overview""." & moddata.smFeed
                ' The ordering hint needs ModForm.qfunTrialDemo() to be True and smPricePageLink
                ' to be non-blank after Trim, so a link made only of spaces counts as none.
                If ModForm.qfunTrialDemo() And Trim(smPricePageLink) <> "" Then
                    smStatus = smStatus & moddata.cmItalic & moddata.cmFont08 & "For prices or to order the software, click ""Help, About this software""." & moddata.smFeed
                End If
                smStatus = smStatus & moddata.smFeed

                ' The steps follow the order the screen expects: paste records first, after which
                ' the Reports icon appears.
                smStatus = smStatus & moddata.cmBold & "Step 1 - Importing records" & moddata.smFeed
                smStatus = smStatus & "Open an Excel file containing records." & moddata.smFeed
                smStatus = smStatus & "     A sample Excel file is included with the software named: AllocationExample.xlsx" & moddata.smFeed
                smStatus = smStatus & "     The file can be any name.  The software can be modified to accommodate different layouts." & moddata.smFeed
                smStatus = smStatus & "Once the file is open:" & moddata.smFeed
                smStatus = smStatus & "     Highlight all records by clicking the upper left corner of the worksheet." & moddata.smFeed
                smStatus = smStatus & "     Click ""Copy"" as if copying the worksheet to another worksheet." & moddata.smFeed
                smStatus = smStatus & "     On this software screen, click ""Paste Records F2""" & moddata.smFeed
                smStatus = smStatus & "Records will appear in the listing at the bottom of the screen." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 2 - Running reports" & moddata.smFeed
                smStatus = smStatus & "Click the icon ""Reports F7"" (appears after Pasting)" & moddata.smFeed
                smStatus = smStatus & "The software will produce the following:" & moddata.smFeed
                smStatus = smStatus & "     Journal Voucher report with debit and credit columns." & moddata.smFeed
                smStatus = smStatus & "     Allocation report showing how selected records were Allocated." & moddata.smFeed
                smStatus = smStatus & "          For more about Allocating, click ""Help, Help topics, Allocating""." & moddata.smFeed
                smStatus = smStatus & "     A second Journal Voucher showing a new set of debit and credit columns." & moddata.smFeed
                smStatus = smStatus & "     A formatted file suitable for uploading journal entries to your general ledger." & moddata.smFeed
                smStatus = smStatus & moddata.cmItalic & "          Simply provide us with desired format and it will be incorporated within the software." & moddata.smFeed
                smStatus = smStatus & "Reports can be viewed, printed and exported to Excel." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                'short file
                If bShortFile Then
                    ' Demo limits are listed only for a short file. The record cap comes from
                    ' ibShortCount formatted with "#0", so 25 prints as 25 and 0 prints as 0
                    ' rather than as nothing.
                    smStatus = smStatus & moddata.smFeed
                    smStatus = smStatus & moddata.cmBold & "Demo note:" & moddata.smFeed
                    smStatus = smStatus & "     Maximum number of records which can be imported is " & Format(ibShortCount, "#0") & "." & moddata.smFeed
                    ' This line has no feed of its own. The feed appended right after the If
                    ' supplies it, and that same feed closes the section when bShortFile is False.
                    smStatus = smStatus & "     Maximum number of distributions per Allocation Method is 5."
                End If
                smStatus = smStatus & moddata.smFeed

            Case "S41"
                ' Assigns, so the bond screen replaces any header with its own title.
                smStatus = moddata.cmBold & moddata.cmFont12 & moddata.cmGreen & "Bond Purchasers amortization and accretion software" & moddata.smFeed
                ' Unlike S40 and S42, the ordering hint here depends only on smPricePageLink, with
                ' no qfunTrialDemo or bmMarketing test.
                If Trim(smPricePageLink) <> "" Then
                    smStatus = smStatus & moddata.cmItalic & moddata.cmFont08 & "For prices or to order the software, click ""Help, About this software""." & moddata.smFeed
                End If
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 1 - Importing bonds and other investments" & moddata.smFeed
                smStatus = smStatus & "Open an Excel file containing records." & moddata.smFeed
                smStatus = smStatus & "     A sample Excel file is included with the software named: BondFile.xlsx" & moddata.smFeed
                smStatus = smStatus & "     A file can be any name." & moddata.smFeed
                smStatus = smStatus & "Once the file is open:" & moddata.smFeed
                smStatus = smStatus & "     Highlight all records by clicking the upper left corner of the worksheet." & moddata.smFeed
                smStatus = smStatus & "     Click ""Copy"" as if copying the worksheet to another worksheet." & moddata.smFeed
                smStatus = smStatus & "     On this software screen, click icon ""Paste F6""" & moddata.smFeed
                smStatus = smStatus & "Records will appear in the listing at the bottom of the screen." & moddata.smFeed
                ' Describes the per-row schedule that opens on a double-click, after the pasted
                ' records are listed.
                smStatus = smStatus & "Double click a row to view a lifetime amortization or accretion schedule for that record." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 2 - Changing the calendar month, year" & moddata.smFeed
                smStatus = smStatus & "Amortization and accretion will be calculated for the current month." & moddata.smFeed
                smStatus = smStatus & "Change the dropdown calendar to a different month to view calculations for selected month." & moddata.smFeed
                ' States that only the month and year of the calendar drive the monthly figures,
                ' with the day used only by the Market Position Quote Report.
                smStatus = smStatus & "     The ""dd"" day portion of a month is not taken into consideration except when running the ""Market Position Quote Report""." & moddata.smFeed
                smStatus = smStatus & "Change calendar to any beginning month and change ""Months to Calculate"" dropdown to create a range of months." & moddata.smFeed

                smStatus = smStatus & "     (""Months to calculate"" dropdown will appear after pasting)." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & moddata.cmBold & "Step 3 - Running reports" & moddata.smFeed
                smStatus = smStatus & "Click the icon ""Reports F8"" (appears after pasting)" & moddata.smFeed
                smStatus = smStatus & "The software will provide a list of available reports." & moddata.smFeed
                smStatus = smStatus & "      Reports can be viewed, printed and exported to Excel." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                ' The demo note is shown whenever bShortFile is set, with no bmMarketing test,
                ' unlike S42 and S43.
                If bShortFile Then
                    smStatus = smStatus & moddata.cmBold & "Demo note:" & moddata.smFeed
                    smStatus = smStatus & "     Maximum number of records which can be imported is " & Format(ibShortCount, "#0") & "." & moddata.smFeed
                    smStatus = smStatus & "     Par must fall within a range of $76,000 to $84,000." & moddata.smFeed
                    smStatus = smStatus & "     Click the File menu and select ""Bond Settings"" to verify settings are correct for you." & moddata.smFeed
                End If
                smStatus = smStatus & moddata.smFeed

            Case "S42" 'SFAS 115
                ' Begins with a blank line by assignment, so a header set above is replaced.
                smStatus = moddata.smFeed
                smStatus = smStatus & moddata.cmBold & moddata.cmFont12 & moddata.cmGreen & "GAAP Accounting Software"
                ' The title is left open so the marketing suffix can join it on the same line.
                ' Each branch supplies the single feed that closes it.
                If bShortFile And bmMarketing Then
                    smStatus = smStatus & " - Easy to operate" & moddata.smFeed
                Else
                    smStatus = smStatus & moddata.smFeed
                End If

                ' The ordering hint needs all three conditions: qfunTrialDemo True, a non-blank
                ' trimmed link, and bmMarketing False.
                If ModForm.qfunTrialDemo() And Trim(smPricePageLink) <> "" And Not bmMarketing Then
                    smStatus = smStatus & moddata.cmItalic & moddata.cmFont08 & "For prices or to order the software, click ""Help, About this software""." & moddata.smFeed
                End If
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 1 - Importing records" & moddata.smFeed
                ' Unlike S41, this step also offers opening a file from the screen's own icon
                ' before copying and pasting.
                smStatus = smStatus & "Open an Excel file containing records or click icon ""Open a file  F7"" at the top of this screen." & moddata.smFeed
                smStatus = smStatus & "     A sample Excel file is included with the software." & moddata.smFeed
                smStatus = smStatus & "     A file can be any name." & moddata.smFeed
                smStatus = smStatus & "Once the file is open:" & moddata.smFeed
                smStatus = smStatus & "     Highlight all records by clicking the upper left corner of the worksheet." & moddata.smFeed
                smStatus = smStatus & "     Click ""Copy"" as if copying the worksheet to another worksheet." & moddata.smFeed
                smStatus = smStatus & "     On this software screen, click icon ""Paste F6""" & moddata.smFeed
                smStatus = smStatus & "Records will appear in the listing at the bottom of the screen." & moddata.smFeed
                smStatus = smStatus & "Double click a row to view a lifetime recognition schedule for that record." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 2 - Running reports" & moddata.smFeed
                smStatus = smStatus & "Click the icon ""Reports F8"" (appears after pasting)" & moddata.smFeed
                smStatus = smStatus & "The software will provide a list of available reports." & moddata.smFeed
                smStatus = smStatus & "     Reports can be viewed, printed and exported to Excel." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                ' Here the calendar step comes after reports, the reverse of the order used in S41
                ' and S43.
                smStatus = smStatus & moddata.cmBold & "Step 3 - Changing the calendar month, year" & moddata.smFeed
                smStatus = smStatus & "Recognition will be calculated for the dropdown Calendar month." & moddata.smFeed
                smStatus = smStatus & "Change the dropdown Calendar to a different month to view calculations for selected month." & moddata.smFeed
                smStatus = smStatus & "     The ""dd"" day portion of a month is not taken into consideration." & moddata.smFeed
                smStatus = smStatus & "Change Calendar to any beginning month.  Change ""Months to Calculate"" dropdown to create a range of months." & moddata.smFeed
                smStatus = smStatus & "     (""Months to calculate"" dropdown will appear after records have been pasted)." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                ' Demo limits are shown for a short file unless in marketing mode. bmVALREREL574
                ' switches to the debt wording, with sDebt naming the record type.
                If bShortFile And Not bmMarketing Then
                    smStatus = smStatus & moddata.cmBold & "Demo note:" & moddata.smFeed
                    If bmVALREREL574 Then
                        smStatus = smStatus & "     Maximum number of " & sDebt & " records which can be imported is " & Format(ibShortCount, "#0") & "." & moddata.smFeed
                        smStatus = smStatus & "     Debt for each must fall within a range of $10,000,000 to $15,000,000." & moddata.smFeed
                    Else
                        smStatus = smStatus & "     Maximum number of records which can be imported is " & Format(ibShortCount, "#0") & "." & moddata.smFeed
                        smStatus = smStatus & "     Par must fall within a range of $76,000 to $84,000." & moddata.smFeed
                        smStatus = smStatus & "     Click the File menu and select ""Bond Settings"" to verify settings are correct for you." & moddata.smFeed
                    End If
                End If
                smStatus = smStatus & moddata.smFeed

            Case "S43"  'fees
                ' Appends, so with imDocLoop 1 the header stays above this title, unlike S41 and
                ' S42.
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & moddata.cmBold & moddata.cmFont12 & moddata.cmGreen & "FASB 91 Loan Fees Amortization Software" & moddata.smFeed
                ' Both ordering lines need bmMarketing False and a non-blank trimmed link. The
                ' nested Ifs act as a single And and add the two lines together or not at all.
                If Not bmMarketing Then
                    If Trim(smPricePageLink) <> "" Then
                        smStatus = smStatus & moddata.cmItalic & moddata.cmFont08 & "For prices or to order the software, click ""Help, About this software""." & moddata.smFeed
                        smStatus = smStatus & moddata.cmItalic & moddata.cmFont08 & "Other versions of the software allow you to import a file extracted from a loan servicing system in order to account for rate changes, irregular paydowns to loan principal and payoffs." & moddata.smFeed
                    End If
                End If
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 1 - Importing loans, other types of records" & moddata.smFeed
                smStatus = smStatus & "Open an Excel file containing sample records." & moddata.smFeed
                smStatus = smStatus & "     An Excel file is included with the software named: LoanFile-OriginalBalancesWith4Fees.xlsx" & moddata.smFeed
                smStatus = smStatus & "     A file can be any name." & moddata.smFeed
                smStatus = smStatus & "Once the file is open:" & moddata.smFeed
                smStatus = smStatus & "     Highlight all records by clicking the upper left corner of the worksheet." & moddata.smFeed
                smStatus = smStatus & "     Click ""Copy"" as if copying the worksheet to another worksheet." & moddata.smFeed
                smStatus = smStatus & "     On this software screen, click icon ""Paste F6""" & moddata.smFeed
                ' The fee-set selection steps appear only when bmVALREREL10ImportMultipleFees is
                ' set. The steps around them are the same either way.
                If bmVALREREL10ImportMultipleFees Then
                    smStatus = smStatus & "Double click an option regarding ""which"" set of fees (up to 4 per loan) are to be amortized." & moddata.smFeed
                    smStatus = smStatus & "     You do not need to use all fees.  One is sufficient." & moddata.smFeed
                    smStatus = smStatus & "     Selecting ""All fees"" will import all fees and provide a subtotal for each record." & moddata.smFeed
                End If
                smStatus = smStatus & "Records will appear in the listing at the bottom of the screen." & moddata.smFeed
                smStatus = smStatus & "     Double click a row to view a lifetime fee amortization schedule for that record." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 2 - Changing the calendar month, year" & moddata.smFeed
                smStatus = smStatus & "Fee Amortization will be calculated for the current month." & moddata.smFeed
                smStatus = smStatus & "Change the dropdown calendar to a different month to view calculations for selected month." & moddata.smFeed
                smStatus = smStatus & "     The ""dd"" day portion of a month is not taken into consideration." & moddata.smFeed
                smStatus = smStatus & "Change calendar to any beginning month and change ""Number of months to calculate"" dropdown to create a range of months." & moddata.smFeed
                smStatus = smStatus & "     (""Number of months to calculate"" dropdown will appear after pasting)." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & moddata.cmBold & "Step 3 - Running reports" & moddata.smFeed
                smStatus = smStatus & "Click the icon ""Reports F8"" (appears after pasting)" & moddata.smFeed
                ' Points the user to one specific report in the list, unlike S41 and S42, which
                ' only mention the list.
                smStatus = smStatus & "The software will provide a list of available reports.  Select ""Monthly report stream:  Trial Balance ...""" & moddata.smFeed
                smStatus = smStatus & "      Reports can be viewed, printed and exported to Excel." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                ' The demo note needs a short file and bmMarketing False, the same rule as in S42.
                If bShortFile And Not bmMarketing Then
                    smStatus = smStatus & moddata.cmBold & "Demo note:" & moddata.smFeed
                    smStatus = smStatus & "     Maximum number of records which can be imported is " & Format(ibShortCount, "#0") & "." & moddata.smFeed
                    smStatus = smStatus & "     Principal must fall within a range of $100,000 to $300,000." & moddata.smFeed
                    smStatus = smStatus & "          Add some of your loans to Excel and import the file again." & moddata.smFeed
                End If
                smStatus = smStatus & moddata.smFeed

            Case "S60"
            Case "S61" 'printer
                ' Starts from the shared printer text from PfunModDocS and appends the
                ' Paste-screen note. Unlike the keys that return PfunModDocS directly, this result
                ' still goes through the check at the end.
                smStatus = PfunModDocS("S61")
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & "From the Paste screen, edit printer settings by clicking ""File"" at the top of the screen, then ""Print Preferences""." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

            Case "S70" 'date
                ' Assigns, so the date screen starts at its bold heading with no header.
                smStatus = moddata.cmBold & "Dates" & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
                smStatus = smStatus & "The system accepts date values which adhere to Microsoft standard date formats as established in Regional Settings from the Control Panel." & moddata.smFeed
                ' If reading or cutting the culture value throws, the Catch discards the exception
                ' and skips the sentence and its blank line. Nothing partial is added, because
                ' each concatenation finishes before its assignment, and the rest of the date text
                ' follows either way.
                Try
                    ' TwoDigitYearMax is the last year a two-digit year maps to in the current
                    ' culture's calendar. For a value of 2049, Substring(2) keeps "49", so the
                    ' text says a yy above 49 becomes 19yy.
                    Dim year As String = System.Globalization.CultureInfo.CurrentCulture.Calendar.TwoDigitYearMax.ToString
                    smStatus = smStatus & "Based on your Regional Settings, a ""yy"" 2 digit Calendar year greater than " & year.Substring(2) & " will become 19yy." & moddata.smFeed
                    smStatus = smStatus & moddata.smFeed

                Catch ex As Exception
                End Try
                ' The slash-format rule is written regardless of whether the culture lookup above
                ' succeeded.
                smStatus = smStatus & "2 Digit Year ""/yy""" & moddata.smFeed
                smStatus = smStatus & "When Regional Date Settings incorporate slashes, such as m/d/yyyy, the system will convert a 2 digit year of ""/yy"" to ""/20yy""." & moddata.smFeed
                smStatus = smStatus & "     However, it is recommended the year portion of a date be entered as four (4) digits." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed

                smStatus = smStatus & "4 digit year""/yyyy""" & moddata.smFeed
                smStatus = smStatus & "In a few rare instances for which we were unable to determine the cause and may have been related to inconsistent Customized date settings, clients were employing a 4 digit year but still needed to ""bump"" the Regional Date Settings ending 2 digit Calendar Year to a year that was greater than the most future year being employed." & moddata.smFeed
                smStatus = smStatus & moddata.smFeed
            Case "S71" 'date stop
                ' Uses the same two-digit value as S70, so 2049 gives "ending 2 digit Calendar
                ' Year=49". There is no Try here, so an exception from this line leaves the
                ' function and reaches the caller.
                Dim smText = "ending 2 digit Calendar Year=" & System.Globalization.CultureInfo.CurrentCulture.Calendar.TwoDigitYearMax.ToString.Substring(2)
                ' Assigns, so this short italic note replaces any header and is returned alone.
                smStatus = moddata.cmItalic & moddata.cmFont08 & "(if using a 2 digit yy year, Regional Date Setting for """ & smText & """ may be causing the system to derive an incorrect century.  A 4 digit yyyy may be required.)" & moddata.smFeed

            Case "S99"
                ' Passes the key on unchanged and returns the result directly, as S05 through S31
                ' do.
                Return PfunModDocS(sNumber)
            ' Unknown keys add nothing here and fall to the check below.
            Case Else

        End Select
        ' A branch that left smStatus empty, meaning S01, S60 and unknown keys when no header was
        ' added, produces a message naming the key. For "S77" the caller receives "Documentation
        ' S77 for VALRERELDocS not found". Assigning to the function name sets the value returned
        ' at End Function.
        If smStatus <> "" Then
            PfunModVALRERELDocS = smStatus
        Else
            PfunModVALRERELDocS = "Documentation " & sNumber & " for VALRERELDocS not found"
        End If

    End Function

End Module
