' Builds an amortization schedule for one loan or lease and writes it out as delimited rows, to a
' file and optionally to a ListView and Excel. The Load handler runs psubtrinity once. psubtrinity
' reads the first record of sfile and handles its prefix flags, then calls psubVerifyData to
' validate the fields and fill the shared grid dR and the date labels sR. Next it may call
' pfunRecalculateCouponRate, then pfunCalculateEIR, both of which rework that grid in place before
' it is formatted, so psubVerifyData must always run first. Every routine reads and writes the
' same form-level fields. Any failure goes to psubTrinityErrorAndExit, which writes sErrorFile and
' stops the process with End; sErrorFile holds "Wait" during processing and "OK" or an error list
' when finished.
Imports System.IO
Public Class FormCustomTrinity
    ''' <summary>
    ''' sfile is the input record file, sfileout receives the schedule rows, and sErrorFile is the
    ''' status file a caller can poll. spureinput keeps the raw first input line so error reports
    ''' can echo exactly what was received. The names are relative, so they resolve against the
    ''' process's current directory.
    ''' </summary>
    Dim sfile As String = "TrinityLoanInput.txt", sfileout As String = "TrinityLoanSchedule.txt", sErrorFile As String = "TrinityErrors.txt", spureinput As String = ""
    ''' <summary>
    ''' dprincipal is the working balance that psubVerifyData reduces row by row; dPrincipalOriginal
    ''' keeps the entered amount, so both rate routines can restore dprincipal before they iterate.
    ''' </summary>
    Dim dprincipal As Double = 0, dPrincipalOriginal As Double = 0
    Dim scontractdate As String = "", sfirstpaydate As String = "", sfinalpaydate As String = ""
    Dim dcouponrate As Double = 0, dcostbasis As Double = 0, dpayment As Double = 0
    Dim sstartpaydate As String = ""
    Dim stype As String = ""
    ''' <summary>
    ''' Interest for the month before a rewrite. Row 1 treats it as the prior month's interest, and
    ''' it is shown in the coupon column of the beginning and totals rows.
    ''' </summary>
    Dim dRewriteMonthInterest As Double = 0
    ''' <summary>
    ''' bUse360 is set only here, so coupon accrual in this class always uses 30-day months and
    ''' 360-day years. bThisIsARewrite must be set before psubVerifyData runs, because it decides
    ''' whether input fields 9 and 10 are read.
    ''' </summary>
    Dim bThisIsARewrite As Boolean = False, bUse360 As Boolean = True
    Dim dTrinityInterestOnlyAmounts As Double = 0
    Dim dFeeIncome As Double = 0, dFeeExpense As Double = 0
    Dim bOfficerLoanSchedule As Boolean = False, bdisplaymsgbox As Boolean = False
    ''' <summary>
    ''' dR is the schedule grid: row 0 holds beginning balances, rows 1 and up hold periods, and the
    ''' row at irows holds totals. Columns 1 to 15 follow the header built in psubtrinity:
    ''' principal, payment, coupon interest, EIR interest, principal reduction, cost change,
    ''' accretion, cost balance, discount or premium, coupon days month/year, EIR days month/year,
    ''' fee income, fee expense.
    ''' </summary>
    Dim dR(1, 1) As Double
    ''' <summary>
    ''' sR holds one label per dR row: a date string for period rows and "Totals" for the last row.
    ''' The labels are converted back to dates to find days in month, so they must stay parseable.
    ''' </summary>
    Dim sR() As String
    ''' <summary>
    ''' ddiscount is principal minus cost basis, flipped to a positive value when the fee is a
    ''' premium. dodddays is the stub length between the contract date and the first payment date;
    ''' it stays 0 when the two are equal, and then no leading stub row exists.
    ''' </summary>
    Dim ddiscount As Double = 0, dodddays As Double = 0, ddaysinmonth As Double = 0, ddenom As Double = 0, dcolumns As Double = 11
    ''' <summary>
    ''' After psubVerifyData it is the highest allocated dR row. psubtrinity then recounts it as the
    ''' first row after the last filled period, and that row becomes the totals row.
    ''' </summary>
    Dim irows As Integer = 1 'Initialize for total row
    Dim bcalculatecouponrate As Boolean = False
    ''' <summary>
    ''' Annual effective rate as a percent. Values below -1000 are used as a failure marker by the
    ''' rate routines and their callers.
    ''' </summary>
    Dim EIR As Double = 0
    Dim dtotalpayments As Double = 0
    Dim bFeeIsPremium As Boolean = False
    Dim sDescription As String = ""
    Dim menustrip1 As New MenuStrip

    ''' <summary>
    ''' Load does all the work synchronously. It swaps the designer menu for a runtime MenuStrip
    ''' (errors ignored), sizes and maximizes the form, then runs psubtrinity, which closes the form
    ''' when it finishes.
    ''' </summary>
    Private Sub FormCustomTrinity_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = "Custom interface for Trinity by Northwind Software Co."
        Try
            MainMenu1.Dispose()
            PanelHelp.Dispose()
            menustrip1 = qfunInitializeMenuStrip("")
        Catch ex As Exception
        End Try
        qsubSetFormSizes(Me)
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
        End Try
        qsubDoing(True, "Calculating schedule")
        psubtrinity()
    End Sub
    ''' <summary>
    ''' Main pipeline: lock check, "Wait" status, read and flag parsing, validation and coupon
    ''' schedule, optional coupon-rate search, EIR search, text formatting, file output, "OK"
    ''' status, then optional ListView and Excel display. Every error branch calls
    ''' psubTrinityErrorAndExit, which ends the process, so code after a failed check never runs.
    ''' </summary>
    Private Sub psubtrinity()
        bdisplaymsgbox = False
        Dim alinput As New ArrayList
        Dim ssubfunc As String = smFeed
        ' If the previous schedule file is reported busy, the process ends at once. At that point
        ' sErrorFile has not yet been set to "Wait", so a poller still sees the previous run's
        ' status.
        If File.Exists(sfileout) Then
            If moddata.moddatafunIsFileBusy(sfileout) Then
                End
            End If
        End If
        alinput = New ArrayList
        alinput.Add("Wait")
        ' "Wait" is written before any parsing, so an "OK" or error list from an earlier run
        ' cannot be mistaken for this run's result. The final status overwrites it.
        moddata.modDatasubSaveAnyFile(sErrorFile, "Wait while processing", alinput, True)

        Try
            If Not File.Exists(sfile) Then
                ssubfunc &= "Unable to find input file: " & sfile & smFeed
                ssubfunc &= "Interface will end as an error." & smFeed
                psubTrinityErrorAndExit(ssubfunc, "Unable to find loan file")
            End If

            ' Only the first item returned is used as the loan record; any further lines are
            ' ignored.
            alinput = moddata.modDataFunReadAnyFileNew(sfile, "Trinity Loan")
            If alinput.Count = 0 Then
                ssubfunc &= "Input file was empty: " & sfile & smFeed
                ssubfunc &= "Interface will end as an error." & smFeed
                psubTrinityErrorAndExit(ssubfunc, "Loan input file was empty")
            End If

            'Begin processing data in alinput arraylist.
            Dim sinput As String = alinput.Item(0)
            spureinput = sinput


            ' Prefix flags are checked in a fixed order: an H (any case) shows the about screen
            ' and is stripped; then "?" turns on on-screen display and is stripped; then S (any
            ' case) replaces the record with clipboard data. For example, "H?1000..." shows help,
            ' sets bdisplaymsgbox and leaves "1000...". A record of only "H" leaves an empty
            ' string, so the next Substring throws and the outer Catch reports it.
            If Len(sinput) > 0 Then
                If UCase(sinput.Substring(0, 1)) = "H" Then 'Health information
                    qsubAboutHelp()
                    sinput = sinput.Substring(1)
                End If

                If sinput.Substring(0, 1) = "?" Then
                    bdisplaymsgbox = True
                    If Len(sinput) > 1 Then
                        sinput = sinput.Substring(1)
                    End If
                End If
                ' The S flag also sets bOfficerLoanSchedule. That stops both the schedule file and
                ' the "OK" status from being written, and sends the result only to the screen and
                ' Excel.
                If UCase(sinput.Substring(0, 1)) = "S" Then
                    'Request for Officer Loan Schedule screen copy and paste.
                    bOfficerLoanSchedule = True
                    bdisplaymsgbox = True
                    sinput = pfunTrinityPaste()

                End If
            End If


            ' Fields are separated by cmChar. Indexes 0 to 8 are required, so fewer than nine
            ' fields (UBound below 8) is fatal.
            Dim sarray() As String = Split(sinput, cmChar, -1, CompareMethod.Text)

            If UBound(sarray) < 8 Then
                ssubfunc &= "Insufficient number of data columns in input file: " & sfile & smFeed
                ssubfunc &= "Interface will end as an error." & smFeed
                psubTrinityErrorAndExit(ssubfunc, "Insufficient data in loan input file")
            End If

            ' Clears any FASB error list left in the shared module before this loan is processed.
            ModFASB.alFASBErrors = New ArrayList 'Initialize FASB error array list
            bFeeIsPremium = False
            sDescription = ""
            bThisIsARewrite = False

            ' Field 8 is the type: "2" labels the schedule as a lease, and any other value as a
            ' loan. Quote characters are removed first, so a quoted "2" still matches.
            Dim sstart As String = Trim(sarray(8).Replace(cmCharQuote, ""))
            Dim schd As String

            If sstart = "2" Then
                sDescription = "Lease - "
            Else
                sDescription = "Loan - "
            End If

            If sDescription <> "" Then 'New or rewrite?
                ' A rewrite is detected by textual equality of the raw contract-date and
                ' first-payment-date fields. This must happen before psubVerifyData, which reads
                ' fields 9 and 10 and enforces the rewrite rules only when bThisIsARewrite is set.
                If Trim(sarray(1)) = Trim(sarray(2)) Then
                    sDescription &= "Rewrite"
                    bThisIsARewrite = True
                Else
                    sDescription &= "New"
                End If
            End If
            stype = Trim(sarray(8).Replace(cmCharQuote, ""))
            If stype = "2" Then
                ' Dollar signs, percent signs and quotes are removed from the whole record, so
                ' values like "$1000" or "6.5%" convert with CDbl in psubVerifyData.
                psubVerifyData(sinput.Replace("$", "").Replace("%", "").Replace(cmCharQuote, ""), "2")
            Else
                psubVerifyData(sinput.Replace("$", "").Replace("%", "").Replace(cmCharQuote, ""), "1")
            End If
            schd = Trim(sarray(8).Replace(cmCharQuote, ""))
            ' The iterative coupon search runs only for type "2" with a stub period and a blank
            ' coupon field. Its start value is the IRR-based rate that psubCalculateCouponRate
            ' already stored in dcouponrate. A failed search returns -100100 or -1000100 (the
            ' -1001 or -10001 markers times 100), both below the -1000 check.
            If schd = "2" Then
                If dodddays > 0 Then
                    If bcalculatecouponrate Then
                        dcouponrate = pfunRecalculateCouponRate()
                        ' The coupon rate is stored in row 0, column 3, where later interest lines
                        ' read it.
                        dR(0, 3) = dcouponrate
                        If dcouponrate < -1000 Then
                            ssubfunc = "Unable to calculate a Coupon Rate using the Iterative Calculation." & smFeed
                            ssubfunc &= "Interface will end as an error." & smFeed
                            ssubfunc &= smFeed
                            psubTrinityErrorAndExit(ssubfunc, "")
                        End If
                    End If
                End If
            End If
            ' pfunCalculateEIR fills the EIR, cost and discount columns of dR and returns a
            ' percent. It returns the coupon rate unchanged when there are fewer than two terms or
            ' when principal equals cost basis.
            EIR = pfunCalculateEIR()

            If EIR < -1000 Then
                ssubfunc = "Unable to calculate Effective Interest Rate." & smFeed
                ssubfunc &= "Interface will end as an error." & smFeed
                psubTrinityErrorAndExit(ssubfunc, "")
            End If

            dR(0, 4) = EIR
            alinput = New ArrayList 'Initialize new array list bacause data has been moved to arrays for calculations.
            ssubfunc = ""
            ' The header row carries both rates in its captions, shown to five decimals, because
            ' row 0 of columns 3 and 4 is about to be reused for amounts.
            ssubfunc = sDescription & cmChar & "Principal Balance" & cmChar & "Payment" & cmChar & "Coupon @ " & Format(dcouponrate, "#0.00000") & cmChar & "EIR @ " & Format(EIR, "#0.00000") & cmChar
            ssubfunc &= "Principal Reduction" & cmChar & "Cost Change" & cmChar & "Cost Accretion" & cmChar & "Cost Balance" & cmChar
            Dim sdisc As String = "Discount Balance"
            ' The caption of column 9 depends on bFeeIsPremium, which psubVerifyData set when cost
            ' basis exceeds principal.
            If bFeeIsPremium Then
                sdisc = "Premium Balance"
            End If
            ssubfunc &= sdisc & cmChar & "Coupon Days in month" & cmChar & "Coupon Days in year"
            ssubfunc &= cmChar & "EIR Days in month" & cmChar & "EIR Days in year"
            ssubfunc &= cmChar & "Fee Income" & cmChar & "Fee Expense"
            alinput.Add(ssubfunc)
            ' Row 0 is printed as "Beginning Balances", so its coupon cell now shows the
            ' rewrite-month interest (blank when zero) and its EIR cell is cleared. The rates
            ' remain visible only in the header.
            dR(0, 3) = dRewriteMonthInterest
            dR(0, 4) = 0.00
            Dim j, i, ii, it As Integer
            j = 0 'Initialize to beginning of array which holds initial values/balances

            'Calculate total rows
            ii = 0
            ' Counts the rows from 0 that have a nonzero principal. The schedule leaves rows after
            ' the final payment empty, so the count points at the first unused row. Example: rows
            ' 0 to 13 filled gives 14, and row 14 becomes "Totals". Rows past it are never written
            ' out.
            For j = 0 To irows
                If dR(j, 1) <> 0 Then
                    ii += 1
                End If
            Next
            irows = ii
            sR(irows) = "Totals"
            ' The totals coupon cell starts at the rewrite-month interest, so the column total
            ' includes it along with each period's interest.
            dR(irows, 3) = dRewriteMonthInterest
            ' it is the number of period rows (1 to irows - 1) over which each fee is spread.
            it = irows - 2 + 1
            ' Each nonzero fee in row 0 of columns 14 and 15 is spread over the period rows in
            ' equal cent-rounded parts, and the last row takes whatever is left. Example: 100.00
            ' over 3 rows gives 33.33, 33.33 and 33.34, so the rows always add back to the
            ' original fee.
            For j = 14 To 15
                'Calculate column totals and fill in each row for column j
                Dim d As Double
                d = dR(0, j)
                If d <> 0 Then
                    Try
                        Dim dprinciplefirst, dpayinterval As Double
                        Dim dpaynext As Double
                        dprinciplefirst = d
                        dpayinterval = Format((d / it), "#,##0.00")
                        dpaynext = 0
                        For i = 1 To it
                            If i = it Then
                                dpaynext = dprinciplefirst
                            Else
                                dpaynext = dpayinterval
                                ' Caps a row's share at the fee still unallocated, so a share can
                                ' never exceed what is left.
                                If dpaynext >= dprinciplefirst Then
                                    dpaynext = dprinciplefirst
                                End If
                                dprinciplefirst = dprinciplefirst - dpayinterval
                            End If
                            dR(i, j) = dpaynext
                        Next
                    Catch ex As Exception
                    End Try
                End If
            Next

            'Now we have an arraylist with all the individual arrays in it.
            'Get the beginning values out of the array as values in the array list
            For j = 0 To irows
                ' Formats one output line per row, from row 0 to the totals row. Columns 1 to 9
                ' print as money with zero shown as an empty cell, columns 10 to 13 as whole
                ' numbers, and the fee columns always print a value. Period rows add columns 2 to
                ' 6, 14 and 15 into the totals row as they are formatted. The totals row is
                ' formatted last, so it already holds complete sums.
                Dim sdate As String = "Beginning Balances"
                If j > 0 Then
                    sdate = sR(j)
                End If
                ssubfunc = sdate & cmChar

                For i = 1 To 9
                    If dR(j, i) = 0 Then
                        ssubfunc &= cmChar
                    Else
                        ssubfunc &= Format(dR(j, i), "#,##0.00") & cmChar
                        If j > 0 And j < irows Then 'Don't total last row
                            If (i = 2 Or i = 3 Or i = 4 Or i = 5 Or i = 6) Then
                                If dR(j, i) <> 0 Then
                                    dR(irows, i) += dR(j, i)
                                End If
                            End If
                        End If
                    End If
                Next
                For i = 10 To 13
                    If dR(j, i) = 0 Then
                        ssubfunc = ssubfunc & ""
                    Else
                        ssubfunc &= Format(dR(j, i), "#0")
                    End If
                    ssubfunc &= cmChar
                Next

                For i = 14 To 15
                    If dR(j, i) = 0 Then
                        ssubfunc &= Format(dR(j, i), "#,##0.00") & cmChar
                    Else
                        ssubfunc &= Format(dR(j, i), "#,##0.00") & cmChar

                        If j > 0 And j < irows Then 'Don't total last row
                            If (i = 14 Or i = 15) Then
                                If dR(j, i) <> 0 Then
                                    dR(irows, i) += dR(j, i)
                                End If
                            End If
                        End If
                    End If
                Next
                alinput.Add(ssubfunc)
            Next

            ssubfunc = ""


            'Now write result to file.
            If Not bOfficerLoanSchedule Then
                ' The whole file is written in one call after all rows are built, and only when
                ' the record did not come from the clipboard.
                moddata.modDatasubSaveAnyFile(sfileout, "Schedule", alinput, True)
            End If

        Catch ex As Exception
            ' Any unexpected exception while parsing or building rows ends here.
            ' psubTrinityErrorAndExit writes the message and the input snapshot to sErrorFile and
            ' ends the process.
            ssubfunc = "Unknown error during Interface." & sfile & smFeed
            ssubfunc &= "Interface will end as an error." & smFeed
            ssubfunc &= smFeed
            ssubfunc &= "Microsoft error is:" & smFeed
            ssubfunc &= ex.ToString & smFeed

            psubTrinityErrorAndExit(ssubfunc, "Unknown internal processing error")

        End Try

        ' "OK" replaces "Wait" only after sfileout has been written, so a poller that sees "OK"
        ' can read a complete schedule.
        Dim alout As New ArrayList
        alout.Add("OK")
        If Not bOfficerLoanSchedule Then
            moddata.modDatasubSaveAnyFile(sErrorFile, "OK or Error list", alout, True)
        End If

        ssubfunc = "Alex, Sam, Pat ...." & smFeed
        ssubfunc &= "This message box will not be displayed and is here just to stop the program so you can see what is occurring." & smFeed
        ssubfunc &= "Screen will be displayed (helpful if an error occurs so operator can " & ChrW(34) & "see" & ChrW(34) & " the data)." & smFeed
        ssubfunc &= "Testing indicates the entire process from launch to close is roughly one second." & smFeed
        ssubfunc &= "This is our standard FASB 91 loan schedule.  We can eliminate annual totals if desired.  " _
                 & "We can also change the schedule layout, remove monthly payment dates in 1st column, changle column headers, etc. to meet your requirements." & smFeed
        ssubfunc &= "The software imported loan data from file: " & sfile & smFeed
        ssubfunc &= "The loan amortization schedule has already been saved to disk in file:" & smFeed
        ssubfunc &= sfileout & smFeed

        ssubfunc &= "(Alternatively, and perhaps faster, both loan data import and schedule output can utilize Windows Clipboard.  If using files, I suspect we'll want them in each User folder.  File names can be whatever you prefer.)" & smFeed
        ssubfunc &= "An error log with " & ChrW(34) & "OK" & ChrW(34) & " or any error(s) is written to file: " & sErrorFile & smFeed
        ssubfunc &= "(The software deletes an existing error log at the beginning of the routine.  Or, since this is a file to indicate completion, I could write back " & ChrW(34) & "Wait" & ChrW(34) & " until actually writing the error log)" & smFeed
        ssubfunc &= "If an error occurs, the loan amortization schedule is also deleted because it may have been partially built before the error was detected." & smFeed
        ssubfunc &= "The next thing I'd like you to do is open the output file with the schedule: " & sfileout & smFeed
        ssubfunc &= "You can then " & ChrW(34) & "mess around" & ChrW(34) & " with the input file containing your loan data: " & sfile & smFeed
        ' On-screen display happens only when the "?" or S flag was present. It needs the schedule
        ' file not to be busy and more than two lines in alinput (header plus at least two rows).
        If bdisplaymsgbox Then
            Try
                'Load the schedule into the ListView1 listview and pass it on to Excel.
                If moddata.moddatafunIsFileBusy(sfileout) = False Then
                    If alinput.Count > 2 Then
                        ' The header line gives the ListView column captions; each later line
                        ' becomes an item whose first cell is the row label and whose other cells
                        ' are subitems.
                        Dim columns() As String = Split(alinput.Item(0), cmChar, -1, CompareMethod.Text)
                        Dim i As Integer = 0
                        For i = 0 To UBound(columns)
                            If Not bOfficerLoanSchedule Then
                                ListView1.Columns.Add(columns(i))
                            End If
                            If bOfficerLoanSchedule Then
                                ListView1.Columns.Add(columns(i))
                            End If

                        Next

                        Dim j As Integer = 0
                        Dim li As ListViewItem
                        For i = 1 To alinput.Count - 1
                            columns = Split(alinput.Item(i), cmChar, -1, CompareMethod.Text)
                            li = New ListViewItem(columns(0))

                            For j = 1 To UBound(columns)

                                If Not bOfficerLoanSchedule Then
                                    li.SubItems.Add(columns(j))
                                End If
                                If bOfficerLoanSchedule Then
                                    li.SubItems.Add(columns(j))
                                End If

                            Next
                            ListView1.Items.Add(li)
                        Next

                        ' One format code per output column, 16 in all, matching the label column
                        ' plus dR columns 1 to 15: A for the label, M for the nine amount columns,
                        ' N for the four day-count columns, M for the two fee columns.
                        ModFormatExcel.smPopulateExcelWithColorColumnFormats = "A,M,M,M,M,M,M,M,M,M,N,N,N,N,M,M"

                        Dim sval As String = ModListView.modLVfunPopulateExcel(Me, ModCustomer.samCompanies(0, 15), ListView1, True, 0, 0, ModFormatExcel.smPopulateExcelWithColorColumnFormats, lblDark)

                        If sval <> "" Then
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Display or export errors are only shown in a message box; the form still closes
                ' afterwards.
                MsgBox(ex.ToString)
            End Try


        End If
        ' Closing here ends the run, because Load started the whole pipeline.
        Me.Close()
    End Sub
    ''' <summary>
    ''' Validates the cleaned record, loads it into the form fields, and builds the coupon side of
    ''' dR: balances, payments, interest, principal reduction and day counts for every period. The
    ''' rate routines later iterate over these rows. The first invalid field ends the process
    ''' through psubTrinityErrorAndExit. The loan type actually used comes from field 8 at the
    ''' sLoanType assignment further down.
    ''' </summary>
    Private Sub psubVerifyData(ByVal sdata As String, ByVal sLoanType As String)
        Dim ssubfunc As String = ""
        Try
            ' All per-loan fields are reset because they live at form level and the rate routines
            ' read them directly.
            dprincipal = 0
            dPrincipalOriginal = 0
            scontractdate = ""
            sfirstpaydate = ""
            sfinalpaydate = ""
            dcouponrate = 0
            dcostbasis = 0
            dpayment = 0
            sstartpaydate = ""
            sLoanType = ""
            bcalculatecouponrate = False
            dRewriteMonthInterest = 0
            dTrinityInterestOnlyAmounts = 0
            ddiscount = 0
            dodddays = 0
            ddaysinmonth = 0
            ddenom = 365
            dcolumns = 11
            irows = 1
            dtotalpayments = 0

            Dim sarray() As String = Split(sdata, cmChar, -1, CompareMethod.Text)
            'Principal, Contract Date, First Payment Date, Final Payment Date, Coupon, Cost Basis, Payment, P&I Start Date, Leases or Loans, Rewrite Month Interest Amount, P&I Interest Only Amounts
            'First 8 fields are REQUIRED.  Last 3 are optional.
            'Principal - Required - Must be greater than zero.  Whole dollars only.
            'Contract Date - Required- Format is YYYYMMDD
            'First Payment Date - Required - Format is YYYYMMDD
            'Final Payment Date - Required - Format is YYYYMMDD
            'Coupon - Required - Can be zero.  Greater than zero.  Must be provided as a percentage with any number of decimal places.
            'Cost Basis - Required - Greater than zero.
            'Payment - Required - Must be greater than zero.  Monthly pay amount.
            'P&I Start Date - Required - First P&I Date.  Format is YYYYMMDD
            'Leases or Loans - Required - Type=1 or Type=2.  Type=2 for Leases.  Otherwise Loans with coupon date prior to First Payment Date, and coupon days year will be 360.
            'Rewrite Month Interest Monthly Amount - OPTIONAL - DATA NOT PRESENT in single or multiple loan data.  This is to take into account the pay off balance interest in the month the loan is being paid off.
            'Trinity Interest Only Monthly Amounts - OPTIONAL - DATA NOT PRESENT in single or multiple loan data.  This is the amount of interest that will be charged or paid monthly (say a $6 monthly credit card fee) prior to the P&I Start Date.  (Providing these amounts are incorporated into the loan's principal balance.)

            Try
                ' A non-numeric value makes CDbl throw and is reported as invalid; a numeric value
                ' of zero or less gets the "greater than zero" message. psubTrinityErrorAndExit
                ' ends the process, so the Catch never sees that call.
                dprincipal = CDbl(sarray(0))
                If dprincipal <= 0 Then
                    ssubfunc = "Invalid Principal.  Must be greater than zero: " & sarray(0)
                    psubTrinityErrorAndExit(ssubfunc, "")
                End If
            Catch ex As Exception
                ssubfunc = "Invalid Principal (loan or lease amount): " & sarray(0)
                psubTrinityErrorAndExit(ssubfunc, "")
            End Try
            dPrincipalOriginal = dprincipal
            ' ModDataTestImportDate returns the normalized date string and signals failure through
            ' moddata.imError. The flag is checked after each date, before the next call can
            ' change it.
            scontractdate = moddata.ModDataTestImportDate(sarray(1))
            If moddata.imError > 0 Then
                ssubfunc = "Invalid Contract Date: " & sarray(1)
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            sfirstpaydate = moddata.ModDataTestImportDate(sarray(2))
            If moddata.imError > 0 Then
                ssubfunc = "Invalid First Payment Date: " & sarray(2)
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            sfinalpaydate = moddata.ModDataTestImportDate(sarray(3))
            If moddata.imError > 0 Then
                ssubfunc = "Invalid Final Payment Date: " & sarray(3)
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            Try
                dpayment = CDbl(sarray(6))
                If dpayment <= 0 Then
                    ssubfunc = "Invalid Payment:  Must be greater than zero. " & sarray(6)
                    psubTrinityErrorAndExit(ssubfunc, "")
                End If
            Catch ex As Exception
                ssubfunc = "Invalid Payment: " & sarray(6)
                psubTrinityErrorAndExit(ssubfunc, "")
            End Try


            ' A blank coupon field asks for the rate to be derived from principal and payment.
            ' psubCalculateCouponRate runs later, once the dates have been validated.
            If Trim(sarray(4)) = "" Then
                bcalculatecouponrate = True
                If dprincipal = 0 Or dpayment = 0 Then
                    ssubfunc = "Request to calculate a Coupon Rate but Principal or Payment = 0.00"
                    psubTrinityErrorAndExit(ssubfunc, "")
                End If
            Else
                Try
                    dcouponrate = CDbl(sarray(4))
                    ' A coupon of zero is accepted; only negative rates are rejected.
                    If dcouponrate < 0 Then
                        ssubfunc = "Invalid Coupon Rate.  Can not be less than zero: " & sarray(4)
                        psubTrinityErrorAndExit(ssubfunc, "")
                    End If
                Catch ex As Exception
                    ssubfunc = "Invalid Coupon Rate: " & sarray(4)
                    psubTrinityErrorAndExit(ssubfunc, "")
                End Try
            End If

            Try
                dcostbasis = CDbl(sarray(5))

                If dcostbasis <= 0 Then
                    ssubfunc = "Invalid Cost Basis: Must be greater than zero. " & sarray(5)
                    psubTrinityErrorAndExit(ssubfunc, "")
                End If
            Catch ex As Exception
                ssubfunc = "Invalid Cost Basis: " & sarray(5)
                psubTrinityErrorAndExit(ssubfunc, "")
            End Try
            sstartpaydate = moddata.ModDataTestImportDate(sarray(7))
            If moddata.imError > 0 Then
                ssubfunc = "Invalid Start Payment Date: " & sarray(7)
                psubTrinityErrorAndExit(ssubfunc, "")
            End If

            sLoanType = Trim(sarray(8))
            ' Field 9 is read only for rewrites and only when present. A rewrite without it, or
            ' with 0, keeps dRewriteMonthInterest at zero and is rejected just below.
            If UBound(sarray) > 8 Then 'Rewrite experesion?
                If bThisIsARewrite Then
                    If Trim(sarray(9)) <> "" Then
                        Try
                            dRewriteMonthInterest = CDbl(sarray(9))
                            If dRewriteMonthInterest < 0 Then
                                ssubfunc = "Rewrite but the Rewrite Month's Interest amount is negative: " & sarray(9)
                                psubTrinityErrorAndExit(ssubfunc, "")
                            End If
                        Catch ex As Exception
                            ssubfunc = "Rewrite but the Rewrite Month's Interest amount is invalid: " & sarray(9)
                            psubTrinityErrorAndExit(ssubfunc, "")
                        End Try
                    End If
                End If
            End If
            If bThisIsARewrite Then
                If dRewriteMonthInterest = 0 Then
                    ssubfunc = "Request is for a Rewrite but Rewrite Month's Interest amount is zero: " & dRewriteMonthInterest
                    psubTrinityErrorAndExit(ssubfunc, "")
                End If
                ' A rewrite must also have its contract date and first payment date in the same
                ' period as returned by modDateYYMM.
                If modDateYYMM(scontractdate) <> modDateYYMM(sfirstpaydate) Then
                    ssubfunc = "Request is for a Rewrite.  Contract Date and First Payment Date must be the same."
                    psubTrinityErrorAndExit(ssubfunc, "")
                End If
            End If

            ' Field 10, the interest-only amount, is read only for rewrites; for other loans it
            ' stays 0.
            If bThisIsARewrite Then
                If UBound(sarray) > 9 Then
                    If Trim(sarray(10)) <> "" Then
                        Try
                            dTrinityInterestOnlyAmounts = CDbl(sarray(10))
                            If dTrinityInterestOnlyAmounts < 0 Then
                                ssubfunc = "Invalid Trinity Interest Only Monthly Amount. Can not be negative: " & sarray(10)
                                psubTrinityErrorAndExit(ssubfunc, "")
                            End If
                        Catch ex As Exception
                            ssubfunc = "Invalid Trinity Interest Only Monthly Amount is invalid: " & sarray(10)
                            psubTrinityErrorAndExit(ssubfunc, "")
                        End Try
                    End If
                End If
            End If
            ' Fields 11 and 12 (fee income and fee expense) are optional for every type, must not
            ' be negative, and go into row 0 of columns 14 and 15.
            If UBound(sarray) > 10 Then
                If Trim(sarray(11)) <> "" Then
                    Try
                        dFeeIncome = CDbl(sarray(11))
                        If dFeeIncome < 0 Then
                            ssubfunc = "Invalid Fee Income Amount. Can not be negative: " & sarray(11)
                            psubTrinityErrorAndExit(ssubfunc, "")
                        End If
                    Catch ex As Exception
                        ssubfunc = "Invalid Fee Income value: " & sarray(11)
                        psubTrinityErrorAndExit(ssubfunc, "")
                    End Try
                End If
            End If
            If UBound(sarray) > 11 Then
                If Trim(sarray(12)) <> "" Then
                    Try
                        dFeeExpense = CDbl(sarray(12))
                        If dFeeExpense < 0 Then
                            ssubfunc = "Invalid Fee Expense Amount. Can not be negative: " & sarray(12)
                            psubTrinityErrorAndExit(ssubfunc, "")
                        End If
                    Catch ex As Exception
                        ssubfunc = "Invalid Fee Expense value: " & sarray(12)
                        psubTrinityErrorAndExit(ssubfunc, "")
                    End Try
                End If
            End If

            If modDateYYYY(scontractdate) > modDateYYYY(sfirstpaydate) Then
                ssubfunc = "Contract Date: " & scontractdate & "must be earlier or equal to First Payment Date: " & sfirstpaydate
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            If modDateYYYY(sfirstpaydate) >= modDateYYYY(sfinalpaydate) Then
                ssubfunc = "First Payment date: " & sfirstpaydate & " must be earlier than Final Payment date: " & sfinalpaydate
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            If modDateYYYY(sfirstpaydate) > modDateYYYY(sstartpaydate) Then
                ssubfunc = "First Payment date: " & sfirstpaydate & " must be earlier or equal to P&I Start Date: " & sstartpaydate
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            If modDateYYYY(sstartpaydate) > modDateYYYY(sfinalpaydate) Then
                ssubfunc = "P&I Start date: " & sstartpaydate & " must be earlier or equal to Final Payment Date: " & sfinalpaydate
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            If sfirstpaydate.Substring(3, 2) <> "01" Then
                ssubfunc = "First Payment date: " & sfirstpaydate & " must be the 1st of a month."
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            If sstartpaydate.Substring(3, 2) <> "01" Then
                ssubfunc = "P&I Start Date: " & sstartpaydate & " must be the 1st of a month."
                psubTrinityErrorAndExit(ssubfunc, "")
            End If
            If sfinalpaydate.Substring(3, 2) <> "01" Then
                ssubfunc = "Final Payment Date: " & sfinalpaydate & " must be the 1st of a month."
                psubTrinityErrorAndExit(ssubfunc, "")
            End If

            ' Cost basis above principal marks a premium. ddiscount is then negated so it is
            ' always the positive size of the difference. Example: principal 10,000 and cost
            ' 10,200 give -200, stored as 200 with bFeeIsPremium set.
            If dcostbasis > dprincipal Then
                bFeeIsPremium = True
            End If

            ddiscount = dprincipal - dcostbasis
            Dim bsubfunc As Boolean = False
            Dim bHasrewrite As Boolean = bThisIsARewrite And dRewriteMonthInterest > 0

            If bFeeIsPremium Then
                ddiscount = ddiscount * -1
            End If

            ' When the contract date differs from the first payment date, dodddays receives
            ' modCalcTime between the two dates with mode 3. A positive value creates a leading
            ' stub row dated at the contract date, which carries only interest.
            If Not scontractdate = sfirstpaydate Then 'Days in coupon month (such as 12 of 31 days in December of 2012)
                If bUse360 = False Then 'Use actual days
                    dodddays = modCalcTime(modGetDate(scontractdate, True), modGetDate(sfirstpaydate, True), 3)
                Else 'Use 360 days in year.
                    dodddays = modCalcTime(modGetDate(scontractdate, True), modGetDate(sfirstpaydate, True), 3)
                End If

            End If

            If bcalculatecouponrate Then
                psubCalculateCouponRate()
            End If
            EIR = 0
            ' The row count is modCalcTime between the first and final payment dates (mode 1) plus
            ' 2, and irows adds one more for totals. Example: a result of 12 gives dtotalpayments
            ' 14 and irows 15, so dR gets rows 0 to 15.
            dtotalpayments = modCalcTime(modGetDate(sfirstpaydate, True), modGetDate(sfinalpaydate, True), 1)
            dtotalpayments += 2
            irows = CInt(dtotalpayments) + 1

            ' ReDim without Preserve clears dR and sR, so nothing from an earlier calculation
            ' survives into this loan.
            ReDim dR(irows, 15)
            ReDim sR(irows)
            'Beginning Balances 
            dR(0, 3) = dcouponrate
            dR(0, 1) = dprincipal
            dR(0, 7) = dcostbasis
            dR(0, 8) = dcostbasis
            dR(0, 9) = ddiscount
            dR(0, 14) = dFeeIncome
            dR(0, 15) = dFeeExpense


            ' Row 1 is dated at the contract date when there is a stub; otherwise it is dated at
            ' the first payment date.
            If dodddays > 0 Then 'First payment date exists 
                sR(1) = scontractdate

            Else
                sR(1) = sfirstpaydate
            End If


            Dim x, y As Integer

            ' Builds each period row in order, since every row reads the row before it.
            ' Payment-side columns 2 to 6 are cleared first, then the date, day counts, interest,
            ' payment and principal reduction are set.
            For x = 1 To CInt(dtotalpayments)

                For y = 2 To 6
                    dR(x, y) = 0
                Next
                If x <> 1 Then 'First row is for beginning balances
                    Dim sDateout As String
                    ' For a non-rewrite, row 2 is always dated at the first payment date. Each
                    ' other row adds one step through modAddTime to the previous row's date and
                    ' stores the result via ChangeDateToMDY.
                    If x = 2 And bThisIsARewrite = False Then
                        If dodddays > 0 Then
                            sR(x) = sfirstpaydate
                        Else
                            sR(x) = sfirstpaydate
                        End If
                    Else
                        sDateout = ChangeDateToMDY(modAddTime(modGetDate(sR(x - 1), True), 1, 1))
                        sR(x) = sDateout
                    End If
                End If
                ' The label string converts implicitly to a Date, so sR entries must be in a
                ' format the current culture can parse.
                Dim dt As Date = sR(x)  'Daysinmonth, Days in this year if leap year.
                Dim idaysinmonth As Integer = Date.DaysInMonth(dt.Year, dt.Month)

                ' Columns 12 and 13 always hold actual days in the month and year for EIR. Columns
                ' 10 and 11 hold the coupon basis, which is 30 and 360 while bUse360 is set. A
                ' stub row puts dodddays into both day-of-month columns instead.
                dR(x, 10) = idaysinmonth 'Days in month
                dR(x, 12) = idaysinmonth 'Days in month

                If Date.IsLeapYear(dt.Year) Then
                    dR(x, 13) = 366
                Else
                    dR(x, 13) = 365
                End If

                If bUse360 Then 'Coupon Days in year
                    dR(x, 10) = 30
                End If

                If x = 1 And dodddays > 0 Then 'First payment date exists
                    dR(x, 10) = dodddays 'Coupon Days in month
                    dR(x, 12) = dodddays 'Coupon Days in month
                End If
                If bUse360 Then 'Coupon Days in year
                    dR(x, 11) = 360
                Else
                    If Date.IsLeapYear(dt.Year) Then
                        dR(x, 11) = 366
                    Else
                        dR(x, 11) = 365
                    End If
                End If

                If modDateYYMM(sR(x)) < modDateYYMM(sstartpaydate) Then
                End If

                Dim dinterestamount As Double

                ' Coupon interest is balance times rate percent times days over year days, rounded
                ' to cents. Example: 10,000 at 6 with a 30/360 basis gives 10000 × 0.06 × 30 / 360
                ' = 50.00.
                dinterestamount = Format(dprincipal * (dR(0, 3) / 100) * dR(x, 10) / dR(x, 11), "#,##0.00")
                Dim dpayment1 As Double
                dpayment1 = dpayment
                If modDateYYMM(sR(x)) < modDateYYMM(sstartpaydate) Then 'Loan
                    If dodddays > 0 And x = 2 Then
                        Select Case sLoanType
                            Case "2"
                                dpayment1 = dinterestamount
                            Case Else
                                dpayment1 = dR(x - 1, 3)
                        End Select
                    Else
                        If x > 1 Then
                            dpayment1 = dR(x - 1, 3)
                        Else
                            dpayment1 = dinterestamount
                        End If
                    End If
                Else 'Lease
                    If x = 2 And dodddays > 0 And sLoanType = "1" Then
                        dpayment1 = dR(x - 1, 3)
                    End If
                End If
                ' The stub row records only the balance and the stub interest; it has no payment
                ' and reduces no principal.
                If x = 1 And dodddays > 0 Then
                    dR(x, 1) = dprincipal
                    dR(x, 3) = dinterestamount
                Else
                    If dprincipal > 0 Then
                        ' With an interest-only amount, rows before the start month use that
                        ' amount as interest. Except for a type "1" loan's row 2, they also use it
                        ' as the payment.
                        If dTrinityInterestOnlyAmounts > 0 Then 'Calculate this monthly is Trinity Interest Only payments amounts exist
                            If modDateYYMM(sR(x)) < modDateYYMM(sstartpaydate) Then 'Loan
                                If sLoanType = "1" And x = 2 Then
                                    dinterestamount = dTrinityInterestOnlyAmounts
                                Else
                                    dinterestamount = dTrinityInterestOnlyAmounts
                                    dpayment1 = dinterestamount
                                End If

                            End If
                        End If
                        dR(x, 1) = dprincipal
                        dR(x, 2) = dpayment1
                        dR(x, 3) = dinterestamount
                        ' Interest is paid in arrears: principal reduction equals the payment
                        ' minus the previous row's interest. Row 1 of a rewrite uses the
                        ' rewrite-month interest instead. Example: balance 10,000, payment 500 and
                        ' previous interest 50 leave 9,550, and the new interest is 47.75 at 6
                        ' percent on 30/360.
                        Dim dinterestpaidlastmonth As Double = dR(x - 1, 3)
                        If x = 1 Then
                            If dRewriteMonthInterest <> 0 Then
                                dinterestpaidlastmonth = dRewriteMonthInterest
                            End If
                        End If

                        ' No principal is reduced when the payment does not exceed the prior
                        ' interest or the row is before the start month; the balance then carries
                        ' forward unchanged.
                        If dpayment1 > dinterestpaidlastmonth Then
                            If modDateYYMM(sR(x)) >= modDateYYMM(sstartpaydate) Then
                                dR(x, 5) = dpayment1 - dinterestpaidlastmonth
                                ' When the regular payment would take the balance below zero, the
                                ' payment is cut to the balance plus prior interest. The balance
                                ' becomes zero and the next test ends the schedule.
                                If (dprincipal - (dpayment1 - dinterestpaidlastmonth)) < 0 Then 'Less than last payment amount.
                                    dpayment1 = dprincipal + dinterestpaidlastmonth
                                    dR(x, 2) = dpayment1
                                    dR(x, 3) = 0
                                    dR(x, 5) = dprincipal
                                    dprincipal = 0
                                Else
                                    dprincipal -= (dpayment1 - dinterestpaidlastmonth)
                                    dinterestamount = Format(dprincipal * (dR(0, 3) / 100) * dR(x, 10) / dR(x, 11), "#,##0.00")
                                    dR(x, 3) = dinterestamount
                                End If
                            End If
                        End If
                    End If
                End If
                ' The schedule stops at the last allocated period, at the final payment date, or
                ' when the balance reaches zero. Any remaining balance is added to the principal
                ' reduction and payment as a balloon. Interest and day columns on this row are
                ' zeroed, and the rate routines count terms up to the first zero in column 10.
                If x = dtotalpayments Or sR(x) = sfinalpaydate Or dprincipal = 0 Then
                    If dprincipal <> 0 Then
                        dR(x, 5) += dprincipal
                        dR(x, 2) += dprincipal
                    End If
                    If sR(x) = sfinalpaydate Then
                        ' For a lease on its final date, a closing payment within 1.00 of the
                        ' regular payment is set exactly to the regular payment.
                        If sLoanType = "2" Then
                            If Math.Abs(Math.Abs(dR(x, 2)) - Math.Abs(dpayment)) < 1 Then
                                dR(x, 2) = dpayment
                            End If
                        End If
                    End If

                    dR(x, 3) = 0
                    dR(x, 10) = 0
                    dR(x, 11) = 0
                    dR(x, 12) = 0
                    dR(x, 13) = 0
                    Exit For

                End If
            Next

            ' Labels the last allocated row. psubtrinity later moves the "Totals" label to the row
            ' after the last filled period.
            sR(irows) = "Totals"

        Catch ex As Exception
            ssubfunc = "Unknown system error while converting Trinity data to NSC values." & smFeed
            ssubfunc &= sdata & smFeed
            ssubfunc &= ex.ToString & smFeed
            psubTrinityErrorAndExit(ssubfunc, "")
        End Try
    End Sub
    Private Sub psubCalculateCouponRate()
        Try

            Dim dt As Double
            dt = modCalcTime(modGetDate(sstartpaydate, True), modGetDate(sfinalpaydate, True), 1)

            dt += 1

            Dim da(CInt(dt)) As Double

            Try
                da(0) = dprincipal * -1
                Dim d00 As Double = da(0)
                Dim i As Integer = 0

                For i = 1 To CInt(dt)
                    da(i) = dpayment
                Next

                EIR = Financial.IRR(da, 0) * 1200
                dcouponrate = Format(EIR, "#0.00000")
            Catch ex As Exception
                ' An IRR failure is turned into the -10002 marker, which the check below reports
                ' through psubTrinityErrorAndExit.
                Dim sEir As String
                sEir = ex.ToString
                sEir = da(0)
                EIR = -10002
            End Try

            If EIR < -10000 Then
                Dim ssubf As String
                ssubf = "Unable to calculate a Coupon Rate."
                psubTrinityErrorAndExit(ssubf, "")
            End If
        Catch ex As Exception
            Dim ssub As String
            ssub = "Error while calculating Coupon Interest using Principal, Payment, First and Final Due Dates." & smFeed
            ssub &= ex.ToString & smFeed
            psubTrinityErrorAndExit(ssub, "")
        End Try
    End Sub
    ''' <summary>
    ''' Searches for the annual coupon rate (as a fraction) at which the fixed payments retire the
    ''' principal over the schedule's terms. Each pass replays the coupon rows of dR at the trial
    ''' rate, rewriting the principal, principal reduction and interest columns (and the payment
    ''' column for pre-start months), and measures what remains. The trial rate moves by a step that
    ''' halves whenever the direction changes. The result is a percent rounded to five decimals.
    ''' </summary>
    Private Function pfunRecalculateCouponRate() As Double
        Dim lreturn As Double
        Dim ssubfunc As String = ""
        Try
            Dim icouponrule360 As Double = 12
            Dim dmaxterms As Double = dtotalpayments
            Dim i As Integer = 0
            ' Terms run to the last row before the first zero in column 10, which is the row
            ' psubVerifyData zeroed at the end. Example: rows 1 to 12 with day counts and row 13
            ' zeroed give 12 terms.
            For i = 1 To dtotalpayments
                If dR(i, 10) = 0 Then
                    Exit For
                Else
                    dmaxterms = i
                End If
            Next

            ' psubVerifyData left dprincipal at the end-of-schedule balance, so the entered amount
            ' is restored before replaying.
            dprincipal = dPrincipalOriginal
            Dim dprincipalprevious As Double = dprincipal
            Dim dreversing As Double = dcostbasis
            Dim dprincipalfirst As Double = dprincipal
            Dim dprincipalcurrent As Double = dcostbasis
            Dim dcostbasisinterestrate As Double = dcostbasis 'dCostBasis - original book value + accreted amounts subtracted from the payment so far.
            Dim dnumberofterms As Double = dmaxterms
            dnumberofterms = Format(dnumberofterms, "#0")

            Dim dadjustment As Double = 0.005
            Dim bisnear As Integer = 0
            Dim bcankeepcalculating As Integer = 1
            Dim d360 As Double = dcouponrate / 100 'dInterestRate "original book value + accreted totals."
            Dim dperiodicinterestamount As Double = d360

            ' Initial step of 0.0073 in the annual rate fraction; it is halved at every change of
            ' direction.
            Dim dperiodicinterestrate As Double = 0.0073
            bisnear = 1
            Dim babovetarget As Boolean = False
            Try
                dprincipalcurrent = dprincipalfirst
                dcostbasisinterestrate = dprincipalfirst - dprincipalcurrent 'difference between payments and principal carrying value.
                Dim bbiggerdiscount As Boolean = True
                If dcostbasisinterestrate < 0 Then
                    dcostbasisinterestrate = dcostbasisinterestrate * -1
                    bbiggerdiscount = False
                    babovetarget = True
                End If
                ' These assignments override the test above, so the Else branch of the direction
                ' rules below always applies: a positive residual raises the rate and a negative
                ' one lowers it.
                bbiggerdiscount = False
                babovetarget = True
                Dim dcashflowlastmonth As Double = dpayment
                Dim babovetargetPrevious As Boolean = babovetarget
                Do While bisnear = 1
                    Dim dfirstPrincipalBalance As Double
                    dprincipalcurrent = dprincipalfirst
                    dfirstPrincipalBalance = (dpayment * (dnumberofterms - 1)) - dprincipalcurrent
                    dfirstPrincipalBalance = dprincipalcurrent

                    Dim iterm As Double
                    Dim dcashflowreturn As Double
                    dcashflowlastmonth = dpayment
                    Dim bfirtsrewritemonthcorrection As Boolean = False
                    ' Replays every term at the current trial rate. Each row's opening balance is
                    ' the previous row's balance less the previous row's principal reduction.
                    For iterm = 0 To dnumberofterms - 1
                        Dim ddaysincurrentmonth, ddaysincurrentyear As Double
                        ddaysincurrentmonth = dR(iterm + 1, 10)
                        ddaysincurrentyear = dR(iterm + 1, 11)
                        Dim dinterestamount, dcashflow As Double
                        dinterestamount = 0
                        dcashflow = dR(iterm + 1, 2)
                        dR(iterm + 1, 5) = 0


                        Dim bnewcashflow As Boolean = False
                        ' The first row, rows paying the regular payment, and the last term are
                        ' treated as principal-paying. The last term's payment is forced to the
                        ' regular payment so the residual measures how well that payment clears
                        ' the balance.
                        If iterm = 0 Then 'first month payment amount is probably different (rewrite or rest of month only)
                            bnewcashflow = True
                        End If
                        If dcashflow = dpayment Then
                            bnewcashflow = True
                        End If
                        If iterm = dnumberofterms - 1 Then 'last payment = desired final accrued balance
                            bnewcashflow = True
                            dcashflow = dpayment
                            dR(iterm + 1, 2) = dcashflow
                        End If
                        Dim dprincipalhere As Double
                        dprincipalhere = dR(iterm, 1) - dR(iterm, 5)
                        dR(iterm + 1, 1) = dprincipalhere

                        If modDateYYMM(sR(iterm + 1)) >= modDateYYMM(sfirstpaydate) Then

                            If modDateYYMM(sR(iterm + 1)) < modDateYYMM(sstartpaydate) Then 'Loan
                                bfirtsrewritemonthcorrection = True
                                bnewcashflow = False
                                If dTrinityInterestOnlyAmounts = 0 Then
                                    dinterestamount = dprincipalhere * dperiodicinterestamount * ddaysincurrentmonth / ddaysincurrentyear
                                    dinterestamount = Format(dinterestamount, "0.00000")
                                    dR(iterm + 1, 2) = dinterestamount 'Leave payment amount alone.
                                    dR(iterm + 1, 3) = dinterestamount 'Leave interest amount alone.
                                End If

                            End If
                        End If
                        If bnewcashflow Then
                            Dim dprincipalfrommonthlycashflow As Double = 0
                            If dcashflow > 0 Then
                                If bfirtsrewritemonthcorrection Then
                                    dprincipalfrommonthlycashflow = dcashflow - dR(1, 3)
                                    bfirtsrewritemonthcorrection = False
                                Else
                                    dprincipalfrommonthlycashflow = dcashflow - dR(iterm, 3)
                                End If
                            End If
                            dR(iterm + 1, 5) = dprincipalfrommonthlycashflow

                            dprincipalhere -= dprincipalfrommonthlycashflow
                            If ddaysincurrentmonth = 0 Then
                                dcashflowreturn = 0
                            Else
                                dcashflowreturn = dprincipalhere * dperiodicinterestamount * ddaysincurrentmonth / ddaysincurrentyear
                            End If

                            dcashflowreturn = Format(dcashflowreturn, "0.00000")
                            dR(iterm + 1, 3) = dcashflowreturn

                            ' The residual follows the running principal. On the last term it
                            ' becomes the payment minus the remaining balance and final interest.
                            ' A negative running residual ends the pass early, which skips the
                            ' convergence test and only adjusts the rate.
                            dfirstPrincipalBalance -= dprincipalfrommonthlycashflow
                            If iterm = dnumberofterms - 1 Then
                                dfirstPrincipalBalance = dpayment - (dfirstPrincipalBalance + dcashflowreturn)
                                dR(iterm + 2, 1) = dprincipalhere
                                dR(iterm + 2, 2) = dpayment
                                dR(iterm + 2, 5) = dprincipalhere
                            End If
                            If dfirstPrincipalBalance < 0 Then
                                Exit For
                            End If
                        End If
                    Next

                    ' After a complete For loop, iterm equals dnumberofterms, so convergence is
                    ' checked only when every term was replayed. Within 0.005 stops at once; after
                    ' 50 passes, within 1.00 is accepted.
                    If iterm = dnumberofterms Then
                        If Math.Abs(dfirstPrincipalBalance) <= dadjustment Then
                            Exit Do
                        Else
                            If bcankeepcalculating > 50 Then
                                If Math.Abs(dfirstPrincipalBalance) <= 1 Then
                                    Exit Do
                                End If
                            End If
                        End If
                    End If

                    bcankeepcalculating += 1
                    ' After 1000 passes the rate is set to -1001; multiplied by 100 this gives the
                    ' failure value the caller tests for.
                    If bcankeepcalculating > 1000 Then 'Loop taking too long
                        dperiodicinterestamount = -1001
                        Exit Do
                    End If

                    If bbiggerdiscount Then
                        If dfirstPrincipalBalance > 0 Then
                            dperiodicinterestamount -= dperiodicinterestrate
                            babovetarget = False
                        Else
                            dperiodicinterestamount += dperiodicinterestrate
                            babovetarget = True
                        End If
                    Else

                        If dfirstPrincipalBalance > 0 Then
                            dperiodicinterestamount += dperiodicinterestrate

                            babovetarget = True
                        Else
                            dperiodicinterestamount -= dperiodicinterestrate

                            babovetarget = False
                        End If
                    End If
                    ' Halving on each direction change narrows the search. Example: starting at
                    ' 0.06 with a positive residual gives 0.0673. A negative residual next brings
                    ' it back to 0.06 and halves the step to 0.00365.
                    If babovetarget <> babovetargetPrevious Then
                        dperiodicinterestrate = dperiodicinterestrate / 2
                        babovetargetPrevious = babovetarget
                    End If
                Loop


            Catch ex As Exception
                dperiodicinterestamount = -10001
            End Try
            ' Setting the multiplier to 1 means the returned percent is the fraction times 100,
            ' with no monthly scaling.
            icouponrule360 = 1
            lreturn = Format((dperiodicinterestamount * icouponrule360) * 100, "0.00000")

        Catch ex As Exception
            ssubfunc = "Unknown error during Iterative Calculation for Coupon Rate." & smFeed
            ssubfunc &= "Interface will end as an error." & smFeed
            ssubfunc &= smFeed
            ssubfunc &= "Microsoft error is:" & smFeed
            ssubfunc &= ex.ToString & smFeed

            psubTrinityErrorAndExit(ssubfunc, "")

        End Try
        Return lreturn
    End Function
    ''' <summary>
    ''' Searches for the annual effective rate that spreads the discount or premium across the terms
    ''' so it is used up exactly. Each pass compares the coupon interest already in column 3 with
    ''' the effective interest on the following row's opening principal, and subtracts their
    ''' absolute gap from the starting difference. It also writes the effective interest, the gap,
    ''' cumulative accretion, cost balance and remaining discount into columns 4, 6, 7, 8 and 9, so
    ''' the last pass leaves the displayed values.
    ''' </summary>
    Private Function pfunCalculateEIR() As Double
        Dim lreturn As Double
        Dim ssubfunc As String = ""
        Try
            Dim icouponrule360 As Double = 12
            Dim dmaxterms As Double = dtotalpayments
            Dim i As Integer = 0
            For i = 1 To dtotalpayments
                If dR(i, 10) = 0 Then
                    Exit For
                Else
                    dmaxterms = i
                End If
            Next
            ' With fewer than two terms, or no discount or premium, there is nothing to amortize
            ' and the coupon rate is returned as the EIR.
            If dmaxterms < 2 Then
                lreturn = dcouponrate
                Return lreturn
            End If
            dprincipal = dPrincipalOriginal
            If dprincipal = dcostbasis Then
                lreturn = dcouponrate
                Return lreturn
            End If
            Dim dprincipalprevious As Double = dprincipal
            Dim dreversing As Double = dcostbasis
            Dim dprincipalcurrent As Double = dcostbasis
            Dim dcostbasisinterestrate As Double = dcostbasis 'dCostBasis - original book value + accreted amounts subtracted from the payment so far.
            Dim dnumberofterms As Double = dmaxterms
            dnumberofterms = Format(dnumberofterms, "#0")

            Dim dadjustment As Double = 0.005
            Dim bisnear As Integer = 0
            Dim bcankeepcalculating As Integer = 1
            Dim d360 As Double = dcouponrate / 100 'dInterestRate "original book value + accreted totals."
            Dim dperiodicinterestamount As Double = d360

            Dim dperiodicinterestrate As Double = 0.0073
            Dim babovetarget As Boolean = False
            bisnear = 1
            Try
                Dim dprincipalthisyr As Double = dcostbasis
                dprincipalcurrent = dprincipal
                ' The discount magnitude is the target to reduce. Principal above cost (a
                ' discount) ends with bbiggerdiscount False; a premium keeps it True. Example:
                ' principal 10,000 and cost 9,800 give 200 with bbiggerdiscount False and the
                ' search starting "above target".
                dcostbasisinterestrate = ddiscount

                If dprincipalcurrent > dcostbasis Then
                    dcostbasisinterestrate = dcostbasisinterestrate * -1
                End If
                Dim bbiggerdiscount As Boolean = True

                If dcostbasisinterestrate < 0 Then
                    dcostbasisinterestrate = dcostbasisinterestrate * -1
                    bbiggerdiscount = False
                    babovetarget = True
                End If
                Dim dcashflowlastmonth As Double = dpayment
                Dim babovetargetPrevious As Boolean = babovetarget
                Do While bisnear = 1
                    dprincipalthisyr = dcostbasis
                    dprincipalcurrent = dprincipal
                    ' Each pass restarts from the full difference, the original cost basis and the
                    ' entered principal, so passes do not build on each other.
                    Dim diffafterterms As Double = dcostbasisinterestrate
                    dcashflowlastmonth = dpayment
                    Dim iterm As Double
                    For iterm = 0 To dnumberofterms - 1
                        Dim ddaysincurrentmonth, ddaysincurrentyear As Double

                        ddaysincurrentmonth = dR(iterm + 1, 12)
                        ddaysincurrentyear = dR(iterm + 1, 13)

                        Dim dinterestamount, dinterestamountcouponrate, dcashflow As Double
                        dinterestamount = dR(iterm + 1, 3)
                        dinterestamountcouponrate = 0
                        If ddaysincurrentmonth = 0 Then
                            dinterestamount = 0
                            dinterestamountcouponrate = 0
                        End If
                        ' The EIR year length is forced to 365 and written back to column 13, so
                        ' the displayed EIR days in year is always 365 for rows the search
                        ' visited.
                        ddaysincurrentyear = 365 'Reset back to 365
                        dR(iterm + 1, 12) = ddaysincurrentmonth
                        dR(iterm + 1, 13) = ddaysincurrentyear
                        ' Effective interest uses the opening principal of the following row,
                        ' which exists because dR was sized one row past the last payment.
                        dinterestamountcouponrate = dR(iterm + 2, 1) * dperiodicinterestamount * ddaysincurrentmonth / ddaysincurrentyear
                        dcashflow = dR(iterm + 1, 2)
                        dinterestamount = Format(dinterestamount, "#,#00.0000000")
                        dinterestamountcouponrate = Format(dinterestamountcouponrate, "#,#00.0000000")
                        Dim dprincipalchangethismontheir As Double = dR(iterm + 1, 5)
                        dprincipalcurrent -= dprincipalchangethismontheir
                        If dprincipalcurrent < 0 Then
                            dprincipalcurrent = 0
                        End If

                        ' A premium lowers the cost balance by each gap and a discount raises it;
                        ' in both cases the principal reduction is removed and the remaining
                        ' difference shrinks by the gap. Column 7 accumulates the same gaps with
                        ' matching sign from the row before.
                        If bbiggerdiscount Then
                            If ddaysincurrentmonth <> 0 Then
                                diffafterterms -= Math.Abs(dinterestamount - dinterestamountcouponrate)
                                dprincipalthisyr -= dR(iterm + 1, 5)
                                dprincipalthisyr -= Math.Abs(dinterestamount - dinterestamountcouponrate)
                            End If

                        Else
                            If ddaysincurrentmonth <> 0 Then
                                diffafterterms -= Math.Abs(dinterestamount - dinterestamountcouponrate)
                                dprincipalthisyr -= dR(iterm + 1, 5)
                                dprincipalthisyr += Math.Abs(dinterestamount - dinterestamountcouponrate)
                            End If
                        End If
                        dR(iterm + 1, 9) = diffafterterms
                        dR(iterm + 1, 8) = dprincipalthisyr
                        dR(iterm + 1, 6) = Math.Abs(dinterestamount - dinterestamountcouponrate)
                        dR(iterm + 1, 4) = dinterestamountcouponrate
                        If bbiggerdiscount = False Then
                            dR(iterm + 1, 7) = dR(iterm, 7) + Math.Abs(dinterestamount - dinterestamountcouponrate)
                        Else
                            dR(iterm + 1, 7) = dR(iterm, 7) - Math.Abs(dinterestamount - dinterestamountcouponrate)
                        End If
                    Next
                    ' Convergence uses the remaining difference: 0.005 normally, relaxed to 1.00
                    ' after 100 passes. After 1000 passes the rate becomes -1001, which the caller
                    ' detects as below -1000.
                    If iterm = dnumberofterms Then
                        If Math.Abs(diffafterterms) <= dadjustment Then
                            Exit Do
                        Else
                            If bcankeepcalculating > 100 Then
                                If Math.Abs(diffafterterms) <= 1 Then
                                    Exit Do
                                End If
                            End If
                        End If
                    End If

                    bcankeepcalculating += 1
                    If bcankeepcalculating > 1000 Then 'Loop taking too long
                        dperiodicinterestamount = -1001
                        Exit Do
                    End If
                    ' For a discount, a remaining positive difference means too little was
                    ' amortized, so the rate rises. For a premium the rule is reversed. The step
                    ' halves on each change of direction, as in the coupon search.
                    If bbiggerdiscount Then
                        If diffafterterms > 0 Then
                            dperiodicinterestamount -= dperiodicinterestrate
                            babovetarget = False
                        Else
                            dperiodicinterestamount += dperiodicinterestrate
                            babovetarget = True
                        End If
                    Else
                        If diffafterterms > 0 Then
                            dperiodicinterestamount += dperiodicinterestrate
                            babovetarget = True
                        Else
                            dperiodicinterestamount -= dperiodicinterestrate
                            babovetarget = False
                        End If
                    End If
                    If babovetarget <> babovetargetPrevious Then
                        dperiodicinterestrate = dperiodicinterestrate / 2
                        babovetargetPrevious = babovetarget
                    End If
                Loop
            Catch ex As Exception
                dperiodicinterestamount = -10001
            End Try
            icouponrule360 = 1
            lreturn = Format((dperiodicinterestamount * icouponrule360) * 100, "0.00000")
        Catch ex As Exception
            ssubfunc = "Unknown error during Iterative Calculation for Effective Interest Rate." & smFeed
            ssubfunc &= "Interface will end as an error." & smFeed
            ssubfunc &= smFeed
            ssubfunc &= "Microsoft error is:" & smFeed
            ssubfunc &= ex.ToString & smFeed

            psubTrinityErrorAndExit(ssubfunc, "")

        End Try
        Return lreturn
    End Function
    ''' <summary>
    ''' Recomputes the EIR columns from the rate stored in row 0, column 4. Each row's effective
    ''' interest uses the previous cost balance less this row's principal reduction. The gap from
    ''' coupon interest drives accretion, cost balance and remaining discount. The row before a zero
    ''' day-count row takes the whole remaining discount, so it closes to zero.
    ''' </summary>
    Private Sub psubFinishSchedule()
        Dim x As Integer = dtotalpayments
        Dim i As Integer = 0
        For i = 1 To x
            If dR(i, 10) > 0 Then
                Dim dinterestamount As Double
                dinterestamount = Format(((dR(i - 1, 8) - dR(i, 5)) * (dR(0, 4) / 100)) * dR(i, 10) / dR(i, 11), "#,##0.00")
                dR(i, 4) = dinterestamount
                Dim dinterestassociatedcouponcalculation As Double = dR(i, 3)
                Dim dinterestdifference As Double = dinterestamount - dinterestassociatedcouponcalculation
                dinterestdifference = Format(dinterestdifference, "#,##0.00")
                If dR(i + 1, 10) = 0 Then
                    dinterestdifference = dR(i - 1, 9)
                End If
                dR(i, 6) = dinterestdifference
                dR(i, 7) = dR(i - 1, 7) + dinterestdifference

                'dR(i, 8) is the beginning balance from the corresponding coupon rate column
                'dR(i, 8) column 5 is principal deducted
                dR(i, 8) = dR(i - 1, 8) + dinterestdifference - dR(i, 5)

                dR(i, 9) = dR(i - 1, 9) - dinterestdifference
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reports a failure and ends the process; callers never get control back. The message is split
    ''' on smFeed into lines, prefixed by the raw record and the parsed values, saved over
    ''' sErrorFile, and shown only when display was requested. Fields that were not parsed yet
    ''' appear with their reset values.
    ''' </summary>
    Private Sub psubTrinityErrorAndExit(ByVal serror As String, ByVal smsgboxstuff As String)
        Dim alerror As New ArrayList
        alerror.Add("Error")
        Dim sarray() As String
        Try
            sarray = Split(serror, moddata.smFeed, -1, CompareMethod.Text)

            If UBound(sarray) > 0 Then
                Dim i As Integer = 0
                For i = 0 To UBound(sarray)
                    alerror.Add(sarray(i))
                Next
            Else
                alerror.Add(serror)
            End If
        Catch ex As Exception

        End Try

        ' The saved list therefore starts with the raw input record, followed by two blank lines
        ' and the parsed values, and only then "Error" and the message lines.
        serror = spureinput & moddata.smFeed & moddata.smFeed
        serror &= "Principal:" & Format(dPrincipalOriginal, "#,##0.00") & moddata.smFeed
        serror &= "Contract date: " & scontractdate & moddata.smFeed
        serror &= "First Payment date: " & sfirstpaydate & moddata.smFeed
        serror &= "Final Payment date: " & sfinalpaydate & moddata.smFeed
        serror &= "Coupon rate: " & Format(dcouponrate, "#0.00000000") & moddata.smFeed
        serror &= "Cost Basis: " & Format(dcostbasis, "#,###.00") & moddata.smFeed
        serror &= "Payment: " & Format(dpayment, "#,###.00") & moddata.smFeed
        serror &= "Start P&I date: " & sstartpaydate & moddata.smFeed
        serror &= "Type: " & stype & "  (2=Lease, otherwise Loan)" & moddata.smFeed
        serror &= moddata.smFeed
        ' The counter is the shared ModJVCustomUpload.igo, so that member is left at alerror.Count
        ' after this loop.
        For ModJVCustomUpload.igo = 0 To alerror.Count - 1
            serror &= CStr(alerror.Item(ModJVCustomUpload.igo)) & moddata.smFeed
        Next
        Try
            alerror = New ArrayList
            sarray = Split(serror, moddata.smFeed, -1, CompareMethod.Text)

            If UBound(sarray) > 0 Then
                Dim i As Integer = 0
                For i = 0 To UBound(sarray)
                    alerror.Add(sarray(i))
                Next
            Else
                alerror.Add(serror)
            End If
        Catch ex As Exception

        End Try
        moddata.modDatasubSaveAnyFile(sErrorFile, "Error list", alerror, True)
        serror &= moddata.smFeed
        serror &= "Press Cancel to end" & moddata.smFeed
        If smsgboxstuff = "" Then
            smsgboxstuff = "Error"
        End If
        ' The message box is the only interactive step; the End that follows always stops the
        ' process, whether or not the box was shown.
        If bdisplaymsgbox Then
            qfunMsgBox(serror & qfunPadForBiggerMsgBox(800), smsgboxstuff, "C", "C", "1")
        End If
        End
    End Sub
    ''' <summary>
    ''' Computes the EIR directly with Financial.IRR. The flows are the negative cost basis followed
    ''' by every nonzero payment in column 2, and the monthly result times 1200 is stored in row 0,
    ''' column 4 to seven decimals. Array slots beyond the nonzero payments stay 0.
    ''' </summary>
    Private Sub psubCalculateEIRusingIRR()
        Try
            Dim dt As Double = dtotalpayments
            Dim da(CInt(dt - 1)) As Double

            Try
                da(0) = dcostbasis * -1
                Dim i As Integer = 0
                Dim ii As Integer = 0
                For i = 1 To CInt(dtotalpayments)
                    If dR(i, 2) <> 0 Then
                        ii += 1
                        da(ii) = dR(i, 2)
                    End If

                Next

                EIR = Financial.IRR(da, 0) * 1200
                EIR = Format(EIR, "#0.0000000")
            Catch ex As Exception
                Dim sEir As String
                sEir = ex.ToString
                sEir = da(0)
                EIR = -10002
            End Try

            If EIR < -10000 Then
                Dim ssub As String
                ssub = "Unable to calculate EIR effective interest rate."
                psubTrinityErrorAndExit(ssub, "")
            End If
            dR(0, 4) = EIR
        Catch ex As Exception
            Dim ssub As String
            ssub = "Error while calculating EIR using Cost Basis and Payment Stream." & smFeed
            ssub &= ex.ToString & smFeed
            psubTrinityErrorAndExit(ssub, "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds one delimited record from clipboard text: each line is trimmed and followed by
    ''' cmChar, so a column of cells copied from Excel becomes fields in order. Example: lines a, b,
    ''' c become a, b and c, each followed by the separator. Clipboard text with no line break
    ''' counts as empty and ends the process.
    ''' </summary>
    Private Function pfunTrinityPaste() As String
        Dim sinputstuff As String = ""
        Try
            Dim sarray() As String = Split(moddata.ModForm.qfunGetClipboardArray(), smFeed, -1, CompareMethod.Text)
            If UBound(sarray) > 0 Then
                Dim i As Integer = 0
                For i = 0 To UBound(sarray)
                    sinputstuff &= Trim(sarray(i)) & cmChar
                Next
            Else
                sinputstuff = "Clipboard contents are empty.  Nothing was copied." & smFeed
                psubTrinityErrorAndExit(sinputstuff, "")
            End If

        Catch ex As Exception
            sinputstuff = "Error trying to paste data which was copied from Excel." & smFeed
            sinputstuff &= ex.ToString & smFeed
            sinputstuff &= smFeed
            psubTrinityErrorAndExit(sinputstuff, "")
        End Try
        Return sinputstuff
    End Function
    ''' <summary>
    ''' Keeps PanelScreens at 800 pixels plus the adjustment returned by modColorfunHowWideAmI; any
    ''' failure while resizing is ignored.
    ''' </summary>
    Private Sub FormCustomTrinity_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim iadjust As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            PanelScreens.Width = 800 + iadjust
        Catch ex As Exception

        End Try

    End Sub
End Class
