' Checks one delimited import row of bond data and turns it into a packed record in almRecords, or
' into a group-total or row-header line in ListView1. pfunIsSamRecordOkayForBonds copies the row's
' columns into the five text boxes and fills the shared samRecord array with defaults and
' overrides. It then runs the straight-line amortization and packs the result; any row it rejects
' has its messages added to sRTB2. Each group, spacer or header line it adds puts one entry into
' each of alIDindex, alReDoArray and alPass1Interest together. psubPrintListView stores its flag
' in a field and hands a worker thread to the progress-bar helper. That thread's entry point runs
' the print work between progress-bar begin and end calls.
Option Strict Off
Option Explicit On

Imports System.Threading

Partial Public Class FormVALREREL12
    Inherits MasterForm

    ''' <summary>
    ''' Columns 1 to 5 of each row are written into these boxes through the cross-thread invoke
    ''' helper before pfuntesttextboxes runs, and that function's returned text counts as the row's
    ''' errors.
    ''' </summary>
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Gets "Group" for totals and spacer lines, "RH" for row-header lines, or, as a string, the
    ''' almRecords index of each accepted record.
    ''' </summary>
    Private alIDindex As System.Collections.ArrayList
    ''' <summary>
    ''' When True, a row whose principal column is blank and whose first column starts with RH-
    ''' becomes a header line instead of being skipped.
    ''' </summary>
    Private bOKtoImportColumnHeaders As Boolean
    ''' <summary>
    ''' The latest row header, which every record accepted afterwards stores in samRecord(32) until
    ''' another header replaces it.
    ''' </summary>
    Private sImportHeader As String
    ''' <summary>
    ''' Counts accepted records whose maturity month is on or before the calculation month in
    ''' amCF(1).
    ''' </summary>
    Private iMatured As Integer
    ''' <summary>
    ''' Counts records not yet matured whose column R early maturity month is on or before the
    ''' calculation month.
    ''' </summary>
    Private iMaturedEarly As Integer
    ''' <summary>
    ''' Issue-cost mode: column O becomes a premium or discount, a blank payment takes the
    ''' principal, and columns P and Q supply the accounts.
    ''' </summary>
    Private bDoingIssueCosts As Boolean
    ''' <summary>
    ''' Returns True only when the row is packed into almRecords. Group, header, blank, short or
    ''' term-less rows return False with no message, and failing rows return False with messages in
    ''' sRTB2 when idorow is above zero.
    ''' </summary>
    Private Function pfunIsSamRecordOkayForBonds(ByVal idorow As Integer, ByVal sRow As String) As Boolean
        pfunIsSamRecordOkayForBonds = False
        Dim bCancel = False
        Dim sError As String = ""

        Try
            Dim sArray() As String = Split(sRow, cmChar, -1, CompareMethod.Text)
            'clear
            samRecord(41) = "" 'bDontPrint

            Dim ts As String = UCase(Trim(sArray(0)))
            Dim dYear As Double

            ' A group line needs at least five characters in column 0 starting with GROUP; case is
            ' ignored because ts is upper-cased.
            If Len(ts) > 4 Then
                If ts.Substring(0, 5) = "GROUP" Then
                    'Group totals
                    If Group(1) = 0 Then
                        ' With a zero count no totals line is drawn and Group is left as it is.
                        Exit Function
                    End If
                    Try
                        Try
                            ' Divides Group(10) by Group(9) to get the figure shown after
                            ' $Weighted:, falling back to zero if the division throws.
                            Group(10) = Group(10) / Group(9)
                        Catch
                            Group(10) = 0
                        End Try
                        Dim item As New ListViewItem(sArray(0))
                        item.BackColor = ModColorST1
                        With item
                            .SubItems.Add(Format(Group(2), "#,##0.00"))
                            .SubItems.Add(Format(Group(3), "#,##0.00"))
                            .SubItems.Add(Format(Group(4), "#,##0.00"))
                            .SubItems.Add(Format(Group(5), "#,##0.00"))
                            .SubItems.Add(Format(Group(6), "#,##0.00"))
                            .SubItems.Add(Format(Group(7), "#,##0.00"))
                            .SubItems.Add("Count: " & Group(1))
                            .SubItems.Add("$Weighted:")
                            .SubItems.Add(Format(Group(10), "#0.00000"))
                            .SubItems.Add("")
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, item)
                        Dim i1, i2 As Integer
                        ' Writes the group name into samRecord(41) of the last Group(1) packed
                        ' records by unpacking, setting and repacking each. For example, with 12
                        ' records and a count of 3, indexes 9 to 11 are rewritten.
                        If Group(1) > 0 AndAlso almRecords.Count >= Group(1) Then
                            For i2 = almRecords.Count - CInt(Group(1)) To almRecords.Count - 1
                                modUnpack(almRecords(i2))
                                samRecord(41) = sArray(0)  'wont show
                                almRecords(i2) = modPack()
                            Next
                        End If

                        'reset
                        i1 = 0
                        ' Zeroes every Group slot so the next group's totals start from nothing.
                        For i1 = 0 To UBound(Group)
                            Group(i1) = 0
                        Next i1
                        ' The three lists get one entry per ListView line: once for the totals
                        ' line here and again for the spacer line below.
                        alIDindex.Add("Group")
                        alReDoArray.Add(sRow)
                        alPass1Interest.Add("0.00")

                        'add a blank line just before ending the group.
                        item = New ListViewItem(" ")
                        With item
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
                        ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, item)
                        alIDindex.Add("Group")
                        alReDoArray.Add(sRow)
                        alPass1Interest.Add("0.00")

                        ' Leaves with False, so a group line is never counted as a bond record.
                        Exit Function
                    Catch
                    End Try
                End If
            End If
            ' Rows with fewer than six columns (indexes 0 to 5) are skipped without an error,
            ' since columns 1 to 5 are read below.
            If UBound(sArray) < 5 Then 'must have 6 columns
                GoTo SkipItem
            End If

            ' A row made only of delimiters and spaces is skipped.
            If Trim(sRow.Replace(cmChar, "")) = "" Then
                GoTo SkipItem
            End If

            If Trim(sArray(0)) = "" Then
                ' An unnamed row takes its row number as its name, e.g. Row 7.
                samRecord(30) = "Row " & idorow
            Else
                samRecord(30) = Trim(sArray(0)) 'Rname
            End If

            ' A blank principal column skips the row silently unless it qualifies as an RH-
            ' header.
            If Trim(sArray(1)) = "" Then
                'principal column 1 is blank
                If bOKtoImportColumnHeaders AndAlso sArray(0) <> "" Then
                    'maybe its a header
                    ts = Trim(sArray(0))
                    If Len(ts) >= 3 AndAlso UCase(ts.Substring(0, 3)) = "RH-" Then
                        'Maybe Its a Row header
                        sImportHeader = UCase(ts.Substring(0, 3))

                        ' Text after the prefix keeps its case, so rh-West becomes RH-West.
                        If Len(ts) > 3 Then
                            sImportHeader += ts.Substring(3)
                        End If

                        'add it.
                        Try
                            Dim item As New ListViewItem(sImportHeader)
                            Dim i1 As Integer
                            ' Ten blank subitems fill the header line's other columns.
                            For i1 = 1 To 10
                                item.SubItems.Add(" ")
                            Next i1
                            ModInvokeDelegates.ModInvokeListViewAddItem(Me.ListView1, item)
                            alIDindex.Add("RH")
                            alReDoArray.Add(sRow)
                            alPass1Interest.Add("0.00")

                            Exit Function
                        Catch
                        End Try
                    End If
                End If
                GoTo SkipItem
            End If
            ' A blank term column also skips the row with no message.
            If Trim(sArray(2)) = "" Then 'no columns past 2
                GoTo SkipItem
            End If

            'I should now have good data columns 0, 1, 2
            'so clear samRecord() arrays
            samRecord(1) = ""
            ' Every field used is reset here because samRecord still holds what the previous row
            ' or a modUnpack call left. The 365, 360 and "3" defaults can be replaced from column
            ' G.
            samRecord(2) = "365"
            samRecord(3) = "" 'Begin Date.
            samRecord(4) = "0.00"
            samRecord(5) = "0.00"
            samRecord(6) = "3"
            samRecord(7) = "0" 'dfadjustedinterestrate
            samRecord(8) = "" 'bonus
            samRecord(9) = "None" 'cAccount Debit
            samRecord(10) = "None" 'cAccount Credit
            samRecord(11) = "Z"
            samRecord(12) = "" 'maturity date
            samRecord(13) = "" 'AccrueList
            samRecord(14) = "0.00"
            samRecord(15) = "0.00000"
            samRecord(16) = "0.00000"
            samRecord(17) = "0.00"
            samRecord(18) = ""
            samRecord(19) = "0.00"
            samRecord(20) = "0"
            samRecord(21) = "360"
            samRecord(22) = "0.00"
            ' Each record is stamped with the calculation date in sCalcDate.
            samRecord(23) = sCalcDate
            samRecord(24) = "0.00"
            samRecord(25) = "0.00"
            samRecord(26) = "0.00"
            samRecord(27) = "0.00"
            samRecord(28) = "0.00"
            samRecord(29) = "0.00"
            'Name (30) already stored
            samRecord(31) = "" 'early maturity
            ' Tags the record with the latest RH- header, or with whatever sImportHeader already
            ' held.
            samRecord(32) = sImportHeader
            samRecord(36) = "0.00"

            'fill in by column(1)..
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPrincipal, Trim(sArray(1))) 'face or as is amount
            ' Term and income go in untrimmed; principal is trimmed, and rate and payment also
            ' lose any percent sign.
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxTerm, sArray(2)) 'Term
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxIncome, sArray(3))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxRate, Trim(sArray(4).Replace("%", "")))
            ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, Trim(sArray(5).Replace("%", "")))

            If Trim(TboxPayment.Text) = "" AndAlso bDoingIssueCosts Then
                'if payment not given, set same as principal
                ModInvokeDelegates.ModInvokeChangeProgressBarText(Me, TboxPayment, TboxPrincipal.Text)
            End If

            dYear = 0
            ' Column G sets the day-count year. Blank or zero means 365, and unreadable text
            ' becomes 1 so Case Else reports it. 360 sets samRecord(6) to 1, while 365 or 366 set
            ' it to 3.
            If UBound(sArray) > 5 Then 'do year 365 or 360
                Try
                    If Trim(sArray(6)) <> "" Then dYear = CDbl(sArray(6))
                    If (dYear = 0) Then
                        dYear = 365
                    End If
                Catch
                    dYear = 1
                End Try
                Select Case dYear
                    Case 360, 365, 366
                        samRecord(2) = Format(dYear, "#0")
                        If dYear = 360 Then
                            samRecord(6) = "1"
                        Else
                            samRecord(6) = "3"
                        End If
                        samRecord(21) = Format(dYear, "#0")
                    Case Else
                        sError &= "Invalid YearDays:" & sArray(6) & smFeed
                End Select
            End If

            ' Any text returned from checking the staged box values blocks the rest of the record.
            sError &= pfuntesttextboxes()

            Dim sAmortizeFrom As String = ""
            If sError = "" Then
                '7/12/2018
                If UBound(sArray) > 16 Then
                    ' Column R is an optional early maturity date. It must fall strictly after
                    ' samRecord(3) and strictly before samRecord(12), comparing their yyyy forms;
                    ' otherwise it is reported and cleared.
                    Try
                        If Trim(sArray(17)) <> "" Then
                            sAmortizeFrom = ModDataTestImportDate(Trim(sArray(17)))
                            If imError Then
                                ' imError is copied before being cleared so modErrorMessage can
                                ' describe the failure while the flag is left at zero.
                                Dim errbk As Integer = imError
                                imError = 0
                                sError &= "Invalid Column R Early Maturity date: " & sArray(17) & smFeed & "   " & modErrorMessage(errbk) & smFeed
                                imError = 0
                                sAmortizeFrom = ""
                            Else
                                sAmortizeFrom = ChangeToMDY(sAmortizeFrom)
                                If modDateYYYY(sAmortizeFrom) <= modDateYYYY(samRecord(3)) Then
                                    sError &= "Column R Early Maturity date: " & ShowAnyDate(sAmortizeFrom) & " must be later than Begin Date: " & ShowAnyDate(samRecord(3)) & smFeed
                                    imError = 0
                                    sAmortizeFrom = ""
                                ElseIf modDateYYYY(sAmortizeFrom) >= modDateYYYY(samRecord(12)) Then
                                    'needs to be less than maturity date
                                    sError &= "Column R Early Maturity date: " & ShowAnyDate(sAmortizeFrom) & " must be earlier than Maturity Date: " & ShowAnyDate(samRecord(12)) & smFeed
                                    imError = 0
                                    sAmortizeFrom = ""
                                End If
                            End If
                        End If
                    Catch
                        ' An exception while checking column R drops the early date without adding
                        ' an error.
                        sAmortizeFrom = ""
                    End Try
                End If

                ' Column S is an optional gain on sale stored in samRecord(36); unreadable text is
                ' an error and leaves 0.00.
                If UBound(sArray) > 17 Then
                    Try
                        If Trim(sArray(18)) <> "" Then
                            Dim dt As Double
                            dt = CDbl(sArray(18))
                            samRecord(36) = Format(dt, "#,##0.00")
                        End If
                    Catch
                        sError &= "Invalid Column S GainOnSale: " & sArray(18) & smFeed '5/15/2021
                        samRecord(36) = "0.00"
                    End Try
                End If
            End If

            If sError = "" Then

                ' The sign of column O picks premium or discount, and carrying balance is dLVPar
                ' minus discount plus premium. For example, par 1000 with 25 gives 1025.00, and
                ' with -25 gives 975.00. The Format calls round to cents before the values go back
                ' into Doubles.
                If bDoingIssueCosts Then
                    Dim dIssueCost As Double = 0
                    If UBound(sArray) > 13 Then
                        Try
                            If Trim(sArray(14)) <> "" Then
                                dIssueCost = CDbl(Trim(sArray(14)))
                            End If
                        Catch
                            dIssueCost = 0
                            sError &= "Invalid Column O Issue Cost: " & sArray(14) & smFeed '5/15/2021
                        End Try
                    End If
                    samRecord(11) = "Z" 'Discount Premium Type
                    samRecord(4) = "0.00"
                    dLVDiscount = 0
                    dLVPremium = 0
                    ' With no issue cost, adjusted principal and carrying balance both equal
                    ' dprincipal.
                    dadjustedprincipal = dprincipal
                    dLVCarryingBalance = dadjustedprincipal
                    If dIssueCost > 0 Then
                        dLVPremium = Format(dIssueCost, "#,##0.00")
                        samRecord(4) = Format(dIssueCost, "#,##0.00")
                        dadjustedprincipal = dLVPar - dLVDiscount + dLVPremium
                        dLVCarryingBalance = Format(dadjustedprincipal, "#,##0.00")
                    End If
                    If dIssueCost < 0 Then
                        dIssueCost = -dIssueCost
                        dLVDiscount = Format(dIssueCost, "#,##0.00")
                        samRecord(4) = Format(dIssueCost, "#,##0.00")
                        dadjustedprincipal = dLVPar - dLVDiscount + dLVPremium
                        dLVCarryingBalance = Format(dadjustedprincipal, "#,##0.00")
                    End If
                End If
                Try
                    imError = 0
                    'par is always same as principal for bonds.
                    samRecord(14) = Format(dLVPar, "#,##0.00")

                    ' Amortizes to the calculation date amCF(1) from sAmortizeFrom, which is empty
                    ' when there is no valid early date. An exception sets imError, so the row is
                    ' reported as not calculable.
                    modfunFASBStraightLineAmortization(amCF(1), sAmortizeFrom)
                Catch
                    imError = 1
                End Try
                If imError = 0 Then

                    ' A carrying balance off par is rebuilt from samRecord(14) and samRecord(26),
                    ' as left by the amortization: subtract for below par, add for above.
                    If dLVCarryingBalance <> dLVPar Then
                        If dLVCarryingBalance < dLVPar Then
                            dLVCarryingBalance = CDbl(samRecord(14)) - CDbl(samRecord(26))
                        Else
                            dLVCarryingBalance = CDbl(samRecord(14)) + CDbl(samRecord(26))
                        End If
                    End If

                    ' Type becomes P or D only when premium and discount differ, and RB6 swaps the
                    ' debit account between income and expense. Equal amounts keep type Z and the
                    ' None accounts.
                    If dLVPremium <> dLVDiscount Then
                        If dLVPremium > dLVDiscount Then
                            samRecord(11) = "P"
                            samRecord(9) = "MyExpense"
                            samRecord(10) = "MyPremiums"
                            If RB6.Checked Then
                                samRecord(9) = "MyIncome"
                                samRecord(10) = "MyPremiums"
                            End If
                        Else
                            samRecord(9) = "MyIncome"
                            samRecord(10) = "MyDiscounts"
                            samRecord(11) = "D"
                            If RB6.Checked Then
                                samRecord(9) = "MyExpense"
                                samRecord(10) = "MyDiscounts"
                            End If
                        End If
                    End If

                    If UBound(sArray) > 6 AndAlso Trim(sArray(7)) <> "" Then
                        samRecord(9) = (sArray(7))
                    End If
                    If UBound(sArray) > 7 AndAlso Trim(sArray(8)) <> "" Then
                        samRecord(10) = (sArray(8))
                    End If
                    If bDoingIssueCosts Then
                        samRecord(9) = "MyCostsP&LAccount" 'debit acct
                        samRecord(10) = "MyCostsDeferralAccount" 'credit acct
                        If UBound(sArray) > 14 AndAlso Trim(sArray(15)) <> "" Then
                            samRecord(9) = Trim(sArray(15)) 'debit acct
                        End If
                        If UBound(sArray) > 15 AndAlso Trim(sArray(16)) <> "" Then
                            samRecord(10) = Trim(sArray(16)) 'credit acct
                        End If
                    End If
                    ' Accrual settings default to the begin date and placeholder account names,
                    ' and columns J to N override them.
                    Dim sIntAccrueFrom As String = samRecord(3)
                    Dim sAccrualCredit As String = "AccrualCredit"
                    Dim sAccrualDebit As String = "AccrualDebit"
                    Dim sParDebit As String = "ParDebit"
                    Dim sParCredit As String = "ParCredit"
                    If UBound(sArray) > 9 AndAlso Trim(sArray(10)) <> "" Then
                        sAccrualCredit = sArray(10)
                    End If
                    If UBound(sArray) > 10 AndAlso Trim(sArray(11)) <> "" Then
                        sAccrualDebit = sArray(11) 'debit acct
                    End If
                    If UBound(sArray) > 11 AndAlso Trim(sArray(12)) <> "" Then
                        sParCredit = sArray(12) 'credit acct
                    End If
                    If UBound(sArray) > 12 AndAlso Trim(sArray(13)) <> "" Then
                        sParDebit = sArray(13) 'debit acct
                    End If
                    ' The column J accrue-from date is converted to M/D/Y; an unreadable date is
                    ' reported and stops the record.
                    If UBound(sArray) > 8 AndAlso Trim(sArray(9)) <> "" Then
                        sIntAccrueFrom = ModDataTestImportDate(sArray(9))
                        If imError Then
                            Dim errbk As Integer = imError
                            imError = 0
                            sError &= "Invalid AccrueFrom date: " & sArray(9) & smFeed & "   " & modErrorMessage(errbk) & smFeed
                            imError = 0
                        Else
                            sIntAccrueFrom = ChangeToMDY(sIntAccrueFrom)
                        End If
                    End If
                    If sError = "" Then
                        ' AccrueList joins date, accrual credit, accrual debit, par debit and par
                        ' credit with smdot. The par accounts go in the reverse of their column
                        ' order M, N.
                        samRecord(13) = (sIntAccrueFrom & smdot & sAccrualCredit & smdot & sAccrualDebit & smdot & sParDebit & smdot & sParCredit)
                        samRecord(31) = sAmortizeFrom
                        samRecord(15) = Format(dLVCouponRate, "#0.00000")
                        samRecord(16) = "" '5/15/2021
                        samRecord(17) = Format(dLVCarryingBalance, "#,##0.00")

                        'do (In Early or matured) count for column 11 display.
                        If modDateYYMM(samRecord(12)) <= modDateYYMM(amCF(1)) Then
                            ' Only year and month are compared, so maturing in the calculation
                            ' month counts as matured; either branch appends an asterisk to the
                            ' name.
                            iMatured += 1
                            samRecord(30) &= "*"
                        ElseIf sAmortizeFrom <> "" AndAlso modDateYYMM(sAmortizeFrom) <= modDateYYMM(amCF(1)) Then
                            iMaturedEarly += 1
                            samRecord(30) &= "*"
                        End If

                        ' The record's almRecords position is stored in alIDindex right after it
                        ' is added.
                        almRecords.Add(modPack())
                        alIDindex.Add(CStr(almRecords.Count - 1))

                        pfunIsSamRecordOkayForBonds = True
                    End If
                Else
                    imError = 0
                    sError &= "Could not calculate this record" & smFeed
                End If
            End If
        Catch ex As Exception
            ' An unexpected exception adds its full text to the row's errors.
            sError &= ex.ToString & smFeed
            pfunIsSamRecordOkayForBonds = False
        End Try
' Skipped rows, rejected rows and exceptions all end here. Only rows with error text and a
' positive row number are written to sRTB2 and counted in iAmImportErrorCount.
SkipItem:
        If bCancel Then
            qsubDoing(False, "")
        End If

        If sError <> "" And idorow > 0 Then
            sRTB2 &= cmRed & cmBold & "ERROR on Row " & idorow & smFeed
            ' When the failing row is the first copied row and that setting is not 1, a hint about
            ' header rows is added; a non-numeric setting is ignored.
            If Trim(TboxCopyRow.Text) <> "1" Then
                Try
                    Dim ice As Integer = CInt(TboxCopyRow.Text)
                    If idorow = ice Then
                        sRTB2 &= "     NOTE: If the first copied row is a column header row, ""Copy from row"" (above) must be set to ""1"" in order for the system to treat as text." & smFeed
                    End If
                Catch
                End Try
            End If
            sRTB2 &= sError
            pfunIsSamRecordOkayForBonds = False
            iAmImportErrorCount += 1

        End If
    End Function

    '5/12/2020
    Private bUseReportView As Boolean
    ''' <summary>
    ''' Creates the worker on psubPrintListViewThreadStart and hands it to qsubPBarStartoThread
    ''' under Reports. It then resets ListView1's font sizes and salPage and restores the cursor.
    ''' </summary>
    Private Sub psubPrintListView(ByVal buseRV As Boolean)
        bUseReportView = buseRV 'get it in the thread
        'new 8/4/2018
        Cursor = Cursors.WaitCursor
        bmCancelPBar = False
        oThread = New Thread(AddressOf psubPrintListViewThreadStart)
        qsubPBarStartoThread(Me, "Reports")
        alModColorChangeFontsForTheseForms = New ArrayList
        alModColorChangeFontsForTheseForms.Add(Me.ListView1)
        psubModColorSetFontSizes()
        salPage = New ArrayList

        bmCancelPBar = False 'new 8/4/2018
        qsubDoing(False, "")
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Worker entry: clears imError and the cancel flag and runs psubPrintListViewThread between
    ''' the progress-bar begin and end calls. Any exception goes to qsubThreadExError, and imError
    ''' is cleared either way.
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
        imError = 0
    End Sub

    ''' <summary>
    ''' In issue-cost mode this principal seeds the adjusted principal and carrying balance before
    ''' any premium or discount is applied.
    ''' </summary>
    Private dprincipal As Double
    Private dadjustedprincipal As Double
End Class
