' Copies values between the shared samRecord string array and the form's boxes, radio buttons and
' date pickers, and writes the header rows of the schedule ListView. psubSetBoxes fills the
' controls from samRecord, taking one of two paths chosen by bmUSCcrossapp, and psubSetSamRecord
' reads the controls back and derives the days-in-year and payments-per-year fields.
' psubSetLV1ColumnNames builds the column layout only when samRecord(64) is "D" and otherwise
' hands off to psubSetLV1ColumnNamesPAR2. Order matters: when bmUSCcrossapp is False,
' psubSetSamRecord sets samRecord(64) to "C", so a later psubSetLV1ColumnNames call takes the PAR2
' path.
Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
    Inherits MasterForm

    ''' <summary>
    ''' Set to 7 by the "D" path of psubSetLV1ColumnNames and copied into imRVWidthReportNumber on
    ''' the first layout.
    ''' </summary>
    Private iListViewColumnDisplay As Integer
    ''' <summary>
    ''' When True, psubSetLV1ColumnNames adds an extra header row carrying a sample date before the
    ''' two label rows.
    ''' </summary>
    Private bIWasCalledByReports As Boolean
    ''' <summary>
    ''' While False, psubSetLV1ColumnNames creates the columns and fetches report widths; once True,
    ''' later calls only relabel and refill rows.
    ''' </summary>
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Filled from samRecord(20) at the end of psubSetSamRecord, for example 2 when RB4 was the
    ''' last checked button.
    ''' </summary>
    Private dpaymentsperyear As Double
    Private ddaysinyear As Double

    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox

    Private Sub psubSetBoxes()
        TboxPrincipal.Text = samRecord(2)
        TboxRate.Text = samRecord(1)
        samRecord(37) = ""
        If bmUSCcrossapp = True Then
            If samRecord(64) = "D" Then
                TboxPayment.Enabled = False
                TboxPayment.Visible = False
                LabelPayment.Visible = False
                Label6.Visible = False
            End If
            ' This path reads the rate from field 40, replacing the field 1 value set a few lines
            ' above.
            TboxRate.Text = samRecord(40)
            TboxTerm.Text = ShowAnyDate(samRecord(3))
            TboxIncome.Text = ShowAnyDate(samRecord(22))
            TBoxOverride.Text = ""
            TboxPayment.Text = Trim(samRecord(27))
            Try
                TBoxCallDate.Text = ShowAnyDate(samRecord(31))
            Catch
                TBoxCallDate.Text = ""
            End Try

            Try
                If Trim(samRecord(37)) <> "" Then
                    TBoxConvertibleDate.Text = ShowAnyDate(samRecord(37))
                Else
                    TBoxConvertibleDate.Text = ""
                End If
            Catch
                TBoxConvertibleDate.Text = ""
            End Try
            If Trim(samRecord(37)) = "" Then
                TBoxConvertibleRate.Text = ""
            Else : TBoxConvertibleRate.Text = samRecord(38)
            End If
            samRecord(43) = ""
            TboxNewCallDate.Text = ""
            samRecord(44) = "100"
            TboxNewCallPrice.Text = ""
            Try
                If Trim(samRecord(43)) <> "" Then
                    TboxNewCallDate.Text = ShowAnyDate(samRecord(43))
                Else
                    TboxNewCallDate.Text = ""
                End If
            Catch
                TboxNewCallDate.Text = ""
            End Try

            Try
                TboxNewCallPrice.Text = Trim(samRecord(44))
                ' The compare is an exact string match, so "100", set just above, is not blanked
                ' and the box shows 100.
                If samRecord(44) = "100.00" Or samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""
            Catch
                TboxNewCallPrice.Text = ""
            End Try

            TBoxAnyDueDate.Text = samRecord(56)

            ' A flag of "S" in field 63 is kept by appending "S" to the due-date text.
            If samRecord(63) = "S" Then
                TBoxAnyDueDate.Text &= "S"
            End If

            Try
                TBoxPurchasedInterest.Text = "0.00"
                ' An empty or non-numeric field 45 makes CDbl throw, and the Catch shows an empty
                ' box, the same result as a zero value.
                If CDbl(samRecord(45)) = 0 Then TBoxPurchasedInterest.Text = ""
            Catch
                TBoxPurchasedInterest.Text = ""
            End Try
        Else  '=====par2
            'Get revised record values
            samRecord(31) = ""
            samRecord(37) = ""
            samRecord(38) = ""
            samRecord(43) = ""
            samRecord(44) = "100"
            ' This path copies the date fields raw, without ShowAnyDate.
            TboxTerm.Text = samRecord(3)
            TboxIncome.Text = samRecord(22)
            TBoxOverride.Text = Trim(samRecord(15))
            TboxPayment.Text = samRecord(17)
            TBoxCallDate.Text = samRecord(31)
            TBoxConvertibleDate.Text = samRecord(37)
            TBoxConvertibleRate.Text = samRecord(38)
            TboxNewCallDate.Text = ""
            TboxNewCallPrice.Text = ""
            Try
                TboxNewCallDate.Text = samRecord(43)
                TboxNewCallPrice.Text = samRecord(44)
                ' Only "0.00" is blanked here, so the "100" stored above shows as 100.
                If samRecord(44) = "0.00" Then TboxNewCallPrice.Text = ""
            Catch
            End Try
        End If

        TboxExpense.Text = ""
        TboxEIRC.Text = samRecord(16)

        ' Outside the cross-app path, days-in-year and payment frequency are forced to 360 and 2,
        ' so the Select blocks below always check RB1 and RB4.
        If bmUSCcrossapp = False Then
            samRecord(21) = "360"  ', Days in Year
            samRecord(20) = "2"
        End If
        ' An unknown days value falls back to RB1, the 360 choice.
        Select Case samRecord(21)
            Case "360"  'Days in Year.
                RB1.Checked = True
            Case "365"  'Days in Year.
                RB6.Checked = True
            Case "366"  'Days in Year.
                RB7.Checked = True
            Case Else   'Days in Year.
                RB1.Checked = True
        End Select

        Select Case samRecord(20)
            ' "26" checks no button and leaves the current radio state. "12" and any other value
            ' go to Case Else and check RB2, which psubSetSamRecord maps back to "12".
            Case "26"
            Case "4"
                RB3.Checked = True
            Case "2"
                RB4.Checked = True
            Case "1"
                RB5.Checked = True
            Case Else
                RB2.Checked = True
        End Select

        Try
            ' An unparseable term date makes CDate throw, and the picker falls back to today.
            DP1.Value = CDate(TboxTerm.Text)
        Catch
            DP1.Value = Date.Today()
        End Try
        Try
            DP2.Value = CDate(TboxIncome.Text)
        Catch
            DP2.Value = Date.Today()
        End Try
        psubsetRB1text()
        psubsetRB3text()
    End Sub

    Private Sub psubSetSamRecord()
        If bmUSCcrossapp = False Then
            ' Marking the record "C" sends the next psubSetLV1ColumnNames call to the PAR2 layout.
            samRecord(64) = "C"
        End If

        samRecord(14) = "1"
        samRecord(2) = Trim(TboxPrincipal.Text)
        samRecord(1) = Trim(TboxRate.Text)
        samRecord(17) = Trim(TboxPayment.Text)
        samRecord(3) = Trim(TboxTerm.Text)
        samRecord(22) = Trim(TboxIncome.Text)
        samRecord(5) = "0.00"
        samRecord(16) = Trim(TboxEIRC.Text)
        samRecord(15) = Trim(TBoxOverride.Text)
        samRecord(31) = Trim(TBoxCallDate.Text)
        samRecord(37) = Trim(TBoxConvertibleDate.Text)
        samRecord(38) = Trim(TBoxConvertibleRate.Text)
        ' The new-call boxes are blanked before they are read back, so fields 43 and 44 are stored
        ' as empty strings.
        samRecord(43) = ""
        TboxNewCallDate.Text = ""
        samRecord(44) = "100"
        TboxNewCallPrice.Text = ""
        samRecord(43) = Trim(TboxNewCallDate.Text)
        samRecord(44) = Trim(TboxNewCallPrice.Text)
        samRecord(45) = Trim(TBoxPurchasedInterest.Text)

        samRecord(56) = Trim(TBoxAnyDueDate.Text)

        ' The frequency in field 57 is stored only when a due date is present. An empty due date
        ' clears it.
        If Trim(samRecord(56)) = "" Then
            samRecord(57) = "" 'Any Due Date
        Else
            samRecord(57) = CBPaymentsPerYear.Text
        End If

        ' If neither RB1 nor RB6 is checked, days-in-year becomes "366".
        If RB1.Checked = True Then
            samRecord(21) = "360"  'Days in Year.
        ElseIf RB6.Checked = True Then
            samRecord(21) = "365"  'Days in Year.
        Else
            samRecord(21) = "366"  'Days in Year.
        End If

        ' RB2 stands outside GroupBox1, so checking it clears none of RB3 to RB5, and the last
        ' checked button below sets samRecord(20).
        If RB2.Checked = False Then RB2.Checked = True
        ' Each later checked button overwrites the value. For example, with RB4 checked, field 20
        ' goes "12" then "2".
        If RB2.Checked = True Then samRecord(20) = "12"
        If RB3.Checked = True Then samRecord(20) = "4"
        If RB4.Checked = True Then samRecord(20) = "2"
        If RB5.Checked = True Then samRecord(20) = "1"
        ' Both fields hold fixed numeric strings at this point, so these CDbl conversions read "2"
        ' and "360" as 2 and 360.
        dpaymentsperyear = CDbl(samRecord(20))
        ddaysinyear = CDbl(samRecord(21))
    End Sub

    Private Sub psubSetLV1ColumnNames()
        ' Only records marked "D" get this thirteen-column layout; every other value uses the PAR2
        ' layout.
        If samRecord(64) = "D" Then
            Try
                samRecord(14) = "1"
                bFASBZERORATEOKAY = False
                Dim i As Integer = 0
                Dim lvi As ListViewItem
                ' Columns are created once per form load: column "A" plus twelve more from the
                ' loop (i = 2 to 13), giving indexes 0 to 12 as labelled below.
                If bIAmLoaded = False Then
                    ModInvokeListViewColumnsClear(ListView1)
                    Call ListView1.Columns.Add("A", 50, HorizontalAlignment.Left)
                    For i = 2 To 12 + 1
                        Call ListView1.Columns.Add("", 50, HorizontalAlignment.Center)
                    Next
                End If

                ' Rows are cleared on every call, so repeated calls rebuild the header rows rather
                ' than adding to them.
                ModInvokeListViewItemsClear(ListView1)
                With ListView1
                    .Columns(0).Text = "Activity"
                    .Columns(1).Text = "B=C+D"
                    .Columns(2).Text = "C=Prior E *"
                    .Columns(3).Text = "D"
                    .Columns(4).Text = "E=" & sDebt
                    .Columns(5).Text = "F=Interest Rate"
                    .Columns(6).Text = "G=Next Due of C"
                    .Columns(7).Text = "H=Interest Due"
                    .Columns(8).Text = "I=Remaining C"
                    .Columns(9).Text = "J=Payments"
                    .Columns(10).Text = "K=Pay Date"
                    .Columns(11).Text = "L=Prior L+C"
                    .Columns(12).Text = ""


                    For i = 1 To .Columns.Count - 1 : .Columns(i).TextAlign = HorizontalAlignment.Center : Next

                    ' The optional first row shows the sample date from field 30, then labels for
                    ' the columns that follow.
                    If bIWasCalledByReports = True Then
                        Dim ssampledate As String = samRecord(30)
                        If samRecord(64) <> "D" Then ssampledate = samRecord(65)

                        lvi = pfunLVNewWHITEFiller(ssampledate)

                        lvi.SubItems.Add(" ")
                        lvi.SubItems.Add("Prior F")
                        lvi.SubItems.Add(sDebt)
                        lvi.SubItems.Add("Prior E-D")
                        lvi.SubItems.Add("")
                        lvi.SubItems.Add(" ")
                        lvi.SubItems.Add(" ")
                        ModInvokeListViewAddItem(ListView1, lvi)
                    End If

                    ' The next two rows stack a second and third label line under each column
                    ' heading, so they must stay aligned with the Columns indexes above.
                    lvi = pfunLVNewWHITEFiller("Days")
                    lvi.SubItems.Add("Interest")
                    lvi.SubItems.Add("Interest")
                    lvi.SubItems.Add("Reduction")
                    lvi.SubItems.Add(sDebt)
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("Interest due")
                    lvi.SubItems.Add("Prior H + G +")
                    lvi.SubItems.Add("C-G")
                    lvi.SubItems.Add("Interest")
                    lvi.SubItems.Add("Interest")
                    lvi.SubItems.Add("Running C")
                    ModInvokeListViewAddItem(ListView1, lvi)

                    ' The days-in-year value shown here comes from field 21 as psubSetSamRecord
                    ' left it.
                    lvi = pfunLVNewWHITEFiller("Month'Year" & "   Days in Year: " & samRecord(21))
                    lvi.SubItems.Add("Plus " & sDebt)
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("Balance")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("Portion of C")
                    lvi.SubItems.Add("Prior K - Prior J")
                    lvi.SubItems.Add("Added to")
                    lvi.SubItems.Add("Cash")
                    lvi.SubItems.Add("Payment")
                    lvi.SubItems.Add("Interest")
                    ModInvokeListViewAddItem(ListView1, lvi)

                    iListViewColumnDisplay = 7
                    ' The display number is set before modLVsubgetReportWidths runs, and the
                    ' widths are fetched only on the first layout.
                    If bIAmLoaded = False Then
                        imRVWidthReportNumber = iListViewColumnDisplay
                        modLVsubgetReportWidths(ListView1)
                    End If
                End With
            Catch except As Exception
                except.ToString()
            End Try
        Else
            psubSetLV1ColumnNamesPAR2()
        End If


    End Sub


End Class
