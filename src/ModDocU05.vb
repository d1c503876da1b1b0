''' <summary>
''' Builds help text for the U05 general ledger posting product. The first letter of a code
''' dispatches it to an A or S function, which selects a block of string literals joined with smFeed
''' breaks and formatting markers. Both functions increment the shared counter imDocLoop and build
''' an HS heading only when it equals 1. However, every matched case either assigns sDoc afresh or
''' returns another module's text, and unmatched codes clear it, so the heading never reaches the
''' caller from this module. Many S codes reuse the shared PfunModDocS text, and S00 builds on S02
''' by calling back into this module.
''' </summary>
Module ModDocU05

   ''' <summary>
   ''' Returns documentation for U05
   ''' </summary>
   ''' <param name="sName">Specific name of documentation needed</param>
   ''' <returns>Documentation</returns>
    Friend Function pfunModDocU05(ByVal sName As String) As String

      ' Only the first character is tested, case-sensitively. Letters such as "R" or "F" get the
      ' category not-found text, and an empty code makes Substring throw.
      Select Case sName.Substring(0, 1)

         Case "A" : Return PfunModU05DocA(sName)

         Case "S" : Return PfunModU05DocS(sName)

         Case Else : Return "Documentation Category " & sName.Substring(0, 1) & " for U05 not found"

      End Select

   End Function

   ''' <summary>
   ''' Returns documentation for U05DocA
   ''' </summary>
   ''' <param name="sNumber">Specific number needed</param>
   ''' <returns>Documentation</returns>
   Friend Function PfunModU05DocA(ByVal sNumber As String) As String

      Dim sDoc As String = ""

      If imDocLoop = 1 Then
         sDoc = HS()
         sDoc &= smFeed
      End If
      ' The counter advances on every call, even though the heading is later replaced, so any
      ' nested call in the same chain skips building its own heading.
      imDocLoop += 1

      Select Case sNumber
         Case "A01"
            ' A01 overwrites the heading with this module's introduction and closes with the
            ' shared module's A01 text.
            sDoc = cmBold & cmGreen & cmFont12 & "Allocating" & smFeed
            sDoc &= "Allocating means to distribute a single posting amount to multiple general ledger accounts." & smFeed
            sDoc &= smFeed
            sDoc &= "Distribution can be accomplished using one or more Methods which you create." & smFeed
            sDoc &= "For example:" & smFeed
            sDoc &= "     Your assigned percentages" & smFeed
            sDoc &= "     Branch employee count" & smFeed
            sDoc &= "     Department square feet" & smFeed
            sDoc &= "     Others" & smFeed
            sDoc &= smFeed
            sDoc &= pfunModDocA("A01")
            sDoc &= smFeed

         Case Else
            sDoc = ""

      End Select

      ' An unmatched code clears the heading, so the not-found text is returned.
      If sDoc <> "" Then Return sDoc

      Return "Documentation " & sNumber & " for U05DocA not found"

   End Function

   ''' <summary>
   ''' Returns documentation for U05DocS
   ''' </summary>
   ''' <param name="sNumber">Specific number needed</param>
   ''' <returns>Documentation</returns>
   Friend Function PfunModU05DocS(ByVal sNumber As String) As String

      Dim sDoc As String = ""

      If imDocLoop = 1 Then
         sDoc = HS()
         sDoc &= smFeed
      End If
      imDocLoop += 1

      Select Case sNumber

         Case "S00"
            ' S00 opens with the S02 overview. imDocLoop has already been incremented, so the
            ' nested call builds no heading, and S00 adds only its closing instruction line.
            sDoc = PfunModU05DocS("S02")
            sDoc &= "Click the label in the left panel to create general ledger postings." & smFeed
            sDoc &= smFeed

         Case "S01"
            sDoc = cmBold & "Prices and how to order this software" & smFeed
            sDoc &= smFeed
            ' The address is held as a local constant and shown as plain text after the prompt
            ' line.
            Const sHttp As String = "www.vendor-site.example/prices/pricesu05.html"
            sDoc &= "For prices or to order the software, click:" & smFeed
            sDoc &= "     " & sHttp & smFeed
            sDoc &= smFeed

         Case "S02"
            sDoc = cmBold & cmGreen & cmFont12 & "General Ledger Postings Overview" & smFeed
            sDoc &= "This software imports your data, formats it for journal voucher preparation and for posting to your general ledger system." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & "Importing" & smFeed
            sDoc &= "Copy data from Excel or another spreadsheet, paste to the software import screen." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & "Create Posting Transactionss" & smFeed
            sDoc &= "Using the specifications for your general ledger system, data is formatted accordingly.  Formatted postings can be copy/pasted to a spreadsheet and elsewhere, such as a utility transfer program.  Postings are also saved in a disk file." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & "Processing Features" & smFeed
            sDoc &= "   1) Special requirements can be met, such as utilizing an effective date (backdate to a prior day or month)." & smFeed
            sDoc &= smFeed
            sDoc &= "   2) The software provides a Journal Voucher source document of transactions in debit and credit column format." & smFeed
            sDoc &= smFeed
            sDoc &= "   3) If transactions are posted to the general ledger erroneously, the software can create a reversal file wherein debits are changed to credits and credits to debits." & smFeed
            sDoc &= smFeed
            sDoc &= "   4) If you have the Allocation Module, selected transaction amounts can be allocated to multiple cost/revenue center general ledger accounts." & smFeed
            sDoc &= smFeed
            sDoc &= "   5) If you have the Consolidation Option, posting transactions can be consolidated to minimize their number.  All debits to the same general ledger account can be combined into a single posting.  The same holds true for credits." & smFeed
            sDoc &= smFeed
            sDoc &= smFeed

         Case "S04"
            ' S04 is written out here and not delegated, so this product's Help topic differs from
            ' U04, which takes S04 from the U01 module.
            sDoc = cmBold & cmfont14 & cmGreen & "Help System" & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & cmFont12 & "Help " & cmSplit & "is available on a systemwide basis." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & "Every screen:" & smFeed
            sDoc &= "     Hovering the cursor over a selection produces a brief explanation of its function." & smFeed
            sDoc &= smFeed
            sDoc &= cmBold & "Menu screens:" & smFeed
            sDoc &= "     " & smMouseRightClick & " the mouse for Help." & smFeed
            sDoc &= "     To open the complete Help system:" & smFeed
            sDoc &= "        On the screen's top row," & smFeed
            sDoc &= "        click Help, Help Topics." & smFeed
            sDoc &= "          (not available here because Help is already open)" & smFeed
            sDoc &= smFeed

         ' These codes return the shared S text unchanged, bypassing the empty check below.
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

         Case Else
            sDoc = ""

      End Select

      ' An unmatched code clears the heading, so the not-found text is returned.
      If sDoc <> "" Then Return sDoc

      ' Reached for unmatched codes and for any case whose text came out empty.
      Return "Documentation " & sNumber & " for U05DocS not found"

   End Function

End Module
