' Builds the help text shown for LSBO field, History and report topics, returning one string per
' topic code such as "F31" or "H02". Each function maps a code to text assembled from formatting
' markers, feed separators and field names looked up in saFName by field number. The three
' functions share the module-level counter imDocLoop: a call that finds it at 1 puts a header in
' front of its text, and each call raises it before choosing the topic, so a nested call made
' after that adds no second header. Several codes pull in text from other documentation functions
' or call their own function again for a related code. A code that produces no text yields a "not
' found" message naming the code.
Partial Module ModLSBO

    ''' <summary>
    ''' Returns the help text for a field topic code. The result starts with the HF header only
    ''' while the shared counter is still 1. The Select then appends or builds the topic body, and
    ''' codes not listed fall through with nothing appended.
    ''' </summary>
    Friend Function PfunModLSQDocF(ByVal sNumber As String) As String
        ' Accumulates the topic text; if it is still empty after the Select, the not-found message
        ' is returned instead.
        Dim sDoc As String = ""

        ' First call of a documentation pass: put the HF header and a feed in front of the topic
        ' text.
        If imDocLoop = 1 Then
            sDoc = HF()
            sDoc = sDoc & smFeed
        End If

        ' The counter is raised before the Select so that the nested calls below (F30 calling F31,
        ' F32 calling F33, and so on) find it above 1 and skip the header. Example: entering with
        ' the counter at 1, it is already 3 when the nested call for F31 starts.
        imDocLoop = imDocLoop + 1

        imDocLoop = imDocLoop + 1
        ' Each odd-numbered code (F31, F33, F35, F37, F39) holds only a body. The even code just
        ' before it adds a green bold title and then calls this function for the odd code.
        Select Case sNumber

            ' Keyboard help for the editing screen; the text from SCF() comes first, followed by
            ' the Choices list.
            Case "F00"
                sDoc = sDoc & SCF()
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & cmFont12 & "Choices" & smFeed
                sDoc = sDoc & "Click or press:" & smFeed

                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "F1 " & cmSplit & "Displays the documenation for the field number being viewed on a larger screen with option to print." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "F3 " & cmSplit & "View/print field values as source document for permanent storage." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "F7 " & cmSplit & "Automatically imports a field value from other records or, if applicable, a value from the field's Description File." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "F8 " & cmSplit & "Displays Remittance Posting history for the record being edited." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "Finished  F4" & smFeed
                sDoc = sDoc & "When finished editing a new or existing record, the system will verify field values are of a proper format.  Should errors be detected, such as an invalid date, a list of the errors will be presented.  New field values can not be saved while errors exist." & smFeed
                sDoc = sDoc & smFeed
                ' Field names are read from saFName at run time, so the example shows the current
                ' names of fields 23 and 29 rather than fixed labels.
                sDoc = sDoc & "The system also verifies field values correlate with one another.  For instance, if Field 23, " & saFName(23) & ", is 100%, then Field 29, " & saFName(29) & ", must be ""N""." & smFeed
                sDoc = sDoc & "     Information regarding field correlation values is displayed with each field description." & smFeed
                sDoc = sDoc & smFeed

            ' F02 contributes only a feed, plus the header when it is the first call of a pass.
            Case "F02"
                sDoc = sDoc & smFeed

            Case "F20" ' Field Values
                sDoc = sDoc & "Fields contain values comprising different types of records.  In this system, they also refer to data input values, such as during Remittance Posting." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "For more about record fields, click:" & smFeed
                ' Each link string begins with a three-character topic code followed by its
                ' caption; F99 and F21 are codes handled by this same function.
                sDoc = sDoc & "     " & cmSplit & cmLink & "F99LSBO Records" & smFeed
                sDoc = sDoc & "     " & cmSplit & cmLink & "D00Detail Loans (maintained in a worksheet)" & smFeed
                sDoc = sDoc & "     " & cmSplit & cmLink & "F21Remittance Posting" & smFeed
                sDoc = sDoc & smFeed

            ' Builds the Remittance Posting field list by walking every field number from 1 to
            ' imMaxFields and keeping only the numbers that appear on that screen.
            Case "F21"
                sDoc = cmFont12 & cmBold & cmGreen & "Remittance Posting Screen Fields" & smFeed
                sDoc = sDoc & smFeed
                For imX As Integer = 1 To imMaxFields
                    Select Case imX
                        ' Fields 2 to 4 take their text from pfunModLSBOPostingHelp, with no name
                        ' heading added here.
                        Case 2, 3, 4
                            sDoc = sDoc & pfunModLSBOPostingHelp(imX)
                            sDoc = sDoc & smFeed
                        ' Each listed field gets a green bold heading with its name, then its
                        ' general field help. Example: imX = 50 falls in 48 To 57, so saFName(50)
                        ' is written as a heading followed by pfunModLSBOFieldHelp(50). imX = 58
                        ' matches no case and is skipped, and numbers above imMaxFields are never
                        ' reached.
                        Case 24, 27, 48 To 57, 59 To 64

                            sDoc = sDoc & cmBold & cmFont12 & cmGreen & saFName(imX) & smFeed
                            sDoc = sDoc & pfunModLSBOFieldHelp(imX)
                            sDoc = sDoc & smFeed
                    End Select
                Next

            ' The title is the name of field 27 and the body comes from F31. Asking for F31 alone
            ' gives the same body without the title.
            Case "F30"
                sDoc = cmGreen & cmBold & cmFont12 & saFName(27) & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocF("F31")

            Case "F31"
                ' This body is built by appending, so when F31 is requested directly on the first
                ' call of a pass, the HF header stays in front of it.
                sDoc = sDoc & "If Field 26, " & saFName(26) & ", is ""Y"", the system will calculate a P&I for the Pool during Remittance posting." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "The system will calculate a P&I during Remittance Posting when the Paid To Date is advanced one month and principal is received." & smFeed
                sDoc = sDoc & cmItalic & cmFont08 & "     (when the Paid To Date is advanced more than one month, the following Principal reduction due to normal payment activity can not be accurately determined.)" & smFeed
                sDoc = sDoc & "P= Principal received minus Paydown/Payoff principal." & smFeed
                sDoc = sDoc & "plus" & smFeed
                sDoc = sDoc & "I= Interest calculated for one month on the previous month's Balance." & smFeed

                sDoc = sDoc & smFeed
                sDoc = sDoc & "The P&I is needed to:" & smFeed
                sDoc = sDoc & "     Calculate a Maturity Date if Field 33, " & saFName(33) & ", is set to ""Y""." & smFeed
                sDoc = sDoc & "     Calculate a monthly accrual when Paid To Dates are in the past and the system must amortize the Pool balance at the Pool rate." & smFeed

                sDoc = sDoc & smFeed
                sDoc = sDoc & "If Field 26 " & saFName(26) & " is ""N"" and Field 25 " & saFName(25) & " is greater than zero, a P&I amount must be entered, typically the sum of all loan P&I payments." & smFeed
                sDoc = sDoc & "     If the Pool is a Participation, an entered P&I should represent your portion." & smFeed
                sDoc = sDoc & "     If you own 90% of a Pool, this field would most likely be 90% of the total P&I payments." & smFeed
                sDoc = sDoc & "     (the system will ask if an entered or edited P&I should automatically be reduced by %Owned upon Field Editing screen and Remittance Posting screen successful ""Finished F4"")" & smFeed
                sDoc = sDoc & smFeed

            ' The title is the name of field 12 and the body comes from F33, which explains when a
            ' Maturity Date is calculated.
            Case "F32"
                sDoc = cmGreen & cmBold & cmFont12 & saFName(12) & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocF("F33")

            Case "F33"
                sDoc = sDoc & "The date by which principal balance should become zero.  This date is also used when creating maturity reports." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "If Field 33, Calculate Maturity Date, is ""Y"", the system will calculate a Maturity Date." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "The calculation uses the following values:" & smFeed
                ' The three inputs to the maturity calculation are listed by field name (fields
                ' 25, 21 and 27). The name of field 24 is then given as the value used when any
                ' input is zero.
                sDoc = sDoc & saFName(25) & smFeed
                sDoc = sDoc & saFName(21) & smFeed
                sDoc = sDoc & saFName(27) & smFeed
                sDoc = sDoc & "If any of the above values is zero, the system will set Maturity Date to " & saFName(24) & "." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "A new Maturity Date is calculated:" & smFeed
                sDoc = sDoc & smdot & "  During Remittance Posting." & smFeed
                sDoc = sDoc & cmFont08 & cmItalic & "For the following, the system will notify and ask you if the newly calculated Maturity Date should replace the existing Maturity Date." & smFeed
                sDoc = sDoc & smdot & "  On the Remittance Posting screen if " & saFName(27) & " is edited." & smFeed
                sDoc = sDoc & smdot & "  On the Field Editing screen if and of the following are edited:" & smFeed
                sDoc = sDoc & "          " & saFName(12) & smFeed
                sDoc = sDoc & "          " & saFName(27) & smFeed
                sDoc = sDoc & "          " & saFName(25) & smFeed
                sDoc = sDoc & "          " & saFName(21) & smFeed
                sDoc = sDoc & "          " & saFName(33) & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "If Field 33 is ""N"" and Field 25 " & saFName(25) & " is greater than zero, a Maturity Date must be entered into this field." & smFeed

            ' Unlike the other title codes, the heading here is fixed text rather than a field
            ' name; the body comes from F35.
            Case "F34"
                sDoc = cmGreen & cmBold & cmFont12 & "Accrual Calculation" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocF("F35")

            Case "F35"
                sDoc = sDoc & "If Field 31, " & saFName(31) & ", is ""N"", an accrual amount should be entered into Field 32, " & saFName(32) & "." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "If Field 31, " & saFName(31) & ", is ""Y"":" & smFeed
                sDoc = sDoc & "The system calculates an accrual when preparing the Trial Balance report." & smFeed

                sDoc = sDoc & smFeed
                sDoc = sDoc & "The Report Options screen requests an accrual ""For/Through"" month." & smFeed
                sDoc = sDoc & "The For/Through month means to calculate Accrued through the end of the selected month." & smFeed
                sDoc = sDoc & "     Accrued is calculated TO the 1st of the subsequent month." & smFeed


                sDoc = sDoc & smFeed
                sDoc = sDoc & "The accrue from date for each record is the value in Field 24, " & saFName(24) & "." & smFeed
                sDoc = sDoc & "     If a prior month, the system calculates an accrual for each month and reports the sum of all months." & smFeed
                sDoc = sDoc & "          During this process, " & saFName(24) & " is ""rolled forward"" (internally) until it matches the month being reported. During this process, Pool balance is reduced by the amortized portion using Field 27, " & saFName(27) & ", and Field 21, " & saFName(21) & "." & smFeed
                sDoc = sDoc & "     If Accrue from date is in the future, a negative accrual is created which is calculated by multiplying Pool balance by Pool rate for the appropriate number of days." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & cmBold & "NET Accrual" & smFeed
                sDoc = sDoc & "The system first establishes an Accrued amount using either of the above." & smFeed
                sDoc = sDoc & "     It then increases and decreases Accrued accordingly:" & smFeed
                ' The four adjustment lines use the names of fields 59 to 62, the same numbers
                ' that the F21 list includes among the Remittance Posting fields.
                sDoc = sDoc & "     + " & saFName(59) & " *" & smFeed
                sDoc = sDoc & "      - " & saFName(60) & " *" & smFeed
                sDoc = sDoc & "     + " & saFName(61) & " *" & smFeed
                sDoc = sDoc & "      - " & saFName(62) & " *" & smFeed
                sDoc = sDoc & "     = NET Accrual, the amount to book, is placed into Field 65." & smFeed
                sDoc = sDoc & "        (* means adjusted by Servicing Fee and %Owned based on Field 28 and 29 being ""Y"" for yes)" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "During Monthly Posting, the system places the Accrued amount, calculated or entered, into Field 65, " & saFName(65) & ", for which a general ledger accrual posting will be created.  LSBO records are also saved in a History file from which they can be retrieved and reported at a later date." & smFeed

                sDoc = sDoc & smFeed

            ' The title is the name of field 21 and the body comes from F37, which describes the
            ' weighted rate.
            Case "F36"
                sDoc = cmGreen & cmBold & cmFont12 & saFName(21) & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocF("F37")

            Case "F37"
                sDoc = sDoc & "The dollar weighted average interest rate for all loans comprising this pool." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Servicing fee should not be considered." & smFeed
                sDoc = sDoc & "If the weighted rate is 8.50000 with a servicing fee of 3/8th, this field value should be 8.50000." & smFeed
                sDoc = sDoc & "     Using the above example, just enter ""8.5"" and the system will add the additional zeroes." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "This field can be automatically updated by the Detail Loans file during the import process by placing a ""Y"" in column J of the Detail Loans worksheet, along with Column H current balance and Column I current rate which will be used by the system to calculate a dollar weighted rate." & smFeed

            ' The title is the name of field 35 and the body comes from F39, which describes the
            ' loan count.
            Case "F38"
                sDoc = cmGreen & cmBold & cmFont12 & saFName(35) & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & PfunModLSQDocF("F39")

            Case "F39"
                sDoc = sDoc & "The number (count) of individual loans comprising this pool." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "This field can be automatically updated by the Detail Loans file during the import process by placing a ""Y"" in column E of the Detail Loans worksheet, along with a loan count in Column D." & smFeed

            ' Overview of Remittance Posting that ends with the text of topic C09 from
            ' PfunModLSQDocC.
            Case "F40"
                sDoc = cmGreen & cmBold & cmFont12 & "Remittance Posting" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Remittance Posting provides the ability to enter funds received for a Pool from a service." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "To access the Remittance Posting screen:" & smFeed
                sDoc = sDoc & "     From the System Menu," & smFeed
                sDoc = sDoc & "     Click the ""Record Listing"" screen," & smFeed
                sDoc = sDoc & "     Click (select) a LSBO record," & smFeed
                sDoc = sDoc & "     Click the ""Remittances F3"" icon." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "The Remittance Posting screen contains futher documentation." & smFeed
                sDoc = sDoc & smFeed

                ' Appended after the navigation steps, so the C09 text reads as a continuation of
                ' this topic.
                sDoc = sDoc & PfunModLSQDocC("C09")

            ' F96 and F97 are passed unchanged to PfunModDocF, so their body is that function's
            ' text for the same code; only the HF header added here on a first call can differ.
            Case "F96"
                sDoc = sDoc & PfunModDocF("F96")

            Case "F97"
                sDoc = sDoc & PfunModDocF("F97")

            ' F99 appends the field documentation produced by modFunFieldDocumentation, called
            ' with False, followed by a feed.
            Case "F99"
                sDoc = sDoc & modFunFieldDocumentation(False)
                sDoc = sDoc & smFeed

        End Select

        ' The message is used only when sDoc is still empty, so header text alone counts as a
        ' result for an unlisted code.
        If sDoc <> "" Then
            Return sDoc
        Else
            Return "Documentation " & sNumber & " for LSBODocF not found"
        End If

    End Function

    ''' <summary>
    ''' Returns help text for History topics. It follows the same pattern as the field function: the
    ''' HH header is added on the first call of a pass, and the counter is raised once before the
    ''' Select.
    ''' </summary>
    Friend Function PfunModLSQDocH(ByVal sNumber As String) As String
        Dim sDoc As String = ""

        If imDocLoop = 1 Then
            sDoc = HH()
            sDoc = sDoc & smFeed

        End If

        imDocLoop = imDocLoop + 1

        ' When H20 calls this function for H02, the counter is already past 1, so H02 adds no
        ' second header.
        Select Case sNumber

            Case "H01"
                sDoc = sDoc & cmBold & cmFont12 & "History Overview" & smFeed
                sDoc = sDoc & smFeed

                ' When bShortFile is set, a reminder is added that History must be enabled as a
                ' Software Option; the rest of the overview is shown in either case.
                If bShortFile Then
                    sDoc = sDoc & "In order for Histories to function, History must be selected as a Software Option." & smFeed
                    sDoc = sDoc & smFeed
                End If


                sDoc = sDoc & "Monthly Posting must be performed each month in order to create a History file for that month and to update the general ledger with accrued interest." & smFeed
                sDoc = sDoc & "    (if an error is detected after Monthly Posting, merely correct the error and rerun Monthly Posting - as often as required)" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Monthly Posting can occur in the middle, at the end of or even after a calendar month has ended." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "For historical purposes, and because records in the Master File might afterward change within the same calendar month, Monthly Posting can create a copy of the Master File, thus preserving the underlying support of general ledger updates for future reference." & smFeed
                sDoc = sDoc & "     Note: A future dated Monthly Posting does not create a History file (it is assumed the date was in error)." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "History files allow prior Monthly Posting reports to be re-created for whatever reason, such as an end-of-year audit request.  In effect, printed reports need not be retained.  Any report can be re-created or initally run as of a prior date if Monthly Posting was performed for the month desired." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "After selecting a non Monthly Posting report, the Report Options screen allows:" & smFeed
                sDoc = sDoc & "     Select a prior From Month." & smFeed
                sDoc = sDoc & "     If a History file exists, a message will appear:" & smFeed
                sDoc = sDoc & "         Use records in the History File or" & smFeed
                sDoc = sDoc & "         Use record in the current Master File" & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Histories are stored within subfolders labeled:" & smFeed
                ' Takes the four characters starting at index 6 of smDate for the folder example.
                ' smDate must be at least ten characters long, or Substring throws
                ' ArgumentOutOfRangeException.
                sDoc = sDoc & "     EOMYYYYCompanyFileNumber (e.g., EOM" & smDate.Substring(6, 4) & "File1)." & smFeed
                sDoc = sDoc & "     Each subfolder contains Monthly History files - one for each Master File per month." & smFeed
                sDoc = sDoc & "     A History path\..\folder\file name might be:" & smFeed
                ' Shows a real example path built by modDataFunFullHistoryFilePath from the
                ' current smDate, with "H" as its first argument.
                sDoc = sDoc & "        " & modDataFunFullHistoryFilePath("H", smDate) & smFeed
                sDoc = sDoc & smFeed

            ' Guidance for the overwrite prompt; the text from SR() follows the heading directly.
            Case "H02"
                sDoc = sDoc & cmBold & cmFont12 & "Overwrite Existing History File?" & smFeed
                sDoc = sDoc & SR()
                sDoc = sDoc & smFeed

                sDoc = sDoc & "Monthly Posting:" & smFeed
                ' The text of modAmoType is inserted just before "month" in this sentence.
                sDoc = sDoc & "     If a History file already exists for the From/Through " & modAmoType & " month, you will be asked if you want to overwrite the existing History file." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "If in doubt regarding choices:" & smFeed
                sDoc = sDoc & cmBold & "     Replace Existing?" & smFeed
                sDoc = sDoc & cmBold & "     No, do not replace" & smFeed
                sDoc = sDoc & "           ask yourself the following two questions:" & smFeed

                sDoc = sDoc & "           Is the Report Options screen From/Through date definitely the correct Month and Year?" & smFeed
                sDoc = sDoc & "           Is this Monthly Posting being run in order to update (post accruals) the general ledger?" & smFeed

                sDoc = sDoc & smFeed

                sDoc = sDoc & "     Replace Existing: Select this option if the answer to both questions is 'Yes'." & smFeed
                sDoc = sDoc & "     Do not replace: Select this option if the answer to either or both questions is 'No'." & smFeed

                sDoc = sDoc & smFeed


            ' Explains why a repeated Monthly Posting for the same month raises a question, then
            ' ends with the full H02 text.
            Case "H20"
                sDoc = sDoc & cmBold & cmFont12 & "History File exists" & smFeed
                sDoc = sDoc & SR()
                sDoc = sDoc & cmBold & "Monthly Posting report:" & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & "The system automatically created a History file the first time a Monthly Posting was run for the selected From/Through month." & smFeed
                sDoc = sDoc & smFeed
                sDoc = sDoc & "Monthly Posting for the same From/Through month may be run multiple times.  However, because a History file already exists for the From/Through month:" & smFeed
                sDoc = sDoc & "    The system does not know whether or not your general ledger was updated after the previous Monthly Posting." & smFeed
                sDoc = sDoc & "    It could be that you detected and corrected an error prior to updating and, consequently, are now running a new Monthly Posting." & smFeed

                sDoc = sDoc & smFeed

                sDoc = sDoc & "    But it also could be that the current Monthly Posting From/Through month is incorrect." & smFeed
                sDoc = sDoc & "        Note: Some clients wait until the 1st or 2nd before doing Monthly Posting for what is then the previous month." & smFeed
                sDoc = sDoc & "        (when switching between a current and previous calendar month, confusion can easily result)" & smFeed
                sDoc = sDoc & smFeed


                ' Reusing H02 keeps the replace/do-not-replace guidance identical in both topics.
                ' The nested call returns its own string, which is appended here.
                sDoc = sDoc & PfunModLSQDocH("H02")

            ' Short notice that accruals posted for a month with a History file can be reversed.
            Case "H25"
                sDoc = sDoc & cmBold & cmFont12 & "History File exists" & smFeed
                sDoc = sDoc & smFeed

                sDoc = sDoc & "A History File exists for the selected month.  The accrual amounts which were posted for this month can be reversed." & smFeed
                sDoc = sDoc & smFeed

        End Select

        ' As in the field function, an empty sDoc is the only path to the not-found message.
        If sDoc <> "" Then
            Return sDoc
        Else
            Return "Documentation " & sNumber & " for LSBODocH not found"
        End If

    End Function

    ''' <summary>
    ''' Returns help for report topics. Each listed code builds its text by assignment, starting
    ''' from either the note or the delegated result. The MR header from the first call therefore
    ''' remains only when no case matches.
    ''' </summary>
    Friend Function PfunModLSQDocM(ByVal sNumber As String) As String
        Dim sDoc As String = ""

        ' On the first call of a pass, the MR header and a feed go in front of the topic text.
        If imDocLoop = 1 Then
            sDoc = MR()
            sDoc = sDoc & smFeed
        End If

        imDocLoop = imDocLoop + 1

        Select Case sNumber

            Case "M01"
                ' The shared counter is set back to 1 after the increment above, so PfunModDocM is
                ' entered with the same first-call value that makes these functions add a header.
                imDocLoop = 1

                ' Puts this module's Detail Loans note ahead of the shared M01 text from
                ' PfunModDocM.
                sDoc = cmItalic & cmFont08 & "(Note: For a report to use Detail Loans instead of LSBO records, include ""Detail Loans"" in the Report Title (quotation marks are not required)." & smFeed

                sDoc = sDoc & PfunModDocM("M01")

            ' M02, M03, M10 and M11 come straight from PfunModDocM, with nothing added here.
            Case "M02"
                sDoc = PfunModDocM("M02")

            Case "M03"
                sDoc = PfunModDocM("M03")

            Case "M10"
                sDoc = PfunModDocM("M10")

            Case "M11"
                sDoc = PfunModDocM("M11")

        End Select

        ' The not-found message names LSBODocM, so messages from the three functions can be told
        ' apart.
        If sDoc <> "" Then
            Return sDoc
        Else
            Return "Documentation " & sNumber & " for LSBODocM not found"
        End If

    End Function

End Module
