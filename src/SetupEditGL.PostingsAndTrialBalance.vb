Option Strict Off
Option Explicit On

''' <summary>
''' GLQ Record Listing: the Record Listing screen (SetupEditListing) for general-ledger accounts, whose
''' Field Editing screen is FieldsGL (fields, one posting and its offset, posting history).
''' </summary>
Partial Public Class SetupEditGL

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

	Private Sub LabelTrialBalance_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LabelTrialBalance.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then
			' The trial balance runs only with no pending change count and no visible save label.
			' Otherwise the user is told to update the Master File first.
			If iaChangeTotals(0) = 0 And (LabelSaveStay.Visible = False) Then
				psubRunTrialBalance()
			Else
				qsubOK("The Master File needs to be updated with current changes before the Trial Balance can be run." & smFeed, "Please Update Master File first")
			End If
		End If
	End Sub

    ''' <summary>
    ''' FieldsGL, which accepts an offset only when it is one of the listed account numbers.
    ''' </summary>
    Friend Overrides Function pfunFieldsScreen() As Form
        alFASBUSCPar2PaydownNumbers = New ArrayList
        For i As Integer = 1 To ListView1.Items.Count - 1
            alFASBUSCPar2PaydownNumbers.Add(Trim(ListView1.Items(i).SubItems(1).Text))
        Next
        smLSBOFieldChangeBySystem = ""
        Return New FieldsGL
    End Function

    ''' <summary>
    ''' Opens FieldsGL on samRecord, then posts the offset it left to the offset account.
    ''' </summary>
    Friend Overrides Sub psubGoToFields(ByVal iIndex As Integer)
        MyBase.psubGoToFields(iIndex)
        alFASBUSCPar2PaydownNumbers = New ArrayList
        psubPostOffset()
    End Sub

    ''' <summary>
    ''' Posts the offsetting posting FieldsGL left in smLSBOFieldChangeBySystem to its offset
    ''' account: the line goes to that account's history file, the amount to its balance (field 4)
    ''' and today to its Date Last Active (field 8), and the account is flagged Edited. The record
    ''' being edited (samRecord) is left as FieldsGL returned it.
    ''' </summary>
    Private Sub psubPostOffset()
        Dim sLine As String = smLSBOFieldChangeBySystem
        smLSBOFieldChangeBySystem = ""
        If Trim(sLine) = "" Then Exit Sub
        Dim s() As String = Split(sLine, cmChar, -1, CompareMethod.Text)
        Dim sEdited As String = modPack()
        For i As Integer = 1 To almRecords.Count - 1
            modUnpack(CStr(almRecords(i)))
            If Trim(samRecord(30)) = Trim(s(0)) Then
                psubmodGLSaveOneHistory(samRecord(30), sLine)
                samRecord(4) = Format(CDbl(s(2)) + CDbl(samRecord(4)), "#,##0.00")
                samRecord(8) = smDate
                almRecords(i) = modPack()
                If Trim(alActions(i)) = "" Then
                    alActions(i) = "Edited"
                    psubLabelCount(2, 1)
                End If
                Dim item As ListViewItem = pfunRowItem(i)
                For j As Integer = 0 To item.SubItems.Count - 1
                    ListView1.Items(i).SubItems(j).Text = item.SubItems(j).Text
                Next
                Exit For
            End If
        Next
        modUnpack(sEdited)
    End Sub

    Private Sub psubRunTrialBalance()
        ' Report 1 is the Trial Balance; the general ledger's reports run on FormReportGL.
        imReportNumber = 1
        qfunOpenAForm(Me, "REPORTSGL")
        psubFocus()
    End Sub

#Region "Postings"

    ''' <summary>
    ''' F3 Postings: the posting history of the selected account (its GLHID history file), with
    ''' monthly debits, credits, net and balance, on the report view.
    ''' </summary>
    Private Sub psubF3()
        If iRow < 1 Or iRow >= ListView1.Items.Count Then
            qsubOK("Please select/click an account to view its postings.", "Postings")
            Exit Sub
        End If
        modUnpack(CStr(almRecords(iRow)))
        Try
            qsubDoing(True, "Reading posting histories ")
            psubmodGLDisplayHistory(samRecord(30))
            qsubDoing(False, " ")
            imRVWidthReportNumber = 24
            qfunOpenAForm(Me, "REPORTVIEW")
            imRVWidthReportNumber = 0
        Catch ex As Exception
            Dim errmsg As String = "System error: Could not prepare a Posting History." & smFeed & smFeed
            errmsg = errmsg & Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qfunMsgBox(errmsg & qfunPadForBiggerMsgBox(300), "Errors", "O", "O", "1")
        End Try
        qsubDoing(False, " ")
        smFormReportViewSortStuff = ""
        bmCancelPBar = False
        salPage = New ArrayList
        MLV = New ArrayList
        MLVText = ""
        MLVColumns = New ArrayList
        psubFocus()
    End Sub

    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            psubF3()
        End If
    End Sub

#End Region

End Class
