' Sets up this form, lets the user pick how many Journal Voucher debit and credit postings are
' created, and stores that pick in a file. psubInitialize loads the saved pick, fills the
' font-size list, lays RTB2 over RTB1, loads preset input, adds four ListView columns and then
' titles the columns through psubSetLV1ColumnNames. psubAskJVOption shows an option box and saves
' a changed pick through psubSetJVOption. If an earlier calculation left a date and rows, it then
' feeds those rows back through psubF6 as pasted input. psubPrintPrefs opens the print-preferences
' dialog while holding the "P" lock.
Option Strict Off
Option Explicit On

Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.IO

Partial Public Class FormVALREREL61
	Inherits MasterForm
	
	''' <summary>
	''' The debit/credit level as text, "1" by default, read from and saved to sJVFileName under the
	''' "Journal Voucher Display" key.
	''' </summary>
	Dim sJVChoice As String
	Dim sJVFileName As String
	
	
	Dim alPass1Interest As System.Collections.ArrayList
	Dim iSecondPeriodMonths As Integer
	Dim iCalcCounter As Integer
	
	Dim alPastedArray As System.Collections.ArrayList
	''' <summary>
	''' Rows kept from the last calculation; psubAskJVOption replays them after the level changes.
	''' </summary>
	Dim alReDoArray As System.Collections.ArrayList
	
	
	''' <summary>
	''' While empty, psubAskJVOption saves a new level but does not recalculate.
	''' </summary>
	Dim sWasDate As String
	Dim bTheyPasted As Boolean
	
	Dim sCalcDate As String
	Dim alMoveCursorArray As System.Collections.ArrayList


    ''' <summary>
    ''' psubSetLV1ColumnNames reloads the report column widths only while this is False;
    ''' psubAskJVOption clears it while it resets the font size and interest state.
    ''' </summary>
    Dim bIAmLoaded As Boolean
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    Dim mMenuF6 As MenuItem
    Dim mMenuRefresh As MenuItem


    ''' <summary>
    ''' The dialog opens only when qsubLock leaves imError at 0; the cursor is restored and moved in
    ''' either case.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Me.Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim FormP As Form
            FormP = New FormPrintPrefs
            Try
                FormP.ShowDialog(Me)
            Catch excep As Exception
                Dim em1 As String = Err.Description & smFeed & smFeed & excep.ToString & smFeed
                Dim em2 As String = "An error occurred trying to open (or while operating within) module: " & FormP.Name & smFeed
                qsubInternalError(em2, em1)
            Finally
                FormP.Dispose()
                ' Errors from refreshing or unlocking are ignored, so the Finally block cannot
                ' throw.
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

    Private Sub psubAskJVOption()

        Dim sLine As String
        Dim sMsg As String
        sMsg = "Set Debit and Credit creation level for Journal Voucher and posting file " & smFeed
        sMsg = sMsg & smFeed
        sMsg = sMsg & "Current level is " & sJVChoice & smFeed
        sMsg = sMsg & smFeed
        sLine = "1 = Create Debit at SD level.  Create Credit at SC level."
        sMsg = sMsg & sLine & smFeed
        sMsg = sMsg & "     Creates fewest number of posting transactions." & smFeed

        sLine = "2 = Create a Debit for each record.  Create Credit at SC level."
        sMsg = sMsg & sLine & smFeed

        sLine = "3 = Create Debit at SD level.  Create a Credit for each record."
        sMsg = sMsg & sLine & smFeed

        sLine = "4 = Create a Debit for each record.  Create a Credit for each record."
        sMsg = sMsg & sLine & smFeed
        sMsg = sMsg & "     Creates the most number of posting transactions, two for each record." & smFeed

        sMsg = sMsg & smFeed
        sMsg = sMsg & cmChar & "Transaction count" & cmChar
        sMsg = sMsg & "150" & cmChar
        sMsg = sMsg & "Display" & cmChar
        sMsg = sMsg & "10"

        ' Each entry is a short label and a description joined by cmChar; the list is emptied
        ' after the box returns so later option boxes do not reuse it.
        alFormOptionArray = New ArrayList
        alFormOptionArray.Add("Fewest" & cmChar & "1 = Create Debit at SD level.  Create Credit at SC level.")
        alFormOptionArray.Add("More" & cmChar & "2 = Create a Debit for each record.  Create Credit at SC level.")
        alFormOptionArray.Add("More" & cmChar & "3 = Create Debit at SD level.  Create a Credit for each record.")
        alFormOptionArray.Add("Most" & cmChar & "4 = Create a Debit for each record.  Create a Credit for each record.")

        Dim sWas As String = sJVChoice
        Dim sAnswer As String = ModForm.qfunOptionBox(Me, sMsg, mMenuF6.Text.Replace("&", ""), "C", "C", "", True)
        Refresh()

        alFormOptionArray = New ArrayList
        ' "C" is the cancel answer, so the level stays unchanged.
        If sAnswer = "C" Then Exit Sub
        Try
            ' The option box's result is read as a number and raised by one, so 2 gives level "3";
            ' a value that is not numeric restores the previous level.
            Dim i As Integer = CInt(smHelpDescription)
            i += 1
            sJVChoice = CStr(i)
        Catch
            sJVChoice = sWas
        End Try
        ' An unchanged level is neither saved nor recalculated.
        If sJVChoice = sWas Then Exit Sub
        Try
            psubSetJVOption()
        Catch
        End Try

        If sWasDate = "" Then Exit Sub
        If alReDoArray.Count = 0 Then Exit Sub
        bIAmLoaded = False
        CBFontSize.Text = "1"
        iSecondPeriodMonths = 0
        alPass1Interest = New ArrayList
        bIAmLoaded = True

        ' Saved rows move into alPastedArray and alReDoArray is emptied before psubF6 runs;
        ' bTheyPasted is False only during that call.
        alPastedArray = New ArrayList
        alPastedArray.AddRange(alReDoArray)
        alReDoArray = New ArrayList
        bTheyPasted = False
        psubF6()
        bTheyPasted = True
        alFormOptionArray = New ArrayList

    End Sub

    ''' <summary>
    ''' Level "1" stays in place when the file has no data or cannot be read.
    ''' </summary>
    Private Sub psubGetJVOption()

        sJVChoice = "1"
        Dim alData As New ArrayList

        Try
            alData = modDataFunReadAnyFileNew(sJVFileName, "Journal Voucher Display")
            If alData.Count = 0 Then
                alData.Add("1")
            End If

            sJVChoice = alData(0)
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' A failed save is ignored; the new level then lasts only until the form reloads it.
    ''' </summary>
    Private Sub psubSetJVOption()

        Try
            Dim alData As New ArrayList
            alData.Add(sJVChoice)
            modDatasubSaveAnyFile(sJVFileName, "Journal Voucher Display", alData, True)
        Catch
            Exit Sub
        End Try


    End Sub
	
	Private Sub psubInitialize()

        psubGetJVOption()

        Dim i As Integer
        CBFontSize.Items.Clear()
        For i = 1 To 12
            CBFontSize.Items.Add(CStr(i))
        Next
        CBFontSize.Text = "1"

        DP1.Value = Date.Today


        With RTB2
            ' Stretches RTB2 so that its bottom edge lines up with RTB1's bottom edge.
            .Height = RTB1.Top + RTB1.Height - RTB2.Top
            .BringToFront()
        End With
        psubModDocCreateRichTextBox(RTB2, True, pfunRTB2TextOnOpening)
        psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text)

        psubRefreshInput()


        For i = 1 To 4
            ModInvokeListViewAddColumn(ListView1, "", 50, System.Windows.Forms.HorizontalAlignment.Left)
        Next

        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        psubSetLV1ColumnNames()

    End Sub
	
	Private Sub psubRefreshInput()

        mMenuRefresh.Enabled = False
        ' With no presets file, field 2 defaults to "1" and the Refresh menu stays disabled.
        If Not File.Exists(smVALRERELPresets) Then
            samRecord(2) = "1"
            TboxCopyRow.Text = samRecord(2)
            Exit Sub
        End If
        Dim alData As ArrayList

        Try
            ' Only the first saved record is unpacked; the Refresh menu is enabled only if this
            ' succeeds.
            alData = modDataFunReadAnyFile(smVALRERELPresets, "Input Data")
            modUnpack(alData(0))
            mMenuRefresh.Enabled = True
        Catch
        End Try
        TboxCopyRow.Text = samRecord(2)

	End Sub
	
	
	
	Private Sub psubSetLV1ColumnNames()

        Dim rDate As Date
        Try
            ' The picker date becomes sCalcDate in month/day/year form; if that fails, smDate is
            ' used.
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        Catch
            sCalcDate = smDate
        End Try

        'FASBModule and FASBModuleGOS module.
        'VALREREL60/61 5.2
        bFASBZERORATEOKAY = False

        With ListView1
            .Columns(4).Text = modfunGetAlphaMonthTickYear(sCalcDate)
            Select Case smUSCchoice
                ' Under choice "16", column 3 shows "CalcTO" and is widened to 80.
                Case "16"
                    .Columns(3).Text = "CalcTO"
                    .Columns(3).Width = 80
                Case Else
                    .Columns(3).Text = "Term"
            End Select
        End With
        iCalcCounter = 0


        ReDim amCF(14)
        Dim dRate As Double, sMDY As String
        rDate = DP1.Value
        ' dRate holds the number of days in the chosen month; for a 30-day month, amCF(1) becomes
        ' month/30/year and amCF(2) month/01/year. The substrings assume a two-digit month at the
        ' start and a four-digit year from position 6.
        dRate = Date.DaysInMonth(rDate.Year, rDate.Month)
        sMDY = sCalcDate.Substring(0, 2) & "/" & Format(dRate, "00") & "/" & sCalcDate.Substring(6, 4)

        Dim sBOM As String = sCalcDate.Substring(0, 2) & "/" & "01" & "/" & sCalcDate.Substring(6, 4)
        amCF(1) = sMDY
        amCF(2) = sBOM

        ModInvokeListViewItemsClear(ListView1)

        Dim i As Integer
        ' Clears the titles of columns 8 to 11, so the ListView must have at least 12 columns.
        For i = 1 To 4
            ListView1.Columns(7 + i).Text = ""
        Next
        If bIAmLoaded = False Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If
	End Sub
End Class
