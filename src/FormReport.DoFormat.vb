Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FormReport
	Inherits MasterForm
	
	'***************************************************************
	'this subroutine populates the ArrayList, salLines, with strings
	'in the proper order for use in the salPage ArrayList.
	'the salPage ArrayList will be used to build reports' pages
	'**************************************************************
	
	Private Sub psubDoFormat(ByVal idoFormat As Integer)
		' In short-file mode any format name longer than five characters that starts with UWSYS is
		' redirected to UWEXC2; the plain five-character "UWSYS" is left alone because of the
		' length test.
		If ModCustomer.bShortFile And Len(sReportFormat) > 5 Then
			If sReportFormat.Substring(0, 5) = "UWSYS" Then
				sReportFormat = "UWEXC2"
			End If
		End If
		
		iSection = idoFormat
		salLines = New ArrayList
		
		iUsed = 0
		' Section 3 totals are added before the format routine runs, so that routine sees them.
		If iSection = 3 Then
			Call psubAddTotals()
		End If
		
		Select Case sReportFormat
			Case "TBPPQ"
				If bFXQMySubtotalsUseFXQDisp Then
					'this copies a total code then changes the first T to a D and prints just that disp
					Call psubTBDIS(iSection)
				Else
					Call psubTBPPQ(iSection)
				End If
			Case "TBPPQOLD"
				Call psubTBPPQOLD(iSection)
			Case "TBFXQ"
				Call psubTBPPQ(iSection)
			Case "JVSYS"
				Call psubJVSYS(iSection)
			Case "TBTAG"
				Call psubTBTAG(iSection)
			Case "TBDIS"
				Call psubTBDIS(iSection)
			Case "UWSYS"
				If moddata.bmUpload = True Then Call psubUWSYS(iSection)
			Case "UW028"
				Call psubUW028(iSection)
			Case "UW031"
				Call psubUW031(iSection)
			Case "UW035"
				Call psubUW035(iSection)
			' The client upload layouts below have no layout of their own in the program: they
			' write the system upload layout.
			Case "UW037"
				Call psubUWSYS(iSection)
			Case "UW039"
				Call psubUWSYS(iSection)
			Case "UW040"
				Call psubUWSYS(iSection)
			Case "UWSIL"
				Call psubUWSYS(iSection)
			Case "UWEXC", "UWEXC2"
				If moddata.bmUpload = True Then Call psubUWEXC(iSection)
			Case "UWITI"
				Call psubUWSYS(iSection)
			Case "UWMETABROW01"
				Call psubUWSYS(iSection)
			Case "EWSYS", "EW6DD"
				Call psubEWSYS(iSection)
			Case "EWMETABROW01"
				Call psubEWMETABROW01(iSection)
			Case "TBFUT"
				Call psubTBFUT(iSection)
			Case Else
				' Only section 10 reports an unknown format; other sections with an unknown format
				' just add no lines.
				If iSection = 10 Then
					Dim sMsg As String
					sMsg = smFeed
					sMsg = sMsg & "Processing Error:" & smFeed
					sMsg = sMsg & "The requested print work option failed to execute." & smFeed
					sMsg = sMsg & smFeed
					sMsg = sMsg & "Reason:  psubDoFormat could not find: " & sReportFormat
					Call qsubQuickError("", sMsg, "")
				End If
		End Select
		
		' The line count of section 1 becomes the number of title lines.
		If iSection = 1 Then imTitleLines = salLines.Count
		
		Dim bStep5 As Boolean
		Dim sTBJV As String
		'this step checks for TB or JV reports and saves their line counts
		'so that they can be adjusted to fit a report that uses one column
		'for 2 or more entities
		bStep5 = False
		sTBJV = ""
		' A name must be longer than two characters, so a bare "TB" or "JV" does not count as a TB
		' or JV report.
		If VB.Len(sReportFormat) > 2 Then
			sTBJV = UCase(sReportFormat.Substring(0, 2))
			If sTBJV = "TB" Or sTBJV = "JV" Then bStep5 = True
		End If
		
		Dim NtoLoop As Integer
		'not all sections have to start on a new line, only when a
		'format makes it so
		If sDo(iSection) <> "0" Then
			If salLines.Count > 0 Then
				For NtoLoop = 0 To salLines.Count - 1
					salPage.Add(salLines.Item(NtoLoop))
				Next NtoLoop
				salLines = New ArrayList
				If bStep5 Then
					If iSection > 3 And iSection < 10 Then
						If UCase(sDo(iSection)) <> "T" Then
							' The pixel marker is skipped for multiple export records in section 4
							' with subtotal 23, and for matrix output with subtotal 30.
							If Not (bCreateMultipleExportRecords And iSection = 4 And iSubs(1) = 23) Then
								If Not (bIsOutputMatrix And iSubs(iSubTotal) = 30) Then
									If sTBJV = "TB" Then
										salPage.Add("<STPIXELS>")
									End If
								End If
							End If
						End If
					ElseIf iSection = 3 Then
						Dim iROffset As Integer
						iROffset = 0
						' Only codes "1" to "3" add that many blank lines; any other code adds
						' none.
						Select Case sDo(iSection)
							Case "1"
								iROffset = 1
							Case "2"
								iROffset = 2
							Case "3"
								iROffset = 3
						End Select
						If iROffset > 0 Then
							For NtoLoop = 1 To iROffset
								salPage.Add(" ")
							Next NtoLoop
						End If
					End If
				End If
			End If
		End If
		
		'this section is to see if the total is only printed on one line
		'or in totals columns. if only on one line a check will be done
		'for a total defined as Line Feed - do the numbers print on a new
		'line or do the numbers trail the label
		'if they print in columnar fashion then no special logic is needed
		'because the totals line is always on a new line
		If bStep5 Then
			If sDo(iSection) = "T" Or sDo(iSection) = "M" Then
				If bmReportDetail Or sDo(iSection) = "M" Then
					salPage.Add("<Top>")
				Else
					salPage.Add(" ")
				End If
			End If
		End If
		
		Dim dTotLines As Double
		dTotLines = daTotals(iSection, 1)
		Dim dSpLines As Double
		Dim dDtLines As Double
		dSpLines = daTotals(4, 1)
		dDtLines = daTotals(5, 1)
		
		'set the counter that keeps track of the current
		'section line to 0 because we are starting a new section
		'and no lines have yet been sent to the buffer
		iaIDCount(iSection) = 0
		
		Dim NtoUbound As Integer
		' Clearing starts at column 1, so column 0 of the section's totals is kept.
		For NtoUbound = 1 To UBound(daTotals, 2)
			daTotals(iSection, NtoUbound) = 0
		Next NtoUbound
		
		' Unit totals are cleared only when more PPQ methods are in use.
		If bmMorePPQMethodsAreInUse Then 'unit totals
			For NtoUbound = 1 To UBound(dUnitTotals, 2)
				dUnitTotals(iSection, NtoUbound) = 0
			Next NtoUbound
		End If
	End Sub
End Class
