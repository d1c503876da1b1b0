' Passes a new list and a fixed file name in the folder from moddata.modfunGetOurFolder to
' moddata.modDatasubSaveAnyFileNew, then returns that same list object.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Module ModFASB91ModifyLoans
	
	''' <summary>
	''' Joined directly to the modfunGetOurFolder result, so that result must end in a path
	''' separator.
	''' </summary>
	Dim sModifiedOutputDiskFile As String = "ModifiedDiskFile.txt"
	
	Friend Function modfunFASB91ModifyLoans(ByVal alin As ArrayList) As ArrayList
		
		Dim alModifiedFile As New ArrayList
		
		Dim ErrDescription As String
		
		ErrDescription = ""
		
		Try
			'******************
			'SAVE IT IN ARRAYLIST AND LATER IN A DISK IF NEEDED
			moddata.modDatasubSaveAnyFileNew(moddata.modfunGetOurFolder & sModifiedOutputDiskFile, "Converted file", alModifiedFile, True)
			'******************
		Catch ex As Exception 
			' The exception is shown here and not rethrown, so the caller still receives the list.
			MsgBox("Error during conversion" & moddata.smFeed & ErrDescription & moddata.smFeed & ex.ToString, MsgBoxStyle.Information)
			ErrDescription = ""
		End Try
		If ErrDescription <> "" Then
			MsgBox("Error during conversion" & moddata.smFeed & ErrDescription & moddata.smFeed, MsgBoxStyle.Information)
		End If
		
		' Returned even after an error, so callers cannot tell failure from success.
		modfunFASB91ModifyLoans = alModifiedFile
		
	End Function
	
End Module
