' Converts one delimited import row into either a packed bond record or a marker row in ListView1,
' and starts printing that list on a worker thread. The import function splits the row on cmChar.
' A row starting with GROUP becomes a subtotal line: it writes the group name back into the last
' Group(1) packed records and resets the shared Group totals. A row starting with RH- becomes a
' header marker whose text tags the records that follow. For any other row it stages cells in the
' text boxes, fills samRecord, works out the issue-cost premium or discount and the effective
' rate, builds the payment stream and packs the result into almRecords, writing any errors to
' sRTB2. The print routine points oThread at the thread-start routine, which clears the shared
' imError code around the print work.
Imports System.Threading
Partial Public Class FormVALREREL13
    Inherits MasterForm
    ''' <summary>
    ''' Staging boxes for cells 1 to 5 (principal, term, income, rate, payment), filled on the UI
    ''' thread and then checked by pfuntesttextboxes.
    ''' </summary>
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Holds one entry per ListView1 row: "Group" for subtotal and spacer rows, "RH" for header
    ''' rows, or the almRecords index as text for data rows.
    ''' </summary>
    Dim alIDindex As ArrayList
    ''' <summary>
    ''' Only when True can a row with a blank principal cell and an RH- prefix become a header row.
    ''' </summary>
    Dim bOKtoImportColumnHeaders As Boolean
    ''' <summary>
    ''' Holds the most recent RH- header, with the prefix upper-cased and the rest kept as typed; it
    ''' is stamped into samRecord(32) of each following data row.
    ''' </summary>
    Dim sImportHeader As String
    ''' <summary>
    ''' Counts data rows whose maturity month is on or before sCalcDate.
    ''' </summary>
    Dim iMatured As Integer
    ''' <summary>
    ''' Counts data rows that are not yet matured but whose Column R early maturity month is on or
    ''' before sCalcDate.
    ''' </summary>
    Dim iMaturedEarly As Integer
    ''' <summary>
    ''' When True, Column O issue costs drive premium or discount and the cost accounts, and a blank
    ''' payment cell defaults to the principal.
    ''' </summary>
    Dim bDoingIssueCosts As Boolean
    ''' <summary>
    ''' Set by psubPrintListView so the print thread knows which layout was asked for.
    ''' </summary>
    Dim bUseReportView As Boolean
    ''' <summary>
    ''' Holds the last effective rate from modfunFASBBondCalculateRate; a value below -9999 means no
    ''' rate was found.
    ''' </summary>
    Dim dEIR As Double
    ''' <summary>
    ''' Returns True only when a data row passes every check and its packed record is appended to
    ''' almRecords. GROUP, RH-, blank, short and invalid rows return False, and the first three may
    ''' still add ListView1 rows. samRecord is a shared buffer that this method overwrites.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String) As Boolean
        Dim bIsOkay As Boolean = False
        Dim bDoingDefaultData As Boolean = False
        Dim sError As String = ""
        Try
            Dim saRow() As String = Split(sRow, cmChar, -1, CompareMethod.Text)
            ' Cleared on every call so a group name from an earlier record is not packed into this
            ' one.
            samRecord(41) = ""
            Dim sAC As String = UCase(Trim(saRow(0)))
            If Len(sAC) > 4 Then
                ' Len > 4 guards Substring(0, 5), which would throw on a shorter cell.
                If sAC.Substring(0, 5) = "GROUP" Then
                    ' With no records counted since the last subtotal there is nothing to total,
                    ' so the row is dropped.
                    If Group(1) = 0 Then Return False
                    Try
                        Try
                            ' Turns the accumulated Group(10) into a weighted value per unit of
                            ' Group(9), falling back to 0 if the division throws.
                            Group(10) = Group(10) / Group(9)
                        Catch
                            Group(10) = 0
                        End Try
                        Dim lvGroup As ListViewItem
                        lvGroup = New ListViewItem(saRow(0))
                        lvGroup.BackColor = ModColorST1
                        With lvGroup
                            .SubItems.Add("Count: " & Group(1))
                            .SubItems.Add(Format(Group(2), "#,##0.00"))
                            .SubItems.Add(Format(Group(3), "#,##0.00"))
                            .SubItems.Add(Format(Group(4), "#,##0.00"))
                            .SubItems.Add(Format(Group(5), "#,##0.00"))
                            .SubItems.Add(Format(Group(6), "#,##0.00"))
                            .SubItems.Add(Format(Group(7), "#,##0.00"))
                            .SubItems.Add(" ")
                            .SubItems.Add("$Weighted:")
                            .SubItems.Add(Format(Group(10), "#0.00000"))
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvGroup)
                        'Now fix almrecords to put GroupName in Column AF
                        If Group(1) > 0 Then
                            If almRecords.Count >= Group(1) Then
                                For hh As Integer = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                    modUnpack(almRecords(hh))
                                    samRecord(41) = saRow(0)
                                    almRecords(hh) = modPack()
                                Next hh
                            End If
                        End If
                        ' Zeroing every slot starts the next group's totals fresh.
                        For hh As Integer = 0 To UBound(Group)
                            Group(hh) = 0
                        Next hh
                        ' Keeps the three bookkeeping lists in step with ListView1, one entry per
                        ' added row; the spacer row below repeats this.
                        alIDindex.Add("Group")
                        alReDoArray.Add(sRow)
                        alPass1Interest.Add("0.00")
                        lvGroup = New ListViewItem(" ")
                        With lvGroup
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                            .SubItems.Add(" ")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvGroup)
                        alIDindex.Add("Group")
                        alReDoArray.Add(sRow)
                        alPass1Interest.Add("0.00")
                        Return False
                    Catch
                    End Try
                End If
            End If
            ' Data rows need at least six cells, indexes 0 to 5, because cells 1 to 5 are read
            ' unguarded below.
            If UBound(saRow) < 5 Then Return False
            If Trim(sRow.Replace(cmChar, "")) = "" Then Return False
            samRecord(21) = "360"
            samRecord(20) = "2"
            ' A blank name cell falls back to a "Row n" label, with n taken from idorow.
            If Trim(saRow(0)) = "" Then
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = Trim(saRow(0))
            End If
            ' A blank principal cell means the row is not data. It is either an RH- header (when
            ' headers are allowed) or skipped.
            If Trim(saRow(1)) = "" Then
                If bOKtoImportColumnHeaders = True Then
                    If saRow(0) = "" Then
                    Else
                        Dim s As String = Trim(saRow(0))
                        If Len(s) >= 3 Then
                            If UCase(s.Substring(0, 3)) = "RH-" Then
                                sImportHeader = UCase(s.Substring(0, 3))
                                ' For example, "rh-Series A" becomes "RH-Series A".
                                If Len(s) > 3 Then sImportHeader &= s.Substring(3)
                                Try
                                    Dim lv1 As New ListViewItem(sImportHeader)
                                    For x As Integer = 1 To 11
                                        lv1.SubItems.Add(" ")
                                    Next
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lv1)
                                    alIDindex.Add("RH")
                                    alReDoArray.Add(sRow)
                                    alPass1Interest.Add("0.00")
                                    Return False
                                Catch
                                End Try
                            End If
                        End If
                    End If
                End If
                Return False
            Else
                If Trim(saRow(2)) = "" Then Return False
            End If
            ' Resets the fields this method relies on, so nothing from the previous record
            ' survives in the shared samRecord buffer.
            samRecord(1) = "0.00000"
            samRecord(2) = "0.00"
            samRecord(6) = "Z"
            samRecord(16) = "0.00000"
            samRecord(15) = "0.00000"
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(9) = "None"
            samRecord(10) = "None"
            samRecord(13) = ""

            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            samRecord(31) = ""
            samRecord(32) = sImportHeader
            samRecord(36) = "0.00"

            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(saRow(1)))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, saRow(2))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, saRow(3))
            ' The % sign is stripped so that "5.25%" reaches the rate box as "5.25".
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(saRow(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(saRow(5).Replace("%", "")))
            If Trim(TboxPayment.Text) = "" AndAlso bDoingIssueCosts Then
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, TboxPrincipal.Text)
            End If
            Dim s7 As String = ""
            Dim u As Integer = UBound(saRow)
            Dim x7 As Double = 0
            If UBound(saRow) > 5 Then
                Try
                    ' Non-numeric text is forced to 1 so it falls into Case Else, while blank or 0
                    ' means the 360 default.
                    If Trim(saRow(6)) <> "" Then x7 = saRow(6)
                    If x7 = 0 Then x7 = 360
                Catch
                    x7 = 1
                End Try
                ' For example, "365" is kept as 365, while "abc" becomes 1 and is reported as
                ' "Invalid YearDays:abc".
                Select Case x7
                    Case 360, 365, 366
                        samRecord(21) = Format(x7, "#0")
                    Case Else
                        sError &= "Invalid YearDays:" & saRow(6) & smfeed
                End Select
            End If

            Try
                ' In yield mode, cell 7 may set the frequency to 1, 2 or 4, and any other value
                ' leaves it at 2. Without yield the frequency is fixed at 12.
                If bUseYield = True Then
                    samRecord(20) = "2"
                    If UBound(saRow) > 6 Then
                        s7 = Trim(saRow(7))
                        If s7 = "1" OrElse s7 = "2" OrElse s7 = "4" Then
                            samRecord(20) = s7
                        End If
                    End If
                Else
                    samRecord(20) = "12"
                End If
            Catch
                sError &= "Invalid payment frequency." & smfeed
            End Try
            ' Adds to sError any problems pfuntesttextboxes reports for the staged boxes.
            sError &= pfuntesttextboxes()
            Dim s9 As String = ""
            If sError = "" Then
                If UBound(saRow) > 16 Then
                    Try
                        If Trim(saRow(17)) <> "" Then
                            'check for valid date and also get millennium date format
                            s9 = modDataTestImportDate(Trim(saRow(17)))
                            'now check to see if there was an error validating the date
                            If imError <> 0 Then
                                Dim ieTemp As Integer = imError
                                imError = 0
                                sError &= "Invalid Column R Early Maturity date: " & saRow(17) & smfeed & "   " & modErrorMessage(ieTemp) & smfeed
                                imError = 0
                                s9 = ""
                            Else
                                s9 = ChangeToMDY(s9)
                                'Date has cleared basic check, but must check for date greater than begin date
                                If modDateYYYY(s9) <= modDateYYYY(samRecord(3)) Then
                                    sError &= "Column R Early Maturity date: " & ShowAnyDate(s9) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smfeed
                                    imError = 0
                                    s9 = ""
                                ElseIf modDateYYYY(s9) >= modDateYYYY(samRecord(22)) Then
                                    sError &= "Column R Early Maturity date: " & ShowAnyDate(s9) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(22)) & smfeed
                                    imError = 0
                                    s9 = ""
                                End If
                            End If
                        End If
                    Catch
                        s9 = ""
                    End Try
                End If
                If UBound(saRow) > 17 Then
                    Try
                        If Trim(saRow(18)) <> "" Then
                            ' Implicit string-to-Double conversion; text that is not numeric
                            ' throws and is reported as a Column S error.
                            Dim dGainOnSale As Double = saRow(18)
                            samRecord(36) = Format(dGainOnSale, "#,##0.00")
                        End If
                    Catch
                        sError &= "Invalid Column S GainOnSale: " & saRow(18) & smfeed
                        samRecord(36) = "0.00"
                    End Try
                End If
            End If


            If sError = "" Then
                If bDoingIssueCosts = True Then
                    Dim dIssueCost As Double = 0.0
                    If UBound(saRow) > 13 Then
                        Try
                            If Trim(saRow(14)) <> "" Then
                                dIssueCost = CDbl(Trim(saRow(14)))
                            End If
                        Catch
                            dIssueCost = 0
                            sError &= "Invalid Column O Issue Cost: " & saRow(14) & smfeed
                        End Try
                    End If
                    samRecord(6) = "Z"
                    samRecord(4) = "0.00"
                    samRecord(5) = "0.00"
                    samRecord(8) = "0.00"

                    ' With no issue cost, the carrying value (29) equals the principal (2), and
                    ' the price (28) is 100.
                    samRecord(27) = samRecord(2)
                    samRecord(28) = "100.00000"
                    samRecord(29) = samRecord(2)
                    ' A positive cost is a premium. For example, principal 1,000,000 with cost
                    ' 20,000 gives a carrying value of 1,020,000.00 and a price of 102.00000 after
                    ' the ratio step below.
                    If dIssueCost > 0 Then
                        samRecord(6) = "P"
                        samRecord(5) = Format(dIssueCost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) + dIssueCost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCost, "#,##0.00")
                    End If
                    ' A negative cost is a discount. Its sign is flipped so the amount is stored
                    ' as a positive number. For example, -5,000 on 1,000,000 gives 995,000.00 and
                    ' a price of 99.50000.
                    If dIssueCost < 0 Then
                        samRecord(6) = "D"
                        dIssueCost *= -1
                        samRecord(4) = Format(dIssueCost, "#,##0.00")
                        samRecord(29) = Format(CDbl(samRecord(2)) - dIssueCost, "#,##0.00")
                        samRecord(28) = samRecord(29)
                        samRecord(8) = Format(dIssueCost, "#,##0.00")
                    End If
                    ' Turns the carrying value held in samRecord(28) into a percentage of
                    ' principal. If the division throws, the price falls back to 100.
                    If dIssueCost <> 0 Then
                        Try
                            samRecord(28) = Format((CDbl(samRecord(28)) / CDbl(samRecord(2))) * 100, "#0.00000")
                        Catch
                            samRecord(28) = "100.00000"
                        End Try
                    End If
                End If
                ' The rate is calculated only outside yield mode. A failure adds an error, which
                ' stops this record from being packed.
                If bUseYield = False Then
                    dEIR = modfunFASBBondCalculateRate()
                    If dEIR < -9999 Then
                        sError &= "Effective interest rate could not be calculated" & smfeed
                    Else
                        samRecord(16) = Format(dEIR, "#0.00000")
                        ' The payment stream takes its yield from the original EIR (34).
                        samRecord(34) = samRecord(16)
                    End If
                End If

                If sError = "" Then
                    ' RB6 chooses which way premiums and discounts post. Premium P goes to income
                    ' when RB6 is checked, and discount D then goes to expense; unchecked reverses
                    ' both.
                    If samRecord(6) = "P" Then
                        If RB6.Checked = True Then
                            samRecord(9) = "MyIncome"
                            samRecord(10) = "MyPremiums"
                        Else
                            samRecord(9) = "MyExpense"
                            samRecord(10) = "MyPremiums"
                        End If
                    End If
                    If samRecord(6) = "D" Then
                        If RB6.Checked = True Then
                            samRecord(9) = "MyExpense"
                            samRecord(10) = "MyDiscounts"
                        Else
                            samRecord(9) = "MyIncome"
                            samRecord(10) = "MyDiscounts"
                        End If
                    End If
                    ' Non-blank cells 7 and 8 override the two account names just chosen.
                    If UBound(saRow) > 6 Then
                        If Trim(saRow(7)) <> "" Then
                            samRecord(9) = Trim(saRow(7))
                        End If
                    End If
                    If UBound(saRow) > 7 Then
                        If Trim(saRow(8)) <> "" Then
                            samRecord(10) = Trim(saRow(8))
                        End If
                    End If
                    ' Issue-cost mode replaces those accounts with the cost accounts, or with
                    ' cells 15 and 16 when those are filled.
                    If bDoingIssueCosts = True Then
                        samRecord(9) = "MyCostsP&LAccount"
                        samRecord(10) = "MyCostsDeferralAccount"
                        If UBound(saRow) > 14 Then
                            If Trim(saRow(15)) <> "" Then
                                samRecord(9) = Trim(saRow(15))
                            End If
                        End If
                        If UBound(saRow) > 15 Then
                            If Trim(saRow(16)) <> "" Then
                                samRecord(10) = Trim(saRow(16))
                            End If
                        End If
                    End If
                    Dim s2 As String = samRecord(3)
                    Dim s3 As String = "AccrualCredit"
                    Dim s4 As String = "AccrualDebit"
                    Dim s5 As String = "ParDebit"
                    Dim s6 As String = "ParCredit"
                    ' Cells 10 to 13 override the accrual and par account names. Cell 12 fills s6
                    ' and cell 13 fills s5.
                    If UBound(saRow) > 9 Then
                        If Trim(saRow(10)) <> "" Then
                            s3 = saRow(10)
                        End If
                    End If
                    If UBound(saRow) > 10 Then
                        If Trim(saRow(11)) <> "" Then
                            s4 = saRow(11)
                        End If
                    End If
                    If UBound(saRow) > 11 Then
                        If Trim(saRow(12)) <> "" Then
                            s6 = saRow(12)
                        End If
                    End If
                    If UBound(saRow) > 12 Then
                        If Trim(saRow(13)) <> "" Then
                            s5 = saRow(13)
                        End If
                    End If
                    ' The accrue-from date starts as samRecord(3) and is replaced by cell 9 when
                    ' that cell holds a valid date.
                    If UBound(saRow) > 8 Then
                        If Trim(saRow(9)) <> "" Then
                            'check for valid date and also get millennium date format
                            s2 = modDataTestImportDate(saRow(9))
                            'now check to see if there was an error validating the date
                            If imError <> 0 Then
                                Dim ieTemp As Integer = imError
                                imError = 0
                                sError &= "Invalid AccrueFrom date: " & saRow(9) & smfeed & "   " & modErrorMessage(ieTemp) & smfeed
                                imError = 0
                            Else
                                s2 = ChangeToMDY(s2)
                            End If
                        End If
                    End If

                    If sError = "" Then
                        ' Packs the accrual settings into one field separated by smdot, in this
                        ' order: date, AccrualCredit, AccrualDebit, ParDebit, ParCredit.
                        samRecord(13) = s2 & smdot & s3 & smdot & s4 & smdot & s5 & smdot & s6
                        samRecord(31) = s9
                        modfunFASBBondPaymentStream(bUseYield, sCalcDate, s9)
                        ' The comparison is by month. A record whose maturity month, or else its
                        ' early maturity month, is on or before sCalcDate gets an asterisk after
                        ' its name and is counted.
                        If modDateYYMM(samRecord(22)) <= modDateYYMM(sCalcDate) Then
                            iMatured += 1
                            samRecord(30) &= "*"
                        Else
                            If s9 <> "" Then
                                If modDateYYMM(s9) <= modDateYYMM(sCalcDate) Then
                                    iMaturedEarly += 1
                                    samRecord(30) &= "*"
                                End If
                            End If
                        End If
                        almRecords.Add(modPack())
                        ' Stores the new record's position, so this entry in alIDindex lines up
                        ' with the ListView row added for the record. For data rows, alReDoArray
                        ' and alPass1Interest are not added to here.
                        alIDindex.Add(CStr(almRecords.Count - 1))
                        bIsOkay = True
                    End If
                End If
            End If


        Catch ex As Exception
            sError &= ex.ToString & smfeed
            bIsOkay = False
        End Try
        If bDoingDefaultData Then qsubDoing(False, "")
        Dim sTmp As String = samRecord(3) & "  -  " & samRecord(22)
        ' Only rows with a positive idorow are reported in sRTB2 and counted in
        ' iAmImportErrorCount.
        If sError <> "" And idorow > 0 Then
            sRTB2 &= cmRed & cmBold & "ERROR on Row " & idorow & smfeed
            'get the value of the text box for copy from row and if it is the current row
            'then put this message in sRTB2 only (only show if error and if row = copy row
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    Dim iCopyRow As Integer = CInt(TboxCopyRow.Text)
                    If idorow = iCopyRow Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smfeed
                    End If
                Catch
                End Try
            End If
            sRTB2 &= sError
            'UPDATE ERRORCOUNT AND ADD TO RICHTEXTBOX
            bIsOkay = False
            iAmImportErrorCount += 1
        End If
        Return bIsOkay
    End Function
    ''' <summary>
    ''' Runs on the UI thread. It points oThread at the worker entry before calling
    ''' qsubPBarStartoThread, which receives only the form and a caption. It then resets fonts,
    ''' pages and cursor state.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV
        Me.Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")
        imRVWidthReportNumber = 1
        ' Limits the font resizing to ListView1.
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(ListView1)

        psubModColorSetFontSizes()
        ' Starts a fresh page collection for this print run.
        salPage = New ArrayList
        bmCancelPBar = False
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Worker-thread entry. It wraps psubPrintListViewThread with the begin and end progress-bar
    ''' calls, and sends any exception to qsubThreadExError. When that happens, qsubPBarEndoThread
    ''' is skipped.
    ''' </summary>
    Private Sub psubPrintListViewThreadStart()
        Try
            qsubPBarBeginoThread(Me)
            imError = 0
            bmCancelPBar = False
            psubPrintListViewThread()
            qsubPBarEndoThread()
        Catch ex As Exception
            qsubThreadExError(ex.Message, ex.ToString)
        End Try
        ' Cleared on both the normal and the exception path, so an error code from the print does
        ' not carry into the next operation.
        imError = 0
    End Sub



End Class
