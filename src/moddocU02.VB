Module ModDocU02
    Friend Function pfunModDocU02(sName As String) As String
        Select Case sName.Substring(0, 1)
            Case "A" : Return PfunModU02DocA(sName)
            Case "F" : Return PfunModU02DocF(sName)
            Case "R" : Return PfunModU02DocR(sName)
            Case "S" : Return PfunModU02DocS(sName)
            Case Else : Return "Documentation Category " & sName.Substring(0, 1) & " for U02 not found"
        End Select
    End Function

    Friend Function PfunModU02DocA(sNumber As String) As String
        Dim sTemp As String = ""
        If imDocLoop = 1 Then
            sTemp = HS()
            sTemp &= smFeed
        End If
        imDocLoop += 1
        Select Case sNumber
            Case "A35" : Return PfunModDocA("A35")
        End Select
        If sTemp <> "" Then Return sTemp
        Return "Documentation " & sNumber & " for U02DocA not found"
    End Function

    Friend Function PfunModU02DocF(sNumber As String) As String
        Dim sTemp As String = ""
        Select Case sNumber
            Case "F01" : sTemp = cmBold & "Import Values" & smFeed
                sTemp &= cmFont08 & cmItalic & "(if the first, second or third columns contain a blank value, the row is not imported)" & smFeed
                sTemp &= smFeed
                sTemp &= "A minimum of four columns must be imported (pasted or read from a file).  General ledger column values are optional." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & saFName(1) & smFeed
                sTemp &= "     A description of the record." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & saFName(3) & smFeed
                sTemp &= "     If the month and year are prior dates, " & modAmoType & " will be recalculated forward from that date." & smFeed
                sTemp &= smFeed
                sTemp &= "     If in the future, no " & modAmoType & " will be recognized.  " & saFName(26) & " will equal " & saFName(4) &
                         " unless the processing period selected on the Report Options screen equals or exceeds the future date." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & saFName(4) & smFeed
                sTemp &= "     Zero and negative values are acceptable." & smFeed
                sTemp &= smFeed
                If bEOM = False Then
                    sTemp &= "Tip:  To view " & modAmoType & " impact regarding anticipated future activity, include a pseudo record with " & saFName(4) & " and future " & saFName(3) & " coinciding with each anticipated activity." & smFeed
                    sTemp &= smFeed
                End If

                sTemp &= cmBold & saFName(7) & smFeed
                sTemp &= "     If the import value is blank, ""12"" will be assigned." & smFeed
                sTemp &= smFeed
                sTemp &= "     If the import value is 0 (zero), no " & modAmoType & " will ever be recognized.  " & saFName(26) & " will always equal " & saFName(4) & "." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & saFName(9) & smFeed
                sTemp &= "     If the import value is blank, ""Debit"" will be assigned." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & saFName(10) & smFeed
                sTemp &= "     If the import value is blank, ""Credit"" will be assigned." & smFeed
                sTemp &= smFeed
            Case "F02" : sTemp = cmBold & "Type of records" & smFeed
                sTemp &= "Amortize Expense" & smFeed
                sTemp &= "Prepaid Expenses and Deferred Charges" & smFeed
                sTemp &= "     Imported amount has been capitalized to an asset account.  Amount is amortized each month as a debit to expense and a credit to the asset account." & smFeed
                sTemp &= smFeed
                sTemp &= "Depreciate Expense" & smFeed
                sTemp &= "Fixed Assets, FF&E, Leasholds" & smFeed
                sTemp &= "     Imported amount has been capitalized to an asset account.  Amount is depreciated each month as a debit to depreciation expense and a credit to accumulated depreciation." & smFeed
                sTemp &= smFeed
                sTemp &= "     To avoid depreciating items such as land, set Term to 0 (zero)." & smFeed
                sTemp &= smFeed
                sTemp &= "Amortize Income" & smFeed
                sTemp &= "Deferred Income and Revenue" & smFeed
                sTemp &= "     Imported amount has been credited to a liability or reserve account.  Amount is amortized each month as a credit to income and a debit to the liability account." & smFeed
                sTemp &= smFeed
                sTemp &= "     To recognize the entire amount in a single future month, set date accordingly and set Term to 1." & smFeed
                sTemp &= smFeed
                sTemp &= "Amortize Expense Accrual" & smFeed
                sTemp &= "Accrued/Accrue for Future Funding" & smFeed
                sTemp &= "     Imported amount, which might be an estimate of what will be payable at a future date, is the total which should be accrued at the end of the Term.  Amount is amortized each month as a debit to expense and a credit to a payable (liability) or reserve account.  Balance to the general ledger using Accumulated." & smFeed
                sTemp &= smFeed
                sTemp &= PfunModU02DocF("F03")
            Case "F03" : sTemp &= cmBold & "Calculation Methods" & smFeed
                sTemp &= cmItalic & cmFont08 & "(Switch Methods at any time and rerun for new results)" & smFeed
                sTemp &= "Straight Line:" & smFeed
                sTemp &= "     Same amount each month." & smFeed
                sTemp &= "        1,212.12 over 12 months = 101.01 per month." & smFeed
                sTemp &= "        Any +/- odd amount is recognized in the first month." & smFeed
                sTemp &= smFeed
                sTemp &= "Sum of the years digits (S-Y-D):" & smFeed
                sTemp &= cmItalic & cmFont08 & "(also known as Accelerated or Rule of 78s)" & smFeed
                sTemp &= "     More taken in first month, then declines.  Odd at end." & smFeed
                sTemp &= "        1,800.00 over 24 months:" & smFeed
                sTemp &= "           Month 1: 24/300 * 1800.00" & smFeed
                sTemp &= "           Month 2: 23/300 * 1800.00" & smFeed
                sTemp &= "           Month 3: 22/300 * 1800.00" & smFeed
                sTemp &= "           and so on, until" & smFeed
                sTemp &= "           Month 24: 1/300 * 1800.00 +/- Odd amount" & smFeed
                sTemp &= smFeed
            Case "F05" : sTemp = cmBold & "General Ledger names" & smFeed
                sTemp &= smFeed
                sTemp &= "To have the chart of accounts name displayed on the Trial Balance and Journal Voucher, create a file with two columns:" & smFeed
                sTemp &= "     Column 1:" & smFeed
                sTemp &= "          Account number" & smFeed
                sTemp &= "     Column 2:" & smFeed
                sTemp &= "          Account name" & smFeed
                sTemp &= smFeed
                sTemp &= "Save the file in this software's folder as a Tab Delimited text file using the following name:" & smFeed
                sTemp &= samCompanies(0, 9) & smFeed
                sTemp &= smFeed
        End Select
        If sTemp <> "" Then Return sTemp
        Return "Documentation " & sNumber & " for U02DocF not found"
    End Function

    Friend Function PfunModU02DocR(sNumber As String) As String
        Dim sTemp As String = ""
        If imDocLoop = 1 Then
            sTemp = HR()
            sTemp &= smFeed
        End If
        imDocLoop += 1
        Select Case sNumber
            Case "R04" : sTemp = PfunModDocR("R06")
                If bEOM = True Then
                    sTemp &= PfunModU02DocR("R21")
                Else
                    sTemp &= PfunModU02DocR("R20")
                End If
            Case "R20" : sTemp &= cmBold & "Calculation From - Through Dates" & smFeed
                sTemp &= "Calculate From and Through Dates define ThisPeriod's " & modAmoType & "." & smFeed
                sTemp &= smFeed
                sTemp &= smdot & "  If From and Through Dates are the same month/year, ThisPeriod " & modAmoType & " equals one month." & smFeed
                sTemp &= "     If both are the same future month/year, ThisPeriod is for that month/year." & smFeed
                sTemp &= smFeed
                sTemp &= smdot & "  From and Through Dates can span months." & smFeed
                sTemp &= "    " & modAmoType & " can be calculated for virtually any time frame." & smFeed
                sTemp &= "    When spanning months, an option will be furnished after clicking a Display preference:" & smFeed
                sTemp &= "       1) ThisPeriod " & modAmoType & " to represent the sum of all months spanned." & smFeed
                sTemp &= "       2) ThisPeriod to be viewed on a month by month basis, a handy forecasting and budgeting tool." & smFeed
                sTemp &= cmItalic & cmFont08 & "         (To accomplish the latter, the system creates multiple groups of records in memory, one group for each month, and then calculates and Subtotals records within each group accordingly.  This is why the record count increases on the progress display bar.)" & smFeed
                sTemp &= smFeed
                sTemp &= "As a budgeting aid or to merely view " & modAmoType & " for the entire next fiscal year:" & smFeed
                sTemp &= "      Set From Date to next fiscal beginning month" & smFeed
                sTemp &= "      Set Through Date to next fiscal year end." & smFeed
                sTemp &= smFeed
            Case "R21" : sTemp &= cmBold & "Calculate " & modAmoType & " For/Through" & smFeed
                sTemp &= "Monthly Processing can be run ""as of"":" & smFeed
                sTemp &= "     The current month." & smFeed
                sTemp &= "     Last month (or longer ago)." & smFeed
                sTemp &= "     Next month or any future month." & smFeed
                sTemp &= smFeed
                sTemp &= "Monthly Processing can be run for the same month as many times as necessary.  If an error is detected, merely fix the error and rerun." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & "Journal Voucher contents can be altered." & smFeed
                sTemp &= "     On the Report Options screen:" & smFeed
                sTemp &= "         Click ""File"", then  ""Set Journal Voucher Display""" & smFeed
                sTemp &= smFeed
            Case "R60" : sTemp &= cmBold & cmFont12 & "Journal Voucher" & smFeed
                sTemp &= "The Journal Voucher lists debit and credit postings and serves as a source document for general ledger updating, whether updating is performed manually or the system creates an upload posting file." & smFeed
                sTemp &= smFeed
                sTemp &= "The Journal Voucher, along with any upload posting file, can display debits and credits three different ways:" & smFeed
                sTemp &= "  - All postings are at a general ledger number subtotal level." & smFeed
                sTemp &= smFeed
                sTemp &= "  - Individual postings are created for each record but offset postings are at the subtotal level." & smFeed
                sTemp &= smFeed
                sTemp &= "  - Individual postings are created for each record and its offset, which basically creates two posting transactions for every record active during the period." & smFeed
                sTemp &= smFeed
                sTemp &= "To set the Journal Voucher display." & smFeed
                sTemp &= "     On the Report Options screen:" & smFeed
                sTemp &= "         Click ""File"", then  ""Set Journal Voucher Display""" & smFeed
                sTemp &= smFeed
        End Select
        If sTemp <> "" Then Return sTemp
        Return "Documentation " & sNumber & " for U02DocR not found"
    End Function

    Friend Function PfunModU02DocS(sNumber As String) As String
        Dim sTemp As String = ""
        If imDocLoop = 1 Then
            sTemp = HS()
            sTemp &= smFeed
        End If
        imDocLoop += 1
        Select Case sNumber
            Case "S00" : sTemp = "To Import spreadsheet records:" & smFeed
                sTemp &= "     Click the label in the left panel." & smFeed
                sTemp &= smFeed
                If bmU02isEOM Then
                    sTemp &= PfunModU02DocF("F02")
                Else
                    sTemp &= PfunModU02DocF("F02")
                End If
            Case "S01" : sTemp = cmBold & "Prices and how to order this software" & smFeed
                sTemp &= smFeed
                Dim sLink As String = "www.softwarevendor.example/prices/pricesu02monthly.html"
                If bEOM = False Then sLink = "www.softwarevendor.example/prices/pricesu02future.html"
                sTemp &= "For prices or to order the software, click:" & smFeed
                sTemp &= "     " & sLink & smFeed
                sTemp &= smFeed
            Case "S02" : sTemp &= cmBold & cmBlue & "Importing" & smFeed
                sTemp &= smFeed
                sTemp &= PfunModU02DocF("F02")
            Case "S04" : Return PfunModU01DocS("S04")
            Case "S05" : Return PfunModDocS("S05")
            Case "S22" : Return PfunModDocS("S22")
            Case "S30" : Return PfunModDocS("S30")
            Case "S60" : Return PfunModDocS("S60")
            Case "S61" : Return PfunModDocS("S61")
            Case "S99" : Return PfunModDocS("S99")
        End Select
        If sTemp <> "" Then Return sTemp
        Return "Documentation " & sNumber & " for U02DocS not found"
    End Function

End Module
