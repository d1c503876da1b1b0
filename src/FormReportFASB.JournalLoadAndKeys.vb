' Builds the consolidated journal voucher, formats its columns, saves the upload file and sets up
' the report options screen and its keys. pfunJVDuplicates merges postings that share a general
' ledger number and debit/credit side. When the merge is accepted, it hands the merged list to
' psubConsolidatedJournal, which lays out lines through pfunJVCommonFormat and prints them.
' pfunJVCommonFormat and psubConsolidatedJournal share state through the module fields iSection,
' daTotals and daWorker. These must be set in the order psubConsolidatedJournal uses for the
' running debit and credit totals to come out right. The load handler sizes the panels, chooses
' which output labels show and wires the date picker, and the key handler maps function keys onto
' the same routines the buttons call.
Imports System.IO
Imports System.Drawing.Printing
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports PdfSharp.Fonts

Partial Public Class FormReportFASB
   Inherits MasterForm

#Region " Windows Form Designer generated code "

   ''' <summary>
   ''' Asks user if he wants the journal voucher entries to be consolidated
   ''' </summary>
   Friend Function pfunJVDuplicates(ByVal uInArray As ArrayList) As ArrayList

      ' The original postings are returned untouched when the journal is reported as records or
      ' both, so no merge is offered in those modes.
      If bmJournalIsRecords Or bmJournalBoth Then
         Return uInArray
      End If

      Dim ConsArray As New ArrayList
      Dim alDuplicate As New ArrayList
      Dim alGLNumber As New ArrayList
      ' dBefore only counts items for the progress bar, which is refreshed every 25 items to limit
      ' redraws.
      Dim dBefore As Decimal = 0
      Dim iCountTotal As Integer = uInArray.Count
      Dim iCount As Integer

      qsubPBar(-1, iCountTotal, "Testing for duplicate general ledger numbers")
      For iCount = 0 To uInArray.Count - 1
         dBefore += 1
         If dBefore Mod 25 = 0 Then qsubPBar(dBefore, 0, " ")
         ' Unpacking loads the entry into the shared fields (smJVGLNumber, smJournalDorC,
         ' dmJournalAmount and the rest) that the following lines read.
         modsubAllocateUnpackJVArray(uInArray(iCount))
         ' The key joins account and side, so debits and credits to one account never merge:
         ' 1200\D and 1200\C stay separate entries.
         Dim smCombine As String = smJVGLNumber + "\" + smJournalDorC
         If alDuplicate.Count = 0 Or alDuplicate.IndexOf(smCombine) < 0 Then
            '           add to array
            alDuplicate.Add(smCombine)
            ' alDuplicate and alGLNumber are kept in step, so a key's index in alDuplicate is the
            ' index of its packed entry in alGLNumber.
            alGLNumber.Add(modfunAllocatePackJVArray(smJVGLNumber, smJVGLName, smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc))
         Else
            '           add to existing amount
            Dim iGLInst As Integer = alDuplicate.IndexOf(smCombine)
            ' The current amount is saved first because unpacking the existing entry overwrites
            ' dmJournalAmount.
            Dim dmJA As Decimal = dmJournalAmount
            modsubAllocateUnpackJVArray(alGLNumber(iGLInst))
            ' Example: debits of 100 and 50 to 1200 become one 1200 debit of 150. Name and misc
            ' come from the first occurrence, and the description is replaced.
            dmJournalAmount += dmJA
            smJournalDescription = "Consolidated " & samCompanies(0, 2)
            alGLNumber(iGLInst) = modfunAllocatePackJVArray(smJVGLNumber, smJVGLName, smJournalDescription, smJournalDorC, dmJournalAmount, smJournalMisc)
         End If
      Next

      ' A value one past the total closes out the progress bar that was started with -1 and the
      ' count.
      qsubPBar(iCountTotal + 1, 0, " ")

      Dim smAsk As String = "N"
      ' The question is only asked when merging actually shrinks the list, for example 40 postings
      ' reduced to 12.
      If Not bmCheapo AndAlso alGLNumber.Count < uInArray.Count Then
         If Not bmReportPrinter Then
            Dim smMsg As String = ""
            If bShortFile Then
               smMsg = smMsg & "Demo note:" & smFeed
               smMsg = smMsg & smFeed
            End If
            smMsg = smMsg & "The upload file contains " & uInArray.Count & " postings." & smFeed
            smMsg = smMsg & "This number can be reduced to " & alGLNumber.Count & " postings by consolidating." & smFeed
            smMsg = smMsg & smFeed
            smMsg = smMsg & "Consolidating will combine debit posting amounts to the same general ledger numbers and combine credit posting amounts to the same general ledger numbers." & smFeed
            smMsg = smMsg & "     Debits and credits will not co-mingled or netted." & smFeed
            smMsg = smMsg & "     A new Journal Voucher will be displayed." & smFeed
            smMsg = smMsg & smFeed
            smMsg = smMsg & "Yes = Consolidate this posting file." & smFeed
            smMsg = smMsg & "No  = Do not consolidate." & smFeed
            smMsg = smMsg & "Cancel = Cancel/exit process (return to Report Options screen)." & smFeed

            '           C=Cancel is a possible response.
            smAsk = ModForm.qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(300), "Consolidate posting file?", "YNC", "N", "")
         Else
            ' When output goes straight to the printer, no prompt is shown and consolidation is
            ' accepted.
            smAsk = "Y"
         End If
         ' Cancel sets bmCancelPBar and returns the original postings before anything is printed.
         If smAsk = "C" Then
            bmCancelPBar = True
            Return uInArray
         End If
         ' With "N" the caller gets the original postings. With "Y" the consolidated voucher is
         ' printed first, and then the merged list is returned.
         If smAsk = "N" Then Return uInArray
         psubConsolidatedJournal(alGLNumber)

      End If

      Return alGLNumber

   End Function

   ''' <summary>
   ''' This sub will produce a consolidated Journal Voucher, ignoring current reporting
   ''' </summary>
   Friend Sub psubConsolidatedJournal(ByVal alJVList As ArrayList)

      ' The report is rebuilt from an empty line list. The prefixed title and psubTitle(2) head
      ' the page.
      salLines = New ArrayList
      smReportTitle = "Consolidated " & smReportTitle
      psubTitle(2)
      salLines.Add("<Underline>")
      ' The "Text" format only pads the header captions and does not touch the totals.
      sLine = pfunJVCommonFormat("Text", "Tx#", "GL Account", "GL Name", "Posting Description", "Debit", "Credit")
      salLines.Add(sLine)
      ' imTitleLines records how many lines form the heading.
      imTitleLines = salLines.Count
      ' daWorker(2) and daWorker(3) are the running debit and credit totals that
      ' pfunJVCommonFormat adds to, so they must be zeroed before any row is formatted.
      daWorker(2) = 0
      daWorker(3) = 0
      daTotals(4, 5) = 0

      daWorker(1) = 0  ' index 4, total is index 5
      ' Section 4 makes pfunJVCommonFormat read each row's amount from daTotals(4, 5).
      iSection = 4
      If alJVList.Count > 0 Then
         Dim di As Integer
         Dim dmCount As Decimal = 0
         Dim di2 As Integer = alJVList.Count
         qsubPBar(-1, di2, "Creating Journal Voucher")
         For di = 0 To alJVList.Count - 1
            dmCount += 1  ' running count of Items included.
            If dmCount Mod 25 = 0 Then
               qsubPBar(dmCount, 0, " ")
               ' A cancel seen at a progress update leaves the sub before anything is printed.
               If bmCancelPBar Then Exit Sub
            End If

            modsubAllocateUnpackJVArray(alJVList(di))

            ' The amount must be stored before the format call, which reads it and places it by
            ' the "D"/"C" flag passed in the debit slot.
            daTotals(iSection, 5) = dmJournalAmount
            daWorker(1) += 1
            ' daWorker(1) numbers the rows 1, 2, 3 and fills the Tx# column.
            sLine = pfunJVCommonFormat("$", daWorker(1), smJVGLNumber, smJVGLName, smJournalDescription, smJournalDorC, " ")
            salLines.Add(sLine)

         Next
         qsubPBar(di2 + 1, 0, " ")

         salLines.Add(" ")
         ' Switching to section 10 makes the next format call print the accumulated debit and
         ' credit totals instead of a row amount. For example, 150 of debits and 150 of credits
         ' both show as 150.
         iSection = 10
         sLine = pfunJVCommonFormat("$", " ", " ", " ", "Journal Totals:", " ", " ")
         salLines.Add(sLine)
         salLines.Add(" ")


         psubJournalNegativeThisPeriod()

         ' The footer names the same path from samCompanies(0, 17) that psubSaveUpLoadFile writes
         ' to.
         qsubFullFileName(samCompanies(0, 17))

         salLines.Add("Posting records are in Upload File:")
         salLines.Add(sqFullFileName)
      Else
         salLines.Add("Nothing for Journal Voucher")
      End If

      ' Omitted search fields are listed only when alIDs holds entries.
      If alIDs.Count > 0 Then
         psubOmitSearchFields(bEOM)
         salLines.Add(" ")
      End If

      sReportFormat = "JVCONSOLIDATE"
      psubReportFormat()

      '---------------------------
      'pass main lines to print subroutine. 
      salPage = New ArrayList
      ' The finished lines move to salPage for psubPrintit, and salLines is reset so the next
      ' report starts empty.
      salPage.AddRange(salLines)
      salLines = New ArrayList
      psubPrintit()
      '---------------------------
      salPage = New ArrayList

   End Sub


   ''' <summary>
   ''' Builds one voucher line as width/alignment codes and values separated by lb. iFormat "$"
   ''' marks an amount or totals line, and any other value marks a header. It reads and updates
   ''' iSection, daTotals and daWorker, so calls must follow the order psubConsolidatedJournal uses.
   ''' </summary>
   Private Function pfunJVCommonFormat(ByVal iFormat As String, ByVal sTx As String, ByVal sGLAccount As String, ByVal sGLName As String, ByVal sDescription As String, ByVal sDebit As String, ByVal sCredit As String) As String
      Dim smTempAcct As String

      sTx = modFormatLeft(sTx, 5)
      sGLAccount = modFormatLeft(sGLAccount, 20)
      ' GL names longer than 31 characters are cut to 31, and shorter ones are padded to 31.
      If Len(sGLName) > 31 Then sGLName = sGLName.Substring(0, 31) Else sGLName = modFormatLeft(sGLName, 31)
      sDescription = modFormatLeft(sDescription, 35)

      ' For header lines the debit and credit texts are captions, only right-padded to 14.
      If iFormat <> "$" Then
         sDebit = modFormatRight(sDebit, 14)
         sCredit = modFormatRight(sCredit, 14)
      Else
         ' In sections 4 and 5, sDebit carries the side flag. The amount from daTotals(iSection,
         ' 5) goes to the matching column and is added to that side's running total.
         If iSection = 4 Or iSection = 5 Then
            If sDebit = "D" Then
               sDebit = modFieldRight(daTotals(iSection, 5), 14)
               sCredit = modFormatRight(" ", 14)
               daWorker(2) += daTotals(iSection, 5)
            ElseIf sDebit = "C" Then
               sCredit = modFieldRight(daTotals(iSection, 5), 14)
               sDebit = modFormatRight(" ", 14)
               daWorker(3) += daTotals(iSection, 5)
            End If
         Else
            ' Any other section prints the accumulated totals, which is how the "Journal Totals:"
            ' line gets its figures.
            sDebit = modFieldRight(daWorker(2), 14)
            sCredit = modFieldRight(daWorker(3), 14)
         End If
      End If

      ' When the padded account stays under 26 characters it keeps its own column. A longer
      ' account is joined with the GL name into one 55-wide column so the row still lines up.
      If Len(sGLAccount) < 26 Then
         pfunJVCommonFormat = "L9" & lb & sTx & " " & lb _
                  & "L25" & lb & sGLAccount & " " & lb _
                  & "L30" & lb & sGLName & " " & lb _
                  & "L30" & lb & sDescription & " " & lb _
                  & "R18" & lb & sDebit & lb _
                  & "R18" & lb & sCredit
      Else
         smTempAcct = sGLAccount & " " & sGLName
         pfunJVCommonFormat = "L9" & lb & sTx & " " & lb _
               & "L55" & lb & smTempAcct & " " & lb _
               & "L30" & lb & sDescription & " " & lb _
               & "R18" & lb & sDebit & lb _
               & "R18" & lb & sCredit
      End If

   End Function


   Private Sub psubSaveUpLoadFile()
      ' The flag is cleared first so a failed or empty save does not leave it set from an earlier
      ' run.
      bmWasAnUploadFileCreated = False
      ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, "Saving Upload file")

      ' An empty page becomes a single blank line so the save still receives a list to write.
      If salPage.Count = 0 Then
         salPage = New ArrayList
         salPage.Add("")
      End If
      imError = 0
      ' The flag is set only when at least two lines exist, so a blank placeholder does not count
      ' as a created upload file.
      If salPage.Count >= 2 Then bmWasAnUploadFileCreated = True

      modDatasubSaveAnyFile(samCompanies(0, 17), "Upload file", salPage, False)
      ' salPage is cleared after saving because the same list is reused for other output.
      salPage = New ArrayList

   End Sub

#Enable Warning BC40004
#End Region


   Private Sub FormReportFASB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

      '     Size of form was set from smallest monitor resolution possible/ expected to be used. lets it display nicely with lower resolutions
      qsubSetFormSizes(Me)

      PanelScreens.Left = 1
      PanelScreens.Top = 0
      PanelScreens.Height = 35

      Call ModColor.psubModColorBlueFade(Me, PanelScreens)

      salPage = New ArrayList
      ' salPage is borrowed here to gather the controls of the form and each panel for
      ' qsubSetControls, then reset.
      salPage.AddRange(Me.Controls)
      salPage.AddRange(PanelAcq.Controls)
      salPage.AddRange(PanelCalc.Controls)
      salPage.AddRange(PanelAltBegin.Controls)
      salPage.AddRange(PanelDisposed.Controls)
      salPage.AddRange(PanelFields.Controls)
      salPage.AddRange(PanelFuture.Controls)
      salPage.AddRange(PanelReportName.Controls)
      salPage.AddRange(PanelReview.Controls)
      salPage.AddRange(PanelTakePrior.Controls)
      salPage.AddRange(PanelValues.Controls)

      qsubSetControls(salPage)
      salPage = New ArrayList
      '   display ReportView DemoNote when user clicks arrow
      bmShowReportViewDemoNoteAboutAdditionalReporting = True

      ' Take-prior and disposed panels are stacked in the acquisition column at fixed heights and
      ' brought forward over it.
      PanelTakePrior.Left = PanelAcq.Left
      PanelTakePrior.Top = 363
      PanelTakePrior.BringToFront()

      PanelDisposed.Left = PanelAcq.Left
      PanelDisposed.Top = 425
      PanelDisposed.BringToFront()

      PanelFields.Height = 396
      lblNoSearch.Top = 361
      lboxFields.Height = 342

      PanelValues.Height = 395
      tboxValuesDisplay.Height = 200

      modLabelInit(LabelF1, 0, True, Trim(LabelF1.Text), "", True)
      modLabelInit(LabelEsc, 0, True, Trim(LabelEsc.Text), "", True)
      modLabelInit(LabelPrintPrefs, 0, True, Trim(LabelPrintPrefs.Text), "", True)
      modLabelInit(LabelPrintRecords, 0, True, Trim(LabelPrintRecords.Text), "", True)
      modLabelInit(LabelPrintTotals, 0, True, Trim(LabelPrintTotals.Text), "", True)
      modLabelInit(LabelCRTRecords, 0, True, Trim(LabelCRTRecords.Text), "", True)
      modLabelInit(LabelCRTTotals, 0, True, Trim(LabelCRTTotals.Text), "", True)
      modLabelInit(LabelExportGo, 0, True, Trim(LabelExportGo.Text), "", True)
      modLabelInit(LabelFutureGo, 0, True, Trim(LabelFutureGo.Text), "", True)

      '   set alMoveCursorArray
      alMoveCursorArray = New ArrayList
      With alMoveCursorArray
         .Add(lboxFields)
         .Add(LabelEsc)
         .Add(LabelF1)
         .Add(LabelPrintPrefs)
         .Add(LabelPrintRecords)
         .Add(LabelPrintTotals)
         .Add(LabelCRTRecords)
         .Add(LabelCRTTotals)
         .Add(LabelExportGo)
         .Add(LabelFutureGo)
      End With

      lboxFields.BackColor = PanelFields.BackColor

      ' invisible focus box
      With tboxInvisible
         .BackColor = Me.BackColor
         .ForeColor = Me.ForeColor
         .SendToBack()
         .Top = PanelCalc.Top
         .Left = PanelCalc.Left
      End With

      Dim iOptionSize As Integer = 0
      ' Report 97 reserves PanelFuture's height at the bottom, so the fields and values panels are
      ' shortened by that amount.
      Select Case imReportNumber
         Case 97
            iOptionSize = PanelFuture.Height
      End Select

      PanelFields.Height = iMyFormHeight + 1 - (PanelFields.Top + iOptionSize)
      PanelValues.Height = iMyFormHeight - (PanelValues.Top + iOptionSize)
      PanelDisposed.Height = iMyFormHeight - (PanelDisposed.Top)

      AddHandler lblDP1.Click, AddressOf Classlbldp1_Click
      AddHandler DP1.DropDown, AddressOf Classdp1_DropDown
      AddHandler DP1.CloseUp, AddressOf Classdp1_CloseUp
      AddHandler DP1.Enter, AddressOf Classdp1_Click

      Me.Text = Me.Text & " for " & samCompanies(imCompanyNumber, 4)

      LabelF1.Text = modLabelSetText(LabelF1, "Date Help  F1")
      LabelF1.Visible = True

      With btnQTips
         .Visible = True
         .Left = PanelCalc.Left + PanelCalc.Width - btnQTips.Width
         .Text = "Print Preferences"
         qToolTip1.SetToolTip(btnQTips, " Click to set printer default options ")
      End With

      btnEscape.Width = 80
      btnEscape.Left = PanelFields.Left
      btnEscape.Visible = True

      ' smPrintOptions is read by position 1–4 to show the four output labels. A value shorter
      ' than 5 characters defaults to " 0001", showing only screen totals.
      If Len(smPrintOptions) < 5 Then smPrintOptions = " 0001"

      ' String value to turn four label boxes on or off

      Select Case imReportNumber
         ' Reports 97 and 99 force " 0010", so only the screen-records label shows, matching F4
         ' calling LabelCRTRecords_MouseUp for those reports.
         Case 97
            smPrintOptions = " 0010"
         Case 99
            smPrintOptions = " 0010"
      End Select

      '    Information for labels
      If smPrintOptions.Substring(1, 1) = "1" Then
         LabelPrintRecords.Visible = True
         ToolTip1.SetToolTip(LabelPrintRecords, " Direct output to the printer." & smFeed & " Output consists of record field values and Totals. ")
      Else
         LabelPrintRecords.Visible = False
      End If

      If smPrintOptions.Substring(2, 1) = "1" Then
         LabelPrintTotals.Visible = True
         ToolTip1.SetToolTip(LabelPrintTotals, " Direct output to the printer. " & smFeed & " Output consists of Totals Only. ")
      Else
         LabelPrintTotals.Visible = False
      End If

      If smPrintOptions.Substring(3, 1) = "1" Then
         LabelCRTRecords.Visible = True
         ToolTip1.SetToolTip(LabelCRTRecords, " Display output on the screen with option to print. " & smFeed & " Output consists of record field values and Totals. ")
      Else
         LabelCRTRecords.Visible = False
      End If

      If smPrintOptions.Substring(4, 1) = "1" Then
         LabelCRTTotals.Visible = True
         ToolTip1.SetToolTip(LabelCRTTotals, " Display output on the screen with option to print. " & smFeed & " Output consists of Totals Only. ")
      Else
         LabelCRTTotals.Visible = False
      End If

      tboxReportName.Width = PanelReportName.Width - 8
      Select Case imReportNumber
         ' Reports 1, 2, 4, 97 and 99 never get the export checkbox. Others get it only with
         ' additional reporting on and report view off.
         Case 1, 2, 4, 97, 99
         Case Else
            If bmAdditionalReporting And Not bmUseReportView Then
               tboxReportName.Width = 450
               With CBExportReport
                  .Left = tboxReportName.Left + tboxReportName.Width + 4
                  .Width = PanelReportName.Width - (tboxReportName.Width + 12)
                  .Checked = False
                  .Visible = True
                  .Checked = True
                  .Checked = False
                  ToolTip1.SetToolTip(CBExportReport, " Click this box to check it. " & smFeed _
                  & " If checked, Description and monetary columns " & smFeed _
                  & " will also be exported in spreadsheet format. ")
               End With
               With LbExportReport
                  .Left = CBExportReport.Left + 16
                  .Visible = True
                  .BringToFront()
                  ToolTip1.SetToolTip(LbExportReport, " Click Help(?) for more information about exporting a report. " & smFeed _
                  & " Click the white box to export or not export this report. ")
               End With
            End If
      End Select

      BtnF7.ContextMenu = ContextMenu1
      ToolTip1.SetToolTip(lblReportFormat, " To proceed, click an above display option. " & smFeed _
      & " If CRT is chosen, output can also be sent to a printer. ")

      psubInitialize()
      psubHelpdouse()
      If bEOM Then psubOpenNotes() ' NOTES 

      BtnF7.Width = 190

      BtnF7.Visible = False

      ToolTip1.SetToolTip(LabelEsc, " Close Report Options screen ")
      ToolTip1.SetToolTip(LabelF1, " Displays information for the date field being edited.")
      ToolTip1.SetToolTip(BtnF7, " View field values or Description file to copy/paste a Filter value.")
      ToolTip1.SetToolTip(lboxFields, " Click a field for how to enter filters." & smFeed & " Filters allow you to limit which records will comprise a report. ")
      ToolTip1.SetToolTip(DP1, " Click dropdown button to select/insert a date. ")
      ToolTip1.SetToolTip(lblDP1, ToolTip1.GetToolTip(DP1).ToString)
      ToolTip1.SetToolTip(LabelSendToPrinter, " Send the report to the printer or view it one the screen with option to print. " & smFeed _
                          & " If you always send reports to the default printer, " & smFeed _
                          & " set Print Preferences to automatically use that printer instead of asking each time. ")
      ToolTip1.SetToolTip(LabelPrintPrefs, " Opens the Print Preferences screen, allowing you to choose font size, portrait/landscape and other default print settings. ")

      Dim sCaution As String
      ' These filter cautions are set only when neither bEOM nor bIsFASB is true.
      If bEOM = False And bIsFASB = False Then
         sCaution = " Click Help(?) at the top of this column for information about Only Include Date and Field Filters. "
         ToolTip1.SetToolTip(lblAcq, sCaution)
         ToolTip1.SetToolTip(lblAcqFrom, sCaution)
         ToolTip1.SetToolTip(lblAcqThru, sCaution)

         ToolTip1.SetToolTip(lblReview, sCaution)
         ToolTip1.SetToolTip(lblReviewFrom, sCaution)
         ToolTip1.SetToolTip(lblReviewThru, sCaution)

         ToolTip1.SetToolTip(lblAltBegin, sCaution)
         ToolTip1.SetToolTip(lblAltBeginFrom, sCaution)
         ToolTip1.SetToolTip(lblAltBeginThru, sCaution)

         ToolTip1.SetToolTip(lblTakePrior, sCaution)
         ToolTip1.SetToolTip(lblTakePriorFrom, sCaution)
         ToolTip1.SetToolTip(lblTakePriorThru, sCaution)

         ToolTip1.SetToolTip(lblDisposed, sCaution)
         ToolTip1.SetToolTip(lblDisposedFrom, sCaution)
         ToolTip1.SetToolTip(lblDisposedThru, sCaution)

         sCaution = " Click Help(?) for information about Only Include Date and Field Filters. "
         ToolTip1.SetToolTip(LblLimit, sCaution)
         ToolTip1.SetToolTip(lblFields, sCaution)

         sCaution = " Click Help(?) at the top of the field listing for information about Only Include Date and Field Filters. "
         ToolTip1.SetToolTip(lblNoSearch, sCaution)
         ToolTip1.SetToolTip(lblValues, sCaution)

      End If  ' caution messages - not for EOM, not for bIsFASB

      sCaution = " Click Help(?) for more information about History files. "
      ToolTip1.SetToolTip(lblHistory, sCaution)

      sCaution = " If unsure which to use, click Help(?) for more information. "
      ToolTip1.SetToolTip(RB1, sCaution)
      ToolTip1.SetToolTip(RB2, sCaution)

      sCaution = " For rapid change, click once, then hold down the Enter key. "
      ToolTip1.SetToolTip(btnCalcFromPrior, " Click to select prior month. ")
      ToolTip1.SetToolTip(btnCalcFromNext, " Click to select the next month. ")
      sCaution = " Click Help(?) for more information regarding dates. " & smFeed _
      & " Click Prior or Next to change. "
      ToolTip1.SetToolTip(lblCalcDate1, sCaution)
      ToolTip1.SetToolTip(lblCalcDate2, sCaution)
      ToolTip1.SetToolTip(lblCalcFrom, sCaution)
      ToolTip1.SetToolTip(lblCaclThru, sCaution)
      ToolTip1.SetToolTip(lblCalc, sCaution)

      '    user invokes Main Menu - not subs or functions
      psubMyMainMenu()

      DP1.BringToFront()
      lblDP1.BringToFront()

      '   here to fix cursor - necessary because of loading.
      Me.Cursor = Cursors.Default

      Try                                       'no error when run under framework 1.1
         ' Maximizing is wrapped in a Try, and an exception here is ignored so loading continues.
         Me.WindowState = FormWindowState.Maximized
      Catch ex As Exception

      End Try
      psubleaveBoxes()
      psubPanelHistoryVisible()

      ' The label switches from "Date Help" to "Screen Help". btnF1_Click checks this text for
      ' "DATE" to choose between date help and screen help.
      LabelF1.Text = modLabelSetText(LabelF1, "Screen Help  F1")
      LabelF1.Visible = True
      ' qsubMoveCursor receives the list built above, starting with lboxFields.
      qsubMoveCursor(alMoveCursorArray)

      PanelCalc.Focus()

   End Sub

#Region " User hits Esc to go back to menu. Also maximizes screen, centers frmMain. "

   Private Sub MasterPPQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      '   maximize screen problem when escape is used.
      smKeyDown = e.KeyCode

      Select Case smKeyDown
         Case "27"   ' Esc
            psubClose()
         Case "112"  ' F1
            Dim eFake As New EventArgs
            btnF1_Click(btnF1, EventArgs.Empty)
         Case "113"  ' F2

         Case "114"  ' F3

         Case "115"  ' F4
            Select Case imReportNumber
               ' F4 acts only for reports 97 and 99, the ones whose visible output option is
               ' screen records.
               Case 97, 99
                  ' mouseevent has not effect, so just sending null values
                  Dim eFake = New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                  LabelCRTRecords_MouseUp(sender, eFake)

            End Select
         Case "116"  ' F5

         Case "117"  ' F6

         Case "118"  ' F7
            psubF7()
         Case "119"  ' F8

         Case "120"  ' F9

         Case "13", "40"     ' Enter or down arrow moves to the next box.
            ' While the date picker has focus, Enter and down arrow are left to it. Otherwise they
            ' advance only while the values box is being updated.
            If Me.ActiveControl Is DP1 Then
            ElseIf bUpdatingTBoxValues Then
               psubNextBox()
            End If

         Case "38"  ' up arrow moves to the prior box
            ' Up arrow moves back only when the date picker is not focused and bUpdatingTBoxValues
            ' is True.
            If Me.ActiveControl Is DP1 Then
            ElseIf bUpdatingTBoxValues = False Then
            Else
               psubPriorBox()
            End If

      End Select

   End Sub
#End Region


#Region " PRINTING "

#End Region

   Private Sub btnF1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      ' Date help runs only while the F1 label text contains "DATE"; otherwise quick help topic
      ' B40 is shown.
      If InStr(UCase(LabelF1.Text), "DATE") < 1 Then
         If Not bEOM Then
            qsubQuickHelp("B40")
         Else
            qsubQuickHelp("B40")
         End If
      Else
         psubF1()
      End If
   End Sub

   Private Sub btnF0_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      ' The four button handlers differ only in the two flags read by psubF4: detail or
      ' totals-only, printer or screen. F0 is printer records, F2 printer totals, F3 screen
      ' records and F4 screen totals.
      bmReportDetail = True
      bmReportPrinter = True
      psubF4()
   End Sub

   Private Sub btnF2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      bmReportDetail = False
      bmReportPrinter = True
      psubF4()
   End Sub

   Private Sub btnF3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      bmReportDetail = True
      bmReportPrinter = False
      psubF4()
   End Sub

   Private Sub btnF4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
      bmReportDetail = False
      bmReportPrinter = False
      psubF4()
   End Sub

   Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      ' Esc and this button both close through psubClose.
      psubClose()
   End Sub

End Class
