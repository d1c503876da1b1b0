' Builds help text for the MyReports feature as single strings. Each line ends with smFeed, and
' formatting markers such as cmBold, cmItalic or cmFont08 sit at the start of the text they apply
' to. PfunModDocM picks a topic by key, and M01 assembles a whole page by calling itself for M10
' and M11, with a call to PfunModDoc for M03 between them. Both functions share the module counter
' imDocLoop: only a call that finds it at 1 adds the heading (MR or HO), and each call increments
' it, so nested calls add no second heading. The output also varies with smAPPU and with field
' names taken from saFName and saShortFName.
Option Strict Off
Option Explicit On

Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf


Partial Module ModDocumentation
	
    ''' <summary>
    ''' Returns the help text for one M topic key. Keys M01, M02, M03, M10 and M11 have text, while
    ''' any other key yields only the optional heading or nothing, which the check at the end turns
    ''' into a not-found message. Parts of the text depend on smAPPU, bmHelpFileisOpen,
    ''' imMaxSubtotals, smYear and the field-name arrays, so the same key can give different text.
    ''' </summary>
    Friend Function PfunModDocM(ByVal sNumber As String) As String
		Dim sResponse As String
		
		sResponse = ""
		
		' The heading is added only when the counter is 1 on entry. Example: a top-level M01 call
		' with imDocLoop at 1 adds MR and leaves the counter at 2, so the nested M10 call sees 2
		' and adds no second heading.
		If imDocLoop = 1 Then
			sResponse = MR 
			sResponse = sResponse & smFeed
		End If 
		
		' Incremented before the Select so that the recursive calls made by M01 already see a
		' value above 1.
		imDocLoop = imDocLoop + 1
		
		Select Case sNumber
				
			Case "M01"
				
				
				' SMR and a blank line head the M01 text, followed by the M10 text, which ends
				' with the Subtotal Fields heading that the lines below continue.
				sResponse = sResponse & SMR 
				sResponse = sResponse & smFeed
				sResponse = sResponse & PfunModDocM("M10")
				' For LSQ this block adds nothing, so LSQ help goes straight from the M10 text to
				' the date-field notes. Every other value gets the default sort note, the Trial
				' Balance example and the multi-field examples.
				Select Case smAPPU
					
					Case "LSQ"
						
					Case Else
						' Indented so it reads as a continuation of the Subtotal Fields
						' description that ends the M10 text.
						sResponse = sResponse &  "       If there are no Sort Fields, records will be sorted by field 3 BeginDate." & smFeed
						sResponse = sResponse & smFeed
						sResponse = sResponse &  "The easiest way to demonstrate Subtotal Fields is to view the Trial Balance which has three (3) Subtotal Fields:" & smFeed
						' DEQ lists field 10 before field 9, and the comma string further down
						' keeps that same order; every other application uses 9 then 10.
						If smAPPU = "DEQ" Then
							sResponse = sResponse &  cmBold & "     10 General Ledger to Credit" & smFeed
							sResponse = sResponse &  cmBold & "      9 General Ledger to Debit" & smFeed
						Else
							sResponse = sResponse &  cmBold & "      9 General Ledger to Debit" & smFeed
							sResponse = sResponse &  cmBold & "     10 General Ledger to Credit" & smFeed
						End If 
						sResponse = sResponse &  cmBold & "     11 General Ledger Group Key" & smFeed
						sResponse = sResponse &  cmItalic & cmFont08 & "       (Most clients don't use the Group Key.  Therefore, if no values exist, a report won't even display a <blank> Group Key Subtotal)" & smFeed
						
						sResponse = sResponse & smFeed
						sResponse = sResponse &  "To the system, the above are comma-separated field numbers:" & smFeed
						If smAPPU = "DEQ" Then
							sResponse = sResponse &  cmBold & "     10,9,11" & cmSplit & "  (Field 10 within field 9 within field 11)" & smFeed	
						Else
							sResponse = sResponse &  cmBold & "     9,10,11" & cmSplit & "  (Field 9 within field 10 within field 11)" & smFeed	
						End If 
						sResponse = sResponse & "Proceeding from left to right:" & smFeed	
						sResponse = sResponse &  "     1) Records are first sorted in ascending field value" & smFeed
						sResponse = sResponse &  "     2) Subtotals are displayed each time a field value (general ledger account number) changes" & smFeed
						
						sResponse = sResponse & smFeed
						' The configured name of field 13 is inserted, so the example names the
						' field as the application labels it.
						sResponse = sResponse &  "To view a report that groups records by different Terms within " & saFName(13) & ", Subtotal Fields would be entered as:" & smFeed
						sResponse = sResponse &  cmBold & "     7,13  " & cmSplit & "  where 7 = Term and 13 = " & saFName(13) & smFeed
						sResponse = sResponse &  "This would list, group and Subtotal records with, say, 12 month Terms, followed by those with 18 month Terms and so on.  After all Term Subtotals had been displayed, a Subtotal of ALL Term values within the first " & saFName(13) & " value would be displayed." & smFeed
						sResponse = sResponse & smFeed
						sResponse = sResponse &  "The process then repeats for the next " & saFName(13) & " value: Records would be grouped by Terms of 12 months, 18 months ...., and then a Subtotal for the 2nd " & saFName(13) & " value." & smFeed
						
						sResponse = sResponse & smFeed
						sResponse = sResponse &  "To display Subtotals in the reverse order, " & saFName(13) & " values within Term, enter:" & smFeed
						sResponse = sResponse &  cmBold & "     13,7  " & cmSplit & "furnishes all " & saFName(13) & " values having a 12 month Term, all " & saFName(13) & " values having 18 month Terms and so on." & smFeed
						sResponse = sResponse &  cmItalic & cmFont08 & "   (the " & saFName(13) & " report on the System Menu uses only one Subtotal Field:  13)" & smFeed
						sResponse = sResponse & smFeed
						
						' The limit comes from imMaxSubtotals, so the stated maximum follows that
						' value.
						sResponse = sResponse &  "Up to " & imMaxSubtotals & " Subtotal Fields may be entered, each separated by a comma." & smFeed
						sResponse = sResponse & smFeed
						
						' Doubled quotation marks inside the literals produce single quotation
						' marks in the output, so the user sees the backslash and the entry 2\ in
						' quotes.
						sResponse = sResponse &  "Subtotals can be created for each value in " & saFName(2) & " when values are separated by a backward slash (""\"")." & smFeed
						sResponse = sResponse &  "     To create up to 4 separate " & saShortFName(2) & " subtotals, enter ""2\""." & smFeed
						
						sResponse = sResponse & smFeed
						
				End Select 
				
				' From here to the M11 call the text is added for every application, LSQ included.
				sResponse = sResponse &  "Subtotals can include a date field number." & smFeed
				sResponse = sResponse &  "     Date fields subtotal at the Year/Month level." & smFeed
				sResponse = sResponse &  "     To obtain subtotals by Year and Month and Day for, say, " & saFName(12) & ", enter the field number twice as 12,12." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  cmBold & "Enhancing Subtotal Fields:" & smFeed
				sResponse = sResponse &  "     String (starting position)" & smFeed
				sResponse = sResponse &  "     Length" & smFeed
				sResponse = sResponse &  "     Top of Page (start new page following a Subtotal)" & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  cmBold & "String and Length create Subtotals using partial field values." & smFeed
				
				sResponse = sResponse &  "For instance, let's say a General Ledger account number contains a cost center number and you want a report that Subtotals on cost center number, ignoring which account the cost center is assigned to.  Assume:" & smFeed
				sResponse = sResponse &  "        001-555555 exemplifies your chart of accounts." & smFeed
				sResponse = sResponse &  "        001 = cost center position, the first 3 characters." & smFeed
				sResponse = sResponse &  "        To Subtotal on field 9 cost center, use:" & smFeed
				' Worked example: for 001-555555, position 1 with length 3 yields 001. For
				' 555555-001, position 8 with length 3 also yields 001, because the hyphen is
				' character 7. For 77001555555, position 3 with length 3 yields 001.
				sResponse = sResponse &  "        9.1.3 Subtotals field 9, String position 1 Length of 3." & smFeed
				sResponse = sResponse &  "     For a chart of accounts such as:" & smFeed
				sResponse = sResponse &  "        555555-001 (cost center is at the end)" & smFeed
				sResponse = sResponse &  "        9.8.3 Subtotals field 9, String position 8 Length of 3." & smFeed
				sResponse = sResponse &  "     For 77001555555" & smFeed
				sResponse = sResponse &  "        9.3.3" & smFeed
				sResponse = sResponse &  "     If you use hyphens, also see Field Hyphens, below." & smFeed
				
				sResponse = sResponse & smFeed
				
				sResponse = sResponse &  "Using the original example, here's how to use the account number exclusive of cost center:" & smFeed
				sResponse = sResponse &  "         001-555555" & smFeed
				' For 001-555555, position 5 with length 6 yields 555555. A Length of 99 takes the
				' rest of the value from position 5 onward.
				sResponse = sResponse &  "         9.5.6 = Subtotal on the 6 digit account number, regardless of cost center." & smFeed
				sResponse = sResponse &  "         Use a Length of 99 if remaining Lengths vary:  9.5.99" & smFeed
				sResponse = sResponse &  cmItalic & cmFont08 & "            (for an alternative way to handle hyphenated values, see Field Hyphens, below)" & smFeed
				
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "Tip:  When running your report, the Report Options screen will allow a filter to only include records having a specific cost center(s) or account number(s)." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  cmBold & "String and Lengths can be used for any field." & smFeed
				sResponse = sResponse &  "Another good time to use them is for date fields." & smFeed
				sResponse = sResponse &  cmItalic & cmFont08 & "(all dates are evaluated in MM/DD/YYYY format)" & smFeed
				sResponse = sResponse &  "     Field 12, " & saFName(12) & ", contains values such as:" & smFeed
				' smYear completes the sample date. With MM/DD/ and a four-character year,
				' positions 7 to 10 hold the year, which 12.7.4 selects, while 12.1.2 and 12.4.2
				' pick out the month and the day.
				sResponse = sResponse &  "     03/01/" & smYear & smFeed
				sResponse = sResponse &  "     12.7.4 = Subtotal by year (the year portion of a date starts at String position 7)." & smFeed
				sResponse = sResponse &  "     12.1.2 = Subtotal by month only, regardless of day or year." & smFeed
				sResponse = sResponse &  "     12.4.2 = Subtotal by day only, regardless of month or year." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  cmBold & "To execute a Top of Page following a Subtotal, include T." & smFeed
				sResponse = sResponse &  "     12.7.4T = start a new page following each year Subtotal." & smFeed
				sResponse = sResponse &  cmItalic & cmFont08 & "      (T will not do a Top of Page if the report is Totals Only.  To always issue a Top of Page, use M for Must do.  T or M are not available for subtotal ""2\"".)" & smFeed
				
				sResponse = sResponse & smFeed
				sResponse = sResponse &  cmBold & "Example of multiple Subtotal Fields with a Top of Page:" & smFeed
				' Combines both forms: field 9 trimmed to the account part, then field 12 trimmed
				' to the year with T appended, with a comma between them as for plain field
				' numbers.
				sResponse = sResponse & "9.5.6,12.7.4T = " & smFeed
				sResponse = sResponse &  "     Subtotal field 9, String position 5 for a Length of 6." & smFeed
				sResponse = sResponse &  "     Do all general ledger accounts for the first year, then" & smFeed
				sResponse = sResponse &  "     Subtotal  field 12, String position 7 for a Length of 4 (year)." & smFeed
				sResponse = sResponse &  "     Do Top of Page each time " & saFName(12) & " year changes." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  cmBold & "A few other items about String and Length:" & smFeed
				sResponse = sResponse &  "     9.4 = Subtotal on field 9, String position 4 plus ANY/ALL remaining data value Length to accommodate variable lengths." & smFeed
				sResponse = sResponse &  cmBold & cmRed & "     Exception: " & cmSplit & "See Field Hyphens, below." & smFeed
				sResponse = sResponse & smFeed
				' An empty String part between the two dots stands for position 1, so 9..3 selects
				' the same characters as 9.1.3.
				sResponse = sResponse &  "     9..3 = Subtotal on field 9, implied String position 1 for a Length of 3." & smFeed
				
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "     If a field value is not long enough to meet the String criteria, spaces will be added and, conceivably, its Subtotal value could be a blank value." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "     If the field has a Description File, the system will still search the Description File, but using the String and Length value (this would, for example, allow cost center names to also be entered into a General Ledger names Description File)." & smFeed
				
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "Again, any field can use String and Lengths." & smFeed
				sResponse = sResponse & smFeed
				' Text from PfunModDoc for key M03 goes here, between the String and Length notes
				' and the M11 text, where the earlier references to Field Hyphens below point.
				sResponse = sResponse & PfunModDoc("M03")
				
				' M11 supplies the closing advice and items 3 and 4, so a single M01 call returns
				' the whole MyReports page.
				sResponse = sResponse & PfunModDocM("M11")
				
			Case "M02"
				' M02 is a standalone tip, built on its own and not reached from M01.
				sResponse =  "Tip:  There may come a time when you want to run a quick report on a one-time basis.  Rather than adding it permanently:" & smFeed
				sResponse = sResponse &  "     1) Create a new Report with a Title and any Subtotal and Sort fields" & smFeed
				sResponse = sResponse &  "     2) Run the report" & smFeed
				sResponse = sResponse &  "     3) When the system returns you to this screen:" & smFeed
				sResponse = sResponse &  "          Click Escape (instead of Finished F4)" & smFeed
				sResponse = sResponse &  "          Reply 'Yes' to the Escape question, which will close this screen without saving the temporarily created report." & smFeed
				sResponse = sResponse &  cmItalic & cmFont08 & "     (alternatively, edit a similar existing report and also Escape without saving the changes)" & smFeed
				sResponse = sResponse & smFeed
				
			Case "M03"
				' M03 explains how a String with no Length on an Alphanumeric field selects a
				' hyphen-separated segment. Example from the text: for 001-55555-4444, 9.2 picks
				' the second segment, 55555, whatever the segment lengths are.
				sResponse =  cmBold & "Field Value Separators.  Hyphens, dashes and dots" & smFeed
				sResponse = sResponse &  "General ledger accounts and other Alphanumeric field values are often separated with a hyphen (-) with variable length values on the same side of a hyphen (1-1500, 22-1500, etc.)." & smFeed
				sResponse = sResponse &  cmItalic & cmFont08 & "     (for general ledger fields only, a blank or dot separator is treated as a hyphen)" & smFeed
				sResponse = sResponse &  "     For Alphanumeric fields only, the system treats a String with no Length as follows:" & smFeed
				sResponse = sResponse &  "        1) The system assumes ALL field values contain a hyphen (if any do not, the selection value will begin at the String position for a Length of 99)." & smFeed
				sResponse = sResponse &  "        2) The String position becomes 'which' hyphen value is to be selected:" & smFeed
				sResponse = sResponse &  "           9.1 selects the first value in a hyphenated " & saFName(9) & smFeed
				sResponse = sResponse &  "           9.2 select the second value, and so on if more hyphens exist" & smFeed
				sResponse = sResponse &  "        Sample value:  001-55555-4444 (plus 001 55555 4444 and 001.5555.4444 if general ledger account)" & smFeed
				sResponse = sResponse &  "           9.1 selects 001" & smFeed
				sResponse = sResponse &  "           9.2 selects 55555" & smFeed
				sResponse = sResponse &  "           9.3 selects 4444" & smFeed
				sResponse = sResponse &  "                The length of hyphenated values is irrelevant and can therefore vary." & smFeed
				sResponse = sResponse & smFeed
				
				
			' M10 opens the MyReports page. It lists the four report items and describes items 1
			' and 2, and M01 continues the Subtotal Fields part from where this text stops.
			Case "M10"
				' No smFeed here, because the sentence runs on into the MySubtotals text below.
				' Link markers for R51 are placed in between only when bmHelpFileisOpen is True.
				sResponse = sResponse &  "The System Menu displays all reports that comprise the system.  On occasion, however, the need for an additional report might arise, which can be satisfied using MyReports or "
				If bmHelpFileisOpen Then sResponse = sResponse & cmSplit & cmLink & "R51"
				
				sResponse = sResponse &  "MySubtotals." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "One or more MyReports can be created, maintained and edited." & smFeed
				sResponse = sResponse &  "Each consists of these items, all of which need not be used:" & smFeed
				sResponse = sResponse &  cmBold & "     1) Report Title" & smFeed
				sResponse = sResponse &  cmBold & "     2) Subtotal Field numbers" & smFeed
				sResponse = sResponse &  cmBold & "     3) Sort Field numbers" & smFeed
				sResponse = sResponse &  cmBold & "     4) Retain Field Filters (Yes/No)" & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "     The screen that lists MyReports contains an icon to run a report.  That icon opens the Report Options screen, thereby allowing Field and Date Filters to influence your report by only including certain records." & smFeed
				sResponse = sResponse & smFeed
				
				sResponse = sResponse &  cmBold & cmFont12 & "1) Report Title" & smFeed
				sResponse = sResponse &  "The title of the report, which both identifies it on the MyReports listing and appears at the top of each page when the report is run.  A Report Title is required." & smFeed
				' Only LSQ gets the note on Detail Loans; any other value adds nothing at this
				' point.
				Select Case smAPPU
					
					Case "LSQ"
						sResponse = sResponse &  cmItalic & cmFont08 & "(Note: For a report to use Detail Loans instead of LSBO records, include ""Detail Loans"" in the Report Title (quotation marks are not required)." & smFeed
				End Select 
				sResponse = sResponse & smFeed
				
				sResponse = sResponse &  cmBold & cmFont12 & "2) Subtotal Fields" & smFeed
				sResponse = sResponse &  "A Subtotal Field determines at what point on the report column totals are to be provided.  Each time the value in a Subtotal field changes, column totals for that value are displayed." & smFeed
				
			' M11 holds the closing advice for Subtotal Fields and the text for items 3 and 4,
			' keeping the numbering that M10 starts.
			Case "M11"
				sResponse = sResponse &  cmBold & "Just try it" & smFeed
				sResponse = sResponse &  "If some of this seems confusing, don't worry.  Since you can't hurt the system, just give it a try.  Enter one or more Subtotal fields, click Finished F4 to return to the listing screen, run a report and, if the results aren't what you expected, change Subtotal fields and run the report again." & smFeed	
				sResponse = sResponse & smFeed 
				
				sResponse = sResponse &  "It should be noted that if a date field is used without String and Lengths, Subtotals are provided each time the Month changes, not Day." & smFeed
				sResponse = sResponse & smFeed
				
				sResponse = sResponse &  cmBold & cmFont12 & "3) Sort Fields" & smFeed
				sResponse = sResponse &  "As mentioned under the Subtotal Fields discussion, records will be sorted by each Subtotal Field.  Accordingly, Subtotal Fields need not be entered as Sort Fields." & smFeed
				sResponse = sResponse & smFeed
				
				sResponse = sResponse &  "Typically, the Sort Fields value is blank or might contain a date field." & smFeed
				sResponse = sResponse &  "     If one or more field numbers are entered, records will be sorted by those values prior to Subtotal Fields." & smFeed
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "Multiple Sort Fields need to be separated with a comma." & smFeed
				sResponse = sResponse & smFeed
				
				sResponse = sResponse &  cmBold & cmFont12 & "4) Retain Field Filters (Yes/No)" & smFeed
				sResponse = sResponse &  "N = No, do nothing with Field Filters.  If present, remove them." & smFeed
				sResponse = sResponse &  "Y = Yes, Retain Field Filters from Report Options screen." & smFeed
				sResponse = sResponse &  "If Yes:" & smFeed
				sResponse = sResponse &  "When running the report, Field Filters entered or edited on the Report Options screen can be retained and saved for future use." & smFeed
				sResponse = sResponse &  "     This is a handy feature when you've created a report primarily to monitor activity for a specific field Field Filter value.  By setting Retain Filters to Yes, the system will automatically use that value as a Report Options Filter every time the report is run." & smFeed
				sResponse = sResponse & smFeed
				' cmSplit separates the main sentence from the italic small-font aside, so the
				' markers after it apply to the aside only.
				sResponse = sResponse &  "Retained Field Filters are the most recent Field Filters for a report that actually commenced display on the Report Options screen " & cmSplit & cmItalic & cmFont08 & "(merely changing Field Filters on the Report Options screen will not update retained Filters - the report must be displayed, at which time retained Filters are updated, regardless of report outcome, including not finding any records that meet the criteria because not finding any records might be the goal)." & smFeed	
				sResponse = sResponse & smFeed
				sResponse = sResponse &  "If retained Field Filters do change, a message indicating same will appear on the MyReports listing screen upon exiting Report Options." & smFeed
				sResponse = sResponse &  "     The system considers a change to Field Filters as an edited change to the applicable report.  The MyReports file must then be saved to disk in order to retain the Filter changes.  An Escape does not save Filter changes." & smFeed
				sResponse = sResponse & smFeed
				
		End Select 
		
		' An empty result comes from an unknown key with the counter not at 1 on entry. With the
		' counter at 1, an unknown key returns just MR and a line feed instead of this message.
		If sResponse <> "" Then
			PfunModDocM = sResponse
		Else
			PfunModDocM = "Documentation M not found"
		End If 
		
	End Function
	
	''' <summary>
	''' Follows the same pattern as PfunModDocM for O keys, with HO as the heading and the same
	''' imDocLoop counter, so M and O calls advance one shared count.
	''' </summary>
	Friend Function PfunModDocO(ByVal sNumber As String) As String
		Dim sResponse As String
		
		sResponse = ""
		
		If imDocLoop = 1 Then
			sResponse = HO 
			sResponse = sResponse & smFeed
		End If 
		
		imDocLoop = imDocLoop + 1
		
		Select Case sNumber
				
			Case "O01"
				sResponse = ""
				
		End Select 
		
		' The not-found text is returned whenever sResponse ends up empty, including for key O01,
		' which sets sResponse to an empty string.
		If sResponse <> "" Then
			PfunModDocO = sResponse
		Else
			PfunModDocO = "Documentation O not found"
		End If 
		
	End Function
	
End Module
