' Builds the amortization schedule and the help text for the calculator screen, and routes its
' keys and label clicks. A calculation starts at BtnDisplay_Click, reached from the button or the
' F7 key. It validates the input, fixes the effective rate and then calls psubFillListView. That
' routine packs the inputs into one delimited descriptor and gets a list of packed payment records
' back from the payment-stream routine. It unpacks each record into the shared samRecord array to
' write schedule rows and graph lines, and at the end restores samRecord from a packed copy taken
' on entry. The flags bIAmLoaded, bIamAfile and bIWasCalledByImport decide the headings and row
' labels.
Partial Class FormVALREREL58

    ''' <summary>
    ''' Builds the help text as one string of lines joined by smFeed, with cmBold opening each
    ''' heading. Button and label captions are read from the controls at call time, so the help
    ''' always names what the screen currently shows. psubF1 passes the result to qsubQuickHelp.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        '11/6/2003
        Dim stemp As String = cmBold & cmGreen & "Calculator screen for " & modfunUSCname(smUSCchoice) & smFeed
        ' The demo note matches Principal being read-only in the short file, as set at the end of Load.
        If bShortFile Then
            stemp = stemp & "Note:  The demo allows all input values to be changed except " & LabelPrincipal.Text & "." & smFeed
            stemp = stemp & smFeed
        End If
        ' When the data came from the input screen, the help names the record by its ID in
        ' samRecord(30) and says Modify rather than Enter.
        If bmUSCcrossapp Then
            'data was brought in from the input data screen
            stemp = stemp & smFeed
            stemp = stemp & "ID " & samRecord(30) & smFeed '7/9/2012
            stemp = stemp & "being viewed on data input screen." & smFeed
            stemp = stemp & smFeed
            stemp = stemp & "Modify data under the Input column as positive values." & smFeed
        Else
            stemp = stemp & "Enter data under the Input column as positive values." & smFeed
        End If
        stemp = stemp & smFeed
        stemp = stemp & cmBold & Trim(LabelClick.Text) & smFeed
        stemp = stemp & "     " & BtnPrincipal.Text & ", " & BtnRate.Text & ", " & BtnPayment.Text & " or " & BtnTerm.Text & smFeed
        stemp = stemp & "Enter three of " & LabelPrincipal.Text & ", Rate, Payment and Term, then click the button beside the fourth to have it calculated in the Calculated column." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Trim(BtnDisplay.Text) & smFeed
        stemp = stemp & "Click button or press F7 to update the amortization schedule.  View, print and copy the schedule elsewhere, such as to Excel." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & Trim(LabelF8.Text) & smFeed
        stemp = stemp & "Browse for a worksheet of rate changes and paydowns and open it, or import it directly." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & Trim(LabelF9.Text) & smFeed
        stemp = stemp & "Once the worksheet's rate change and paydown rows are highlighted and copied, paste them to this screen.  The schedule is then updated with them, and """ & Trim(LabelRateChanges.Text) & """ shows their counts and totals." & smFeed
        stemp = stemp & "     " & CBJumpTo.Text & ": if checked, the schedule is shown at the current month after pasting." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Label2.Text & smFeed
        stemp = stemp & "Calculated by the software using Input column values, when " & BtnEIR.Text & " or " & Trim(BtnDisplay.Text) & " is clicked." & smFeed
        stemp = stemp & "     Scroll down for more information on how the Effective Rate is calculated." & smFeed
        stemp = stemp & smFeed
        '11/6/2003
        stemp = stemp & cmBold & Label4.Text & smFeed
        stemp = stemp & "Normally blank.  Entering an Override effective interest rate (perhaps calculated by another system) will generate a schedule using the Override rate." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Input values" & smFeed
        stemp = stemp & LabelPrincipal.Text & smFeed
        stemp = stemp & "     The amount of the loan in dollars and cents." & smFeed
        stemp = stemp & LabelRate.Text & smFeed
        stemp = stemp & "     The annual note interest rate at the start of the loan.  Example: Enter six and one eighth percent as 6.125" & smFeed
        stemp = stemp & LabelPayment.Text & smFeed
        stemp = stemp & "     The regular payment of principal and interest." & smFeed
        stemp = stemp & LabelTerm.Text & smFeed
        ' RB1's caption is named here as the frequency for which the term counts payments rather
        ' than months.
        stemp = stemp & "     The number of months over which the loan is paid; for " & RB1.Text & " payments, the number of payments." & smFeed
        stemp = stemp & LabelIncome.Text & smFeed
        stemp = stemp & "     Loan fees received, amortized as income over the term using the Effective Rate." & smFeed
        stemp = stemp & LabelExpense.Text & smFeed
        stemp = stemp & "     Loan costs paid, amortized against the fees over the term using the Effective Rate." & smFeed
        stemp = stemp & LabelTermBalloon.Text & smFeed
        stemp = stemp & "     Normally blank.  The month (or payment) at which the remaining balance is paid in full." & smFeed
        stemp = stemp & LabelRepriceAt.Text & ", " & LabelRepriceBy.Text & smFeed
        stemp = stemp & "     Normally blank.  After the month (or payment) given, the rate is changed by the amount given; a negative amount decreases the rate." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & GroupBox1.Text & smFeed
        stemp = stemp & "     " & RB2.Text & ", " & RB1.Text & ", " & RB3.Text & ", " & RB4.Text & " or " & RB5.Text & "." & smFeed
        stemp = stemp & smFeed
        stemp = stemp & cmBold & "Effective Rate" & smFeed
        ' The Effective Rate section is not written here; it is appended from PfunModVALRERELDocF
        ' using the key "F02".
        stemp = stemp & PfunModVALRERELDocF("F02")
        stemp = stemp & smFeed

        ' Assigning to the function name is what returns the text.
        pfunRTB1Text = stemp
    End Function

    ''' <summary>
    ''' Clears ListView1 and writes the heading rows and the column captions; psubFillListView calls
    ''' it once the payment stream has been produced. Each call also resets samRecord(14) to "1" and
    ''' bFASBZERORATEOKAY to False.
    ''' </summary>
    Private Sub psubSetLV1ColumnNames()
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ModInvokeListViewItemsClear(ListView1)
        Dim lvINew As ListViewItem
        With ListView1
            .Columns(0).Text = "A=Date"
            .Columns(1).Text = "B=Activity"
            ' Before load and when not in file mode, the captions read generically ("Rate",
            ' "EIR"). Otherwise they show the actual values; for example, a note rate of 6.125 in
            ' samRecord(1) gives "C=PriorF*6.125", and column E uses the EIR in samRecord(16).
            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(2).Text = "C=PriorF*Rate"
            Else
                .Columns(2).Text = "C=PriorF*" & Trim(samRecord(1))
            End If

            ' The signs follow whichever of fee income and expense is larger, but the two tests
            ' differ. D uses E-C only when income exceeds expense, and H uses F+G only when
            ' expense exceeds income. With income and expense both 500, D is C-E and H is F-G.
            If dincome > dexpense Then
                .Columns(3).Text = "D=E-C"
            Else
                .Columns(3).Text = "D=C-E"
            End If

            If (bIAmLoaded = False) And (bIamAfile = False) Then
                .Columns(4).Text = "E=PriorH*EIR"
            Else
                .Columns(4).Text = "E=PriorH*" & samRecord(16)
            End If

            .Columns(5).Text = "F=PriorF-(B-C)"
            .Columns(6).Text = "G=PriorG-D"

            If dexpense > dincome Then
                .Columns(7).Text = "H=F+G"
            Else
                .Columns(7).Text = "H=F-G"
            End If

        End With

        lvINew = pfunLVNewWHITEFiller("A")
        With lvINew
            .SubItems.Add("B")
            .SubItems.Add("C")
            .SubItems.Add("D")
            .SubItems.Add("E")
            .SubItems.Add("F")
            .SubItems.Add("G")
            .SubItems.Add("H")
        End With

        ' On import an ID row goes first. This pushes the Date heading row down by one, which
        ' psubFillListView allows for with iGraph = 1.
        If bIWasCalledByImport = True Then
            lvINew = pfunLVNewWHITEFiller("ID " & samRecord(30))
            With lvINew
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
                .SubItems.Add(" ")
            End With
            ModInvokeListViewAddItem(ListView1, lvINew)
        End If



        ' The Date heading row. SubItems(3) is column D and SubItems(6) is column G, because
        ' SubItems(0) holds the row's own text.
        lvINew = pfunLVNewWHITEFiller("Date")
        With lvINew
            .SubItems.Add("Principal+")
            .SubItems.Add("Interest at")
            If dincome > dexpense Then
                .SubItems.Add("Fee Income")
            Else
                .SubItems.Add("Fee Expense")
            End If

            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                lvINew.SubItems(3).Text = "Principal"
            End If


            .SubItems.Add("Interest at")
            .SubItems.Add("Principal")
            If dincome > dexpense Then
                .SubItems.Add("Fee Income")
            Else
                .SubItems.Add("Fee Expense")
            End If
            If bmFASBLoanFeesAreInsteadPrincipal = True Then
                lvINew.SubItems(6).Text = " "
            End If

            .SubItems.Add("Book")
        End With
        ModInvokeListViewAddItem(ListView1, lvINew)

        ' The first-column heading is "Mo#/ToGo" unless in file mode or at 26 payments a year. The
        ' row labels built in psubFillListView follow the same split.
        Dim smonth As String = "Mo#/ToGo"
        If bIamAfile = True Then smonth = "Month"
        If samRecord(20) = "26" Then
            smonth = "Month"
        End If

        lvINew = pfunLVNewWHITEFiller(smonth)
        With lvINew
            ' At 26 payments a year column B is headed "Int+Accrued" instead of "Interest".
            If samRecord(20) = "26" Then
                .SubItems.Add("Int+Accrued")
            Else
                .SubItems.Add("Interest")
            End If
            .SubItems.Add("Note rate")
            .SubItems.Add("Amortization")
            .SubItems.Add("Effective rate")
            .SubItems.Add("Balance")
            .SubItems.Add("Deferral Balance")
            .SubItems.Add("Value")
        End With
        ModInvokeListViewAddItem(ListView1, lvINew)

        ' Column widths are worked out only while the form is still loading, using report number
        ' 1. Later refreshes keep whatever widths are set then.
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

    Private Sub btnf8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF8()
    End Sub

    Private Sub btnf5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubSaveInputData()
    End Sub

    Private Sub btnPrintPrefs_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubPrintListView()
    End Sub

    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubCopyListView()
    End Sub

    Private Sub InputRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        psubRefreshInput()

    End Sub

    Private Sub btnEscape_Click(sender As Object, e As EventArgs)
        psubEscape()
    End Sub

    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FrmRtf As New FormMarketingRTB
        FrmRtf.ShowDialog(Me)
        FrmRtf.Dispose()


    End Sub

    Private Sub btnf9_Click(sender As Object, e As EventArgs)
        psubF9()
    End Sub

    Private Sub btnf1_Click(ByVal sender As Object, ByVal e As EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' F7 and the display button share one path; a fresh EventArgs is passed in place of the key
    ''' event.
    ''' </summary>
    Private Sub btnf7_Click(ByVal sender As Object, ByVal e As EventArgs)
        BtnDisplay_Click(sender, New System.EventArgs)
    End Sub

    ''' <summary>
    ''' The keys the screen's labels name: F1 help, F2 print, F3 copy, F4 or Escape close,
    ''' F7 update, F8 Open Excel, F9 paste.
    ''' </summary>
    Private Sub FormVALREREL58_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                btnf1_Click(sender, e)
            Case Keys.F2
                ' F2, F3, F8 and F9 act only while their label is visible. psubFillListView makes
                ' F2 and F3 visible, so printing and copying wait for a first schedule. F1, F4,
                ' Escape and F7 always act.
                If LabelF2.Visible Then btnf2_Click(sender, e)
            Case Keys.F3
                If LabelF3.Visible Then btnf3_Click(sender, e)
            Case Keys.F4, Keys.Escape
                btnEscape_Click(sender, e)
            Case Keys.F7
                btnf7_Click(sender, e)
            Case Keys.F8
                If LabelF8.Visible Then btnf8_Click(sender, e)
            Case Keys.F9
                If LabelF9.Visible Then btnf9_Click(sender, e)
        End Select
    End Sub

    ' A click on an F label is its key.
    Private Sub LabelF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp, LabelF2.MouseUp, LabelF3.MouseUp, LabelF4.MouseUp, LabelF8.MouseUp, LabelF9.MouseUp
        ' The key is taken from the label's name from its sixth character on. For example,
        ' Mid("LabelF2", 6) is "F2", which Enum.Parse turns into Keys.F2. So every label in the
        ' Handles list must be named "LabelF" plus a Keys member name. Only the left button
        ' counts.
        If e.Button = MouseButtons.Left Then FormVALREREL58_KeyDown(sender, New KeyEventArgs(CType([Enum].Parse(GetType(Keys), Mid(CType(sender, Label).Name, 6)), Keys)))
    End Sub

    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced by the generic one, so callers may pass "" when they have
        ' no detail.
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub


    Private Sub psubEscape()
        psubclose()
    End Sub

    ''' <summary>
    ''' The wait cursor covers the time taken to build and show the help. Afterwards the cursor goes
    ''' back to the function labels.
    ''' </summary>
    Private Sub psubF1()
        '08/03/04
        Me.Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs validation, then the schedule. TboxEIRC shows "?" until a result replaces it, so it
    ''' keeps "?" whenever psubSetVariables rejects the input.
    ''' </summary>
    Private Sub BtnDisplay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDisplay.Click
        '*All these buttons work and wait for other 3 fields to be entered now  
        TboxEIRC.Text = "?"
        ' psubSetVariables returns "" when the input is acceptable; any other text is the message
        ' to show.
        Dim sError As String = psubSetVariables("")
        If sError = "" Then
            psubSetSamRecord()
            ' A pasted first payment date starts the schedule.
            psubSetAccrueFromDates()
            ' A nonzero override becomes the EIR used. Otherwise 0 is stored, and Format
            ' "#0.00000" writes it to samRecord(16) as "0.00000". For example, 5.5 would be
            ' written as "5.50000".
            If dEIRoverride <> 0 Then
                dEIR = dEIRoverride
            Else
                dEIR = 0 'do not input = below but instead save as number stripping out any non numeric, so the formatting works
            End If
            samRecord(16) = Format(dEIR, "#0.00000")
            psubFillListView()
            If dEIRoverride = 0 Then ' only fill in where bank calc is unknown
                ' samRecord(16) here is the value psubFillListView left on exit: the first stream
                ' record's EIR when its loop ran.
                TboxEIRC.Text = samRecord(16)
            Else
                TboxEIRC.Text = ""
            End If
        Else
            psubdisplayerror(sError)
        End If

    End Sub


    Private Sub psubclose()
        Me.Close()
    End Sub


    ''' <summary>
    ''' Fills ListView1 with the schedule and ModListView.alGraph with matching graph lines. It
    ''' reads and overwrites the shared samRecord, so it packs a copy on entry and restores it on
    ''' both the success and the error path.
    ''' </summary>
    Private Sub psubFillListView()
        ' Only indices 1 to 4 are used; they accumulate columns B to E for the annual totals rows
        ' on import.
        Dim taccumbeginprin(5) As Double 'tracks annual subtotals for import

        Cursor = System.Windows.Forms.Cursors.WaitCursor


        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)

        qsubDoing(True, "Calculating")
        Dim ix As Integer = 0
        Dim alPlain As New ArrayList  '11/26/2019 handle ibquestfcurrentIBRrate pass back
        ' The loop below unpacks each stream record into samRecord, overwriting the input. This
        ' packed copy, restored at the end, keeps the form's input intact.
        Dim samsave As String = moddata.modPack()
        Dim smsaveRateBEGIN As String = moddata.samRecord(16)
        Dim smsaveRateBEGINIR As String = moddata.samRecord(30) 'this is a string (array)
        ' The descriptor's first field names the loan: "Me" by default, the pasted loan ID after a
        ' paste, or the record description on import.
        Dim smFileDesc As String = "Me" & moddata.cmChar
        ' A pasted record's rate changes and paydowns are keyed under its own loan ID.
        If bTheyPastedOkay Then smFileDesc = sPastedID & moddata.cmChar
        ' On import a single trailing "*" is dropped from the description, so "LN100*" becomes
        ' "LN100". A one-character description is kept as it is.
        If bIWasCalledByImport = True Then
            'change ".. C¬10.00  ..
            'to    ".. C10.00   ..
            smFileDesc = moddata.samRecord(30) 'this is user desc
            Dim sd1 As String = smFileDesc
            If Len(sd1) > 1 Then
                Try
                    If sd1.Substring(Len(sd1) - 1, 1) = "*" Then 'meaning constantprincipal
                        smFileDesc = Trim(sd1.Substring(0, Len(sd1) - 1))
                    End If
                Catch
                    smFileDesc = moddata.samRecord(30)
                End Try
            End If
            smFileDesc = smFileDesc & moddata.cmChar
        End If

        ' On import samRecord(20) is rebuilt from sOriginalPaymentsPerYear. "-" plus samRecord(51)
        ' is appended unless samRecord(51) is "360" and samRecord(52) is zero. When samRecord(52)
        ' is positive, "-C" is appended and samRecord(52) is copied into samRecord(2). So 12 with
        ' "365" and 0 gives "12-365", and 12 with "360" and 250 gives "12-360-C" with 250 as the
        ' payment. A non-numeric samRecord(52) stops the build wherever the Catch finds it.
        If bIWasCalledByImport = True Then
            Try
                moddata.samRecord(20) = sOriginalPaymentsPerYear
                If moddata.samRecord(51) = "360" And CDbl(moddata.samRecord(52)) = 0 Then

                Else
                    moddata.samRecord(20) = moddata.samRecord(20) & "-" & moddata.samRecord(51)
                End If
                If (CDbl(moddata.samRecord(52)) > 0) Then
                    moddata.samRecord(20) = moddata.samRecord(20) & "-C"
                    moddata.samRecord(2) = moddata.samRecord(52)
                End If

            Catch ex As Exception
                'pass
            End Try
        Else
            ' Outside import only the positive samRecord(52) case changes anything, for example
            ' turning "12" into "12-360-C" and copying samRecord(52) into samRecord(2).
            Try
                If (CDbl(moddata.samRecord(52)) > 0) Then
                    moddata.samRecord(20) = moddata.samRecord(20) & "-360-C"
                    moddata.samRecord(2) = moddata.samRecord(52)
                End If
            Catch
            End Try
        End If

        ' The rest of the descriptor is samRecord fields in a fixed order, each followed by
        ' cmChar. Counting the name field as 0, fields 10 and 11 are single spaces.
        smFileDesc = smFileDesc & moddata.samRecord(3) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(7) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(4) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(5) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(19) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(1) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(2) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(20) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(17) & moddata.cmChar
        smFileDesc = smFileDesc & " " & moddata.cmChar
        smFileDesc = smFileDesc & " " & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(31) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(32) & moddata.cmChar
        smFileDesc = smFileDesc & moddata.samRecord(36) & moddata.cmChar

        alPlain.Add(smFileDesc)
        ' The single descriptor goes in with the end date "12/31/2199", False and 0. Each entry
        ' that comes back is treated as a packed record and unpacked below.
        alPlain = ModFASBUSCLoans.modfunFASBLoanPaymentStream("12/31/2199", False, alPlain, 0)

        ' More than one entry in alFASBErrors counts as failure, since entry 0 is the title, and
        ' so does an empty result. On this path psubSetLV1ColumnNames is never called, so the rows
        ' already in ListView1 are not cleared.
        If ModFASB.alFASBErrors.Count > 1 Or alPlain.Count = 0 Then
            smFileDesc = moddata.smFeed
            If ModFASB.alFASBErrors.Count > 1 Then
                Dim ic As Integer
                For ic = 1 To ModFASB.alFASBErrors.Count - 1 'error 1 is title
                    smFileDesc = smFileDesc & CStr(ModFASB.alFASBErrors(ic)) & moddata.smFeed
                Next
            Else
                smFileDesc = "Unable to create payment stream." & moddata.smFeed
            End If

            LabelF6.Visible = False

            psubdisplayerror(smFileDesc)
            TboxEIRC.Text = "?"
        Else
            Try
                ' The first record is unpacked before the headings are written, so the captions
                ' show its rate and EIR. samRecord(30) is put back to the value saved on entry.
                moddata.modUnpack(alPlain(0))
                moddata.samRecord(30) = smsaveRateBEGINIR
            Catch

            End Try
            psubSetLV1ColumnNames()
            ModListView.alGraph = New ArrayList
            Dim Sline As String = ""


            ' iGraph is the index of the Date heading row: 0 normally, or 1 when import puts the
            ' ID row first. The category line joins each cell of that row with the one below it;
            ' for example, "Interest at" and "Note rate" give "Interest at Note rate".
            Dim iGraph As Integer = 0 'assume they have a beginning loan balance to skip

            'create column for Totals if necessary
            If bIWasCalledByImport = True Then 'then we inserted a beginning balance line..
                iGraph = 1
            End If

            Sline = "C" & moddata.cmChar & ListView1.Items(iGraph + 1).SubItems(0).Text & moddata.cmChar & "Desc" & moddata.cmChar & "Count"
            Sline = Sline & moddata.cmChar & "P+I Flow"

            Dim ic As Integer

            For ic = 2 To 7
                Sline = Sline & moddata.cmChar & ListView1.Items(iGraph).SubItems(ic).Text
                Sline = Sline & " " & ListView1.Items(iGraph + 1).SubItems(ic).Text
            Next


            ModListView.alGraph.Add(Sline)  'the first column of the graph starts with letter "C" meaning Category


            'fill in the first line
            ModListView.imGraphInputLV2Highlight = 5
            Dim smCol As String = "(" & Format(dprincipal + dexpense - dincome, "#,##0.00") & ")"
            Dim smQ As String = " "
            ' On import the opening row is labelled with payments per year from samRecord(44),
            ' plus the basis of payment. samRecord(52) at zero gives " of P&I". Below 1 it is
            ' shown as a percentage with five decimals, so 0.02 gives "2.00000%". At 1 or more it
            ' is a constant principal amount. samRecord(50) = "T" overrides all of these with
            ' interest only.
            If bIWasCalledByImport = True Then
                smQ = "PaysPerYear: " & moddata.samRecord(44)
                Dim s62percentP As String = " of P&I"
                If CDbl(moddata.samRecord(52)) = 0 Then
                    'pass
                Else
                    If CDbl(moddata.samRecord(52)) < 1 Then
                        s62percentP = " of Principal % Reduction: " & Format(CDbl(moddata.samRecord(52)) * 100, "#0.00000") & "%"
                    Else
                        s62percentP = " of Constant Principal: " & moddata.samRecord(52)
                    End If
                End If
                If moddata.samRecord(50) = "T" Then
                    s62percentP = " of Interest only"
                End If
                smQ = smQ & s62percentP

            End If
            smCol = " "
            Dim lvi As ListViewItem
            ' The opening-balance row shows principal under column F. Column G holds principal
            ' again when fees are treated as principal, otherwise the deferral. Column H holds the
            ' adjusted principal.
            lvi = ModListView.pfunLVNewWHITEFiller(smQ)
            With lvi
                .SubItems.Add(smCol)
                lvi.SubItems.Add("BeginRate: " & moddata.samRecord(1))
                lvi.SubItems.Add(" ")
                lvi.SubItems.Add("BeginEIR: " & moddata.samRecord(16))
                lvi.SubItems.Add(Format((dprincipal), "#,##0.00"))
                If bmFASBLoanFeesAreInsteadPrincipal = True Then
                    lvi.SubItems.Add(Format((dprincipal), "#,##0.00"))
                Else
                    lvi.SubItems.Add(Format((ddeferral), "#,##0.00"))
                End If

                lvi.SubItems.Add(Format((dadjustedprincipal), "#,##0.00"))
            End With
            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
            Dim tPrinPayments As Double = 0
            Dim tInterestpayments As Double = 0
            Dim tAmortizations As Double = 0
            Dim tadjustedprincipal As Double = 0

            Dim bIneedmsg As Boolean = False
            Dim dstartrate As Double = 0
            Dim dnewrate As Double = 0
            Dim smnewrate As String = ""
            Dim smnewrateBEGINIR As String = ""
            Dim sMsgconstantbalance As String = ""
            ' The term is dterm, falling back to samRecord(7). A balloon term then replaces it,
            ' but only when it is above 1. The balloon term is dtermballoon, or failing that a
            ' positive samRecord(17) that is shorter than the term (or used when the term is 0).
            ' So a 360 term with samRecord(17) = 84 becomes 84, while samRecord(17) = 400 leaves
            ' 360.
            dOurTerm = dterm

            If dOurTerm = 0 Then
                Try
                    dOurTerm = CDbl(samRecord(7)) 'just in case user did not set an import term for unknown
                Catch exz As Exception
                    dOurTerm = 0
                End Try
            End If
            Dim dmyterm As Double = dtermballoon         'ballooned terms
            If dmyterm = 0 Then
                If CDbl(samRecord(17)) > 0 Then
                    If dOurTerm = 0 Or CDbl(samRecord(17)) < dOurTerm Then
                        dmyterm = CDbl(samRecord(17))
                    End If
                End If
            End If
            If dmyterm > 1 Then
                'balloon gives a new term
                dOurTerm = dmyterm 'from LoanTerms.dtermBalloon
            End If


            Dim bNeedoutputPayChangeInBalloonEngi As Boolean = False

            ' Each record is wrapped in its own Try. An exception skips the rest of that record's
            ' rows and the loop moves on; if the record is the last one, its totals rows are
            ' skipped too.
            For ix = 0 To alPlain.Count - 1
                Try
                    moddata.modUnpack(alPlain(ix))

                    dstartrate = CDbl(samRecord(1))
                    If ix = 0 Then
                        dnewrate = dstartrate
                        smsaveRateBEGIN = samRecord(16)
                    End If
                    ' samRecord(22) is split on "\". sa(0) is the period text used in row labels,
                    ' sa(1) goes to column C, sa(2) to column E, and sa(3), when present, is a day
                    ' and term code.
                    Dim sa() As String = Split(moddata.samRecord(22), "\")

                    Dim sAmort As String = sa(0)
                    Dim sPlace As String = "000"
                    ' Sets the padding for the payment number: three digits, or two when the term
                    ' is under 100. A 360 term gives "Mo 001/359" for the first row, and a 60 term
                    ' gives "Mo 01/59".
                    If dOurTerm < 100 Then
                        sPlace = "00"
                    End If
                    Dim bIneedTYPEofCHANGE As Boolean = False
                    Dim sMsg As String = ""
                    Dim smline2add As String = " @ 30/360"
                    ' The code's first two characters and next three are shown as " @ xx/yyy", so
                    ' "12345" gives " @ 12/345". A code that is too short gives an empty suffix.
                    If UBound(sa) > 2 Then 'normal time it contains the dtermCON
                        'as a code it says what dayofmonth and termtopay
                        Try
                            smline2add = " @ " & sa(3).Substring(0, 2) & "/" & sa(3).Substring(2, 3)
                        Catch ex As Exception
                            smline2add = ""
                        End Try
                    End If
                    ' dnewrate carries the last rate seen. When a record's rate differs from it, a
                    ' highlighted "*Start using" row shows the new rate and EIR. The "*" and the
                    ' change message are also kept for the closing summary rows.
                    If bFASBAllowLoanRateAdjustment = True Then
                        If dnewrate <> CDbl(samRecord(1)) Then
                            sMsg = "*"
                            sMsgconstantbalance = sMsg & sAmort & " Changes"
                            bIneedmsg = True
                            dnewrate = CDbl(samRecord(1))
                            smnewrate = samRecord(1)
                            smnewrateBEGINIR = samRecord(16)
                            lvi = ModListView.pfunLVNewWHITEFiller("*Start using")
                            With lvi
                                If moddata.samRecord(20) = "26" Then
                                    .SubItems.Add("New Pay " & moddata.samRecord(34))
                                Else
                                    .SubItems.Add(" ")
                                End If
                                .SubItems.Add("New Rate " & smnewrate & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add("New EIR " & smnewrateBEGINIR & "%")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .BackColor = ModColor.ModColorST1
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If
                    End If


                    ' Row labels: in file mode the period text and a running number; at 26
                    ' payments a year the padded number and the period text; otherwise the number
                    ' and the payments still to go, worked out as the term minus the row number.
                    If bIamAfile = True Then
                        sMsg = sMsg & sAmort

                        sMsg = sMsg & "  # " & Format((ix + 1), "#0") & smline2add


                    Else 'We are formatting the amortization stream here
                        If moddata.samRecord(20) = "26" Then
                            sMsg = sMsg & "Mo " & Format((ix + 1), sPlace) & " " & sAmort
                        Else
                            sMsg = sMsg & "Mo " & Format((ix + 1), sPlace) & "/" & Format((CInt(dOurTerm) - (ix + 1)), sPlace)
                        End If


                    End If

                    ' Column D is samRecord(24). When fees are treated as principal it is the
                    ' payment less interest instead, so a payment of 1,000.00 with interest of
                    ' 600.00 gives 400.00.
                    Dim dprinP As Double = CDbl(samRecord(24))
                    If bmFASBLoanFeesAreInsteadPrincipal = True Then
                        dprinP = CDbl(samRecord(2)) - CDbl(sa(1))
                    End If

                    ' Columns B to H take the payment in samRecord(2), sa(1), the amortization,
                    ' sa(2), samRecord(19), samRecord(26) and samRecord(27).
                    lvi = ModListView.pfunLVNewWHITEFiller(sMsg)
                    With lvi
                        .SubItems.Add(samRecord(2)) '(dw)
                        .SubItems.Add(sa(1))
                        .SubItems.Add(Format(dprinP, "#,##0.00"))
                        .SubItems.Add(sa(2))
                        .SubItems.Add(samRecord(19))
                        .SubItems.Add(samRecord(26))

                        .SubItems.Add(samRecord(27))
                        If bIneedTYPEofCHANGE = True Then

                            lvi.BackColor = ModColor.ModColorST1


                        End If

                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                    ' On import, columns B to E add up into the annual accumulators. A totals row
                    ' is requested when the row label starts with "DEC" in any case, or when the
                    ' record is the last one.
                    If bIWasCalledByImport = True Then
                        Try
                            taccumbeginprin(1) += CDbl(samRecord(2))
                            taccumbeginprin(2) += CDbl(sa(1))
                            taccumbeginprin(3) += dprinP
                            taccumbeginprin(4) += CDbl(sa(2))
                            If UCase(sMsg.Substring(0, 3)) = "DEC" Or (ix = alPlain.Count - 1) Then
                                bNeedoutputPayChangeInBalloonEngi = True
                                'giving an annual summary ..
                            End If
                        Catch

                        End Try

                    End If

                    ' Builds a graph line from the row just added. A label with a "/" is reworded,
                    ' so "Mo 001/359" becomes "PmtMo 001 ToGo359"; without one the label is used
                    ' as it is.
                    Dim slasti As String = ListView1.Items(ListView1.Items.Count - 1).SubItems(0).Text
                    Dim slasti2 As String = slasti
                    Try
                        'default is PmtNumber
                        Dim sa2() As String = Split(slasti2, "/")
                        If UBound(sa2) > 0 Then
                            slasti = "Pmt" & sa2(0) & " ToGo" & sa2(1)
                        End If
                    Catch
                        slasti = slasti2
                    End Try

                    Sline = "1" & moddata.cmChar & slasti & moddata.cmChar & slasti2 & moddata.cmChar & "0" 'null says this amortpayment counts to production
                    Dim iall As Integer = 0
                    iall = 1
                    'for totals do we really want +/- principal? ' I think no, bec a total can be added or subtracted
                    'When adding debits and credit amounts. But when examining the total 
                    'impact on interest, should it be presumed that they are
                    'contra to each other? probably so.
                    For iall = 1 To 7
                        Sline = Sline & moddata.cmChar & ListView1.Items(ListView1.Items.Count - 1).SubItems(iall).Text
                    Next
                    ModListView.alGraph.Add(Sline) 'toend may mean twelve lines if done monthly for year. whatever


                    ' The grand totals add up every record, import or not, and feed the "Totals:"
                    ' row.
                    tPrinPayments += CDbl(samRecord(2))
                    tInterestpayments += CDbl(sa(1))
                    tAmortizations += dprinP
                    tadjustedprincipal += CDbl(sa(2))

                    ' Paydown, rate-change and payment-change rows each sit in their own Try, so a
                    ' malformed field drops only its own row. A paydown row appears when
                    ' samRecord(37) is positive; its EIR and any new EIR come from samRecord(38).
                    If bAllowFASBLoanPaydown = True Then
                        Try
                            If CDbl(moddata.samRecord(37)) > 0 Then
                                Dim APaydown() As String = Split(samRecord(38), "\")
                                Dim sPaydownEIR As String = APaydown(0)
                                Dim sNewRate As String = ""
                                If UBound(APaydown) > 0 Then
                                    If APaydown(1) <> "" Then
                                        sNewRate = APaydown(1)
                                    End If
                                End If

                                lvi = ModListView.pfunLVNewWHITEFiller("   Paydown portion=")
                                With lvi
                                    .SubItems.Add(moddata.samRecord(37))
                                    .SubItems.Add(" ")
                                    .SubItems.Add(sPaydownEIR)
                                    If sNewRate <> "" Then
                                        .SubItems.Add("New EIR " & sNewRate & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch

                        End Try

                        ' samRecord(39) holds rate, EIR and new payment separated by "\". The new
                        ' payment is shown only when samRecord(52) is zero.
                        Try
                            'you may get ".. 2.0034\ .. there should always be a separator
                            If Trim(moddata.samRecord(39)) <> "" Then
                                Dim APaydown() As String = Split(moddata.samRecord(39), "\") 'rateEIR when old pay changes by a new rate
                                'could make line "rateEIR_\dtermCON,dAccumOffset"
                                lvi = ModListView.pfunLVNewWHITEFiller("   Rate Change=") ' AT TERM BALANCE
                                With lvi
                                    If samRecord(52) = 0 Then
                                        'when we print a rate change that was computed to fit any factor below the current amount.
                                        'then just print the EIR change
                                        .SubItems.Add("New Pay " & APaydown(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("New Rate " & APaydown(0) & "%") '# is PaymentNumber
                                    .SubItems.Add(" ")
                                    If APaydown(1) <> "" Then
                                        .SubItems.Add("New EIR " & APaydown(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch
                        End Try
                        ' samRecord(64) uses the same three-part layout for a payment change.
                        Try
                            'you may get ".. 2.0034\ .. there should always be a separator
                            If Trim(moddata.samRecord(64)) <> "" Then
                                Dim APaychange() As String = Split(moddata.samRecord(64), "\") 'rateEIRPAy\dtermAT
                                'could make line "rateEIR_\dtermCON,dAccumOffset"
                                lvi = ModListView.pfunLVNewWHITEFiller("  Payment Change=")
                                With lvi
                                    If samRecord(52) = 0 Then
                                        .SubItems.Add("New Pay " & APaychange(2))
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add("Rate " & APaychange(0) & "%")
                                    .SubItems.Add(" ")
                                    If APaychange(1) <> "" Then
                                        .SubItems.Add("New EIR " & APaychange(1) & "%")
                                    Else
                                        .SubItems.Add(" ")
                                    End If
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")
                                    .SubItems.Add(" ")

                                End With
                                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            End If
                        Catch
                        End Try
                    End If
                    ' The annual totals row takes its year text from characters five to eight of
                    ' the row label, if there are that many. The accumulators are reset so the
                    ' next year starts from zero.
                    If bNeedoutputPayChangeInBalloonEngi = True Then
                        bNeedoutputPayChangeInBalloonEngi = False
                        Dim sSubTitle As String = "Annual Totals"
                        Try
                            sSubTitle = sSubTitle & " " & sMsg.Substring(4, 4)

                        Catch

                        End Try
                        lvi = ModListView.pfunLVNewWHITEFiller(sSubTitle)
                        With lvi
                            .SubItems.Add(Format(taccumbeginprin(1), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(2), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(3), "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(taccumbeginprin(4), "#,##0.00")) 'accumulated 

                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .BackColor = ModColor.ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))

                        taccumbeginprin(1) = 0
                        taccumbeginprin(2) = 0
                        taccumbeginprin(3) = 0
                        taccumbeginprin(4) = 0

                    End If



                    ' The last record adds the "Totals:" row. If any rate change was seen, it also
                    ' adds the change message, the payment (only at 26 a year with a positive
                    ' payment), the new rate and the new EIR. The loop then ends.
                    If ix = alPlain.Count - 1 Then
                        'ok have it create a last TOTALS line
                        lvi = ModListView.pfunLVNewWHITEFiller("Totals:")
                        With lvi
                            .SubItems.Add(Format(tPrinPayments, "#,##0.00")) 'accumulated 
                            .SubItems.Add(Format(tInterestpayments, "#,##0.00"))
                            .SubItems.Add(Format(tAmortizations, "#,##0.00"))
                            .SubItems.Add(Format(tadjustedprincipal, "#,##0.00"))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .SubItems.Add(Format(" ", ""))
                            .BackColor = ModColor.ModColorST2
                        End With
                        ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, ModListView.pfunLVBlue(lvi, 3, "3", False))

                        If bIneedmsg = True Then
                            lvi = ModListView.pfunLVNewWHITEFiller(sMsgconstantbalance)

                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            If samRecord(20) = "26" Then
                                If CDbl(samRecord(2)) > 0 Then
                                    lvi = ModListView.pfunLVNewWHITEFiller("*Payment " & samRecord(34))

                                    With lvi
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                        .SubItems.Add(" ")
                                    End With
                                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                                End If
                            End If
                            lvi = ModListView.pfunLVNewWHITEFiller("*New Rate " & smnewrate)
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                            lvi = ModListView.pfunLVNewWHITEFiller("*New EIR: " & smnewrateBEGINIR)
                            With lvi
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                                .SubItems.Add(" ")
                            End With
                            ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)
                        End If


                        Exit For
                    End If
                Catch
                    'SKIPT
                End Try

            Next

            ' An early payoff date in samRecord(36) adds a closing row: the month name from
            ' modFunGetAlphaMonth and the text from the date's seventh character on.
            If moddata.samRecord(36) <> "" Then
                Try
                    lvi = ModListView.pfunLVNewWHITEFiller("EarlyPayoff:" & moddata.modFunGetAlphaMonth(moddata.samRecord(36)) & ", " & moddata.samRecord(36).Substring(6))
                    With lvi
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                        .SubItems.Add(" ")
                    End With
                    ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, lvi)

                Catch

                End Try
            End If

            ' More than two graph lines means the category line plus at least two schedule lines.
            ' Only then is a "T" totals line added: columns 1 to 4 come from the last list row,
            ' and columns 5 to 7 come from Items(3) with "SKIPT" appended. Otherwise the graph is
            ' emptied and the graph label hidden.
            If ModListView.alGraph.Count > 2 Then
                Sline = "T" & moddata.cmChar & "Totals" & moddata.cmChar & " " & moddata.cmChar & "0"
                For ic = 1 To 7
                    Dim tt As String
                    If ic > 4 Then
                        tt = ListView1.Items(3).SubItems(ic).Text & "SKIPT"
                    Else

                        tt = ListView1.Items(ListView1.Items.Count - 1).SubItems(ic).Text
                    End If
                    Sline = Sline & moddata.cmChar & tt
                Next

                ModListView.alGraph.Add(Sline)
                'only if i want totals.
                LabelF6.Visible = True
            Else
                ModListView.alGraph = New ArrayList
                LabelF6.Visible = False
            End If


        End If

        ' This cleanup runs on both paths: errors cleared, samRecord restored, and samRecord(16)
        ' set to smsaveRateBEGIN. After the loop, that holds the first record's EIR, which
        ' BtnDisplay_Click then shows.
        ModFASB.alFASBErrors = New ArrayList
        alPlain = New ArrayList  '11/26/2019 handle ibquestfcurrentIBRrate pass back
        moddata.modUnpack(samsave)
        moddata.samRecord(16) = smsaveRateBEGIN
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()
        qsubDoing(False, "")

        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        ' The print and copy labels and menus are enabled even after a failed calculation.
        LabelF2.Visible = True
        LabelF3.Visible = True
        mMenuF2.Enabled = True
        mMenuF3.Enabled = True

        ModListView.psubListViewSetHorizontalBar(ListView1, LBar2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub



    ''' <summary>
    ''' One handler serves every input box. Any edit made after loading shows the F5 save label and
    ''' enables its menu item; edits made during setup change nothing.
    ''' </summary>
    Private Sub TboxPrincipal_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxPrincipal.TextChanged, TBoxTermBalloon.TextChanged, TBoxOverride.TextChanged, TboxExpense.TextChanged, TboxIncome.TextChanged, TboxTerm.TextChanged, TboxPayment.TextChanged, TboxRate.TextChanged, TBoxRepriceBy.TextChanged, TBoxRepriceAt.TextChanged
        If bIAmLoaded Then
            LabelF5.Visible = True
            mMenuF5.Enabled = True
        End If
    End Sub

End Class
