' Sets up the form's input state and the ListView column headers for a chosen calculation date.
' psubRefreshInput loads saved presets from the presets file when it exists and otherwise sets a
' default record value. psubSetLV1ColumnNames takes the date from DP1, labels the date-dependent
' columns, and stores month-end and month-start strings in amCF. It then derives sLTEndDate and
' sLTBegDate from them and clears the list rows.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class FormVALREREL17
    Inherits MasterForm
    Dim sLTEndDate As String
    Dim sLTBegDate As String
    Dim iCalcCounter As Integer
    Dim sCalcDate As String
    Dim bIAmLoaded As Boolean

    Dim mMenuRefresh As New MenuItem("Assigned")

    Friend WithEvents ListView1 As System.Windows.Forms.ListView

    Private Sub psubRefreshInput()
        ' The menu item is enabled only if both the read and the unpack succeed; any exception is
        ' swallowed and leaves it disabled.
        mMenuRefresh.Enabled = False
        If System.IO.File.Exists(ModDocVALREREL.smVALRERELPresets) Then
            Try
                modUnpack(modDataFunReadAnyFile(smVALRERELPresets, "Input Data")(0))
                mMenuRefresh.Enabled = True
            Catch

            End Try
        Else
            samRecord(2) = "1"
        End If
        TboxCopyRow.Text = "1"
    End Sub

    Private Sub psubSetLV1ColumnNames()
        Dim datBegOfMonth As Date
        Dim sBegOfMonth As String
        Dim sEndOfMonth As String
        Dim dNumDays As Double
        Try
            sCalcDate = ChangeToMDY(DP1.Value.ToShortDateString)
        Catch
            ' Falls back to smDate when the picker value cannot be converted.
            sCalcDate = smDate
        End Try


        bFASBZERORATEOKAY = False

        With ListView1
            .Columns(3).Text = "Term"
            .Columns(4).Text = modfunGetAlphaMonthTickYear(sCalcDate)

            .Columns(15).Text = "LTtoSD " & ListView1.Columns(4).Text

            .Columns(6).Text = ListView1.Columns(4).Text & " Cancel"
            .Columns(17).Text = ListView1.Columns(4).Text & " LTCancel"

            Select Case ModDocVALREREL.smUSCchoice
                Case "16"

                    .Columns(3).Text = "CalcTO"
                    .Columns(3).Width = 80
                Case Else
                    .Columns(3).Text = "Term"
            End Select


        End With


        iCalcCounter = 0

        ' Resized to fifteen slots, but only slots 1 and 2 are filled here.
        ReDim amCF(14)
        datBegOfMonth = DP1.Value.Date
        dNumDays = Date.DaysInMonth(datBegOfMonth.Year, datBegOfMonth.Month)
        ' Relies on sCalcDate being MM/DD/YYYY: characters 0–1 are the month and 6–9 the year. For
        ' example, a February in a leap year gets day 29.
        sEndOfMonth = sCalcDate.Substring(0, 2) & "/" & Format(dNumDays, "00") & "/" & sCalcDate.Substring(6, 4)
        sBegOfMonth = sCalcDate.Substring(0, 2) & "/" & "01/" & sCalcDate.Substring(6, 4)


        amCF(1) = sEndOfMonth
        amCF(2) = sBegOfMonth


        sLTEndDate = ChangeDateToMDY(modAddTime(modGetDate(amCF(1), True), 12, 1))
        sLTBegDate = ChangeDateToMDY(modAddTime(modGetDate(amCF(2), True), 12, 1))

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)

        'set to Myn, blt codes
        ListView1.Columns(9).Text = "My CodeE"
        ListView1.Columns(10).Text = "My CodeF"
        ListView1.Columns(11).Text = "My CodeG"
        ListView1.Columns(12).Text = "My CodeH"

        ' Report widths are read only while bIAmLoaded is false.
        If Not bIAmLoaded Then
            imRVWidthReportNumber = 1
            modLVsubgetReportWidths(ListView1)
        End If

    End Sub


End Class
