' Backs the import screen's quick-calc presets, menu and label visibility, premium-sign notice,
' single-bond calculation and header-template copying. A quick-calc choice is turned into a start
' month, year and column count, then pushed through the date picker and column-count combo
' handlers as if the user had used them. The single-bond action temporarily swaps shared module
' state (VALREREL choice, working file names, graph list, short count) and puts it back once the
' other form returns. bIAmLoaded keeps the selection and radio handlers quiet until the form has
' finished loading.
Imports System.IO
Imports System.Runtime.InteropServices
Imports RENLAVO.ModFont

Partial Public Class FormVALREREL72IssueCosts
    Inherits MasterForm

    ''' <summary>
    ''' Year strings the quick-calc entries use: indexes 1 to 5 take this year, 6 to 10 take last
    ''' year.
    ''' </summary>
    Private sThisYearQC As String
    Private sLastYearQC As String

    ''' <summary>
    ''' Stays False while loading, so the handlers that check it don't run for changes the form
    ''' makes itself.
    ''' </summary>
    Private bIAmLoaded As Boolean
    ''' <summary>
    ''' Menu items whose Enabled state follows Label1's visibility; "Assigned" is only their
    ''' starting text.
    ''' </summary>
    Private mMenuNETReport As New MenuItem("Assigned")
    Private mMenuNETReport2 As New MenuItem("Assigned")
    Private mMenuFP As New MenuItem("Assigned")
    Private mMenuF2 As New MenuItem("Assigned")
    Private mmenuF11 As New MenuItem("Assigned")
    Private mMenuF3 As New MenuItem("Assigned")
    Private mMemuCouponAccrual As New MenuItem("Assigned")
    ''' <summary>
    ''' Index mapping, with smDate read as MM at 0-1 and yyyy at 6-9: 1 to 4 are this year's
    ''' quarters (3 columns, months 01/04/07/10), 5 is this whole year (12 from 01), 6 to 10 repeat
    ''' that for last year, and 12 runs from January of smDate's year for as many columns as its
    ''' month, so month 05 gives 5 columns.
    ''' </summary>
    Private Sub CBQuickCalcs_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles CBQuickCalcs.SelectionChangeCommitted
        If bIAmLoaded Then
            Try
                Dim iDate As Integer
                Try
                    iDate = CBQuickCalcs.SelectedIndex
                Catch
                    iDate = 0
                End Try
                Dim sDate As String = CStr(CBQuickCalcs.Items(iDate))
                Dim iCols As Integer = 1
                Select Case iDate
                    Case 5, 10
                        iCols = 12
                    Case 1 To 4, 6 To 9
                        iCols = 3
                    Case 12
                        iCols = CInt(moddata.smDate.Substring(0, 2))
                    Case Else
                        iCols = 0
                End Select
                Dim sYear As String
                Select Case iDate
                    Case 1 To 5
                        sYear = sThisYearQC
                    Case 6 To 10
                        sYear = sLastYearQC
                    Case 12
                        sYear = moddata.smDate.Substring(6, 4)
                    Case Else
                        sYear = sThisYearQC
                End Select
                Dim sMonth As String
                Select Case iDate
                    Case 1, 5, 6, 10
                        sMonth = "01"
                    Case 2, 7
                        sMonth = "04"
                    Case 3, 8
                        sMonth = "07"
                    Case 4, 9
                        sMonth = "10"
                    Case 12
                        sMonth = "01"
                    Case Else
                        ' Any index not matched above ends up with one column at smDate's month,
                        ' overriding the 0 set in the first Select.
                        iCols = 1
                        sMonth = moddata.smDate.Substring(0, 2)
                End Select
                Try
                    ' Each step replays a user action. The picker is set to the first of the
                    ' month, then DP1_CloseUp and CBFontSize_SelectionChangeCommitted are run with
                    ' throwaway sender objects, so they must not depend on the sender.
                    DP1.Value = moddata.modGetDate(sMonth & "/01/" & sYear, True)
                    Dim mobj As New DateTimePicker
                    Dim mev As New EventArgs
                    DP1_CloseUp(mobj, mev)
                    CBFontSize.Text = CStr(iCols)
                    If iCols > 0 Then
                        Dim mevs As New EventArgs
                        Dim Ccbb As New ComboBox
                        CBFontSize_SelectionChangeCommitted(Ccbb, mevs)
                        ' For a single column, the combo text is written back to "1" after the
                        ' handler has run.
                        If iCols = 1 Then
                            CBFontSize.Text = "1"
                        End If
                    End If
                    ' Puts the chosen preset's text back, which may have been replaced while the
                    ' other handlers ran.
                    CBQuickCalcs.Text = sDate
                Catch
                End Try
            Catch
            End Try
        End If
    End Sub
    Private Sub CalculateOneBond_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The VALREREL choice and working file names are switched for the single-bond form and restored
        ' afterwards, so this screen's files are used again on return.
        Dim sSaveChoice As String = ModDocVALREREL.smUSCchoice
        If moddata.bmUseCostBasis Then
            ModDocVALREREL.smUSCchoice = "71"
        Else
            ModDocVALREREL.smUSCchoice = "54"
        End If
        ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        ModDocVALREREL.bmUSCcrossapp = False
        ' The shared graph list is moved aside so the opened form starts with an empty one. It is
        ' refilled afterwards, and ends up as a new list in either case.
        Dim alSave As New ArrayList
        If ModListView.alGraph.Count > 0 Then
            alSave.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If
        ' ibShortCount is shared and the opened form may change it, so it is saved before the call
        ' and restored after.
        Dim iSaveShortCount As Integer = moddata.ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        moddata.ibShortCount = iSaveShortCount
        If alSave.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alSave)
        Else
            ModListView.alGraph = New ArrayList
        End If
        ModDocVALREREL.smUSCchoice = sSaveChoice
        ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        ' The report width number, font sizes for ListView1 and cursor position are re-applied for
        ' this screen after the other form has used the shared settings.
        ModListView.imRVWidthReportNumber = 1
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)
        ModColor.psubModColorSetFontSizes()
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        ModDocVALREREL.bmUSCcrossapp = False
    End Sub
    Private Sub Label1_VisibleChanged(sender As Object, e As EventArgs) Handles Label1.VisibleChanged
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
        mMemuCouponAccrual.Enabled = Label1.Visible
    End Sub

    Private Sub RBPremiumIsPlus_CheckedChanged(sender As Object, e As EventArgs) Handles RBPremiumIsPlus.CheckedChanged
        If bIAmLoaded Then
            ' Only shows a notice of how the next import will present premium; it changes no rows
            ' already shown.
            Dim s As String = moddata.smFeed
            s = s & "The next time a file is imported, Premium recognition will be displayed as " & moddata.smFeed
            If RBPremiumIsPlus.Checked Then
                s = s & "a positive value." & moddata.smFeed
            Else
                s = s & "a negative value." & moddata.smFeed
            End If
            s += moddata.smFeed
            s = s & "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & moddata.smFeed
            qsubOK(s & qfunPadForBiggerMsgBox(300), "Premium recognition as positive or negative amount")
        End If
    End Sub

    Private Sub LabelF3_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF3.VisibleChanged
        ' LabelF5 follows LabelF3 only when Excel is available and ModCustomer.bmMarketing is off;
        ' otherwise it stays hidden.
        If ModFormatExcel.bmTheyHaveExcel Then
            LabelF5.Visible = LabelF3.Visible
            If ModCustomer.bmMarketing Then
                LabelF5.Visible = False
            End If
        Else
            LabelF5.Visible = False
        End If
    End Sub

    Private Sub psubCreatePurchaserHeaders_click(sender As Object, e As EventArgs)
        psubCreateHeaders(True)
    End Sub
    Private Sub psubCreateIssuerHeaders_click(sender As Object, e As EventArgs)
        psubCreateHeaders(False)
    End Sub
    ''' <summary>
    ''' The choice is saved through psubSaveInputData right away, so it applies to the next import.
    ''' </summary>
    Private Sub psubAppendRowNumberTrue_click(sender As Object, e As EventArgs)
        bAppendRowNumber = True
        psubSaveInputData()
        qsubOK(moddata.smFeed & "The spreadsheet row number will be appended to each column A description during import.", _
                "Row numbers will be appended")
    End Sub
    Private Sub psubAppendRowNumberFalse_click(sender As Object, e As EventArgs)
        bAppendRowNumber = False
        psubSaveInputData()
        qsubOK(moddata.smFeed & "The spreadsheet row number will not be appended to each column A description during import.", _
                "Row numbers will not be appended")
    End Sub
    Private Sub psubCreateHeaders(ByVal bPurchaser As Boolean)
        Dim alHeader As New ArrayList
        Dim sPath As String = ""
        If bPurchaser Then
            sPath = moddata.ModdataFunGetOurFolderPathAndFileName("Header-Purchase.txt")
        Else
            sPath = moddata.ModdataFunGetOurFolderPathAndFileName("Header-Issue.txt")
        End If
        alHeader = moddata.modDataFunReadAnyFileNew(sPath, "Header row")
        ' Fewer than two lines means no header row plus sample bond, so nothing is copied and the
        ' path is shown instead.
        If alHeader.Count < 2 Then
            qsubOK(moddata.smFeed & "Unable to find/read header file: " & moddata.smFeed & sPath, _
                    "Header row problem")
            Exit Sub
        End If
        ' The whole file, header row first, goes to the Clipboard as rows; the message then
        ' explains how to paste it back with F6.
        moddata.ModForm.qfunCopyAnArrayToClipboard(alHeader)
        Dim s As String = moddata.smFeed
        s += "The system has copied spreadsheet Row 1 and a few sample bonds to the Clipboard." & moddata.smFeed
        s += moddata.smFeed
        s += "These rows can be pasted to Row 1, Column A of a clean spreadsheet." & moddata.smFeed
        s += "After pasting to a spreadsheet, you can:" & moddata.smFeed
        s += "     Add/insert more bonds" & moddata.smFeed
        s += "     Edit bonds" & moddata.smFeed
        s += "     Delete bonds (but always retain row 1, the Header row)" & moddata.smFeed
        s += "     Save the spreadsheet using your file name" & moddata.smFeed
        s += "     Copy spreadsheet bonds and paste to this software import screen:" & moddata.smFeed
        s += "          Highlight entire sheet, then copy or" & moddata.smFeed
        s += "          Select all rows and columns, then copy" & moddata.smFeed
        s += "     After copying spreadsheet bonds, click ""Paste  F6"" on this screen." & moddata.smFeed
        s += moddata.smFeed
        s += "If you want to paste rows to this screen right now, click ""Paste  F6""." & moddata.smFeed
        s += moddata.smFeed
        qfunMsgBox(s & qfunPadForBiggerMsgBox(300), "Copied for pasting elsewhere", "O", "O", "")
    End Sub
End Class
