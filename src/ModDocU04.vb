''' <summary>
''' Builds help text for the U04 product from string literals. A code picks the text: its first
''' letter selects a category function, and its full value selects a case within that function.
''' Blocks are joined with smFeed line breaks and prefixed with formatting markers such as cmBold
''' and cmFont08. Several cases reuse other blocks by calling back into this module or into sibling
''' documentation modules. The A, R and S functions share the counter imDocLoop: each call
''' increments it, and only a call that finds it equal to 1 prepares a heading, so nested calls made
''' while building one block do not repeat it.
''' </summary>
Module ModDocU04

   ''' <summary>
   ''' Returns documentation for U04
   ''' </summary>
   ''' <param name="sName">Specific name of documentation needed</param>
   ''' <returns>Documentation</returns>
    Friend Function pfunModDocU04(ByVal sName As String) As String

      ' Only the first character is examined and the match is case-sensitive, so "a35" falls to
      ' Case Else. An empty sName makes Substring throw ArgumentOutOfRangeException, and Nothing
      ' throws NullReferenceException. The full code, not the remainder, is passed on, so each
      ' category function matches on values such as "A35".
      Select Case sName.Substring(0, 1)

         Case "A" : Return PfunModU04DocA(sName)

         Case "F" : Return PfunModU04DocF(sName)

         Case "R" : Return PfunModU04DocR(sName)

         Case "S" : Return PfunModU04DocS(sName)

         Case Else : Return "Documentation Category " & sName.Substring(0, 1) & " for U04 not found"

      End Select

   End Function

   ''' <summary>
   ''' Returns documentation for U04Doca
   ''' </summary>
   ''' <param name="sNumber">Specific number needed</param>
   ''' <returns>Documentation</returns>
   Friend Function PfunModU04DocA(ByVal sNumber As String) As String

      Dim sDoc As String = ""

      ' The HS heading is prepared only when the counter is 1 on entry; it reaches the caller only
      ' through Case Else.
      If imDocLoop = 1 Then
         sDoc = HS()
         sDoc &= smFeed
      End If
      imDocLoop += 1

      Select Case sNumber
         ' A35 returns the shared module's text directly, so any heading prepared above is
         ' discarded.
         Case "A35" : Return PfunModDocA("A35")

         ' With imDocLoop at 1 on entry, an unknown code returns just the heading instead of the
         ' not-found message; on later calls sDoc is still empty and execution falls through to
         ' the message below.
         Case Else : If sDoc <> "" Then Return sDoc

      End Select

      Return "Documentation " & sNumber & " for U04DocA not found"

   End Function

   ''' <summary>
   ''' Returns documentation for U04DocF
   ''' </summary>
   ''' <param name="sNumber">Specific number needed</param>
   ''' <returns>Documentation</returns>
   Friend Function PfunModU04DocF(ByVal sNumber As String) As String

      ' This function neither reads nor changes imDocLoop, so its text can be nested inside other
      ' blocks without adding a heading.
      Dim sDoc As String = ""

      Select Case sNumber

         Case "F01"
            sDoc = cmBold & "Import Values" & smFeed
            sDoc &= cmFont08 & cmItalic & "(if the first, second or third columns contain a blank value, the row is not imported)" & smFeed
            sDoc &= smFeed
            sDoc &= "A minimum of four columns must be imported (pasted or read from a file).  General ledger column values are optional." & smFeed
            sDoc &= smFeed
            ' saFName supplies field captions by position, so these headings show whatever names
            ' the array holds at run time.
            sDoc &= cmBold & saFName(1) & smFeed
            sDoc &= "     A description of the record." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & saFName(3) & smFeed
            sDoc &= "     If the month and year are prior dates, " & modAmoType & " will be recalculated forward from that date." & smFeed
            sDoc &= smFeed
            sDoc &= "     If in the future, no " & modAmoType & " will be recognized.  " & saFName(26) & " will equal " & saFName(4) & " unless the processing period selected on the Report Options screen equals or exceeds the future date." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & saFName(4) & smFeed
            sDoc &= "     Zero and negative values are acceptable." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & saFName(12) & smFeed
            sDoc &= "     The date to calculate through." & smFeed
            sDoc &= "         If your date is a ""calculate TO date"", set the ""ThruDate"" parameter accordingly." & smFeed
            sDoc &= smFeed
            sDoc &= "     If, instead of a date, the column contains a term in days, the system will add the term to " & saFName(3) & " to derive a CalcThru date." & smFeed
            sDoc &= "     Example:" & smFeed
            ' The example uses a term of 1: the begin date counts as the first day, so a term of n
            ' days ends n-1 days later, and both lines show the same smDate formatted by
            ' ShowAnyDate.
            sDoc &= "     " & saFName(3) & " is " & ShowAnyDate(smDate) & "." & smFeed
            sDoc &= "     Term in days = 1." & smFeed
            sDoc &= "     CalcThru date will be " & ShowAnyDate(smDate) & "." & smFeed
            sDoc &= "          March 1st plus a term of 14 days will produce March 14th." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & saFName(9) & smFeed
            sDoc &= "     If the import value is blank, ""Debit"" will be assigned." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & saFName(10) & smFeed
            sDoc &= "     If the import value is blank, ""Credit"" will be assigned." & smFeed
            sDoc &= smFeed

         Case "F02"
            sDoc = cmBold & "Type of records" & smFeed
            sDoc &= "Amortize Expense" & smFeed
            sDoc &= "Prepaid Expenses and Deferred Charges" & smFeed
            sDoc &= "     Imported amount has been capitalized to an asset account.  Amount is amortized each month as a debit to expense and a credit to the asset account." & smFeed
            sDoc &= smFeed
            sDoc &= "Depreciate Expense" & smFeed
            sDoc &= "Fixed Assets, FF&E, Leasholds" & smFeed
            sDoc &= "     Imported amount has been capitalized to an asset account.  Amount is depreciated each month as a debit to depreciation expense and a credit to accumulated depreciation." & smFeed
            sDoc &= smFeed
            sDoc &= "Amortize Income" & smFeed
            sDoc &= "Deferred Income and Revenue" & smFeed
            sDoc &= "     Imported amount has been credited to a liability or reserve account.  Amount is amortized each month as a credit to income and a debit to the liability account." & smFeed
            sDoc &= smFeed
            sDoc &= "     To recognize the entire amount in a single future month, set date accordingly and set Term to 1." & smFeed
            sDoc &= smFeed
            sDoc &= "Amortize Expense Accrual" & smFeed
            sDoc &= "Accrued/Accrue for Future Funding" & smFeed
            sDoc &= "     Imported amount, which might be an estimate of what will be payable at a future date, is the total which should be accrued at the end of the Term.  Amount is amortized each month as a debit to expense and a credit to a payable (liability) or reserve account.  Balance to the general ledger using Accumulated." & smFeed
            sDoc &= smFeed

            ' F02 ends by appending the F03 text; the nested call starts from its own empty string
            ' and adds no heading.
            sDoc &= pfunModU04DocF("F03")

         Case "F03"

            ' F03 appends onto an empty local, so when called alone it returns only the
            ' calculation and report-date text.
            sDoc &= cmBold & "Date to date calculations" & smFeed
            sDoc &= smFeed
            sDoc &= "Calculations for each record are on a straight line basis." & smFeed
            sDoc &= "     Term in days is determined by comparing BeginDate to ThruDate and adding 1 so as to include both dates." & smFeed
            sDoc &= smFeed
            ' For an Amount of 100.00 over a Term of 3 days, the daily figure is 33.33; 3 x 33.33
            ' is 99.99, so the 0.01 difference goes to the last day, which shows 33.34.
            sDoc &= "     Amount is divided by Term and mathematically rounded to arrive at a daily figure." & smFeed
            sDoc &= smFeed
            sDoc &= "     The daily figure is multiplied by Term.  Any difference between that result and Amount is added/subtracted to the daily figure during the last day of the Term." & smFeed
            sDoc &= smFeed

            sDoc &= cmBold & "Report From and Through Dates" & smFeed
            sDoc &= "When running the report, two dates are required:" & smFeed
            sDoc &= "     Calculate From" & smFeed
            sDoc &= "     Calculate Through" & smFeed
            sDoc &= "          Calculations are from and including the ""From"" date, through and including the ""Through"" date." & smFeed
            sDoc &= "     Examples:" & smFeed
            sDoc &= "          If From and Through dates were the same, calculation results represent 1 day." & smFeed
            sDoc &= "          If From date was a Monday and Through date the following Sunday, results are for 7 days." & smFeed
            sDoc &= "          From March 1st Through March 31st is for 31 days (32 days if April 1st)." & smFeed
            sDoc &= smFeed
            sDoc &= "The Calculate From and Calculate Through dates can be set for any range and can span one or more years." & smFeed
            sDoc &= smFeed

         Case "F05"
            ' F05 is served entirely by the U02 module's F text.
            sDoc = PfunModU02DocF("F05")

      End Select

      ' Only a case that produced text returns it; unmatched codes leave sDoc empty and get the
      ' not-found message.
      If sDoc <> "" Then Return sDoc

      Return "Documentation " & sNumber & " for U04DocF not found"

   End Function

   ''' <summary>
   ''' Returns documentation for U04DocR
   ''' </summary>
   ''' <param name="sNumber">Specific number needed</param>
   ''' <returns>Documentation</returns>
   Friend Function PfunModU04DocR(ByVal sNumber As String) As String

      Dim sDoc As String = ""

      ' The same first-call rule as the A function applies, but with the HR heading.
      If imDocLoop = 1 Then
         sDoc = HR()
         sDoc &= smFeed
      End If
      imDocLoop += 1

      Select Case sNumber

         Case "R04"
            ' R04 replaces any heading with the shared R06 text and then appends the R21 block.
            ' The counter has already been incremented, so that nested call adds no second
            ' heading.
            sDoc = PfunModDocR("R06")
            sDoc &= PfunModU04DocR("R21")

         Case "R20", "R21"

            ' R20 and R21 share one block that keeps the heading when present and begins with the
            ' F03 calculation text.
            sDoc &= pfunModU04DocF("F03")

            sDoc &= smFeed
            sDoc &= "Processing can be run for the same date range as many times as necessary.  If an error is detected, merely fix the error and rerun." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & "Journal Voucher contents can be altered." & smFeed
            sDoc &= "     On the Report Options screen:" & smFeed
            sDoc &= "         Click ""File"", then  ""Set Journal Voucher Display""" & smFeed
            sDoc &= smFeed

         Case "R60"
            ' R60 appends to sDoc, so on the outermost call its title follows the heading.
            sDoc &= cmBold & cmFont12 & "Journal Voucher" & smFeed
            sDoc &= "The Journal Voucher lists debit and credit postings and serves as a source document for general ledger updating, whether updating is performed manually or the system creates an upload posting file." & smFeed
            sDoc &= smFeed
            sDoc &= "The Journal Voucher, along with any upload posting file, can display debits and credits three different ways:" & smFeed
            sDoc &= "  - All postings are at a general ledger number subtotal level." & smFeed
            sDoc &= smFeed
            sDoc &= "  - Individual postings are created for each record but offset postings are at the subtotal level." & smFeed
            sDoc &= smFeed
            sDoc &= "  - Individual postings are created for each record and its offset, which basically creates two posting transactions for every record active during the period." & smFeed
            sDoc &= smFeed
            sDoc &= "To set the Journal Voucher display." & smFeed
            sDoc &= "     On the Report Options screen:" & smFeed
            sDoc &= "         Click ""File"", then  ""Set Journal Voucher Display""" & smFeed
            sDoc &= smFeed

      End Select

      ' An unknown code on the outermost call returns the HR heading alone, because sDoc is
      ' already non-empty.
      If sDoc <> "" Then Return sDoc

      Return "Documentation " & sNumber & " for U04DocR not found"

   End Function

   ''' <summary>
   ''' Returns documentation for U04DocS
   ''' </summary>
   ''' <param name="sNumber">Specific number needed</param>
   ''' <returns>Documentation</returns>
   Friend Function PfunModU04DocS(ByVal sNumber As String) As String

      Dim sDoc As String = ""

      If imDocLoop = 1 Then
         sDoc = HS()
         sDoc &= smFeed
      End If
      imDocLoop += 1

      Select Case sNumber

         Case "S00"
            ' S00 and S01 assign with = and so drop the heading, while S02 appends and keeps it.
            sDoc = "To Import spreadsheet records:" & smFeed
            sDoc &= "     Click the label in the left panel." & smFeed
            sDoc &= smFeed
            ' F02 also pulls in F03, so this block ends with the record types followed by the date
            ' calculation rules.
            sDoc &= pfunModU04DocF("F02")

         Case "S01"
            sDoc = cmBold & "Prices and how to order this software" & smFeed
            sDoc &= smFeed
            Const sHttp As String = "www.vendor-site.example/prices/pricedatecalcs.html"
            sDoc &= "For prices or to order the software, click:" & smFeed
            sDoc &= "     " & sHttp & smFeed
            sDoc &= smFeed

         Case "S02"

            sDoc &= cmBold & cmBlue & "Importing" & smFeed
            sDoc &= smFeed

            sDoc &= pfunModU04DocF("F02")

         Case "S04"
            ' These codes return another module's text unchanged and without the heading: S04
            ' comes from the U01 module, and the rest come from the shared S function.
            Return PfunModU01DocS("S04")

         Case "S05"
            Return PfunModDocS("S05")

         Case "S22"
            Return PfunModDocS("S22")

         Case "S30"
            Return PfunModDocS("S30")

         Case "S60"
            Return PfunModDocS("S60")

         Case "S61"
            Return PfunModDocS("S61")

         Case "S99"
            Return PfunModDocS("S99")

      End Select

      ' As in the A and R functions, an unknown code on the outermost call returns only the
      ' heading.
      If sDoc <> "" Then Return sDoc

      Return "Documentation " & sNumber & " for U04DocS not found"

   End Function

End Module
