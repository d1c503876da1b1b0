' Lays out the form's panels, key-hint labels and list views on every resize, branching on
' qfunWin7, bmWalkingThruFields and bmMarketing. The RTB7 and RTB6 handlers work as a cycle:
' entering shows help in RTB1, typing sets the change flags, and leaving recomputes remaining
' units and reruns PsubF5New once per batch of edits. PanelCalculated's visibility enables or
' disables MenuFileCopy, which gates the copy handler. That handler writes LV1 to a temporary file
' and loads the clipboard from it.
Partial Public Class FieldsABC
	Inherits MasterForm

#Region " Windows Form Designer generated code "

#End Region

	Private Sub Fields_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		' do not remove the try catch.  just do not.  it errors and needs to be ignored.
		Dim I As Integer = ModColor.modColorfunHowWideAmI(Me)
		Try
			' The width is 798 plus I. The control whose name is PanelScreens' name plus "PB"
			' (matched ignoring case) gets the same width, and only the first match is changed.
			PanelScreens.Width = 798 + I
			For Each FoundControl As System.Windows.Forms.Control In Me.Controls
				If UCase(FoundControl.Name) = UCase(PanelScreens.Name) & "PB" Then
					FoundControl.Width = PanelScreens.Width
					Exit For
				End If
			Next

			If qfunWin7() Then
				LabelF4.Width = 200
				LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
				LabelF4.BringToFront()
			Else
				LabelF4.Width = LabelF5.Width
				LabelF8.Width = 120
				LabelF7.Width = 120
				LabelEsc.Width = 120
				' F4 sits 2 pixels right of F8. Because LblDisposal is hidden, the disposal fields
				' move up to the top.
				LabelF4.Left = LabelF8.Left + LabelF8.Width + 2

				LblDisposal.Visible = False
				lblDisposed.Top = 2
				tboxDisposed.Top = 2
				lblDisposedAmount.Top = tboxDisposed.Top + tboxDisposed.Height + 4
				tboxDisposedAmount.Top = lblDisposedAmount.Top
			End If

			' F6 and Esc take F2's row. Esc is then moved beside F4, to its left on Win7 and to
			' its right otherwise.
			If bmWalkingThruFields = True Then
				LabelF6.Width = LabelF4.Width
				LabelF6.Left = LabelF4.Left
				LabelF6.Top = LabelF2.Top

				LabelEsc.Top = LabelF6.Top
				LabelEsc.Left = LabelF6.Left
				If qfunWin7() Then
					LabelEsc.Left = LabelF4.Left - (LabelEsc.Width + 10)
				Else
					LabelEsc.Left = LabelF4.Left + LabelF4.Width + 2
				End If
			Else

				' Otherwise Esc takes F4's position and width on F2's row.
				LabelEsc.Top = LabelF2.Top
				LabelEsc.Left = LabelF4.Left
				LabelEsc.Width = LabelF4.Width
			End If
			If bmMarketing = True Then
				' The marketing shift runs after all positioning. LabelTips is placed from Esc's
				' final Left.
				LabelF4.Left += 15
				LabelEsc.Left += 15
			End If
			If LabelTips.Visible = True Then
				LabelTips.Left = LabelEsc.Left - (LabelTips.Width - 4)
			End If
			PanelCalculated.Width = 266 + I
			If qfunWin7() Then
				PanelCalculated.Width = Me.Width - (PanelGroup.Left + PanelGroup.Width + 20)
				PanelCalculated.Height = 288
			End If

			RTB1.Width = PanelCalculated.Width - 2
			' RTB1 reaches the form's bottom, less the caption height, menu height and 10 pixels.
			RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)

			LV1.Width = PanelCalculated.Width
			LV2.Width = PanelCalculated.Width

			If LV1.Visible = True Then psubListViewAddHorizontalBar(LV1, LBar2)
			If LV2.Visible = True Then psubListViewAddHorizontalBar(LV2, LBar3)
		Catch
		End Try
	End Sub

	Private Sub LabelF4_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelF4.VisibleChanged
		If bmWalkingThruFields = True Then

			' F6 follows F4's visibility only while walking through fields.
			LabelF6.Visible = LabelF4.Visible
		End If
	End Sub

	Private Sub RTB7_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB7.Leave, RTB6.Leave

		psubUpdateRemainingUnits()
		' While bUnitsError is true the since-last-time flag stays set, so a later leave retries
		' PsubF5New.
		If bUnitsError = False Then
			If bUnitsWereChangedSinceLastTime = True Then
				PsubF5New()
				bUnitsWereChangedSinceLastTime = False
			End If
		End If
		psubSetLabelF7()
		psubFieldHelp(imCurrent)

	End Sub

	Private Sub RTB7_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB7.Enter, RTB6.Enter

		LabelF7.Visible = False
		Dim sDoc As String = ""
		' The caution appears only when a calc date exists. The year is taken from characters 7–10
		' of samRecord(23).
		If Trim$(tboxCalcDate.Text) <> "" Then
			sDoc = cmRed & cmBold & "Caution:" & smFeed
			sDoc = sDoc & "Changing Monthly Units through most recent Monthly Posting date of " & modFunGetAlphaFullMonth(samRecord(23)) & ", " & samRecord(23).Substring(6, 4) & " will affect prior " & modAmoType & " and " & saFName(26) & smFeed
			sDoc = sDoc & smFeed
		End If
		sDoc = sDoc & PfunModDoc("F46")
		psubModDocCreateRichTextBox(RTB1, True, sDoc)

	End Sub
	Private Sub RTB7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB7.TextChanged
		If bAmILoaded = True Then
			bmChanged = True
			bUnitsWereChanged = True
			bUnitsWereChangedSinceLastTime = True
			' In view mode (imWhat = 3) with F6 showing, typing switches the record to edit.
			If imWhat = 3 Then						 ' change from view mode
				If LabelF6.Visible = True Then
					psubChangingFromDeleteARecordToEdit()
				End If
			End If
		End If
	End Sub

	Private Sub RTB7_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB7.VisibleChanged
		RTB6.Visible = RTB7.Visible
		LblRTB7RemainingUnits.Visible = RTB7.Visible
	End Sub

	Private Sub CopyAmoSchedule_click(ByVal sender As Object, ByVal e As System.EventArgs)
		If MenuFileCopy.Enabled = True Then
			' Any failure while copying is reported to the user instead of the confirmation.
			Try
				Dim AryOne As New ArrayList
				' Copies all LV1 columns, from 0 to Count - 1.
				AryOne = modfunListViewCopyRange(LV1, 0, LV1.Columns.Count - 1, True)

				Dim sCopyFile As String = msTempFile
				modDatasubSaveAnyFileNew(sCopyFile, "ReportView", AryOne, True)
				qsubSetDataObjectFromAFile(sCopyFile)

				Dim sMsg As String = ""
				sMsg = "The " & modAmoType & " schedule has been copied to the Clipboard and is available for pasting elsewhere." & smFeed
				sMsg = sMsg & smFeed
				sMsg = sMsg & modDocfunHowToPaste()
				sMsg = sMsg & smFeed
				qsubOK(sMsg, "Copy complete")
			Catch ex As Exception
				qsubOK("The " & modAmoType & " schedule could not be copied to the Clipboard." & smFeed & smFeed & ex.Message, "Copy failed")
			End Try
		End If
	End Sub

	Private Sub PanelCalculated_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCalculated.VisibleChanged
		If PanelCalculated.Visible = False Then
			MenuFileCopy.Enabled = True
		Else
			MenuFileCopy.Enabled = False

		End If
	End Sub


End Class
