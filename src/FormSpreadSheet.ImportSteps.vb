Option Strict Off
Option Explicit On

''' <summary>
''' Import records (bmSSAddNew) or edit records using a spreadsheet. Step 1: the Field Table
''' (which worksheet column holds which field; import) or a copy of all records to the Clipboard
''' (edit). Step 2: the worksheet rows, pasted or from the file the Field Table read, are tested
''' one by one into alnew. Step 3: the accepted records are added to (or replace, or update) the
''' Master File, which is recalculated and saved. The caller holds the "M" lock and has read the
''' Master File into almRecords.
''' </summary>
Partial Public Class FormSpreadSheet

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblOldMasterCount As System.Windows.Forms.Label
    Friend WithEvents lblMasterFileNewCount As System.Windows.Forms.Label
    Friend WithEvents tboxTester As System.Windows.Forms.TextBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents Lbar5 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBar7 As System.Windows.Forms.Label
    Friend WithEvents Lbar8 As System.Windows.Forms.Label
    Friend WithEvents LblImportImage As System.Windows.Forms.Label
    Friend WithEvents LabelSlide As System.Windows.Forms.Label

    ' Worksheet column number of each field (999 = several columns, see almColumnLetters).
    Private alAddNewColumnNumbers As ArrayList
    ''' <summary>
    ''' Packed records accepted by psubTestFields during Step 2; Step 3 adds them to almRecords or
    ''' uses them to replace records with the same ID.
    ''' </summary>
    Private alnew As ArrayList
    ''' <summary>
    ''' Zero-filled 12-character IDs seen so far in this Step 2 run, including duplicates;
    ''' pfunCheckID uses them to find a repeated ID within the worksheet.
    ''' </summary>
    Private alImportedIDs As ArrayList
    ''' <summary>
    ''' Set by each pfunCheckID call and read by its caller right after the call.
    ''' </summary>
    Private bDuplicateID As Boolean
    Private bNegativeAmountDetected As Boolean
    Private bStepTwoStuffWasInitialized As Boolean
    Private bStepTwoWasExecuted As Boolean
    Private dLV1TotalAmount As Decimal
    Private dLV1TotalBalance As Decimal
    Private dTotal2 As Decimal
    Private filler As ListViewItem
    Private iAppendStrippedOffCount As Integer
    Private iBadAmountRows As Integer
    ''' <summary>
    ''' Indexes 1 to 3 match the caution numbers of psubDisplayCautionMessage, and index 0 is not
    ''' used. A nonzero entry means that caution was already added to serr during this run.
    ''' </summary>
    Private iCautionWasDisplayed(3) As Integer
    ''' <summary>
    ''' Per-field count of values assigned from a column or a default, sized imMaxFields + 1 so
    ''' field numbers index it directly.
    ''' </summary>
    Private iColumns() As Integer
    Private iColumnsAssigned As Integer
    Private iEarlierBeginDate As Integer
    Private iExponentCount As Integer
    Private iIDSize As Integer
    Private iLaterBeginDate As Integer
    Private iNotesColumns() As Integer = New Integer() {}
    Private iNotify As Integer
    Private iOutNumberOfColumns As Integer
    ''' <summary>
    ''' Copy of iaFLen made for each Step 2 run, with the ID field forced to at least 1 so that
    ''' psubTestFields never skips the ID.
    ''' </summary>
    Private iTempFieldLengths() As Integer
    Private ierr As Integer
    Private iFile(2, 2) As Integer
    Private mFilesOpened As New MenuItem
    Private mMenuFileOpen As New MenuItem
    ''' <summary>
    ''' Credit code carried from row to row; a row with a blank column 3 reuses the previous row's
    ''' value.
    ''' </summary>
    Private sAlvonia As String = ""
    Private sAlvoniaCreditGL As String = ""
    ' A column value can not hold the row separator, so no imported value carries this
    ' stored-value marker.
    Private sAppend As String = cmChar
    Private serr As String = ""
    Private shelp As String = ""
    ''' <summary>
    ''' Default record split into fields, with element i holding field i. psubTestFields copies each
    ''' element into samRecord before reading the worksheet value.
    ''' </summary>
    Private sNewDefault() As String
    Private sPreviousOpenedFile As String = ""
    ''' <summary>
    ''' List of recently opened files, saved when the form closes and shown on the File menu.
    ''' </summary>
    Private sFilesToOpenName As String = smAPPU & "BrowseFiles-" & imCompanyNumber & ".txt"
    Private sRTBLinks() As String = New String() {}
    Private alMoveCursorArray As ArrayList
    Private bOkayToEnd As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Load and labels"

    ''' <summary>
    ''' Sets up the screen, then loads the column choices and the menu. psubInitialize runs last,
    ''' after the labels and the cursor list exist.
    ''' </summary>
    Private Sub FormSpreadSheet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text &= " for " & samCompanies(imCompanyNumber, 4)
        KeyPreview = True
        qsubSetFormSizes(Me)
        With PanelScreens
            .Left = 2
            .Top = 0
        End With
        ' Its picture box (the resize keeps it as wide as the panel) covers the base form's button
        ' bar, whose F4 showed beside the panel and answered no click.
        psubModColorBlueFade(Me, PanelScreens)
        For Each lbl As Label In New Label() {LabelF1, LabelF2, LabelF3, LabelEsc, LabelStep1, LabelStep2, LabelStep3}
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next
        ' The Default record can be edited only in edit mode, and the F2 key handler checks this
        ' same visibility.
        LabelF2.Visible = Not bmSSAddNew
        ' The steps are listed in screen order, followed by Esc, and the list is handed to
        ' qsubMoveCursor after each step.
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelStep1)
            .Add(LabelStep2)
            .Add(LabelStep3)
            .Add(LabelEsc)
        End With
        psubLoadColumnChoices()
        psubMyMainMenu()
        psubInitialize()
        Me.Cursor = Cursors.Default
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub LabelStep1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelStep1.MouseUp
        If e.Button = MouseButtons.Left Then psubStepOne()
    End Sub
    Private Sub LabelStep2_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelStep2.MouseUp
        ' Step 2 from the Clipboard; an empty paste gives an empty list, which psubStepTwo
        ' ignores.
        If e.Button = MouseButtons.Left Then psubStepTwo(pfunPastedRows())
    End Sub
    Private Sub LabelStep3_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelStep3.MouseUp
        If e.Button = MouseButtons.Left Then psubStepThree()
    End Sub
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then FieldListing_Click(sender, e)
    End Sub
    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = MouseButtons.Left Then btnf2_Click(sender, e)
    End Sub
    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = MouseButtons.Left Then btnf3_Click(sender, e)
    End Sub
    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then btnEscape_Click(sender, e)
    End Sub

    ''' <summary>
    ''' KeyPreview, set in Load, lets the form see these keys before the focused control does.
    ''' </summary>
    Private Sub FormSpreadSheet_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape : btnEscape_Click(sender, e)
            Case Keys.F1 : FieldListing_Click(sender, e)
            Case Keys.F2 : If LabelF2.Visible Then btnf2_Click(sender, e)
            Case Keys.F3 : btnf3_Click(sender, e)
        End Select
    End Sub

    Private Sub FormSpreadSheet_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        psubmodLVSaveMenuFiles(sFilesToOpenName)
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Nothing reaches the Master File before Step 3.
        bmReplaceMasterFileWithImportedRecords = False
        Me.Close()
    End Sub

    ''' <summary>Opens the worksheet in its own program (Excel).</summary>
    Private Sub btnf3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cOpenAFile2 As New ClassOpenAFile2012Dec
        OpenFileDialog1.Filter = cOpenAFile2.ClassOpenAFileBrowseFilters(1)
        OpenFileDialog1.Title = "Open a file to launch Excel.exe"
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            sPreviousOpenedFile = OpenFileDialog1.FileName
            psubUpdateClonedMenu()
            qsubShell(OpenFileDialog1.FileName, "", False)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>Edits the Default record, whose values fill fields a worksheet leaves blank.</summary>
    Private Sub btnf2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Record 0 of almRecords is the Default record. It is unpacked into samRecord for
        ' FieldsABC to edit, and imWhat and imListBoxNumber are set before the dialog opens.
        modUnpack(CStr(almRecords(0)))
        imWhat = 2
        imListBoxNumber = 0
        bmChanged = False
        Dim f As New FieldsABC
        Try
            f.ShowDialog(Me)
        Finally
            f.Dispose()
        End Try
        ' The record is repacked only when the dialog reports a change. psubInitializeStepTwo
        ' reads almRecords(0), so an edit made here affects the defaults of the next Step 2 run.
        If bmChanged Then almRecords(0) = modPack()
        bmChanged = False
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    Private Sub lblClick1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        qsubQuickHelp("F60")
    End Sub

    Private Sub lblClick2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        qsubQuickHelp("FORMADJUSTMENT01")
    End Sub

    ''' <summary>Import a file: its rows go straight to Step 2.</summary>
    Private Sub OpenFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cOpenAFile2 As New ClassOpenAFile2012Dec
        OpenFileDialog1.Filter = cOpenAFile2.ClassOpenAFileBrowseFilters(1)
        OpenFileDialog1.Title = "Open a file to import records"
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            sPreviousOpenedFile = OpenFileDialog1.FileName
            psubUpdateClonedMenu()
            psubStepTwo(pfunFileRows(sPreviousOpenedFile))
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>A previously opened file from the File menu; its text starts with its number.</summary>
    Private Sub SetFileNameFalse_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The first two characters of the menu text are trimmed and parsed, so "3 Book.xls" gives
        ' 3 and "12 Book.xls" gives 12.
        Dim iWhich As Integer = CInt(Trim(CType(sender, MenuItem).Text.Substring(0, 2)))
        Dim sFileName As String = sqModFileNames(iWhich)
        If qfunDoesFileExist(sFileName) Then
            ' The path that is read is sqModFullFileName, not sFileName.
            sPreviousOpenedFile = Trim(sqModFullFileName)
            psubUpdateClonedMenu()
            psubStepTwo(pfunFileRows(sPreviousOpenedFile))
        Else
            qfunMsgBox(sFileName & smFeed & "Path\File does not exist." & smFeed, "Invalid path/file", "O", "O", "1")
        End If
    End Sub

#End Region

#Region "Steps"

    Private Sub psubStepOne()
        If bmSSAddNew Then
            ' The Field Table screen saves the column letters and hands back, in MLVText, the
            ' file holding the rows it read.
            MLVText = ""
            Dim f As New FormSpreadImport
            Try
                f.ShowDialog(Me)
            Finally
                f.Dispose()
            End Try
            ' The Field Table screen may have saved new column letters, so the choices are
            ' reloaded before Step 2 builds its tables from them.
            psubLoadColumnChoices()
            ' A blank MLVText means no file was read, so Step 2 does not run.
            If Trim(MLVText) <> "" Then psubStepTwo(modDataFunReadAnyFile(MLVText, "Worksheet records"))
        Else
            ' Every field in use, in field order, with its name as column heading; Step 2 reads
            ' the edited rows back in the same order.
            Dim al As New ArrayList
            Dim sLine As String = ""
            ' Fields with length 0 are left out, which matches the edit-mode reading in
            ' psubTestFields, where those fields take no column.
            For i As Integer = 1 To imMaxFields
                If iaFLen(i) > 0 Then sLine &= saShortFName(i) & vbTab
            Next
            al.Add(sLine.TrimEnd(CChar(vbTab)))
            ' Starts at 1 so that the Default record is not copied.
            For r As Integer = 1 To almRecords.Count - 1
                modUnpack(CStr(almRecords(r)))
                sLine = ""
                For i As Integer = 1 To imMaxFields
                    If iaFLen(i) > 0 Then
                        If saFType(i) = "D" Then sLine &= ShowAnyDate(samRecord(i)) & vbTab Else sLine &= samRecord(i) & vbTab
                    End If
                Next
                al.Add(sLine.TrimEnd(CChar(vbTab)))
            Next
            Dim sPathAndFilename As String = modfungetVALRERELUserFolderpath() & msTempFile
            modDatasubSaveAnyFileNew(sPathAndFilename, "ReportView", al, True)
            qsubSetDataObjectFromAFile(sPathAndFilename)
            ' al.Count - 1 leaves out the heading line.
            qsubOK(CStr(al.Count - 1) & " records and their column headings have been copied to the Clipboard." & smFeed & smFeed _
                   & "Paste them into a worksheet, change field values (not the " & saFName(30) & "), copy the rows back and click Step 2." & smFeed, "Step 1")
            LabelStep2.Visible = True
        End If
        qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>The Clipboard's rows, TABs becoming the field separator.</summary>
    Private Function pfunPastedRows() As ArrayList
        Dim al As New ArrayList
        Dim s As String = qfunGetClipboardArray()
        ' CRLF is turned into LF before splitting, so rows ending in either CRLF or LF split the
        ' same way.
        For Each sLine As String In Split(s.Replace(vbCrLf, vbLf), vbLf)
            ' Blank lines are dropped, and TABs become cmChar, the separator psubTestFields splits
            ' on.
            If Trim(sLine) <> "" Then al.Add(sLine.Replace(vbTab, cmChar))
        Next
        If al.Count = 0 Then qsubIsPastingOkay()
        Return al
    End Function

    Private Function pfunFileRows(ByVal sFile As String) As ArrayList
        Dim o As New ClassOpenAFile2012Dec
        Dim al As ArrayList = o.ClassOpenAFileReadAFile(Me, sFile, "", "", False, True)
        ' On failure the returned list holds message text instead of rows. The text is joined and
        ' shown unless it reads "CANCELED", and imError is cleared so later tests do not see it.
        If imError <> 0 Then
            Dim sMsg As String = ""
            For Each s As String In al
                sMsg &= s
            Next
            imError = 0
            If UCase(sMsg) <> "CANCELED" Then qsubOK(sMsg, "Results")
            ' An empty list makes psubStepTwo exit without changing anything.
            Return New ArrayList
        End If
        Return al
    End Function

    ''' <summary>Sets up the field-to-column tables for a run of psubTestFields.</summary>
    Private Sub psubInitializeStepTwo()
        ' Every counter and list is reset, so a second Step 2 run starts fresh instead of adding
        ' to the first run's results.
        alnew = New ArrayList
        alImportedIDs = New ArrayList
        serr = ""
        shelp = ""
        ierr = 0
        iBadAmountRows = 0
        iAppendStrippedOffCount = 0
        iColumnsAssigned = 0
        iEarlierBeginDate = 0
        iLaterBeginDate = 0
        iExponentCount = 0
        iIDSize = 0
        dLV1TotalAmount = 0
        dLV1TotalBalance = 0
        dTotal2 = 0
        bNegativeAmountDetected = False
        iCautionWasDisplayed = New Integer(3) {}
        ReDim iColumns(imMaxFields + 1)
        ReDim iTempFieldLengths(imMaxFields + 1)
        For i As Integer = 1 To imMaxFields
            iTempFieldLengths(i) = iaFLen(i)
        Next
        ' ID numbers always come from the worksheet or the system.
        iTempFieldLengths(imMaxFields) = Math.Max(1, iaFLen(imMaxFields))
        ' The leading " " and separator make element 0 a filler, so sNewDefault(i) is field i.
        ' This is the same indexing trick psubTestFields uses for rows.
        sNewDefault = Split(" " & cmChar & CStr(almRecords(0)), cmChar)
        ' A Default record with fewer fields is padded so that every field index up to imMaxFields
        ' exists.
        If UBound(sNewDefault) < imMaxFields Then ReDim Preserve sNewDefault(imMaxFields)
        ' Calculated fields do not come from the Default record.
        For i As Integer = 23 To 29
            sNewDefault(i) = ""
        Next
        ' The ID field never takes the Default record's ID.
        sNewDefault(imMaxFields) = ""
        alAddNewColumnNumbers = New ArrayList
        ' Element 0 is a placeholder, so alAddNewColumnNumbers(i) belongs to field i.
        alAddNewColumnNumbers.Add(0)
        For i As Integer = 1 To imMaxFields
            Dim sLetter As String = ""
            ' Fields past the end of almColumnLetters get no column, stored as 0.
            If i < almColumnLetters.Count Then sLetter = Trim(CStr(almColumnLetters(i)))
            ' A comma-separated list is stored as 999, and psubTestFields re-reads the letters
            ' themselves from almColumnLetters(i).
            If InStr(sLetter, ",") > 0 Then
                alAddNewColumnNumbers.Add(999)
            ElseIf sLetter = "" Then
                alAddNewColumnNumbers.Add(0)
            Else
                alAddNewColumnNumbers.Add(modfunGetSSColumnNumber(sLetter))
            End If
        Next
        Dim alNotes As New ArrayList
        ' The entry after the last field, when present, holds the comma-separated note columns.
        If almColumnLetters.Count > imMaxFields + 1 Then
            For Each sLetter As String In Split(CStr(almColumnLetters(imMaxFields + 1)), ",")
                If Trim(sLetter) <> "" Then alNotes.Add(modfunGetSSColumnNumber(Trim(sLetter)))
            Next
        End If
        iNotesColumns = CType(alNotes.ToArray(GetType(Integer)), Integer())
        iOutNumberOfColumns = 0
        ' Counts the fields that take a column in edit mode. psubTestFields flags an edit row with
        ' fewer columns than this.
        For i As Integer = 1 To imMaxFields
            If iTempFieldLengths(i) > 0 Then iOutNumberOfColumns += 1
        Next
        ModIDReadMasterCreateIDCreateList(False, QBoxPB)
        ' Notes are opened only for an import with additional reporting, and only once; Step 3
        ' saves them under the same conditions.
        If bmSSAddNew And bmAdditionalReporting And bmmodIDNotesIsOpen = False Then modIDsubNotesOpen("C")
        bStepTwoStuffWasInitialized = True
    End Sub

    Private Sub psubStepTwo(ByVal alRows As ArrayList)
        If alRows Is Nothing OrElse alRows.Count = 0 Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        psubInitializeStepTwo()
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        For iRow As Integer = 0 To alRows.Count - 1
            psubTestFields(iRow, CStr(alRows(iRow)))
            ' The limit is checked after each row, and the Default record is counted in
            ' almRecords. With ibShortCount 50 and 40 records plus the Default, the loop stops
            ' after 9 are accepted, when 41 + 9 reaches 50, leaving 49 records as the message
            ' says.
            If bShortFile And bmSSAddNew And almRecords.Count + alnew.Count >= ibShortCount Then
                serr &= "Demo: only " & Format(ibShortCount - 1, "#0") & " records can be held." & smFeed
                Exit For
            End If
        Next
        ListView1.EndUpdate()
        ListView1.Visible = True
        ' The text box fills the space above the list but is never shorter than 40.
        RTB1.Height = Math.Max(40, ListView1.Top - RTB1.Top)
        bStepTwoWasExecuted = True
        Dim sMsg As String = CStr(alnew.Count) & modfunPlural(alnew.Count, " record was", " records were") & " accepted." & smFeed
        If ierr > 0 Or iBadAmountRows > 0 Then
            sMsg &= CStr(ierr) & modfunPlural(ierr, " error was", " errors were") & " found." & smFeed & smFeed & serr
        ElseIf serr <> "" Then
            sMsg &= smFeed & serr
        End If
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, sMsg)
        ' Import adds to the existing records; the Count - 1 leaves out the Default record. With
        ' 100 records and 30 accepted, the result is 130 for import, 100 for edit and 30 for
        ' replace.
        Dim iAfter As Integer = almRecords.Count - 1 + alnew.Count
        ' In edit mode rows replace records, so the count can only grow to the number of rows.
        If bmReplaceMasterFileWithImportedRecords Or Not bmSSAddNew Then iAfter = Math.Max(almRecords.Count - 1, alnew.Count)
        If bmReplaceMasterFileWithImportedRecords Then iAfter = alnew.Count
        lblMasterFileNewCount.Text = "Master File count after " & Format(iAfter, "#,###0")
        lblMasterFileNewCount.Visible = True
        LabelStep3.Text = modLabelSetText(LabelStep3, "Step 3  Update the Master File with " & alnew.Count & modfunPlural(alnew.Count, " record", " records"))
        ' Step 3 is offered only when at least one row was accepted and ierr is 0. iBadAmountRows
        ' is not tested here.
        LabelStep3.Visible = (alnew.Count > 0 And ierr = 0)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Import adds the accepted records (or replaces all records but the Default); edit replaces
    ''' each record of the same ID. The Master File is then recalculated and saved.
    ''' </summary>
    Private Sub psubStepThree()
        ' Step 2 must have run since the last Step 3, and it must have accepted at least one
        ' record.
        If Not bStepTwoWasExecuted OrElse alnew Is Nothing OrElse alnew.Count = 0 Then Exit Sub
        Dim iNotFound As Integer = 0
        If bmSSAddNew Then
            ' Replacing keeps only the Default record before the new records are added.
            If bmReplaceMasterFileWithImportedRecords Then
                Dim sDefault As String = CStr(almRecords(0))
                almRecords = New ArrayList
                almRecords.Add(sDefault)
            End If
            almRecords.AddRange(alnew)
        Else
            ' alIDs follows almRecords index for index, so an IndexOf result is the position of
            ' the record to replace.
            Dim alIDs As New ArrayList
            For i As Integer = 0 To almRecords.Count - 1
                modUnpack(CStr(almRecords(i)))
                ' Zero-filling to 12 characters lets "45" and "000000000045" match.
                alIDs.Add(modZeroFill(Trim(samRecord(30)), 12))
            Next
            For Each sRecord As String In alnew
                modUnpack(sRecord)
                Dim i As Integer = alIDs.IndexOf(modZeroFill(Trim(samRecord(30)), 12))
                ' Index 0 is the Default record, so a row is never matched to it, and an ID found
                ' nowhere counts as not found.
                If i > 0 Then
                    almRecords(i) = sRecord
                Else
                    iNotFound += 1
                End If
            Next
        End If
        Me.Cursor = Cursors.WaitCursor
        ' The whole Master File is recalculated with both dates set to smDate before it is saved.
        qsubCalculateMasterFile(smDate, smDate, "")
        qsubSaveMasterFile(2)
        If bmSSAddNew And bmAdditionalReporting And bmmodIDNotesIsOpen Then modIDsubSaveTheNotesFile()
        Me.Cursor = Cursors.Default
        Dim sMsg As String = "The Master File has been updated and now holds " & CStr(almRecords.Count - 1) & " records." & smFeed
        If iNotFound > 0 Then sMsg &= CStr(iNotFound) & modfunPlural(iNotFound, " row's ", " rows' ") & saFName(30) & " matched no record and was left out." & smFeed
        qsubOK(sMsg, "Master File updated")
        ' The flag is cleared so the same records cannot be applied twice.
        bStepTwoWasExecuted = False
        LabelStep3.Visible = False
        Me.Close()
    End Sub

#End Region

#Region "Row tests"

    ''' <summary>
    ''' Returns the row's ID: a blank one gets the next free number. bDuplicateID tells that the
    ''' ID was already used by an earlier row or, on import, by a Master File record.
    ''' </summary>
    Private Function pfunCheckID(ByVal sID As String) As String
        bDuplicateID = False
        If Trim(sID) = "" Then
            ' A blank ID takes the next number, which ModIDAssignNextID places in samRecord(30);
            ' it is zero-filled to the longest ID length.
            ModIDAssignNextID(True)
            sID = modZeroFill(samRecord(30), imodLongestIDLength)
        Else
            sID = Trim(sID)
            Dim sKey As String = modZeroFill(sID, 12)
            ' In import mode an ID already in the Master File is a duplicate. In edit mode a
            ' matching Master File ID is expected, so only earlier worksheet rows count as
            ' duplicates.
            If bmSSAddNew AndAlso alModIDNumbers.IndexOf(sKey) >= 0 Then bDuplicateID = True
            If alImportedIDs.IndexOf(sKey) >= 0 Then bDuplicateID = True
            ' New import IDs are added to alModIDNumbers, and the list is sorted again so later
            ' lookups include them.
            If bmSSAddNew And Not bDuplicateID Then
                alModIDNumbers.Add(sKey)
                alModIDNumbers.Sort()
            End If
        End If
        ' Every ID, a duplicate included, is recorded, so a third row with the same ID is flagged
        ' as well.
        alImportedIDs.Add(modZeroFill(sID, 12))
        Return sID
    End Function

    ''' <summary>
    ''' Cautions (once an import): 1 an Alternate begin date without an Alternate amount, 2 an
    ''' Alternate amount whose sign differs from the amount, 3 an amount rounded to cents.
    ''' </summary>
    Private Sub psubDisplayCautionMessage(ByVal irow As Integer, ByVal iWhich As Integer, ByVal sText As String)
        ' Callers check this entry before calling, which is how each caution appears only once per
        ' run.
        iCautionWasDisplayed(iWhich) = 1
        Dim s As String = cmBold & "Caution, row " & irow + 1 & ": " & sText & smFeed
        Select Case iWhich
            Case 1 : s &= saFName(18) & " is entered but " & saFName(19) & " is zero." & smFeed
            Case 2 : s &= saFName(19) & " and " & saFName(4) & " have different signs." & smFeed
            Case 3 : s &= saFName(4) & " has been rounded to two decimal places." & smFeed
        End Select
        serr &= s & "(shown for the first such row only)" & smFeed & smFeed
    End Sub

    ''' <summary>
    ''' Field against field: a term for Methods 1, 2, 6 and 8, a Review date for Methods 3 and 7,
    ''' an Alternate amount only with its begin date, disposal not before acquisition. The record
    ''' is then calculated as of smDate for the list's balance. imError and shelp tell a conflict.
    ''' </summary>
    Private Sub psubTestFieldToField()
        imError = 0
        shelp = ""
        ' The method comes from field 6 through modGetSam6, and these checks read samRecord as
        ' psubTestFields left it.
        Dim sMethod As String = modGetSam6()
        Select Case sMethod
            Case "1", "2", "6", "8"
                ' The term in field 7 must be numeric; a blank or non-numeric value fails as if it
                ' were zero.
                If Not IsNumeric(samRecord(7)) OrElse CDec(samRecord(7)) <= 0 Then
                    shelp &= saFName(7) & " must be greater than 0 for Method " & sMethod & "." & smFeed
                End If
            Case "3", "7"
                If Trim(samRecord(12)) = "" Then
                    shelp &= saFName(12) & " is required for Method " & sMethod & "." & smFeed
                ElseIf Trim(samRecord(3)) <> "" AndAlso modGetDate(samRecord(12), True) < modGetDate(samRecord(3), True) Then
                    shelp &= saFName(12) & " is earlier than " & saFName(3) & "." & smFeed
                End If
        End Select
        If IsNumeric(samRecord(19)) AndAlso CDec(samRecord(19)) <> 0 AndAlso Trim(samRecord(18)) = "" Then
            shelp &= saFName(19) & " requires " & saFName(18) & "." & smFeed
        End If
        If Trim(samRecord(21)) <> "" AndAlso Trim(samRecord(3)) <> "" AndAlso modGetDate(samRecord(21), True) < modGetDate(samRecord(3), True) Then
            shelp &= saFName(21) & " is earlier than " & saFName(3) & "." & smFeed
        End If
        ' Any conflict text stops the check before the calculation, so a rejected row is never
        ' calculated.
        If shelp <> "" Then
            imError = 1
            Exit Sub
        End If
        ' amCF is grown to 15 elements when it is too short, and ReDim Preserve keeps any existing
        ' values.
        If amCF Is Nothing OrElse UBound(amCF) < 13 Then ReDim Preserve amCF(14)
        ' Both calculation dates are smDate, and psubTestFields then reads the resulting balance
        ' from amCR(3) for the list.
        amCF(1) = smDate
        amCF(2) = smDate
        qsubCalcOneRecord(1)
        ' Any imError left by the calculation is cleared, so only conflicts found in shelp make
        ' psubTestFields reject the row.
        imError = 0
    End Sub

#End Region

End Class
