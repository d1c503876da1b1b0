Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Partial Public Class FormReport
	Inherits MasterForm

	Private Sub psubFillIDColumnData()
		'several rows have their own ID information.
		'This routine fills up all of this with the data found for the member
		
		sIDColumn(1) = samRecord(1) 'member number
		
		Dim sHoh() As String
		sHoh = Split(samRecord(2), "\", -1, CompareMethod.Text) 'head of house name split
		If bAddMoreTBStuff Then
			sIDColumn(2) = sHoh(0) 'head of house name
		Else
			sIDColumn(2) = samRecord(2) 'head of house name
		End If
		sIDColumn(3) = samRecord(30) 'chapter number
		sIDColumn(4) = ShowAnyDate(samRecord(3)) 'DOB
		sIDColumn(5) = ShowAnyDate(samRecord(12)) 'Book Joined Date
		
		sIDColumn(6) = modGetSam6() 'File Number
		
		'failure reasons and dates
		sIDColumn(7) = ""
		' Cleared first, with 7, so a record without these never shows the previous member's
		' values.
		sIDColumn(8) = ""
		sIDColumn(9) = ""
		
		If Trim(samRecord(18)) <> "" Then 'failure or death date exists
			sIDColumn(7) = ShowAnyDate(samRecord(18)) 'First date 'failure or death
			
			'the decimal compare tests if this is zeros
			'if they are, minors dont really have failure dates. The parent does!
			If CDec(samRecord(19)) <> 0 Then
				sIDColumn(8) = samRecord(19) 'loan number
				sIDColumn(9) = samRecord(20) 'loan date
			End If
		End If
		
		'TAKE PRIOR may no longer exist. It's on it's own line in the old client, but not in the new
		If Trim(samRecord(8)) <> "" Then
			sTakePriorColumn = ShowAnyDate(samRecord(8)) 'Take Prior
		Else
			sTakePriorColumn = ""
		End If
		
		sIDColumn(10) = samRecord(7) 'ch1
		
		sIDColumn(11) = samRecord(28) 'cty
		
		If bAddMoreTBStuff Then
			sIDColumn(12) = samRecord(13) 'Street Addr - Line 1
			sIDColumn(13) = samRecord(14)
			sIDColumn(14) = samRecord(15)
			' When this is zero, columns 15 and 16 are left untouched.
			If iaFLen(16) > 0 Then
				sIDColumn(15) = samRecord(16)
				sIDColumn(16) = samRecord(17)
			End If
			sIDColumn(17) = " "
			sIDColumn(18) = " " 'last line is either space or city
			sIDColumn(19) = " " 'this altogether should not exist.. cityholder! we should have only two places to hold a city
			If UBound(sHoh) > 0 Then
				Dim iAStreet As Integer
				iAStreet = UBound(sHoh)
				If iAStreet > 3 Then iAStreet = 3
				' Fills columns 19 down to 17 from split parts 3 to 1, and blank parts keep the
				' space. E.g. "SMITH\12 Elm\\Town" gives 17 "12 Elm" and 19 "Town". Parts past the
				' fourth are dropped.
				For k As Integer = iAStreet To 1 Step -1 'just 3 of these
					If Trim(sHoh(k)) <> "" Then
						'We need first not empty line. This should be near the bottom
						sIDColumn((16 + k)) = sHoh(k) 'Street Addr - Line 2. 
					End If
				Next k
			End If
			
			'add parent name here
			sIDColumn(20) = samRecord(9)
			sIDColumn(21) = samRecord(10) 'mi
			sIDColumn(22) = samRecord(11) 'parent name
		End If
		
	End Sub
	
End Class
