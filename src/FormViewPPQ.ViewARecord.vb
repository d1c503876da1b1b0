Partial Public Class FormViewPPQ

    ''' <summary>
    ''' Shows the record in samRecord on the report view: every field in use with its value, its
    ''' Notes, then its amortization month by month from its begin date until nothing is left to
    ''' go (Month, This period, Accumulated, Balance, Months to go). samRecord is left as found.
    ''' </summary>
    Private Sub qsubViewARecord(ByVal fCalling As Form)
        ' Kept because samRecord is overwritten every month below; the Finally puts it back.
        Dim saHold() As String = CType(moddata.samRecord.Clone, String())
        ' A missing or short amCF is extended to end at index 14, keeping its values.
        If moddata.amCF Is Nothing OrElse UBound(moddata.amCF) < 13 Then ReDim Preserve moddata.amCF(14)
        Dim amCFHold() As String = CType(moddata.amCF.Clone, String())
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
        salPage.Add(samCompanies(0, 4))
        salPage.Add("View a record: ID " & saHold(30) & "   " & saHold(1))
        imTitleLines = 2
        MLVColumns.Add("L12" & LB & "Field" & LB & "L30" & LB & "Value" & LB & "R14" & LB & " " & LB & "R14" & LB & " " & LB & "R10" & LB & " ")
        ' Only fields with a length above zero are listed.
        For i As Integer = 1 To moddata.imMaxFields
            If moddata.iaFLen(i) > 0 Then
                Dim sValue As String = saHold(i)
                If moddata.saFType(i) = "D" Then sValue = ShowAnyDate(sValue)
                salPage.Add(moddata.saFName(i) & ": " & sValue)
                MLV.Add(moddata.saFName(i) & cmChar & sValue & cmChar & "" & cmChar & "" & cmChar & "")
            End If
        Next
        ' Notes appear only when not blank; each [CRLF] marker becomes a space so they stay on one
        ' line.
        If Trim(smmodIDNotesForOneId) <> "" Then
            salPage.Add(" ")
            salPage.Add("Notes: " & smmodIDNotesForOneId.Replace("[CRLF]", " "))
            MLV.Add("Notes" & cmChar & smmodIDNotesForOneId.Replace("[CRLF]", " ") & cmChar & "" & cmChar & "" & cmChar & "")
        End If
        salPage.Add(" ")
        salPage.Add(modAmoType & " schedule")
        MLV.Add("Month" & cmChar & "This period" & cmChar & "Accumulated" & cmChar & "Balance" & cmChar & "To go")
        Try
            Dim sBegin As String = saHold(3)
            ' A non-blank field 18 takes the place of field 3 as the begin date.
            If Trim(saHold(18)) <> "" Then sBegin = saHold(18)
            Dim dBegin As Date = modGetDate(sBegin, True)
            Dim dMonth As Date = DateSerial(dBegin.Year, dBegin.Month, 1)
            Dim bStarted As Boolean = False
            ' The 600-month cap ends the loop even if months to go never reaches zero.
            For iMonth As Integer = 1 To 600
                ' Each month starts from a fresh copy so one month's changes from
                ' qsubCalcOneRecord do not carry over.
                moddata.samRecord = CType(saHold.Clone, String())
                For i As Integer = 23 To 29
                    moddata.samRecord(i) = ""
                Next
                ' Day 0 of the next month is this month's last day, so February in a leap year
                ' ends on the 29th.
                Dim dEnd As Date = DateSerial(dMonth.Year, dMonth.Month + 1, 0)
                moddata.amCF(1) = Format(dEnd, "MM/dd/yyyy")
                moddata.amCF(2) = moddata.amCF(1)
                qsubCalcOneRecord(1)
                ' Leading months with a zero amount leave bStarted False, so their months to go
                ' cannot end the loop early.
                If moddata.amCR(1) <> 0 Then bStarted = True
                Dim sLine As String = Format(dMonth, "MM/yyyy") & cmChar & Format(moddata.amCR(1), "#,##0.00") & cmChar & Format(moddata.amCR(2), "#,##0.00") & cmChar & Format(moddata.amCR(3), "#,##0.00") & cmChar & Format(moddata.amCR(5), "#0")
                MLV.Add(sLine)
                salPage.Add(sLine.Replace(cmChar, "   "))
                ' The row where months to go reaches zero is already added before the loop stops.
                If bStarted And moddata.amCR(5) <= 0 Then Exit For
                dMonth = dMonth.AddMonths(1)
            Next
        Catch ex As Exception
            ' Rows built so far stay; the message goes only to the page.
            salPage.Add("The schedule could not be calculated: " & ex.Message)
        Finally
            moddata.samRecord = saHold
            moddata.amCF = amCFHold
        End Try
        qfunOpenAForm(fCalling, "REPORTVIEW")
        salPage = New ArrayList
        MLVColumns = New ArrayList
        MLV = New ArrayList
    End Sub

End Class
