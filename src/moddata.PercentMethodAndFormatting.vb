' Computes accumulated amounts, balances and remaining months for the percentage and
' units-of-activity methods (6, 8 and 9), and supplies text helpers for display, printing and data
' entry. modCalcItPercent reads its inputs from module fields (dmAmount, dmSalvage,
' dmAltAccumulated, dmTerm, imMethod, samRecord, sModDataFakeSam11, dmMethod6ZeroUnitsCode) and
' writes its results back to module fields such as dmAccumulated, dmBalance, dmThisPeriod and
' dmMosToGo. Those inputs must be set before the call, and imError must be checked after it. The
' other functions are small formatters: right or left padding, bracketed negatives, word wrapping
' into malMultipleLines, help text for each value type, and error message lookup.
Partial Module moddata
    Friend Function ShowMeSam() As String
        ' Builds a text listing with one line per samRecord entry, giving its index, field name
        ' and value. Indices above imMaxFields get "?" as the name.
        ShowMeSam = ""
        For p = 0 To UBound(samRecord)
            Dim sFName As String
            sFName = "?"
            If p <= imMaxFields Then
                sFName = saFName(p)
            End If
            ShowMeSam = ShowMeSam & p & " " & sFName & ": " & samRecord(p) & smFeed
        Next
    End Function
    Private Sub modCalcItPercent(FromDate As Date, ToDate As Date)
        Dim dBasis As Decimal
        ' The basis is the amount left to spread. For example, amount 1000, salvage 100 and prior
        ' accumulated 200 give a basis of 700. moddmCalcAmount keeps it for callers.
        dBasis = dmAmount - (dmSalvage + dmAltAccumulated)
        moddmCalcAmount = dBasis
        Call ZeroCalcFields()
        Dim iDays As Long
        ' The count returned here is treated as elapsed periods (months) from this point on.
        iDays = modCalcTime(FromDate, ToDate, 1)
        ' Early exit when no period has elapsed or there is nothing to spread. The balance is then
        ' amount minus prior accumulated. If salvage is positive and the basis is 0 (amount 1000,
        ' salvage 100, prior 900 gives a balance of 100, which equals salvage), the item counts as
        ' fully taken and no months remain.
        If iDays < 1 Or dBasis <= 0 Or dmTerm <= 0 Then 'in service or no item amount
            dmAccumulated = dmAltAccumulated
            dmBalance = dBasis + dmSalvage
            dmMosToGo = dmTerm
            If dmSalvage > 0 Then
                If dmBalance = dmSalvage Then 'check for fully depreciated
                    dmMosToGo = 0
                End If
            End If
            Exit Sub
        End If
        dmMosTaken = iDays   'in months for this procedure
        ' A schedule is computed only while the elapsed periods are within the term. Periods past
        ' the term skip straight to the clamp further down.
        If dmMosTaken > 0 And dmMosTaken <= dmTerm Then
            Select Case imMethod
                Case 6 'similar to 8 but reduces remaining units of activity throughout period
                    Dim sItems() As String
                    Try
                        ' The units string is split on "\". Item 0 is the total units and item n
                        ' is the units taken in period n. If item 0 does not convert, the total
                        ' defaults to 100 units.
                        sItems = Split(sModDataFakeSam11, "\", -1, CompareMethod.Text)
                        dmMethod6UnitsTotal = 0
                        Try
                            dmMethod6UnitsTotal = sItems(0) 'first position is units
                        Catch
                            dmMethod6UnitsTotal = 100
                        End Try
                        dmMethod6UnitsRemaining = dmMethod6UnitsTotal
                        Dim iLoop As Integer = 0
                        Dim dmTotalToSplit As Decimal = dBasis
                        Dim dmPercentOfUnitsTaken As Decimal = 0
                        Dim dmThisPeriodsUnitsTaken As Decimal = 0
                        For iLoop = 1 To dmMosTaken
                            Dim dmThisPeriodsUnits As Decimal = dmMethod6UnitsTotal
                            Dim dmThisPeriodsAmount As Decimal = dBasis
                            Dim dmThisPeriodsAmountPercent As Decimal
                            ' A period with no matching item counts as zero units.
                            If iLoop > UBound(sItems) Then
                                dmThisPeriodsUnitsTaken = 0
                            Else 'dmThisPeriodsUnitsTaken is actual units taken this period
                                dmThisPeriodsUnitsTaken = sItems(iLoop) 'Units taken thru the iLoop item
                                ' The Format round trip rounds the units to two decimals.
                                dmThisPeriodsUnitsTaken = Format(dmThisPeriodsUnitsTaken, "#,##0.00")
                                If dmThisPeriodsUnitsTaken = 0 Then
                                    ' When zero units are recorded and code 1 is set, the
                                    ' remaining units are spread evenly over the months left in
                                    ' the term. For example, with term 12 at period 4, 9 months
                                    ' remain, and 90 remaining units give 10. This happens only
                                    ' when more than one month remains and there are more units
                                    ' than months.
                                    If dmMethod6ZeroUnitsCode = 1 Then 'assign units evenly
                                        Dim iMethod6ZeroRemainingMos As Decimal = dmTerm - (iLoop - 1)
                                        If iMethod6ZeroRemainingMos > 1 And dmMethod6UnitsRemaining > iMethod6ZeroRemainingMos Then
                                            Try
                                                dmThisPeriodsUnitsTaken = dmMethod6UnitsRemaining / iMethod6ZeroRemainingMos
                                                dmThisPeriodsUnitsTaken = Format(dmThisPeriodsUnitsTaken, "#,##0.00")
                                            Catch
                                                dmThisPeriodsUnitsTaken = 0
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                            dmMethod6UnitsTakenThisMonth = dmThisPeriodsUnitsTaken
                            dmThisPeriodsAmountPercent = 0 'the percent for the iLoop item
                            Try
                                If dmThisPeriodsUnitsTaken <> 0 Then
                                    ' The share is measured against the original total units, not
                                    ' the remaining units. For example, 25 of 100 units gives
                                    ' 0.25, so a basis of 700 yields 175.00 for the period.
                                    dmThisPeriodsAmountPercent = dmThisPeriodsUnitsTaken / dmThisPeriodsUnits  'Units taken thru the iLoop item
                                End If
                            Catch
                                dmThisPeriodsAmountPercent = 0
                            End Try
                            If dmThisPeriodsAmountPercent <> 0 Then
                                dmThisPeriod = Format(dmThisPeriodsAmount * dmThisPeriodsAmountPercent, "#,#00.00")
                            Else
                                dmThisPeriod = 0
                            End If
                            ' A negative unit count reverses amounts. The reversal is capped so
                            ' the period never takes back more than has accumulated.
                            If dmThisPeriodsAmountPercent < 0 Then
                                If dmThisPeriod <> 0 Then
                                    If (dmThisPeriod * -1) > dmAccumulated Then 'can't circumvent accumulated to salvage
                                        dmThisPeriod = dmAccumulated * -1
                                    End If
                                End If
                            End If
                            dmPercentOfUnitsTaken = dmPercentOfUnitsTaken + dmThisPeriodsAmountPercent    'running total of percents
                            ' Once the running share reaches 100%, this period takes whatever
                            ' basis remains and all remaining units.
                            If dmPercentOfUnitsTaken >= 1 Then
                                dmThisPeriod = dmTotalToSplit
                                dmMethod6UnitsTakenThisMonth = dmMethod6UnitsRemaining
                            End If
                            If dmThisPeriod > dmTotalToSplit Then
                                dmThisPeriod = dmTotalToSplit
                                dmMethod6UnitsTakenThisMonth = dmMethod6UnitsRemaining
                            End If
                            ' The last period of the term always takes the exact remainder, which
                            ' absorbs rounding left by the two-decimal periods.
                            If iLoop = CInt(dmTerm) Then
                                dmThisPeriod = dmTotalToSplit
                                dmMethod6UnitsTakenThisMonth = dmMethod6UnitsRemaining
                            End If
                            dmMethod6UnitsRemaining = dmMethod6UnitsRemaining - dmMethod6UnitsTakenThisMonth
                            dmAccumulated = dmAccumulated + dmThisPeriod
                            dmTotalToSplit = dmTotalToSplit - dmThisPeriod
                            ' When the basis is used up, any units left over from rounding are
                            ' folded into this period. Later periods then get nothing, because
                            ' each is capped at the zero remainder.
                            If dmTotalToSplit = 0 Then
                                If dmMethod6UnitsRemaining > 0 Then 'in case of rounding problems
                                    dmMethod6UnitsTakenThisMonth = dmMethod6UnitsTakenThisMonth + dmMethod6UnitsRemaining
                                    dmMethod6UnitsRemaining = 0
                                End If
                                If CDec(iLoop) = dmMosTaken Then Exit For
                            End If
                        Next
                    Catch
                        imError = 1
                        Exit Sub
                    End Try
                Case 8, 9
                    Dim sItems() As String 'for either method
                    Dim dmFromStraightLine As Decimal
                    Dim dmTotalToSplit As Decimal
                    Dim iFromStraightLine As Integer
                    Dim iOfsetFromStraightLine As Integer
                    Try
                        ' A value starting with "%" holds the percentages itself, separated by
                        ' "\". Item 0 is the "%" segment, so period n reads item n. Any other
                        ' value is a spreadsheet column looked up in alVALREREL17Percentages and split
                        ' on cmChar. An empty value throws here and ends in imError = 1.
                        If samRecord(11).Substring(0, 1) = "%" Then
                            sItems = Split(samRecord(11), "\", -1, CompareMethod.Text)
                        Else
                            Dim iCol As Integer = modfunGetSSColumnNumber(UCase(samRecord(11)))
                            If iCol <= alVALREREL17Percentages.Count - 1 Then
                                sItems = Split(alVALREREL17Percentages(iCol), cmChar, -1, CompareMethod.Text)
                            Else
                                imError = 1
                                Exit Sub
                            End If
                        End If
                        ' For method 8, period n reads item n. Method 9 shifts the index by an
                        ' offset taken from samRecord(2).
                        dmFromStraightLine = 0
                        dmTotalToSplit = dBasis
                        iFromStraightLine = 0
                        iOfsetFromStraightLine = 0
                        For iFromStraightLine = 1 To dmMosTaken
                            Select Case imMethod
                                Case 8
                                    ' Method 8 multiplies the basis by the period's percentage,
                                    ' rounded to two decimals. Once the summed percentages reach
                                    ' 1, the whole remainder is taken, as in method 6.
                                    dmThisPeriod = Format(dBasis * CDec(sItems(iFromStraightLine + iOfsetFromStraightLine)), "#,#00.00")
                                    dmFromStraightLine = dmFromStraightLine + CDec(sItems(iFromStraightLine + iOfsetFromStraightLine))
                                    If dmFromStraightLine >= 1 Then
                                        dmThisPeriod = dmTotalToSplit
                                    End If
                                Case 9
                                    ' For method 9, samRecord(2) is split on cmChar. Its first
                                    ' part is the offset into the percentages, and its second part
                                    ' is the amount they are applied to in place of the basis. For
                                    ' example, an offset of 3 makes period 1 read item 4.
                                    Dim sSYOD() As String = Split(samRecord(2), cmChar, -1, CompareMethod.Text)
                                    iOfsetFromStraightLine = sSYOD(0)  'offset from Depreciation Method
                                    dmThisPeriod = Format(CDec(sSYOD(1)) * CDec(sItems(iFromStraightLine + iOfsetFromStraightLine)), "#,#00.00")
                            End Select
                            If dmThisPeriod > dmTotalToSplit Then
                                dmThisPeriod = dmTotalToSplit
                            End If
                            If iFromStraightLine = CInt(dmTerm) Then
                                dmThisPeriod = dmTotalToSplit
                            End If
                            dmAccumulated = dmAccumulated + dmThisPeriod
                            dmTotalToSplit = dmTotalToSplit - dmThisPeriod
                            If dmTotalToSplit = 0 Then
                                If CDec(iFromStraightLine) = dmMosTaken Then Exit For
                            End If
                        Next
                    Catch
                        imError = 1
                        Exit Sub
                    End Try
            End Select
            ' At exactly the end of the term, any residue is forced into this period so
            ' accumulated equals the basis. For example, 699.99 accumulated on a 700 basis adds
            ' 0.01.
            If dmTerm = dmMosTaken Then
                dmThisPeriod = dmThisPeriod + (dBasis - dmAccumulated) 'could use oveflow from slight changes if fully depreciated
                dmAccumulated = dBasis  'could use oveflow from slight changes if fully depreciated
            End If
        End If
        ' Past the term, or when accumulated exceeds the amount, the figures are clamped to a
        ' fully taken state. For example, term 60 with 65 periods elapsed gives 5 months past, 60
        ' taken and nothing this period.
        If dmMosTaken > dmTerm Or dmAccumulated > dmAmount Then
            dmMosPast = dmMosTaken - dmTerm
            dmMosTaken = dmTerm
            dmThisPeriod = 0
            dmAccumulated = dBasis
            dmMethod6UnitsRemaining = 0
        End If
        ' Prior accumulated is added back so the totals cover the whole amount. For example, basis
        ' 700 with prior 200 gives 900 accumulated and a balance of 100, which equals salvage.
        dmAccumulated = dmAccumulated + dmAltAccumulated
        dmBalance = dmAmount - dmAccumulated
        ' dmMosToGo is changed only while periods remain. At or past the term it keeps whatever
        ' value it already held.
        If dmMosTaken < dmTerm Then
            dmMosToGo = dmTerm - dmMosTaken
        End If
        dmTotalACRFunding = 0
        ' For ACR items, funding entry 0 is always subtracted from accumulated. Entries 1 to
        ' dmMosTaken are then subtracted and summed into dmTotalACRFunding. A failure partway
        ' through silently keeps the adjustments made so far.
        If smAPPU = "ACR" Then
            Try
                dmAccumulated = dmAccumulated - ACRfundings(0)  'dm used to decrease amount paid 
                If dmMosTaken > 0 Then
                    For i = 1 To UBound(ACRfundings)
                        Dim varACR As Decimal = ACRfundings(i)
                        If i > dmMosTaken Then Exit For
                        dmAccumulated = dmAccumulated - ACRfundings(i)
                        dmTotalACRFunding = dmTotalACRFunding + ACRfundings(i)  'add for total at end
                    Next
                End If
            Catch
            End Try
        End If
    End Sub
    Friend Function pfunGetMethod6ZeroUnitsCode(sData As String) As Double
        ' Returns item 3 of the "\"-separated value, or 0 if there are fewer than four items or
        ' the item is not numeric.
        pfunGetMethod6ZeroUnitsCode = 0
        Try
            Dim pz() As String = Split(sData, "\", -1, CompareMethod.Text)
            If UBound(pz) > 2 Then
                pfunGetMethod6ZeroUnitsCode = pz(3)
            End If
        Catch ex As Exception
            pfunGetMethod6ZeroUnitsCode = 0
        End Try
    End Function
    Friend Function modfunRemoveExcelCharacters(stest As String) As String
        ' Trim runs before the replacements, so a cmChar or line break at either end leaves a
        ' space there. Each replacement is one character for one space, except the optional quote
        ' removal.
        If bmImportFileReplaceQuotes Then
            modfunRemoveExcelCharacters = Trim(stest).Replace(cmChar, " ").Replace(smFeed, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(LB, " ").Replace(cmCharQuote, "")
        Else
            modfunRemoveExcelCharacters = Trim(stest).Replace(cmChar, " ").Replace(smFeed, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(LB, " ")
        End If
    End Function
    Friend Function modfunRemoveMOSTExcelCharacters(stest As String) As String
        ' Same as modfunRemoveExcelCharacters but keeps cmChar, so delimited values survive.
        If bmImportFileReplaceQuotes Then
            modfunRemoveMOSTExcelCharacters = Trim(stest).Replace(smFeed, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(LB, " ").Replace(cmCharQuote, "")
        Else
            modfunRemoveMOSTExcelCharacters = Trim(stest).Replace(smFeed, " ").Replace(vbCr, " ").Replace(vbLf, " ").Replace(LB, " ")
        End If
    End Function
    Friend Function modfunVALREREL15AddAlternatesToDescription() As String
        ' Builds a suffix such as " [AltBegin:<date>  TakeThru:<date>]" from the alternate-date,
        ' conversion and write-off fields. Only the first part added opens the bracket.
        modfunVALREREL15AddAlternatesToDescription = ""
        Try
            If samRecord(18) <> "" Then 'alt begin date 
                modfunVALREREL15AddAlternatesToDescription = " [AltBegin:" & ShowAnyDate(samRecord(18))
            End If
            If samRecord(8) <> "" Then 'Update Thru Date (trade in)
                If modfunVALREREL15AddAlternatesToDescription = "" Then
                    modfunVALREREL15AddAlternatesToDescription = " [TakeThru:" & ShowAnyDate(samRecord(8))
                Else
                    modfunVALREREL15AddAlternatesToDescription = modfunVALREREL15AddAlternatesToDescription & "  TakeThru:" & ShowAnyDate(samRecord(8))
                End If
            End If
            ' An empty or non-numeric field 19 makes CDbl throw. The catch then discards
            ' everything built so far and returns an empty string.
            If CDbl(samRecord(19)) <> 0 Then
                modfunVALREREL15AddAlternatesToDescription = modfunVALREREL15AddAlternatesToDescription & "  Conversion: $" & samRecord(19)
            End If
            ' The write-off date is shown only when bmVALREREL15EarlyWriteOffTerm is set.
            If bmVALREREL15EarlyWriteOffTerm Then
                If samRecord(21) <> "" Then 'write-off date 
                    If modfunVALREREL15AddAlternatesToDescription = "" Then
                        modfunVALREREL15AddAlternatesToDescription = " [WriteOff:" & ShowAnyDate(samRecord(21))
                    Else
                        modfunVALREREL15AddAlternatesToDescription = modfunVALREREL15AddAlternatesToDescription & "  WriteOff:" & ShowAnyDate(samRecord(21))
                    End If
                End If
            End If
            ' The closing bracket is added only if at least one part was added.
            If modfunVALREREL15AddAlternatesToDescription <> "" Then 'closing bracket 
                modfunVALREREL15AddAlternatesToDescription = modfunVALREREL15AddAlternatesToDescription & "]"
            End If
        Catch ex As Exception
            modfunVALREREL15AddAlternatesToDescription = ""
        End Try
    End Function
    Friend Function moddatafunHowToCreateAGraph() As String
        ' Returns help text explaining how to paste the clipboard graph data into a spreadsheet.
        ' The steps differ depending on whether bmTheyHaveExcel is set.
        moddatafunHowToCreateAGraph = smFeed
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & cmBold & cmGreen & "Graphs" & smFeed
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "The system has created graph data." & smFeed
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Graph data has been copied to the Clipboard (the same as if you had copied text, a file or anything else in Windows) and will remain on the Clipboard until another Copy is performed within or outside this software." & smFeed
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & smFeed
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "To view the graph:" & smFeed
        If ModFormatExcel.bmTheyHaveExcel = True Then
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Open Excel" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Select a cell and click ""Paste"" (leave cells highlighted)" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Click ""Insert"" at the top of the worksheet" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Select a ""Chart"" format" & smFeed
        Else
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Open a spreadhseet program and a clean sheet" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Select a cell and click ""Paste""" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "     Spreadsheet programs vary but many allow you to then:" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "          Highlight the pasted data if not already selected" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "          Click ""Insert"" at the top" & smFeed
            moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & "          Select a ""Chart"" format" & smFeed
        End If
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & cmItalic & "     (the size of a graph may need to be increased in order to see all row values)" & smFeed
        moddatafunHowToCreateAGraph = moddatafunHowToCreateAGraph & smFeed
    End Function
    Friend Sub modsubDisplayOutFile()
        ' Opens the file named in company entry 0, column 17, through modsubDisplayTheFile.
        Call modsubDisplayTheFile(ModCustomer.samCompanies(0, 17), True)
    End Sub
    Friend Sub modFormatThisForPrinting(smtext As String)
        Try
            Dim smT() As String
            ' Each smFeed-separated line becomes its own entry on salPage. If splitting fails, the
            ' whole text is added as one entry.
            smT = Split(smtext, smFeed, -1, CompareMethod.Text)
            If UBound(smT) >= 0 Then
                For i = 0 To UBound(smT)
                    ModCustomer.salPage.Add(smT(i))
                Next
            Else
                ModCustomer.salPage.Add(smT(0))
            End If
        Catch
            ModCustomer.salPage.Add(smtext)
        End Try
    End Sub
    Friend Sub modDataBreakUpALine(sText As String, iw As Integer)
        Dim saWords() As String
        Dim iWord As Integer = 0
        ' The list is replaced on each call, so callers must read malMultipleLines before wrapping
        ' the next line.
        malMultipleLines = New ArrayList
        If InStr(sText, " ") = 0 Then
            sText = sText & " "
        End If
        saWords = Split(sText, " ", -1, CompareMethod.Text)
        iWord = 0
        sText = ""
        For iWord = 0 To UBound(saWords)
            ' A word longer than the width is cut into width-sized pieces, each of which becomes
            ' its own line. The leftover tail is then placed like a normal word. For example, with
            ' iw 4, "abcdefghij" gives "abcd" and "efgh", and "ij" continues on the next line.
            If Len(saWords(iWord)) > iw Then
                If sText <> "" Then
                    malMultipleLines.Add(sText)
                    sText = ""
                End If
                Dim sFirst As String = ""
                Dim sSecond As String = ""
                While Len(saWords(iWord)) > iw
                    sFirst = saWords(iWord).Substring(0, iw)
                    sSecond = saWords(iWord).Substring(iw)
                    saWords(iWord) = sSecond
                    malMultipleLines.Add(sFirst)
                End While
            End If
            ' The +1 counts the trailing space. For iw 10, "abcde " (6) plus "fgh " (4) makes 10,
            ' which still fits. Every line keeps a trailing space unless it is already iw long.
            If sText <> "" And Len(sText) + (Len(saWords(iWord)) + 1) > iw Then
                malMultipleLines.Add(sText)
                sText = ""
            End If
            sText = sText & saWords(iWord)
            If Len(sText) < iw Then sText = sText & " "
        Next
        ' The last partial line is kept unless it is blank.
        If Trim(sText) <> "" Then
            malMultipleLines.Add(sText)
        End If
    End Sub
    Friend Sub modsubDisplayTheFile(sFileName As String, bTestArchive As Boolean)
        ' The name is resolved through modDataFunGetUserFolder. An existing file opens in Notepad;
        ' otherwise a message shows the resolved path.
        Dim sFile As String = modDataFunGetUserFolder(sFileName, True)
        If IO.File.Exists(sFile) Then
            ModForm.qsubShell(sFile, "Notepad.exe", True)
        Else
            Dim stext As String
            stext = "Can't find file: " & smFeed & sFile & smFeed & smFeed
            stext = stext & "The file may not have been created yet." & smFeed
            ModForm.qfunMsgBox(stext, "File view error", "K", "K", "1")
        End If
        ' imError is cleared whether or not the file was found.
        imError = 0
    End Sub
    Friend Function modGetInteger(sTemp As String) As Integer
        ' Comparing a string to Nothing is also true for "", so empty input yields 0. CInt rounds
        ' halves to even, so "2.5" gives 2, and anything non-numeric gives 0.
        If sTemp = Nothing Then sTemp = "0"
        sTemp = LTrim(sTemp)
        Try
            modGetInteger = CInt(sTemp)
        Catch
            modGetInteger = 0
        End Try
    End Function
    Friend Function modGetdecimal(stemp As String) As Decimal
        ' Empty or non-numeric input yields 0 instead of an exception.
        If stemp = Nothing Then stemp = "0"
        stemp = LTrim(stemp)
        modGetdecimal = 0
        Try
            modGetdecimal = CDec(stemp)
        Catch
            modGetdecimal = 0
        End Try
    End Function
    Friend Function modFixD(dFix As Double) As Double
        ' Cuts the value to two decimals by moving the point, taking Int and moving it back. Int
        ' rounds down, so 12.349 gives 12.34 but -1.234 gives -1.24.
        If dFix <> 0 Then
            dFix = dFix * 100
            dFix = Int(dFix)
            dFix = dFix / 100
        End If
        modFixD = dFix
    End Function
    Friend Function moddataType(iDataType As Integer) As String
        ' Builds the help text for a value type. Any type outside 1 to 7 is shown as type 1,
        ' Alphanumeric.
        If iDataType < 1 Or iDataType > 7 Then iDataType = 1
        moddataType = "Value Type: "
        Select Case iDataType
            Case 1
                moddataType = moddataType & "Alphanumeric" & smFeed
                moddataType = moddataType & "UPPER or lower case alpha or numbers." & smFeed
            Case 2
                ' For a four-character year this takes the last two digits, which the examples use
                ' as the short year. The date examples appear only when bMyDateFormat is set.
                Dim sYY As String = smYear.Substring(2, 2)
                moddataType = moddataType & "Date" & smFeed
                If bMyDateFormat Then
                    moddataType = moddataType & "Using February 5th, " & smYear & " as an example, enter dates:" & smFeed
                    moddataType = moddataType & "     0205 or 2/5 or 05-Feb" & smFeed
                    moddataType = moddataType & "        Result: 02/05/" & smYear & "  (system appends year)" & smFeed
                    moddataType = moddataType & "     0205" & sYY & " or 2/5/" & sYY & smFeed
                    moddataType = moddataType & "        Result: 02/05/" & smYear & "  (system inserts century)" & smFeed
                    moddataType = moddataType & "     For 1996, must enter 02051996 or 2/5/1996" & smFeed
                    moddataType = moddataType & "        Result: 02/05/1996" & smFeed
                End If
            Case 3
                moddataType = moddataType & "Dollars and cents, commas optional." & smFeed
                moddataType = moddataType & "     12345.67 or 12,345.67" & smFeed
                moddataType = moddataType & "     12345 becomes 12,345.00" & smFeed
                moddataType = moddataType & "     12345.678 rounds up to 12345.68" & smFeed
            Case 4
                moddataType = moddataType & "Code or, if not using codes, actual value." & smFeed
                moddataType = moddataType & "UPPER lower case or numbers." & smFeed
                moddataType = moddataType & "If using numeric codes, the system will zero fill to longest value when sorting in order to sort numerically, but it's still a good idea to zero fill to the longest value." & smFeed
                moddataType = moddataType & "Example:" & smFeed
                moddataType = moddataType & "Codes 1, 15 and 335 with a highest value of 9999" & smFeed
                moddataType = moddataType & "     Enter as 0001, 0015 and 0335" & smFeed
            Case 5
                moddataType = moddataType & "Numeric" & smFeed
                moddataType = moddataType & "    Whole numbers only" & smFeed
            Case 6
                moddataType = moddataType & "Percent. Enter as a percentage, with or without decimal:" & smFeed
                moddataType = moddataType & "100 or 100.00 or 66.66666 or 80.5" & smFeed
                moddataType = moddataType & "5.25 or 11 or 8.37250" & smFeed
            Case 7
                moddataType = moddataType & "Y or N" & smFeed
        End Select
    End Function
    Friend Function moddataLines(iDataType As Integer) As Integer
        ' Returns a fixed line count for types 1 to 5, and 0 for any other type, including 6 and
        ' 7.
        moddataLines = 0
        Select Case iDataType
            Case 1
                moddataLines = 3
            Case 2
                moddataLines = 9
            Case 3
                moddataLines = 6
            Case 4
                moddataLines = 6
            Case 5
                moddataLines = 3
        End Select
    End Function
    Friend Function modErrorMessage(iErrorNumber As Integer) As String
        ' Every number maps to a message. 99 and any unknown number both give "Invalid value."
        modErrorMessage = " "
        Select Case iErrorNumber
            Case 1
                modErrorMessage = "Invalid number."
            Case 2
                modErrorMessage = "Exceeds maximum value."
            Case 3
                modErrorMessage = "Can't be negative."
            Case 4
                modErrorMessage = "Invalid date or characters."
            Case 5
                modErrorMessage = "Whole numbers only (no decimal."
            Case 6
                modErrorMessage = "Century outside 1900 to 2100 range."
            Case 7
                modErrorMessage = "Invalid or missing month, day or year."
            Case 8
                modErrorMessage = "Required entry."
            Case 9
                modErrorMessage = "Below minimum value."
            Case 10
                modErrorMessage = "Method 3 or 7 requires a valid Review/Maturity Date."
            Case 11
                modErrorMessage = "Record is disposed, so calculated values should remain as they were as of Disposed Date."
            Case 12
                modErrorMessage = "Exceeds maximum field length"
            Case 99
                modErrorMessage = "Invalid value."
            Case Else
                modErrorMessage = "Invalid value."
        End Select
    End Function
    Friend Function modCleanUpData(sValue As String, iType As Integer) As String
        Select Case iType
            ' Types 2 to 5 lose leading spaces. A zero amount (type 3, "0.00") or a zero whole
            ' number (type 5, "0") becomes Nothing, so zeros are stored as blank.
            Case 2, 3, 4, 5
                sValue = LTrim(sValue)
        End Select
        Select Case iType
            Case 3
                If sValue = "0.00" Then
                    sValue = Nothing
                End If
            Case 5
                If sValue = "0" Then
                    sValue = Nothing
                End If
        End Select
        ' A single space becomes Nothing for any type. Type 1 is not trimmed, so two spaces stay
        ' as they are.
        If sValue = Chr(32) Then
            sValue = Nothing
        End If
        modCleanUpData = sValue
    End Function
    Friend Function modFieldRight(dValue As Decimal, iWidth As Integer) As String
        ' Widths over 6 show two decimals with grouping; narrower widths show a whole number. For
        ' example, 1234.5 at width 10 gives "  1,234.50".
        If iWidth > 6 Then
            modFieldRight = modFormatRight(Format(dValue, "#,###0.00"), iWidth)
        Else
            modFieldRight = modFormatRight(Format(dValue, "##0"), iWidth)
        End If
    End Function
    Friend Function modDollarsRight(dValue As Decimal, iWidth As Integer) As String
        modDollarsRight = modFormatRight(Format(dValue, "#,###0"), iWidth)
    End Function
    Friend Function modFieldRightBracket(dValue As Decimal, iWidth As Integer) As String
        ' Negatives are shown in parentheses. For example, -1234.5 at width 12 gives "
        ' (1,234.50)". If the bracketed text exceeds the width, it is returned longer than the
        ' width.
        If dValue < 0 Then
            dValue = dValue * -1
            Dim sHold As String = Trim(modFieldRight(dValue, iWidth))
            modFieldRightBracket = modFormatRight("(" & sHold & ")", iWidth)
        Else
            modFieldRightBracket = modFieldRight(dValue, iWidth)
        End If
    End Function
    Friend Function modDollarsRightBracket(dValue As Decimal, iWidth As Integer) As String
        ' Same as modFieldRightBracket but always shows whole dollars. For example, -1234 at width
        ' 8 gives " (1,234)".
        If dValue < 0 Then
            dValue = dValue * -1
            Dim sHold As String = Trim(modDollarsRight(dValue, iWidth))
            modDollarsRightBracket = modFormatRight("(" & sHold & ")", iWidth)
        Else
            modDollarsRightBracket = modDollarsRight(dValue, iWidth)
        End If
    End Function
    Friend Function modPercent() As String
        ' The shared pattern keeps five decimal places.
        modPercent = "#0.00000pct"
    End Function
    Friend Function modPercentThis(damount As Double) As String
        ' A value that cannot be formatted returns a fixed marker string instead of throwing.
        Try
            modPercentThis = Format(damount, modPercent())
        Catch
            modPercentThis = "modPercentThiserror"
        End Try
    End Function
    Friend Function modFormatRight(sValue As String, iPositions As Integer) As String
        ' Text already at or beyond the width is returned untouched, neither trimmed nor cut.
        ' Shorter text is trimmed, then padded on the left. For example, " 12 " at width 5 gives "
        ' 12".
        If Len(sValue) >= iPositions Then
            modFormatRight = sValue
        Else
            sValue = sValue.Trim
            modFormatRight = sValue.PadLeft(iPositions)
        End If
    End Function
    Friend Function modFormatLeft(sValue As String, iPositions As Integer) As String
        ' The left-aligned counterpart of modFormatRight: shorter text is trimmed and padded on
        ' the right, and longer text is returned as is.
        If Len(sValue) >= iPositions Then
            modFormatLeft = sValue
        Else
            sValue = sValue.Trim
            modFormatLeft = sValue.PadRight(iPositions)
        End If
    End Function
End Module
