' Builds the help text for the History topics (H01, H02, H20, H21) as one string. Text lines are
' joined with moddata.smFeed, and moddata markers set bold, 12-point font and links. PfunModDocH
' chooses the topic in a Select Case and adds fixed paragraphs plus a few run-time values: a field
' name, the year of moddata.smDate and a sample history path. The shared counter imDocLoop decides
' whether the HH header goes first; it is prepended only when the counter equals 1 on entry, and
' the counter rises on every call. H01 and H20 call PfunModDoc to embed another topic, so one
' request can return a chain of topics in a single string.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Partial Module ModDocumentation
	''' <summary>
	''' Returns the formatted text for the topic code in sNumber, or a fixed not-found message when
	''' nothing was built.
	''' </summary>
	Friend Function PfunModDocH(ByVal sNumber As String) As String
		Dim sDoc As String
		sDoc = ""
		' The header is added only on the call that finds the counter at 1. With imDocLoop = 1 the
		' result starts with HH and a feed and the counter becomes 2. Any later call skips the
		' header until some other code sets the counter back to 1.
		If imDocLoop = 1 Then
			sDoc = HH ' h00 - Header n/t
			sDoc = sDoc & moddata.smFeed
		End If
		' The counter rises before the topic is built. Any nested call made inside the Select,
		' such as the PfunModDoc calls below, therefore sees a value above 1 and cannot prepend a
		' second header in the middle of the text.
		imDocLoop = imDocLoop + 1

		' There is no Case Else, so an unrecognised code adds no topic text and falls through to
		' the check at the end of the function.
		Select Case sNumber

			Case "H01"
				sDoc = sDoc & moddata.cmBold & moddata.cmFont12 & "History Overview" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				' The sentence about History being a Software Option is included only when
				' bShortFile is set. Otherwise the topic starts directly with the Monthly Posting
				' explanation.
				If bShortFile Then
					sDoc = sDoc & "In order for Histories to function, History must be selected as a Software Option." & moddata.smFeed
					sDoc = sDoc & moddata.smFeed
				End If
				sDoc = sDoc & "Monthly Posting is not a 'closeout' procedure required by some software systems to 'lock' a month before beginning the next." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				' The wording comes from entry 24 of moddata.saFName, so changing that array entry
				' changes this sentence.
				sDoc = sDoc & "Rather, in this system, Monthly Posting signifies that general ledger accounts are to be be updated with " & moddata.saFName(24) & "." & moddata.smFeed
				sDoc = sDoc & "    (if an error is detected after Monthly Posting, merely correct the error and rerun Monthly Posting - as often as required)" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "Monthly Posting can occur in the middle, at the end of or even after a calendar month has ended." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "For historical purposes, and because records in the Master File might afterward change within the same calendar month, Monthly Posting can create a copy of the Master File, thus preserving the underlying support of general ledger updates for future reference." & moddata.smFeed
				sDoc = sDoc & "     Note: A future dated Monthly Posting will not create a History file (it is assumed the date was in error)." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				' A link is written as cmSplit and cmLink followed by the code R40 joined directly
				' to its caption. The same pattern is used for the R40 and R41 links in H21, so
				' the code and caption must stay together with no separator.
				sDoc = sDoc & "History files allow prior Monthly Posting reports to be re-created for whatever reason, such as an end-of-year audit request.  For more on this, see " & moddata.cmSplit & moddata.cmLink & "R40Audit Report." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "In effect, printed reports need not be retained.  Any report can be re-created or initally run as of a prior date if Monthly Posting was performed for the month desired." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "If you have the History Module then, after selecting a non Monthly Posting report, from the Report Options screen:" & moddata.smFeed
				sDoc = sDoc & "     Select a prior Calculate From month/year." & moddata.smFeed
				sDoc = sDoc & "     If a History file exists, a message will appear:" & moddata.smFeed
				sDoc = sDoc & "         Use records in the History File or" & moddata.smFeed
				sDoc = sDoc & "         Use record in the current Master File" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "Histories are stored within subfolders labeled:" & moddata.smFeed
				' Substring(6, 4) takes characters 6 to 9 of smDate. For "03/15/2024" this gives
				' "2024", which makes the example "EOM2024File1". A smDate shorter than 10
				' characters makes Substring throw ArgumentOutOfRangeException, so the date must
				' keep that fixed-width layout.
				sDoc = sDoc & "     EOMYYYYCompanyFileNumber (e.g., EOM" & moddata.smDate.Substring(6, 4) & "File1)." & moddata.smFeed
				sDoc = sDoc & "     Each subfolder contains Monthly History files - one for each Master File per month." & moddata.smFeed
				sDoc = sDoc & "     A History path\..\folder\file name might be:" & moddata.smFeed
				' The sample path is not fixed text. It is whatever modDataFunFullHistoryFilePath
				' returns for "H" and the current smDate, so the help always shows a path built
				' from the running date.
				sDoc = sDoc & "        " & modDataFunFullHistoryFilePath("H", moddata.smDate) & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "If you have our Allocation Module ..." & moddata.smFeed
				' The text of topic A02 is appended to H01. The counter has already been raised,
				' so the embedded topic arrives without another header.
				sDoc = sDoc & PfunModDoc("A02")
				sDoc = sDoc & moddata.smFeed
			Case "H02"
				' New in 1202, History report activates program-generated dialog-style warning
				sDoc = sDoc & moddata.cmBold & moddata.cmFont12 & "Overwrite Existing History File?" & moddata.smFeed
				sDoc = sDoc & SR()
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "Monthly Posting:" & moddata.smFeed
				' sdoc here is the same variable as sDoc, because Visual Basic names are not
				' case-sensitive. The value of modAmoType is inserted between "Calculate" and
				' "month".
				sdoc = sdoc & "     If a History file already exists for the Calculate " & modAmoType & " month, you will be asked if you want to overwrite the existing History file." & smfeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "If in doubt regarding choices:" & moddata.smFeed
				sDoc = sDoc & moddata.cmBold & "     Replace Existing?" & moddata.smFeed
				sDoc = sDoc & moddata.cmBold & "     No, do not replace" & moddata.smFeed
				sDoc = sDoc & "           ask yourself the following two questions:" & moddata.smFeed
				sDoc = sDoc & "           Is the Report Options Calculation date definitely the correct Month and Year?" & moddata.smFeed
				sDoc = sDoc & "           Is this Monthly Posting being run in order to update (post to) the general ledger and/or put this system in balance with the general ledger?" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "     Replace Existing: Select this option if the answer to both questions is 'Yes'." & moddata.smFeed
				sDoc = sDoc & "     Do not replace: Select this option if the answer to either or both questions is 'No'." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "For learn more about how the system uses History files for reporting, see: " & moddata.cmSplit & moddata.cmLink & "R40Audit Report." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
			Case "H20"
				sDoc = sDoc & moddata.cmBold & moddata.cmFont12 & "History File exists" & moddata.smFeed
				sDoc = sDoc & SR()
				sDoc = sDoc & moddata.cmBold & "Monthly Posting report:" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed

				sDoc = sDoc & "The system automatically created a History file the first time a Monthly Posting was run for the selected Calculation date." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "Monthly Posting for the same month may be run multiple times.  However, because a History file already exists for the Calculation date:" & moddata.smFeed
				sDoc = sDoc & "    The system does not know whether or not your general ledger was updated after the previous Monthly Posting." & moddata.smFeed
				sDoc = sDoc & "    It could be that you detected and corrected an error prior to updating and, consequently, are now running a new Monthly Posting." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "    But it also could be that the current Monthly Posting Calculation date is incorrect." & moddata.smFeed
				sDoc = sDoc & "        Note: Some clients wait until the 1st or 2nd before doing Monthly Posting for what is then the previous month." & moddata.smFeed
				sDoc = sDoc & "        (when switching between a current and previous calendar month, confusion can easily result)" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				' H20 ends with the complete H02 topic, including the H02 bold heading. Any edit
				' to H02 also changes what H20 shows.
				sDoc = sDoc & PfunModDoc("H02")
			Case "H21"
				sDoc = sDoc & moddata.cmBold & moddata.cmFont12 & "History File exists" & moddata.smFeed
				sDoc = sDoc & SR()
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "     Note:  The Audit Reports use Histories differently, depending upon which report is being run.  For more information, refer to:" & moddata.smFeed
				sDoc = sDoc & "            " & moddata.cmSplit & moddata.cmLink & "R40History Audit Report: Changes" & moddata.smFeed
				sDoc = sDoc & "            " & moddata.cmSplit & moddata.cmLink & "R41History Audit Report: Postings" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & moddata.cmBold & "Non-Monthly Posting report:" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed

				sDoc = sDoc & "A Monthly Posting History file exists for the Calculate From date." & moddata.smFeed
				sDoc = sDoc & "After it was created, records may have been added to, edited or deleted from the current Master File.  Therefore, the system is uncertain as to which set of records you want to use:" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & moddata.cmBold & "    1) Use Master" & moddata.smFeed
				sDoc = sDoc & "     Uses records in the current Master File." & moddata.smFeed
				sDoc = sDoc & "       The Master File is typically used prior to Monthly Posting (in which case this dialog will not even appear)" & moddata.smFeed
				sDoc = sDoc & "          Some clients do Monthly Posting on the 15th, then add new records during the same month." & moddata.smFeed
				sDoc = sDoc & "          Hence, when running a report afterward during the same month, the system needs to know 'which' records are being requested:" & moddata.smFeed
				sDoc = sDoc & "            The Master File to display current records?  Or History records supporting the Monthly Posting report and general ledger updating?" & moddata.smFeed
				sDoc = sDoc & "            (if no changes have occurred to the Master File subsequent to Monthly Posting, use either.  Both files are identical.)" & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & moddata.cmBold & "    2) Use History" & moddata.smFeed
				sDoc = sDoc & "     Records and field values will be as of a previous date." & moddata.smFeed
				sDoc = sDoc & "       Use a History file to go back in time, to create a report comprised of records as they existed as of a previous Monthly Posting." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "Regardless of which file is used, Date and Field Filters are still available, as is Calculate Through date." & moddata.smFeed
				sDoc = sDoc & "     Example:" & moddata.smFeed
				sDoc = sDoc & "        You might want to use records in a History file from three months ago (to do so, set the Calculate 'From' date accordingly)" & moddata.smFeed
				sDoc = sDoc & "        but, within that file, you may want to 'Only Include' records that have a specific general ledger account." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
				sDoc = sDoc & "Note: If the 'Monthly Posting History file' box does not appear after setting the Calculate 'From' date to a desired History Month/Year, the requested History file does not exist.  Records in the Master File will be used." & moddata.smFeed
				sDoc = sDoc & moddata.smFeed
		End Select
		' An empty string means no header and no matching topic. If the header was added but the
		' code matched no Case, for example imDocLoop = 1 and sNumber = "H99", the string holds
		' only HH and a feed. In that case the header alone is returned instead of the not-found
		' message.
		If sDoc <> "" Then
			PfunModDocH = sDoc
		Else
			PfunModDocH = "Documentation H not found" ' default msg
		End If

	End Function

End Module
