Public Class FormExport
    Inherits System.Windows.Forms.Form
    Dim bamIloaded As Boolean = False
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' The file name depends on the company code and company number. For LSQ, FormExport_Load adds
    ''' Detail or LSBO to it.
    ''' </summary>
    Friend sFilename As String = "ParamExport" & ModCustomer.samCompanies(0, 1) & ModCustomer.imCompanyNumber & ".txt"
    Friend bInitializing As Boolean = False
    Friend iErrorPosition As Integer = 0
    Friend sTestResults As String = ""

#Region "new methods"
    ' "new" methods are simply those that do NOT have ModForm methods
    ' ---- array methods
    ' -
    Private Sub psubinitialize()
        ' sets up fields on the screen
        lblFieldName.Text = ""
        lblShortName.Text = ""
        lblExportName.Text = ""
        ModID.bmmodIDExportNotes = False
        bInitializing = True

        ' build list of fields on the screen
        ' each time through the loop is a line on the screen
        Dim k As Integer = 0
        Dim bOK As Boolean = True

        ' SLQ drops fields 20 and 26 to 29 without checking iaFLen. Other company codes drop
        ' fields whose iaFLen is 0, and SLQ and LSQ hide CBNotes.
        For k = 1 To moddata.imMaxFields
            bOK = True
            ' check field length
            Select Case UCase(ModCustomer.samCompanies(0, 1))
                Case "SLQ"
                    ' additional constraints for SLQ
                    ' for other fields: if data field is 0 field is not in use
                    Select Case k
                        Case 20, 26 To 29
                            bOK = False
                    End Select
                    ' Now initialize Notes as always invisible
                    CBNotes.Visible = False

                Case "LSQ"
                    ' additional constraints for LSQ
                    ' for other fields: if data field is 0 field is not in use
                    ' Invisible and thus not checkable.  All info of all fields is exported to maintain accounting.
                    CBNotes.Visible = False
                    If moddata.iaFLen(k) = 0 Then bOK = False

                Case Else
                    If moddata.iaFLen(k) = 0 Then bOK = False
                    ' check for bmAdditionalReporting
                    If moddata.bmAdditionalReporting Then
                        CBNotes.Visible = True
                    End If
            End Select

            If bOK Then
                Dim r As System.Windows.Forms.ListViewItem
                Dim s As String
                ' add LV1 item
                If k < 10 Then
                    s = k & "  "
                Else
                    s = k
                End If
                r = New System.Windows.Forms.ListViewItem(s & "  " & moddata.saFName(k))
                r.SubItems.Add(ModCustomer.saShortFName(k))
                ModInvokeDelegates.ModInvokeListViewAddItem(LV1, r)
            End If
        Next k

        ' test the file
        Dim alFileInput As ArrayList = New ArrayList
        Dim bTestFileError As Boolean = False
        Try
            Dim sFile As String = moddata.modDataFunGetUserFolder(sFilename, True)
            Dim fs As IO.StreamReader = IO.File.OpenText(sFile)
            Do While fs.Peek <> -1
                alFileInput.Add(fs.ReadLine)
            Loop
            fs.Close()
            ' True here means the whole file was read. False sends initialization to the company's
            ' stored list instead.
            bTestFileError = True
        Catch
            bTestFileError = False
        End Try

        ' set default values
        RBYes.Checked = False
        RBNo.Checked = True
        ModCustomer.bmExportFieldNames = False
        CBNotes.Checked = False       ' Notes are only exported if you has specifically designated additional fields to be reported. Default is false.

        ' get input values
        If bTestFileError Then
            Try
                If alFileInput.Count >= 1 Then
                    If UCase(CStr(alFileInput(0))) = "TRUE" Then
                        ModCustomer.bmExportFieldNames = True
                        RBYes.Checked = True
                        RBNo.Checked = False
                    End If
                    If alFileInput.Count > 1 Then
                        ' add commas if necessary and set the datatable value
                        ModCustomer.samCompanies(0, 16) = pfunremovecomma(alFileInput(1))
                        ' set TBox1 value
                        TBox1.Text = ModCustomer.samCompanies(0, 16)
                    End If
                End If
                If alFileInput.Count >= 3 Then
                    'Notes option:
                    If CStr(alFileInput(2)) = "TRUE" Then
                        CBNotes.Checked = True
                        ' Must be re-set at exprec, don't want any false positives.
                        ModID.bmmodIDExportNotes = True
                    End If
                End If
            Catch
            End Try
        Else
            ' When no file can be read, the stored list is normalized and psubSave writes a new
            ' file, so the next open reads that file.
            ModCustomer.samCompanies(0, 16) = pfunremovecomma(ModCustomer.samCompanies(0, 16))
            TBox1.Text = ModCustomer.samCompanies(0, 16)
            psubSave()
        End If
        psubPopulatelblExportName(ModCustomer.samCompanies(0, 16))
        bInitializing = False
    End Sub
#End Region
#Region "modForm methods with names different by company"
    ' ---- methods with same names
    ' various
#End Region
    ''' <summary>
    ''' Normalizes a field list. A blank list gives "1", and a list with any comma is returned as it
    ''' is. Two characters are converted with CInt, e.g. "07" gives "7", and a non-number gives "1".
    ''' Any other text is read as two-digit pairs.
    ''' </summary>
    Private Function pfunremovecomma(ByVal slist As String) As String
        ' removes any commas from slist
        ' makes sure all elements in list are valid fields
        If Trim(slist) = "" Then
            pfunremovecomma = "1"
            Exit Function
        ElseIf InStr(slist, ",") > 0 Then
            ' a list with commas is assumed OK for export
            pfunremovecomma = slist
            Exit Function
        ElseIf Len(slist) = 2 Then
            Try
                pfunremovecomma = CInt(slist)
            Catch
                pfunremovecomma = "1"
            End Try
            Exit Function
        End If
        ' test for even number
        Dim k As Integer = 0
        k = Len(slist)
        ' An odd length can't split into pairs, e.g. "123" gives "1".
        If k < 2 Or Int(k / 2) <> k / 2 Then
            pfunremovecomma = "1"
            Exit Function
        End If

        ' run test
        k = Len(slist)
        Dim kField As Integer = 0
        Dim j As Integer
        Dim sNewList As String = ""
        ' A pair is kept only if it is at most imMaxFields and its iaFLen is nonzero, e.g.
        ' "030512" gives "3,5,12" when all three fields are in use. One non-numeric pair makes the
        ' whole result "1", and so does a list where no pair is kept.
        For j = 1 To k Step 2
            Try
                kField = CInt(slist.Substring(j - 1, 2))
                If kField <= moddata.imMaxFields Then
                    If moddata.iaFLen(kField) <> 0 Then
                        If Trim(sNewList) = "" Then
                            sNewList = kField
                        Else
                            sNewList += "," & kField
                        End If
                    End If
                End If
            Catch ex As Exception
                pfunremovecomma = "1"
                Exit Function
            End Try
        Next j
        If Trim(sNewList) = "" Then
            sNewList = "1"
        End If
        pfunremovecomma = sNewList
    End Function
    ''' <summary>
    ''' Lists the comma separated export fields of sList, one "number  name" a line, in
    ''' lblExportName, and leaves in sTestResults the entries that name no field in use.
    ''' </summary>
    Private Sub psubPopulatelblExportName(ByVal sList As String)
        sTestResults = ""
        Dim sText As String = ""
        For Each sEntry As String In Split(sList, ",")
            sEntry = Trim(sEntry)
            If sEntry <> "" Then
                Dim k As Integer = 0
                If IsNumeric(sEntry) Then k = CInt(sEntry)
                If k >= 1 And k <= moddata.imMaxFields AndAlso moddata.iaFLen(k) > 0 Then
                    sText &= CStr(k) & "  " & moddata.saFName(k) & moddata.smFeed
                Else
                    sTestResults &= "Invalid field: " & sEntry & moddata.smFeed
                End If
            End If
        Next
        lblExportName.Text = sText
    End Sub
#Region "methods which focus on bounds"
    ' ---- methods that focus on bounds (size and shape of screen)
    Private Function pfunTestLength() As Boolean
        ' make sure field has at least one selection
        If Len(Trim(TBox1.Text)) < 1 Then
            moddata.ModForm.qfunMsgBox("At least one field must be selected.", "Field selection error", "K", "K", "1")
            pfunTestLength = False
            Exit Function
        End If
        psubPopulatelblExportName(TBox1.Text)
        ' sTestResults is read after psubPopulatelblExportName. Any text there blocks both save
        ' and continue.
        If sTestResults <> "" Then
            moddata.ModForm.qfunMsgBox(sTestResults, "Field selection error", "K", "K", "1")
            pfunTestLength = False
            Exit Function
        End If
        pfunTestLength = True
    End Function
    Private Sub psubFocus()
        With TBox1
            .Focus()
            .SelectionStart = 0
            .SelectionLength = 0
        End With
    End Sub
#End Region
#Region "methods which focus on houskeeping, including save functionality"
    ' ---- housekeeping methods (save, juka, and such
    Private Sub psubSave()
        ' saves TBox1 as the default list
        If pfunTestLength() Then
            Dim sSaveField As String = Nothing
            Dim alSaveList As New ArrayList

            ' save to field and data table
            sSaveField = TBox1.Text.Replace(" ", "")
            ModCustomer.samCompanies(0, 16) = sSaveField

            ' save whether field name is exported
            If ModCustomer.bmExportFieldNames Then
                sSaveField = "TRUE"
            Else
                sSaveField = "FALSE"
            End If
            alSaveList.Add(sSaveField)

            ' save export fields
            alSaveList.Add(ModCustomer.samCompanies(0, 16))
            ' Notes option
            sSaveField = "FALSE"
            ' Must be re-set at exprec, don't want any false positives.
            ModID.bmmodIDExportNotes = False
            ' Notes are saved as TRUE only when the box is both visible and checked. A hidden box
            ' always saves FALSE.
            If CBNotes.Visible Then
                If CBNotes.Checked Then
                    sSaveField = "TRUE"
                    ' Must be re-set at exprec, don't want any false positives.
                    ModID.bmmodIDExportNotes = True
                Else
                    ' not necessary, but...
                    ModID.bmmodIDExportNotes = False
                End If
            End If
            alSaveList.Add(sSaveField)

            ' write us exit
            moddata.modDatasubSaveAnyFileNew(sFilename, "Record Export Parameters", alSaveList, True)
            ' LabelF2.Visible acts as the unsaved-changes flag, and both F2 and psubclose test it.
            LabelF2.Visible = False
        End If
        psubFocus()
    End Sub
#End Region
#Region "methods which focus on Help"
    ' ---- help methods

    Private Sub psubHelp()
        ' E01 is set for FormHelpRTB and cleared afterwards, even when the dialog fails to open.
        moddata.smHelpDescription = "E01"
        Try
            Dim report As New FormHelpRTB
            report.ShowDialog(Me)
            report.Dispose()
        Catch ex As Exception
            ' bug trap
            moddata.ModForm.qfunMsgBox(ex.ToString, "Can't open FormHelpRTB from FormExport", "K", "K", "1")
        End Try
        moddata.smHelpDescription = ""
    End Sub
#End Region
#Region "methods which are localized to this form"
    ' ---- methods localized to this form
    ' select all fields
    Private Sub psubselectall()
        ' selects all fields
        Dim k As Integer
        ' Field 30 always goes first, even when iaFLen(30) is 0. It is followed by every other
        ' field with nonzero iaFLen in ascending order, e.g. fields 1, 2, 5 and 30 in use give
        ' "30,1,2,5".
        Dim kAllExportFields As String = "30"
        For k = 1 To moddata.imMaxFields
            If moddata.iaFLen(k) = 0 Or k = 30 Then
                ' do nothing
            Else
                kAllExportFields += "," & k
            End If
        Next k
        ' Setting TBox1.Text fires TextChanged. bInitializing keeps that handler from
        ' repopulating, and LabelF2 is shown here instead.
        bInitializing = True
        TBox1.Text = kAllExportFields
        ModCustomer.samCompanies(0, 16) = TBox1.Text
        psubPopulatelblExportName(ModCustomer.samCompanies(0, 16))
        bInitializing = False
        LabelF2.Visible = True
        psubFocus()
    End Sub
    Private Sub psubclose()
        ' check for changes
        If pfunTestLength() Then
            Dim msg As String = "Changes have occurred." & moddata.smFeed & moddata.smFeed _
            & "Continue without saving changes?"
            ' The user is asked only when LabelF2 shows unsaved changes, and answering C stays on
            ' the screen. Continuing never saves.
            If LabelF2.Visible Then
                If moddata.ModForm.qfunMsgBox(msg, "Unsaved changes", "YC", "C", "1") = "C" Then
                    psubFocus()
                    Exit Sub
                End If
            End If
            Dim e As New System.EventArgs
            moddata.ModForm.New22October2014_Closed(Me, e)
            ' When the form is shown with ShowDialog, setting DialogResult closes it and returns
            ' OK to the caller.
            DialogResult = DialogResult.OK
        End If
        psubFocus()
    End Sub
    Private Sub psubEscape()
        ' Cancel leaves the parameters file untouched.
        DialogResult = DialogResult.Cancel
    End Sub
#End Region
#Region "event handlers and their methods (calls as necessary)"
    Private Sub FormExport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        moddata.ModForm.qsubSetFormSizes(Me)
        ModCustomer.salPage = New ArrayList
        ModCustomer.salPage.AddRange(Me.Controls)
        moddata.ModForm.qsubSetControls(ModCustomer.salPage)
        ' salPage is emptied again so it doesn't keep holding this form's controls after setup.
        ModCustomer.salPage = New ArrayList
        ' The control heights below derive from iMyFormHeight, so they must follow this
        ' adjustment.
        moddata.iMyFormTop = moddata.iMyFormTop - SystemInformation.MenuHeight
        moddata.iMyFormHeight = moddata.iMyFormHeight + SystemInformation.MenuHeight
        Me.Height = moddata.iMyFormHeight
        RTB1.Height = moddata.iMyFormHeight - RTB1.Top
        LV1.Height = moddata.iMyFormHeight - LV1.Top
        lblExportName.Height = moddata.iMyFormHeight - lblExportName.Top
        lblSS.Height = lblExportName.Height
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            ' initialize with controls that will blink during the next screen
            'If you debug this and have problems with initializations, it may be easier to debug this if you define name of .text for problem alMoveCursor items below
            .Add(LabelF1)
            .Add(LabelF2)
            .Add(LabelF3)
            .Add(LabelEsc)
            .Add(LabelF4)
        End With
        ModColor.psubModColorBlueFade(Me, PanelScreens)

        Dim k As Integer
        Dim one As Label
        For k = 0 To alMoveCursorArray.Count - 1
            one = alMoveCursorArray(k)
            ModLabel.modLabelInit(one, 0, True, Trim(one.Text), "", True)
        Next k


        ' label the function key
        ' initialize LabelF2
        LabelF2.Visible = False
        ' initialize tooltips
        ToolTip1.SetToolTip(LabelF1, " Open the full Help screen. ")
        ToolTip1.SetToolTip(LabelF2, " Save current field selections and column name choice as the default. ")
        ToolTip1.SetToolTip(LabelF3, " Select all fields to be exported. ")
        ToolTip1.SetToolTip(LabelEsc, " Cancel any unsaved changes and exit to the Report Options screen. ")
        ToolTip1.SetToolTip(LabelF4, " Continue the Export process." + moddata.smFeed + " Does not save any changes you may have made. ")
        ToolTip1.SetToolTip(RBYes, " The first row in the Export File consists of Short Field Names. ")
        ToolTip1.SetToolTip(RBNo, " Do not Export Short Field Names.  Field values begin on the first row. ")
        ToolTip1.SetToolTip(TBox1, " Field numbers (separated by a comma) in their Export order. " + moddata.smFeed + _
                            " Click this box to enter field numbers.  Separate numbers with a comma. " + moddata.smFeed + _
                            " Or, click a listed field number to add. ")
        ToolTip1.SetToolTip(CBNotes, " Click to check/uncheck box. " + moddata.smFeed + _
                            " If checked, Notes will be included with export fields. ")
        Dim sToolTip As String = ""
        sToolTip = " Field number and column order in which values will be exported. "
        ToolTip1.SetToolTip(Label5, sToolTip)
        ToolTip1.SetToolTip(lblSS, sToolTip)
        ToolTip1.SetToolTip(lblExportName, sToolTip)
        ToolTip1.SetToolTip(LV1, " Click a field number to add it to export field list. ")

        ' special code in LSQ for BO/Detail
        Select Case moddata.smAPPU
            Case "LSQ"
                Dim sBODetail As String = "LSBO"
                Try
                    If InStr(UCase(ModCustomer.sqFileMaster), "DETAIL") > 0 Then
                        sBODetail = "Detail"
                    End If
                Catch
                End Try
                ' This must run before psubinitialize, which reads and may write sFilename. LSQ
                ' keeps separate defaults for Detail and LSBO files, and LSBO is kept when
                ' sqFileMaster can't be read.
                sFilename = "ParamExport" & sBODetail _
                    & ModCustomer.samCompanies(0, 1) & ModCustomer.imCompanyNumber & ".txt"
        End Select

        psubinitialize()
        Dim alholdFonts As New ArrayList
        If ModColor.alModColorChangeFontsForTheseForms.Count > 0 Then
            ' save array to re-set at the end of this procedure
            alholdFonts.AddRange(ModColor.alModColorChangeFontsForTheseForms)
        End If
        ' initialize array to change fonts
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        With ModColor.alModColorChangeFontsForTheseForms
            .Add(LV1)
            .Add(RTB1)
        End With
        ModColor.psubModColorSetFontSizes()
        If alholdFonts.Count > 0 Then
            ' reset array of fonts to change as they were for the rest of the program
            ModColor.alModColorChangeFontsForTheseForms = New ArrayList
            ModColor.alModColorChangeFontsForTheseForms.AddRange(alholdFonts)
        End If

        ' set up screen and screen focus
        Me.Text = Me.Text & " for " & ModCustomer.samCompanies(ModCustomer.imCompanyNumber, 4)
        RTB1.Font = moddata.ModForm.qRTBTemp.Font
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, "E01")
        With RTB1
            .SelectionStart = 0
            .SelectionLength = 0
        End With


        psubFocus()
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            ' bug trap
        End Try

        Me.Cursor = System.Windows.Forms.Cursors.Default
        bamIloaded = True
        ' get form back to top
        Me.TopMost = True
        Me.TopMost = False
        moddata.ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub
    Private Sub FormExport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        ' works for F1, F2, and Esc
        moddata.smKeyDown = e.KeyCode
        Select Case moddata.smKeyDown
            Case Keys.Escape
                psubEscape()
            Case Keys.F1
                psubHelp()
            Case Keys.F2
                ' F2 saves only when there are unsaved changes, matching the hidden LabelF2.
                ' KeyPreview is set, so these keys reach the form before its controls.
                If LabelF2.Visible Then
                    psubSave()
                End If
            Case Keys.F3
                If LabelF3.Enabled Then
                    psubselectall()
                End If
            Case Keys.F4
                psubclose()
            Case Else
                Exit Sub
        End Select
    End Sub
    Private Sub RBYes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBYes.CheckedChanged
        ' toggles radio buttons & sets variable
        ' if initializing, don't change anything
        If bInitializing Then
            ' do nothing
        Else
            ' Setting the buttons here raises CheckedChanged on both again, and bInitializing
            ' makes those nested calls do nothing.
            bInitializing = True
            If RBYes.Checked Then
                RBYes.Checked = False
                RBNo.Checked = True
            Else
                RBYes.Checked = True
                RBNo.Checked = False
            End If
            ' bmExportFieldNames follows RBYes as it stands after the toggle.
            If RBYes.Checked Then
                ModCustomer.bmExportFieldNames = True
            Else
                ModCustomer.bmExportFieldNames = False
            End If
            bInitializing = False
            LabelF2.Visible = True
        End If
    End Sub
    Private Sub RBNo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBNo.CheckedChanged
        ' toggles radio buttons & sets variable
        ' if initializing, don't change anything
        If bInitializing Then
            ' do nothing
        Else
            bInitializing = True
            If RBNo.Checked Then
                RBNo.Checked = False
                RBYes.Checked = True
            Else
                RBNo.Checked = True
                RBYes.Checked = False
            End If
            If RBYes.Checked Then
                ModCustomer.bmExportFieldNames = True
            Else
                ModCustomer.bmExportFieldNames = False
            End If
            bInitializing = False
            LabelF2.Visible = True
        End If
    End Sub
    Private Sub TBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBox1.TextChanged
        ' changes text box and populates lblExportName
        If Me.Visible Then
            ' if initializing, don't change anything
            If bInitializing Then Exit Sub
            ' Typing marks a change, and the typed list is the one saved and exported.
            If TBox1.Text <> ModCustomer.samCompanies(0, 16) Then
                LabelF2.Visible = True
            End If
            ModCustomer.samCompanies(0, 16) = TBox1.Text
            bInitializing = True
            psubPopulatelblExportName(TBox1.Text)
            bInitializing = False
        End If
    End Sub

    ''' <summary>
    ''' The Btn*_Click handlers have no Handles clause; ContextMenu1_Popup attaches them to its menu
    ''' items.
    ''' </summary>
    Private Sub BtnF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' help
        Dim selstart As Integer = TBox1.SelectionStart
        Dim sellength As Integer = TBox1.SelectionLength
        psubHelp()
        ' next 3 lines of code added 1/13/2008
        With TBox1
            .Focus()
            .SelectionStart = selstart
            .SelectionLength = sellength
        End With
    End Sub

    Private Sub BtnF4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' continue
        psubclose()
        psubFocus()
    End Sub
    Private Sub BtnEsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' exit
        psubEscape()
    End Sub
    Private Sub BtnF2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' save
        psubSave()
    End Sub
    Private Sub btnF3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubselectall()
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Keys flags convert to text such as "Tab, Shift". Tab, Shift+Tab and Ctrl+Tab are
        ' swallowed, and focus goes back to TBox1.
        moddata.smKeyDown = keyData.ToString
        Select Case UCase(moddata.smKeyDown)
            Case "TAB", "TAB, SHIFT", "TAB, CONTROL"
                psubFocus()
                Return True
        End Select
        Return False
    End Function

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim sender2 As System.Windows.Forms.Control = Me.ContextMenu1.SourceControl
        ' With no SourceControl, the menu is built as if RTB1 was clicked.
        If sender2 Is Nothing Then
            sender2 = RTB1
        ElseIf moddata.ModForm.qfunWasIClicked(RTB1) Then
            sender2 = RTB1
        End If

        ' make a new context menu
        Dim MyMenu As New System.Windows.Forms.ContextMenu
        With MyMenu.MenuItems

            Dim bBox As Boolean = moddata.ModForm.qfunAmIABox(sender2)

            .Add(Trim(LabelF1.Text).Replace("F1", ""), New System.EventHandler(AddressOf BtnF1_Click))
            '   add a separator
            .Add("-")
            If bBox Then
                ' get the box menu and add it to a new one
                Try
                    moddata.ModForm.qMenu = New ContextMenu
                    moddata.ModForm.qMenu.MenuItems.Clear()
                    moddata.ModForm.QsubBoxMenuAddTo(MyMenu)
                Catch
                    ContextMenu1.MenuItems.Clear()
                    Exit Sub
                End Try
                .Add("-")
            End If

            '       add appropriate menu item(s)
            .Add(Trim(LabelF2.Text).Replace("F2", ""), New System.EventHandler(AddressOf BtnF2_Click)).Enabled = LabelF2.Visible

            .Add("-")
            .Add(Trim(LabelF3.Text).Replace("F3", ""), New System.EventHandler(AddressOf btnF3_Click)).Enabled = LabelF3.Enabled

            '   add a separator
            .Add("-")
            .Add("Escape", New System.EventHandler(AddressOf BtnEsc_Click)).Enabled = LabelEsc.Visible

            '   add a separator
            .Add("-")
            .Add(Trim(LabelF4.Text).Replace("F4", ""), New System.EventHandler(AddressOf BtnF4_Click)).Enabled = LabelF4.Visible
        End With
        moddata.ModForm.qsubAreMenusIdentical(ContextMenu1, MyMenu)
    End Sub

    Private Sub RTB1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RTB1.MouseDown
        ' jumps to link (next field to edit)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Try
                moddata.ModForm.qsubRTBGetNextLink(RTB1.SelectionStart, RTB1)
            Catch
            End Try
        End If
    End Sub
    Private Sub LV1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV1.SelectedIndexChanged
        ' add selections to lblExportName
        If bInitializing Then
            ' do nothing, nothing will add when initializing, where you pick all fields saved 
        Else
            Dim k As Integer = 0
            moddata.ModForm.qsubGetListViewIndex(LV1)
            k = moddata.ModForm.qIndex
            If k >= 0 Then
                ' exceeds max export fields
                If Len(TBox1.Text) > TBox1.MaxLength - 1 Then
                    moddata.ModForm.qfunMsgBox("The number of export fields has been exceeded." + moddata.smFeed + "Please click the white box containing field numbers to export and delete one or more field numbers.", "Export fields exceeded", "O", "O", "1")
                    Exit Sub
                End If


                '       deletes previous entries
                ' add / delete from TBox1     If the field is already there, remove it, if it is not there, add it.
                Dim selectedFieldNumber As String = LV1.Items(k).SubItems(0).Text.Substring(0, 2)
                k = CInt(selectedFieldNumber)
                selectedFieldNumber = CStr(k)
                Dim bAdd As Boolean = True
                'h add/delete access not acceptable (2 errors)

                If Not bAdd Then
                    '   delete the field
                    Dim sList As String = ModCustomer.samCompanies(0, 16)
                    If Len(sList) > 1 Then
                        Dim sNewList As String = ""
                        Try

                            For j As Integer = 0 To Len(sList) - 1 Step 2
                                If sList.Substring(j, 2) = selectedFieldNumber Then
                                    bAdd = False
                                    If j = 0 Then
                                        If Len(sList) > 2 Then
                                            sNewList = sList.Substring(j + 2)
                                        End If
                                    Else
                                        sNewList = sList.Substring(0, j)
                                        If Len(sList) > j + 2 Then
                                            sNewList += sList.Substring(j + 2)
                                        End If
                                    End If
                                End If
                                If bAdd = False Then
                                    ' field has been deleted
                                    TBox1.Text = sNewList
                                    ModCustomer.samCompanies(0, 16) = sNewList
                                    Exit For
                                End If
                            Next j

                        Catch

                            ' bug trap
                        End Try
                    End If
                End If
                If bAdd Then
                    If Trim(TBox1.Text) = "" Then
                        TBox1.Text = selectedFieldNumber
                    Else
                        ' A trailing comma typed by the user is reused, e.g. "1,2," plus 5 gives
                        ' "1,2,5".
                        If TBox1.Text.Substring(Len(TBox1.Text) - 1, 1) = "," Then
                            TBox1.Text += selectedFieldNumber
                        Else
                            TBox1.Text += "," & selectedFieldNumber
                        End If
                    End If
                    ' save here
                    ModCustomer.samCompanies(0, 16) = TBox1.Text
                End If
                psubPopulatelblExportName(ModCustomer.samCompanies(0, 16))
            End If
        End If
    End Sub
    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        '       REVISED 2/6/2005 9:45 PM
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubHelp()
        End If
    End Sub
    Private Sub Labelesc_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubEscape()
        End If
    End Sub
    Private Sub LabelF2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF2.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubSave()
        End If
    End Sub
    Private Sub LabelF3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubselectall()
        End If
    End Sub
    Private Sub LabelF4_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubclose()
        End If
    End Sub
    Private Sub FormExport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Dim iChangeWidth As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try
            ' The width grows by modColorfunHowWideAmI. For example, a panel width of 1000 puts
            ' LabelF4 at 790 and LabelEsc at 670 on the qfunWin7 path.
            PanelScreens.Width = 800 + iChangeWidth
            Dim mycontrol As System.Windows.Forms.Control
            For Each mycontrol In Me.Controls
                ' Any control named PanelScreensPB, compared without case, is kept as wide as the
                ' panel.
                If UCase(mycontrol.Name) = UCase(PanelScreens.Name) & "PB" Then
                    mycontrol.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            ' added code to change F4 location to account for Vista aero
            If moddata.ModForm.qfunWin7() = True Then
                LabelF4.Width = 200
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelF4.BringToFront()
                LabelEsc.Width = 110
                LabelEsc.Left = LabelF4.Left - (LabelEsc.Width + 10)
            End If
            TBox1.Width = PanelScreens.Width - (TBox1.Left + 8)
            RTB1.Width = PanelScreens.Width - (RTB1.Left + 8)
            RTB1.Height = Me.Height - (RTB1.Top + SystemInformation.CaptionHeight + 10)
            LV1.Height = Me.Height - (LV1.Top + SystemInformation.CaptionHeight + 10)
            ModListView.psubListViewAddHorizontalBar(LV1, LBar2)
        Catch
            ' bug trap
        End Try
    End Sub
    Private Sub CBNotes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBNotes.CheckedChanged
        ' Notes Export option

        ' Must be re-set at exprec, don't want any false positives.
        If CBNotes.Checked Then
            ModID.bmmodIDExportNotes = True
        Else
            ModID.bmmodIDExportNotes = False
        End If
        ' bamIloaded is still False while psubinitialize sets the box from the file, so loading
        ' the defaults doesn't show LabelF2.
        If bamIloaded Then
            LabelF2.Visible = True
        End If
    End Sub

#End Region

End Class
