' Holds the journal voucher options and start-up setup for the form. psubInitialize loads the
' stored JV choice, fills the font-size list, sizes the two rich text boxes, restores preset input
' and builds the list view columns. The Journal Voucher option dialog can change the Debit/Credit
' level; a changed level is saved to a per-company text file and, if data was already imported,
' re-runs psubF6 on the saved rows. Several fields (bIAmLoaded, alReDoArray, alPastedArray,
' sWasDate) are shared with the import and calculation code.
Option Strict Off
Option Explicit On

Partial Public Class FormVALREREL15NorraTra
    Inherits MasterForm


    Private bAlwaysDoTotalsOnly As Boolean
    Private iMaxImportColumns As Integer
    Private sJVChoice As String
    ''' <summary>
    ''' The company number is part of the name, so each company keeps its own saved JV choice.
    ''' </summary>
    Private sJVFileName As String = "JVFileChoices15NorraTra-" & ModCustomer.imCompanyNumber & ".txt"

    Private alPass1Interest As ArrayList
    Private iSecondPeriodMonths As Integer

    Private iCalcCounter As Integer
    Private alPastedArray As ArrayList
    Private alReDoArray As ArrayList
    Private sWasDate As String
    Private bTheyPasted As Boolean
    Private sCalcDate As String

    Private alMoveCursorArray As ArrayList

    Private bIAmLoaded As Boolean
    Private mMenuRefresh As New MenuItem("Assigned")
    Private mMenuF6 As New MenuItem("Assigned")

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox


    ''' <summary>
    ''' Opens the print preferences dialog under the "P" lock, and only when the lock call leaves
    ''' imError at zero. Any dialog error goes to qsubInternalError. The Finally block always
    ''' disposes the form and releases the lock, and the cursor is restored either way.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim f As Windows.Forms.Form = New FormPrintPrefs
            Try
                f.ShowDialog(Me)
            Catch ex As Exception
                Dim sDescription As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sMessage As String = "An error occurred trying to open (or while operating within) module: " & f.Name & smFeed
                qsubInternalError(sMessage, sDescription)
            Finally
                f.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
    End Sub


    Private Sub psubAskTotalsOnlyOption(icount As Integer)

        bAlwaysDoTotalsOnly = False
    End Sub

    Private Sub psubAskJVOption()

        Dim sMessage As String
        sMessage = "Set Debit and Credit creation level for Journal Voucher and posting file " & smFeed
        sMessage = sMessage & "Current level is " & sJVChoice & smFeed
        sMessage = sMessage & smFeed

        Dim sOne As String
        sOne = "1 = Create Debit at SD level.  Create Credit at SC level."
        sMessage = sMessage & sOne & smFeed
        sMessage = sMessage & "       Postings are at the SubTotal level.  Creates fewest number of transactions." & smFeed
        sMessage = sMessage & "Note:  The following choices are not recommended when importing thousands of records because the number of individual posting transactions will be significant:" & smFeed

        Dim sTwo As String
        sTwo = "2 = Create a Debit for each record.  Create Credit at SC level."
        sMessage = sMessage & sTwo & smFeed

        Dim sThree As String
        sThree = "3 = Create Debit at SD level.  Create a Credit for each record."
        sMessage = sMessage & sThree & smFeed

        Dim sFour As String
        sFour = "4 = Create a Debit for each record.  Create a Credit for each record."
        sMessage = sMessage & sFour & smFeed

        sMessage = sMessage & "     Creates the most number of posting transactions, two for each record." & smFeed & smFeed
        ' Extra cmChar-separated fields follow the message text and are read by qfunOptionBox.
        sMessage = sMessage & cmChar
        sMessage = sMessage & "Transaction count" & cmChar
        sMessage = sMessage & "150" & cmChar
        sMessage = sMessage & "Display" & cmChar
        sMessage = sMessage & "10"
        ' Each entry is a short label and the option text, joined by cmChar. The list is cleared
        ' after the dialog so no other option box reuses it.
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Fewest" & cmChar & sOne)
        alFormOptionArray.Add("More" & cmChar & sTwo)
        alFormOptionArray.Add("More" & cmChar & sThree)
        alFormOptionArray.Add("Most" & cmChar & sFour)
        Dim sOldOptionChoice As String = sJVChoice
        Dim sChoice As String = ModForm.qfunOptionBox(Me, sMessage, mMenuF6.Text.Replace("&", ""), "C", "C", "", True)
        Me.Refresh()
        alFormOptionArray = New ArrayList
        ' A return of "C" leaves the current level unchanged.
        If Not sChoice = "C" Then
            Try
                ' The chosen index is read from smHelpDescription and raised by one to get the
                ' stored level, so "2" becomes level "3". A non-numeric value keeps the old level.
                Dim iTemp As Integer = CInt(smHelpDescription)
                iTemp = iTemp + 1
                sJVChoice = CStr(iTemp)
            Catch
                sJVChoice = sOldOptionChoice
            End Try
            If sJVChoice <> sOldOptionChoice Then
                psubSetJVOption()
                ' If rows were already imported, the saved rows are moved back into the pasted
                ' list and psubF6 rebuilds the output at the new level. bIAmLoaded is lowered
                ' while the font size and interest state are reset. bTheyPasted is False during
                ' psubF6 and set True afterwards.
                If sWasDate <> "" AndAlso alReDoArray.Count > 0 Then ' had been imported
                    bIAmLoaded = False
                    CBFontSize.Text = "1"
                    iSecondPeriodMonths = 0
                    alPass1Interest = New ArrayList
                    bIAmLoaded = True
                    alPastedArray = New ArrayList
                    alPastedArray.AddRange(alReDoArray)
                    alReDoArray = New ArrayList
                    bTheyPasted = False
                    psubF6()
                    bTheyPasted = True
                End If
            End If
        End If
        alFormOptionArray = New ArrayList
    End Sub

    ''' <summary>
    ''' Always starts with level "1" and totals-only off; nothing is read back from the saved file
    ''' here.
    ''' </summary>
    Private Sub psubGetJVOption()

        sJVChoice = "1"
        Dim alInputArray As New ArrayList
        bAlwaysDoTotalsOnly = False
    End Sub

    ''' <summary>
    ''' Writes two lines: the level, then "1" when totals-only is off or "2" when it is on. Any save
    ''' error is ignored.
    ''' </summary>
    Private Sub psubSetJVOption()
        Try
            Dim alOutputArray As New ArrayList
            alOutputArray.Add(sJVChoice)
            If bAlwaysDoTotalsOnly = False Then
                alOutputArray.Add("1")
            Else
                alOutputArray.Add("2")
            End If
            modDatasubSaveAnyFile(sJVFileName, "Journal Voucher Display", alOutputArray, True)
        Catch
        End Try
    End Sub


    'CODEMAP SECTION: PRIVATE SUBS
    Private Sub psubInitialize()
        ' psubGetJVOption must run before the dialog or psubSetJVOption, which both depend on
        ' sJVChoice.
        bmUpload = True
        psubGetJVOption()
        Dim i As Integer
        CBFontSize.Items.Clear()
        For i = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next i
        CBFontSize.Text = "1"
        DP1.Value = Date.Today

        With RTB2
            ' RTB2 keeps its top and is stretched so its bottom lines up with RTB1's bottom, then
            ' brought to the front so it covers RTB1.
            .Height = RTB1.Top + RTB1.Height - RTB2.Top
            .BringToFront()
        End With

        ModDocumentation.psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening())
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubRefreshInput()

        ' ReDim without Preserve clears the record array; slot 0 is then set to a single space.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        psubSetLV1ColumnNames()

    End Sub

    Private Sub psubSetLV1ColumnNames()

        Try
            ' If the picker date cannot be converted, the shared smDate is used instead.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        Catch
            sCalcDate = smDate
        End Try

        bFASBZERORATEOKAY = False
        iCalcCounter = 0
        ReDim amCF(14)
        Dim dDate As Date = DP1.Value.Date
        Dim iLastDay As Double = Date.DaysInMonth(dDate.Year, dDate.Month)
        ' The code expects sCalcDate as MM/DD/YYYY: characters 0–1 are the month and 6–9 the year.
        ' For a 30-day month this gives an ending date of MM/30/YYYY and a beginning date of
        ' MM/01/YYYY.
        Dim sFASBEndingDate As String = sCalcDate.Substring(0, 2) & "/" & Format(iLastDay, "00") & "/" & sCalcDate.Substring(6, 4)
        Dim sFASBBeginningDate As String = sCalcDate.Substring(0, 2) & "/01/" & sCalcDate.Substring(6, 4)
        amCF(1) = sFASBEndingDate
        amCF(2) = sFASBBeginningDate
        RTB2.Refresh()

        ' Columns and report widths are built only while bIAmLoaded is false; later calls only
        ' clear the rows.
        If Not bIAmLoaded Then
            ListView1.Columns.Clear()
            ListView1.Columns.Add("Row")
            ListView1.Columns.Add("A")
            ListView1.Columns.Add("B")
            ListView1.Columns.Add("C")
            ListView1.Columns.Add("D")
            ListView1.Columns.Add("E")
            ListView1.Columns.Add("F")
            ListView1.Columns.Add("G")
            ListView1.Columns.Add("H")
            ListView1.Columns.Add("I")
            ListView1.Columns.Add("J")
            ListView1.Columns.Add("K")
            ListView1.Columns.Add("L")
            ListView1.Columns.Add("M")
            ListView1.Columns.Add("N")
            ListView1.Columns.Add("O")

            Dim iwhere As Integer
            ' "Row" plus A–O fill indexes 0–15. Further columns up to iMaxImportColumns get
            ' spreadsheet-style letters, so the view has iMaxImportColumns + 1 columns once that
            ' value is above 15.
            For iwhere = 16 To iMaxImportColumns
                ListView1.Columns.Add(modfunGetSSColumn(iwhere))
            Next iwhere

            ' Index 8 is column H, so H and every later column are right-aligned.
            For iwhere = 8 To iMaxImportColumns
                ListView1.Columns(iwhere).TextAlign = HorizontalAlignment.Right
            Next iwhere
        End If
        ListView1.Items.Clear()

        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub

    Private Sub psubRefreshInput()
        mMenuRefresh.Enabled = False
        If System.IO.File.Exists(smVALRERELPresets) Then
            Try
                ' The first "Input Data" entry of the presets file is unpacked. Refresh is enabled
                ' only when this succeeds; a read error leaves it disabled.
                modUnpack(CStr(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0)))
                mMenuRefresh.Enabled = True
            Catch

            End Try
        Else
            ' With no presets file, the copy-row field defaults to one row.
            samRecord(2) = "1" ' EVERYONE OLD HAD ONE ROW
        End If
        TboxCopyRow.Text = samRecord(2)
    End Sub

End Class
