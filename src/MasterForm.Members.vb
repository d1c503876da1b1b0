Imports System.IO
Imports System.Threading

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ' Print range of the print dialog (MasterForm.PrintSetup psubAskAboutPrinter) and the pages the last
    ' print run produced.
    Friend imodPageBegin As Integer = 0
    Friend imodPageEnd As Integer = 0
    Friend imodTotalPagesPrinted As Integer = 0

#Region " Forms: open, log, close, sizes "

    ''' <summary>
    ''' Opens the screen that ModRENLAVO.modTHRIFTYGetForm gives for sFormName, modal over
    ''' CallingForm; True when it opened, with its DialogResult in modDialogResult. Called from a
    ''' worker thread, it runs on CallingForm's thread.
    ''' </summary>
    Friend Function qfunOpenAForm(ByVal CallingForm As System.Windows.Forms.Form, ByVal sFormName As String) As Boolean
        modDialogResult = DialogResult.None
        If CallingForm IsNot Nothing AndAlso CallingForm.InvokeRequired Then
            CallingForm.Invoke(New qfunInvokeOpenAFormdelegate(AddressOf qfunOpenAForm), New Object() {CallingForm, sFormName})
            Return modDialogResult <> DialogResult.None
        End If
        Dim oForm As Form = ModRENLAVO.modTHRIFTYGetForm(sFormName)
        ' A name with no screen of its own gives a plain Form: there is nothing to show.
        If oForm.GetType() Is GetType(Form) Then
            oForm.Dispose()
            Return False
        End If
        Try
            If CallingForm IsNot Nothing AndAlso CallingForm.Visible Then
                modDialogResult = oForm.ShowDialog(CallingForm)
            Else
                modDialogResult = oForm.ShowDialog()
            End If
            qfunOpenAForm = True
        Catch ex As Exception
            Dim smMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
            qsubInternalError("An error occurred trying to open (or while operating within) module: " & oForm.Name & smFeed, smMessage)
            qfunOpenAForm = False
        Finally
            oForm.Dispose()
        End Try
        If CallingForm IsNot Nothing Then CallingForm.Cursor = Cursors.Default
    End Function

    ''' <summary>
    ''' The form that dialogs are shown over: the active form, or else the last form logged.
    ''' </summary>
    Friend Function qfunGetActiveForm() As Form
        Dim fActive As Form = Form.ActiveForm
        If fActive Is Nothing OrElse fActive.IsDisposed Then
            If fmCurrentActiveForm IsNot Nothing AndAlso Not fmCurrentActiveForm.IsDisposed AndAlso fmCurrentActiveForm.Visible Then
                fActive = fmCurrentActiveForm
            End If
        End If
        Return fActive
    End Function

    ''' <summary>
    ''' Called when a screen sets its colours: it becomes the current form, and its list views are
    ''' the ones the View menu font sizes change.
    ''' </summary>
    Friend Sub qsubLogCurrentForm(ByVal myForm As Form)
        fmCurrentActiveForm = myForm
        If Not alActiveForms.Contains(myForm) Then alActiveForms.Add(myForm)
        alModColorChangeFontsForTheseForms = New ArrayList
        psubAddListViews(myForm)
    End Sub

    Private Sub psubAddListViews(ByVal cParent As Control)
        For Each c As Control In cParent.Controls
            If TypeOf c Is ListView Then alModColorChangeFontsForTheseForms.Add(c)
            If c.HasChildren Then psubAddListViews(c)
        Next
    End Sub

    ''' <summary>
    ''' Each screen's Closed event: the form leaves the list and the one opened before it is
    ''' current again, its list views the ones the font sizes change.
    ''' </summary>
    Friend Sub New22October2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        If alActiveForms.Contains(sender) Then alActiveForms.Remove(sender)
        If alActiveForms.Count > 0 Then
            fmCurrentActiveForm = CType(alActiveForms(alActiveForms.Count - 1), Form)
            alModColorChangeFontsForTheseForms = New ArrayList
            psubAddListViews(fmCurrentActiveForm)
        End If
    End Sub

    ''' <summary>
    ''' Fits the screen into the working area (within its maximum size) and keeps the top and height
    ''' in iMyFormTop and iMyFormHeight, which the screens lay their controls out by.
    ''' </summary>
    Friend Sub qsubSetFormSizes(ByVal myForm As Form)
        Dim rWork As Rectangle = Screen.PrimaryScreen.WorkingArea
        iMyFormTop = rWork.Top
        iMyFormHeight = rWork.Height
        If myForm.MaximumSize.Height > 0 AndAlso iMyFormHeight > myForm.MaximumSize.Height Then
            iMyFormHeight = myForm.MaximumSize.Height
        End If
        Try
            myForm.Top = iMyFormTop
            myForm.Height = iMyFormHeight
            If myForm.Width > rWork.Width Then myForm.Width = rWork.Width
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gives memory back after a screen closed.
    ''' </summary>
    Friend Sub qsubShrink()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Darkens the screen while a long run works on it, and puts its colours back after.
    ''' </summary>
    Friend Sub qsubDarken(ByVal myForm As Form, ByVal bDark As Boolean)
        If bDark Then
            myForm.BackColor = lblDark.BackColor
            myForm.Refresh()
        Else
            ModColor.psubModColorSetControlColors(myForm)
        End If
    End Sub

    ''' <summary>
    ''' Colours the listed controls of a screen.
    ''' </summary>
    Friend Sub qsubSetControls(ByVal alControls As ArrayList)
        For Each c As Control In alControls
            ModColor.psubModColorSetAControlColor(c, "")
        Next
    End Sub

    ''' <summary>
    ''' Windows 7 or later (NT 6.1 and up).
    ''' </summary>
    Friend Function qfunWin7() As Boolean
        Return Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version >= New Version(6, 1)
    End Function

    ''' <summary>
    ''' Ctrl+A in a text box selects all of it, which Windows 7 text boxes do not do themselves.
    ''' </summary>
    Friend Sub qsubWin7TextBoxKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If e.KeyChar = Chr(1) AndAlso TypeOf sender Is TextBoxBase Then
            CType(sender, TextBoxBase).SelectAll()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Puts the mouse pointer on the first visible, enabled label of the list.
    ''' </summary>
    Friend Sub qsubMoveCursor(ByVal alLabels As ArrayList)
        If alLabels Is Nothing Then Exit Sub
        For Each c As Control In alLabels
            If c.Visible AndAlso c.Enabled Then
                Try
                    Cursor.Position = c.PointToScreen(New Point(c.Width \ 2, c.Height \ 2))
                Catch
                End Try
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts the cursor back to the arrow; a position other than 0,0 also moves the pointer there.
    ''' </summary>
    Friend Sub qsubSetCursor(ByVal iX As Integer, ByVal iY As Integer)
        Cursor.Current = Cursors.Default
        If iX <> 0 Or iY <> 0 Then Cursor.Position = New Point(iX, iY)
    End Sub

    ''' <summary>
    ''' Index of the first selected row into qIndex; -1 when none is selected.
    ''' </summary>
    Friend Sub qsubGetListViewIndex(ByVal lv As ListView)
        qIndex = -1
        Try
            If lv.SelectedIndices.Count > 0 Then qIndex = lv.SelectedIndices(0)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Focus to a cell of a DataGrid.
    ''' </summary>
    Friend Sub qsubDGCFocus(ByVal dg As DataGrid, ByVal iRow As Integer, ByVal iColumn As Integer)
        Try
            dg.Focus()
            dg.CurrentCell = New DataGridCell(iRow, iColumn)
        Catch
        End Try
    End Sub

#End Region

#Region " Locks "

    ''' <summary>
    ''' Locks qFile (same letters and file numbers as qsubUnLock) in the Locks subfolder. imError is
    ''' 0 when locked and 1 when another user holds the lock.
    ''' </summary>
    Friend Sub qsubLock(ByVal qFile As String)
        Dim irn As Integer
        imError = 0
        If bmWeb Then Exit Sub
        Select Case UCase(qFile)
            Case "D" : irn = 97
            Case "E" : irn = 94
            Case "P" : irn = 98
            Case "R" : irn = 95
            Case "T" : irn = 96
            Case Else : irn = 99
        End Select
        Dim sLockFile As String = "Locks\Lock" & UCase(Trim(qFile)) & ".txt"
        Try
            Directory.CreateDirectory("Locks")
            FileClose(irn)
            FileOpen(irn, sLockFile, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.LockReadWrite)
            FileSystem.Lock(irn)
        Catch ex As Exception
            imError = 1
            Try
                FileClose(irn)
            Catch
            End Try
            Dim qErrMsg As String = "This part of the system is in use by another user." & smFeed & smFeed
            qErrMsg &= "Only one user at a time may work here.  Please try again when the other user is finished." & smFeed & smFeed
            qErrMsg &= "If no one else is using the system, the ""Locks"" sub folder may lack Network Permissions for this user." & smFeed & smFeed
            qErrMsg &= "MS Error:" & smFeed & ex.Message & smFeed
            qfunMsgBox(qErrMsg, "In use", "O", "O", "1")
        End Try
    End Sub

#End Region

#Region " Menus and edit boxes "

    ''' <summary>
    ''' A menu strip with the top menus the letters ask for: F File, E Edit, V View, R Reports,
    ''' H Help. Each top item is named after its menu, e.g. menustrip1.Items("File").
    ''' </summary>
    Friend Function qfunInitializeMenuStrip(ByVal sMenus As String) As MenuStrip
        Dim ms As New MenuStrip
        ms.Name = "menustrip1"
        For Each c As Char In UCase(sMenus)
            Dim sName As String = ""
            Select Case c
                Case "F"c : sName = "File"
                Case "E"c : sName = "Edit"
                Case "V"c : sName = "View"
                Case "R"c : sName = "Reports"
                Case "H"c : sName = "Help"
            End Select
            If sName <> "" Then
                Dim tsmi As New ToolStripMenuItem("&" & sName)
                tsmi.Name = sName
                ms.Items.Add(tsmi)
            End If
        Next
        Return ms
    End Function

    ''' <summary>
    ''' Adds one item under tsParent: name, caption, image (its key in FColors.ImageList1), enabled,
    ''' tool tip and Click handler (Nothing for an item that only opens its own list).
    ''' </summary>
    Friend Function qfunInitializeToolStripItem(ByVal tsParent As ToolStripMenuItem, ByVal sName As String, ByVal sText As String, ByVal sImageKey As String, ByVal bEnabled As Boolean, ByVal sToolTip As String, ByVal ehClick As EventHandler) As ToolStripMenuItem
        Dim tsmi As New ToolStripMenuItem(sText)
        tsmi.Name = sName
        If sImageKey <> "" AndAlso FColors.ImageList1.Images.ContainsKey(sImageKey) Then tsmi.Image = FColors.ImageList1.Images(sImageKey)
        tsmi.Enabled = bEnabled
        tsmi.ToolTipText = sToolTip
        If ehClick IsNot Nothing Then AddHandler tsmi.Click, ehClick
        tsParent.DropDownItems.Add(tsmi)
        Return tsmi
    End Function

    ''' <summary>
    ''' The edit strip items start disabled; they are enabled while an edit box has the focus.
    ''' </summary>
    Friend Sub qsubEBarDisable()
        For Each tsmi As ToolStripMenuItem In New ToolStripMenuItem() {menuEditUndo, menuEditCut, menuEditCopy, menuEditPaste, menuEditDelete, menuEditSelectAll}
            tsmi.Enabled = False
        Next
        For Each mi As MenuItem In New MenuItem() {WEBarUndo, WEBarCut, WEBarCopy, WEBarPaste, WEBarPasteHelp, WEBarDeleteAll, WEBarDeleteSelected, WEBarSelectAll, WEBarDeselect}
            mi.Enabled = False
        Next
    End Sub

    ''' <summary>
    ''' True for an edit box; it becomes the box the edit commands work on (qRTB when bmRTB is
    ''' True, qBox otherwise).
    ''' </summary>
    Friend Function qfunAmIABox(ByVal cControl As Control) As Boolean
        If TypeOf cControl Is RichTextBox Then
            qRTB = CType(cControl, RichTextBox)
            bmRTB = True
            Return True
        ElseIf TypeOf cControl Is TextBox Then
            qBox = CType(cControl, TextBox)
            bmRTB = False
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True when the mouse pointer is on cControl, i.e. the right click that opened the menu was on it.
    ''' </summary>
    Friend Function qfunWasIClicked(ByVal cControl As Control) As Boolean
        Try
            Return cControl.RectangleToScreen(cControl.ClientRectangle).Contains(Control.MousePosition)
        Catch
            Return False
        End Try
    End Function

    Private Function pfunEditBox() As TextBoxBase
        If bmRTB Then Return qRTB Else Return qBox
    End Function

    ''' <summary>
    ''' Adds the edit commands for the current box (see qfunAmIABox) to a context menu.
    ''' </summary>
    Friend Sub QsubBoxMenuAddTo(ByVal cm As ContextMenu)
        Dim tb As TextBoxBase = pfunEditBox()
        Dim bEdit As Boolean = Not tb.ReadOnly
        Dim bSelected As Boolean = tb.SelectionLength > 0
        With cm.MenuItems
            .Add("&Undo", AddressOf psubEditUndo_Click).Enabled = bEdit AndAlso tb.CanUndo
            .Add("-")
            .Add("Cu&t", AddressOf psubEditCut_Click).Enabled = bEdit AndAlso bSelected
            .Add("&Copy", AddressOf psubEditCopy_Click).Enabled = bSelected
            .Add("&Paste", AddressOf psubEditPaste_Click).Enabled = bEdit AndAlso Clipboard.ContainsText()
            .Add("&Delete", AddressOf psubEditDeleteSelected_Click).Enabled = bEdit AndAlso bSelected
            .Add("-")
            .Add("Select &All", AddressOf psubEditSelectAll_Click).Enabled = tb.TextLength > 0
        End With
    End Sub

    ''' <summary>
    ''' Makes the screen's context menu the menu just built, unless it already shows the same items.
    ''' </summary>
    Friend Sub qsubAreMenusIdentical(ByVal cmScreen As ContextMenu, ByVal cmNew As ContextMenu)
        Dim bSame As Boolean = (cmScreen.MenuItems.Count = cmNew.MenuItems.Count)
        If bSame Then
            For i As Integer = 0 To cmNew.MenuItems.Count - 1
                If cmScreen.MenuItems(i).Text <> cmNew.MenuItems(i).Text OrElse cmScreen.MenuItems(i).Enabled <> cmNew.MenuItems(i).Enabled Then
                    bSame = False
                    Exit For
                End If
            Next
        End If
        If bSame Then Exit Sub
        Dim aItems(cmNew.MenuItems.Count - 1) As MenuItem
        cmNew.MenuItems.CopyTo(aItems, 0)
        cmScreen.MenuItems.Clear()
        cmScreen.MenuItems.AddRange(aItems)
    End Sub

    Private Sub psubEditUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarUndo.Click, BtnUndo.Click
        pfunEditBox().Undo()
    End Sub

    Private Sub psubEditCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarCut.Click, btnCut.Click
        pfunEditBox().Cut()
    End Sub

    Private Sub psubEditCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarCopy.Click, BtnCopy.Click
        pfunEditBox().Copy()
    End Sub

    Private Sub psubEditPaste_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarPaste.Click, BtnPaste.Click
        pfunEditBox().Paste()
    End Sub

    Private Sub psubEditDeleteSelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarDeleteSelected.Click, BtnDelete.Click
        pfunEditBox().SelectedText = ""
    End Sub

    Private Sub psubEditDeleteAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarDeleteAll.Click
        pfunEditBox().Clear()
    End Sub

    Private Sub psubEditSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarSelectAll.Click, BtnSelectAll.Click
        pfunEditBox().SelectAll()
    End Sub

    Private Sub psubEditDeselect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarDeselect.Click
        pfunEditBox().SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Shows the box's text in the help window, which can print it.
    ''' </summary>
    Private Sub psubEditPasteHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WEBarPasteHelp.Click
        qsubQuickHelp(pfunEditBox().Text)
    End Sub

    Private Sub psubEditAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnEditAdd.Click
        QsubEditAdd()
    End Sub

    ''' <summary>
    ''' The Edit menu offers the commands that fit the focused control.
    ''' </summary>
    Private Sub WBarEdit_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles WBarEdit.Popup, WBarEdit.Click
        qsubEBarDisable()
        Dim fActive As Form = qfunGetActiveForm()
        If fActive Is Nothing OrElse Not qfunAmIABox(fActive.ActiveControl) Then Exit Sub
        Dim tb As TextBoxBase = pfunEditBox()
        Dim bEdit As Boolean = Not tb.ReadOnly
        Dim bSelected As Boolean = tb.SelectionLength > 0
        WEBarUndo.Enabled = bEdit AndAlso tb.CanUndo
        WEBarCut.Enabled = bEdit AndAlso bSelected
        WEBarCopy.Enabled = bSelected
        WEBarPaste.Enabled = bEdit AndAlso Clipboard.ContainsText()
        WEBarPasteHelp.Enabled = tb.TextLength > 0
        WEBarDeleteAll.Enabled = bEdit AndAlso tb.TextLength > 0
        WEBarDeleteSelected.Enabled = bEdit AndAlso bSelected
        WEBarSelectAll.Enabled = tb.TextLength > 0
        WEBarDeselect.Enabled = bSelected
    End Sub

    ''' <summary>
    ''' Edits the value of qBox in the one-value window; Escape keeps the old value.
    ''' </summary>
    Friend Sub QsubEditAdd()
        Dim sName As String = qBox.Name
        If qBox.Tag IsNot Nothing AndAlso Trim(CStr(qBox.Tag)) <> "" Then sName = CStr(qBox.Tag)
        smHelpDescription = "Enter the new value and click Finished." & cmChar & sName & smdot & qBox.Text & cmChar & qBox.MaxLength
        Dim fOne As New FormGetOneValue
        Try
            If fOne.ShowDialog(qfunGetActiveForm()) = DialogResult.OK Then qBox.Text = smHelpDescription
        Finally
            fOne.Dispose()
            smHelpDescription = ""
        End Try
    End Sub

    ''' <summary>
    ''' View, Font: lets the user pick the list font; the lists of the current screen get it at the
    ''' chosen size, and it is saved for the next start.
    ''' </summary>
    Friend Sub qsubEditLVFonts()
        Dim fd As New FontDialog
        fd.ShowEffects = False
        If FontLVFont IsNot Nothing Then fd.Font = FontLVFont
        If fd.ShowDialog(qfunGetActiveForm()) <> DialogResult.OK Then Exit Sub
        FontLVFont = fd.Font
        Select Case CInt(Math.Round(fd.Font.SizeInPoints))
            Case Is <= 6 : sModReportViewFontSize = "6"
            Case 7 : sModReportViewFontSize = "7"
            Case 8 : sModReportViewFontSize = "8"
            Case 9 : sModReportViewFontSize = "9"
            Case Else : sModReportViewFontSize = "10"
        End Select
        modColorSubSaveLVFont(FontLVFont)
        psubModColorSaveModUseColors(bModUseColors)
        psubModColorSetFontSizes()
    End Sub

    Friend Sub qsubmenuLVFontFamily_Click(ByVal sender As Object, ByVal e As EventArgs)
        qsubEditLVFonts()
    End Sub

    ''' <summary>
    ''' Draws the list view's column headers in the 2019 colours; rows draw as usual.
    ''' </summary>
    Friend Function ListView1SetOwnerDraw(ByVal lv As ListView) As ListView
        RemoveHandler lv.DrawColumnHeader, AddressOf psubLVDrawColumnHeader
        RemoveHandler lv.DrawItem, AddressOf psubLVDrawItem
        RemoveHandler lv.DrawSubItem, AddressOf psubLVDrawSubItem
        AddHandler lv.DrawColumnHeader, AddressOf psubLVDrawColumnHeader
        AddHandler lv.DrawItem, AddressOf psubLVDrawItem
        AddHandler lv.DrawSubItem, AddressOf psubLVDrawSubItem
        lv.OwnerDraw = True
        Return lv
    End Function

    Private Sub psubLVDrawColumnHeader(ByVal sender As Object, ByVal e As DrawListViewColumnHeaderEventArgs)
        Using bBack As New SolidBrush(FColors.Label2019Color.BackColor)
            e.Graphics.FillRectangle(bBack, e.Bounds)
        End Using
        TextRenderer.DrawText(e.Graphics, e.Header.Text, e.Font, e.Bounds, FColors.Label2019Color.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
    End Sub

    Private Sub psubLVDrawItem(ByVal sender As Object, ByVal e As DrawListViewItemEventArgs)
        e.DrawDefault = True
    End Sub

    Private Sub psubLVDrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs)
        e.DrawDefault = True
    End Sub

#End Region

#Region " Clipboard "

    Friend Sub qsubSetDataObjectFromText(ByVal sText As String)
        ' Under Mono a Clipboard set on a worker thread can't be read on the screens' thread (the
        ' read waits forever), so a worker sets it on the thread of its progress screen.
        If FPBarForm.Visible AndAlso FPBarForm.InvokeRequired Then
            FPBarForm.Invoke(New Action(Of String)(AddressOf qsubSetDataObjectFromText), sText)
            Return
        End If
        Try
            If sText = "" Then
                Clipboard.Clear()
                bmClipboardActive = False
            Else
                Clipboard.SetDataObject(sText, True)
                bmClipboardActive = True
            End If
        Catch ex As Exception
            qsubInternalError("Unable to place text on the Clipboard.", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the text of a file on the clipboard.
    ''' </summary>
    Friend Sub qsubSetDataObjectFromAFile(ByVal sFileName As String)
        qsubSetDataObjectFromText(Join(modDataFunReadAnyFile(sFileName, "Clipboard file").ToArray(), smFeed))
    End Sub

    ''' <summary>
    ''' Saves the lines to sFileName and puts them on the clipboard.
    ''' </summary>
    Friend Sub qsubCopyToClipboard(ByVal alLines As ArrayList, ByVal bAddCRLF As Boolean, ByVal sFileName As String)
        modDatasubSaveAnyFile(sFileName, "Clipboard file", alLines, bAddCRLF)
        qsubSetDataObjectFromAFile(sFileName)
    End Sub

    Friend Function qfunCopyAnArrayToClipboard(ByVal alLines As ArrayList) As Boolean
        If alLines Is Nothing OrElse alLines.Count = 0 Then Return False
        qsubSetDataObjectFromText(Join(alLines.ToArray(), smFeed))
        Return bmClipboardActive
    End Function

    Friend Function qfunGetClipboardArray() As String
        Try
            If Clipboard.ContainsText() Then Return Clipboard.GetText()
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' True when the clipboard holds text to paste; otherwise the user is told how to copy records.
    ''' </summary>
    Friend Function qsubIsPastingOkay() As Boolean
        If qfunGetClipboardArray() <> "" Then Return True
        qfunMsgBox("The Clipboard holds no text to paste." & smFeed & smFeed & qfunOkayToShowPasteText(), "Nothing to paste", "O", "O", "1")
        Return False
    End Function

    Friend Sub qsubClearClipboard()
        qsubSetDataObjectFromText("")
    End Sub

    ''' <summary>
    ''' Asks whether records this screen copied should leave the clipboard. False means stay on the
    ''' screen (Cancel); bAlwaysClear clears without asking.
    ''' </summary>
    Friend Function qfunShouldClipboardbeCleared(ByVal bAlwaysClear As Boolean) As Boolean
        If bAlwaysClear Then
            qsubClearClipboard()
            Return True
        End If
        Dim sMsg As String = "Records copied from this screen are still on the Clipboard." & smFeed & smFeed
        sMsg &= "Yes = Clear the Clipboard" & smFeed
        sMsg &= "No = Keep the records on the Clipboard for pasting elsewhere" & smFeed
        sMsg &= "Cancel = Remain on this screen" & smFeed
        Select Case qfunMsgBox(sMsg, "Clear the Clipboard?", "YNC", "N", "")
            Case "Y"
                qsubClearClipboard()
                Return True
            Case "N"
                Return True
        End Select
        Return False
    End Function

    Friend Sub qsubShouldClipboardbeCleared()
        qfunShouldClipboardbeCleared(False)
    End Sub

    Friend Sub qsubViewClipboard()
        qfunOpenAForm(Me, "CLIPBOARD")
    End Sub

#End Region

#Region " Import, descriptions, archive "

    ''' <summary>
    ''' Splits a description-file line into aBreak: 0 the code, 1 its description (after the first TAB,
    ''' or else the first space).
    ''' </summary>
    Friend Sub qsubBreak(ByVal sLine As String)
        aBreak = New String(2) {"", "", ""}
        Dim sSep As String = cmChar
        If InStr(sLine, cmChar) = 0 Then sSep = " "
        Dim saParts() As String = Split(Trim(sLine), sSep, 2)
        aBreak(0) = Trim(saParts(0))
        If UBound(saParts) > 0 Then aBreak(1) = Trim(saParts(1))
    End Sub

    ''' <summary>
    ''' Lets the user pick a file (asking Import or Open first when bqAskFileImportOpenQuestion),
    ''' reads it through ClassOpenAFile and returns its rows as TAB-joined lines. The rows are
    ''' empty when cancelled, opened for viewing only, or unreadable.
    ''' </summary>
    Friend Function qfunOpenImport(ByVal CallingForm As Form, ByVal sMessage As String, ByVal ofd As OpenFileDialog, ByRef sFileNameOpened As String, ByRef bFirstRowHasNames As Boolean, ByRef sOtherFile As String, ByVal iMaxColumns As Integer) As ArrayList
        Dim alRows As New ArrayList
        Dim COAF As New ClassOpenAFile
        If bqAskFileImportOpenQuestion Then
            Select Case qfunExcelOpenOrImport()
                Case "Y"
                Case "N"
                    ofd.Filter = COAF.ClassOpenAFileBrowseFilters(2)
                    ofd.Title = "Open a file"
                    If ofd.ShowDialog() = DialogResult.OK Then
                        sFileNameOpened = ofd.FileName
                        qsubShell(ofd.FileName, "", False)
                    End If
                    Return alRows
                Case Else
                    Return alRows
            End Select
            If Trim(sMessage) <> "" Then qsubOK(sMessage, "Select a file")
            ofd.Filter = COAF.ClassOpenAFileBrowseFilters(1)
            ofd.Title = "Import a file"
            If ofd.ShowDialog() <> DialogResult.OK Then Return alRows
        End If
        sFileNameOpened = ofd.FileName
        If moddatafunIsFileBusy(ofd.FileName) Then
            qsubOK(qfunOkayToShowPasteText(), "The file is in use")
            Return alRows
        End If
        CallingForm.Cursor = Cursors.WaitCursor
        alRows = COAF.ClassOpenAFileReadAFile(CallingForm, ofd.FileName, "", "", bmOkayToImportMultipleWorksheets, True)
        CallingForm.Cursor = Cursors.Default
        If imError > 0 Then
            Dim sErr As String = ""
            If alRows.Count > 0 Then sErr = CStr(alRows(0))
            qfunMsgBox(sErr & qfunPadForBiggerMsgBox(200), "Error reading file", "O", "O", "1")
            imError = 0
            Return New ArrayList
        End If
        For Each sRow As String In alRows
            If iMaxColumns > 0 AndAlso UBound(Split(sRow, cmChar)) + 1 > iMaxColumns Then
                qsubOK("The file has rows of more than " & iMaxColumns & " columns, more than this screen can import.", "Too many columns")
                Return New ArrayList
            End If
        Next
        Return alRows
    End Function

    ''' <summary>
    ''' The import stops here: too many rows had errors.
    ''' </summary>
    Friend Sub qsubImportErrorCountExceeded(ByVal iMaxErrors As Integer)
        Dim sMsg As String = cmBold & cmRed & "Import stopped" & smFeed & smFeed
        sMsg &= "More than " & iMaxErrors & " rows have errors, so the import has stopped." & smFeed
        sMsg &= "The errors found are listed on the screen.  Please correct the file and import it again." & smFeed
        qfunMsgBox(sMsg, "Error count exceeded", "O", "O", "2")
    End Sub

    ''' <summary>
    ''' The calculators' opening help: how records get onto the screen.
    ''' </summary>
    Friend Function qfunUSCRTB2StartUpText() As String
        Dim s As String = smFeed & cmBold & "To begin:" & smFeed
        s &= "Click the Import icon to import a file (Excel, or TAB delimited text), or" & smFeed
        s &= qfunOkayToShowPasteText()
        Return s
    End Function

    ''' <summary>
    ''' "code description" for a code of fields 9, 10, 11 (the debit, credit and group accounts: GL names) or 13, 14, 15, 17 (the description
    ''' files of samCompanies(0, 9..13)); the code alone when the file does not list it.
    ''' </summary>
    Friend Function qfunXApp(ByVal iField As Integer, ByVal sCode As String) As String
        If bmSetXAappToNewArray Then
            GLNames = Nothing : TypeCodes = Nothing : LinksCodes = Nothing : VendorCodes = Nothing : LocationCodes = Nothing
            bmSetXAappToNewArray = False
        End If
        Dim alList As ArrayList
        Select Case iField
            Case 9, 10, 11
                If GLNames Is Nothing Then GLNames = modDataFunReadAnyFile(samCompanies(0, 9), "Description file")
                alList = GLNames
            Case 13
                If TypeCodes Is Nothing Then TypeCodes = modDataFunReadAnyFile(samCompanies(0, 10), "Description file")
                alList = TypeCodes
            Case 14
                If LinksCodes Is Nothing Then LinksCodes = modDataFunReadAnyFile(samCompanies(0, 11), "Description file")
                alList = LinksCodes
            Case 15
                If VendorCodes Is Nothing Then VendorCodes = modDataFunReadAnyFile(samCompanies(0, 12), "Description file")
                alList = VendorCodes
            Case 17
                If LocationCodes Is Nothing Then LocationCodes = modDataFunReadAnyFile(samCompanies(0, 13), "Description file")
                alList = LocationCodes
            Case Else
                Return sCode
        End Select
        Dim sFind As String = UCase(Trim(sCode))
        If sFind = "" Then Return sCode
        For Each sLine As String In alList
            Dim sParts() As String = Split(Replace(sLine, cmChar, " "), " ", 2)
            If UCase(Trim(sParts(0))) = sFind Then Return Trim(sCode) & " " & Trim(If(UBound(sParts) > 0, sParts(1), ""))
        Next
        Return sCode
    End Function

    ''' <summary>
    ''' Keeps a dated copy of a file in the Archive subfolder before it is replaced. iKeep above 0
    ''' keeps only that many copies of the file; 0 keeps them all.
    ''' </summary>
    Friend Sub qsubArchive(ByVal sFileName As String, ByVal iKeep As Integer)
        imError = 0
        If bmWeb Then Exit Sub
        Try
            If Not File.Exists(sFileName) Then Exit Sub
            Directory.CreateDirectory("Archive")
            Dim sShort As String = Path.GetFileName(sFileName)
            File.Copy(sFileName, "Archive\" & Format(Now, "yyyyMMdd-HHmmss") & "-" & sShort, True)
            If iKeep > 0 Then
                Dim aCopies() As String = Directory.GetFiles("Archive", "*-" & sShort)
                Array.Sort(aCopies)
                For i As Integer = 0 To aCopies.Length - iKeep - 1
                    File.Delete(aCopies(i))
                Next
            End If
        Catch ex As Exception
            imError = 1
        End Try
    End Sub

#End Region

#Region " Master file "

    Friend Sub qsubReadMasterFileNoDisplay()
        qsubReadMasterFile(0)
    End Sub

    ''' <summary>
    ''' Reads a master-format file (master or history) into almRecords. iDisplay above 0 shows that
    ''' the file is being read. A missing file gives just the Default record.
    ''' </summary>
    Friend Sub qsubReadRENLAVOile(ByVal iDisplay As Integer, ByVal sFileName As String, ByVal sDescription As String)
        imError = 0
        If iDisplay > 0 Then qsubDoing(True, "Reading " & sDescription)
        almRecords = modDataFunReadAnyFile(sFileName, sDescription)
        If almRecords.Count = 0 Then almRecords.Add(modfundataReturnADefaultRecord())
        imTotalRecords = almRecords.Count
        If imodOriginalRecordCount = 0 Then imodOriginalRecordCount = almRecords.Count
        If iDisplay > 0 Then qsubDoing(False, "")
    End Sub

    ''' <summary>
    ''' Writes almRecords back to the master file; iDisplay as in qsubReadRENLAVOile (99 = silent).
    ''' </summary>
    Friend Sub qsubSaveMasterFile(ByVal iDisplay As Integer)
        If iDisplay > 0 AndAlso iDisplay < 99 Then qsubDoing(True, "Saving Master File")
        modDatasubSaveAnyFile(sqFileMaster, "Master File", almRecords, True)
        If iDisplay > 0 AndAlso iDisplay < 99 Then qsubDoing(False, "")
    End Sub

    ''' <summary>
    ''' Calculates every record of almRecords (the Default record 0 excepted) from sBeginDate
    ''' (amCF(2)) through sEndingDate (amCF(1)) and stores the results in the records.
    ''' </summary>
    Friend Sub qsubCalculateMasterFile(ByVal sBeginDate As String, ByVal sEndingDate As String, ByVal sMessage As String)
        If amCF Is Nothing OrElse UBound(amCF) < 13 Then ReDim Preserve amCF(14)
        amCF(1) = sEndingDate
        amCF(2) = sBeginDate
        If Trim(sMessage) <> "" AndAlso qfunIsEitherThreadAlive() Then qsubPBar(0, almRecords.Count, sMessage)
        For i As Integer = 1 To almRecords.Count - 1
            modUnpack(almRecords(i))
            qsubCalcOneRecord(i)
            qsubUpdateSamRecord()
            almRecords(i) = modPack()
            If Trim(sMessage) <> "" AndAlso qfunIsEitherThreadAlive() AndAlso i Mod qfunBumpPbar(almRecords.Count) = 0 Then qsubPBar(i, 0, "")
        Next
    End Sub

    ''' <summary>
    ''' Calculates the unpacked samRecord through moddata.modCalculate for the dates in amCF(1) and
    ''' amCF(2); iTurn 1 sets the period up, later turns reuse it.
    ''' </summary>
    Friend Sub qsubCalcOneRecord(ByVal iTurn As Integer)
        If UBound(amCF) < 13 Then ReDim Preserve amCF(14)
        amCF(3) = samRecord(3)    'acquired
        amCF(4) = samRecord(4)    'amount
        amCF(5) = samRecord(5)    'salvage
        amCF(6) = samRecord(6)    'method
        amCF(7) = samRecord(7)    'term
        amCF(8) = samRecord(8)    'take prior
        amCF(9) = samRecord(12)   'review
        amCF(10) = samRecord(18)  'alt begin
        amCF(11) = samRecord(19)  'alt amount
        amCF(12) = samRecord(20)  'alt term
        amCF(13) = ""
        modCalculate(iTurn)
    End Sub

    ''' <summary>
    ''' Moves the results of the last calculation into samRecord: 23 calc date, 24 this period,
    ''' 25 accumulated, 26 balance, 27 months taken, 28 to go, 29 past.
    ''' </summary>
    Friend Sub qsubUpdateSamRecord()
        samRecord(23) = amCF(1)
        samRecord(24) = Format(amCR(1), "0.00")
        samRecord(25) = Format(amCR(2), "0.00")
        samRecord(26) = Format(amCR(3), "0.00")
        samRecord(27) = Format(amCR(4), "0")
        samRecord(28) = Format(amCR(5), "0")
        samRecord(29) = Format(amCR(6), "0")
    End Sub

#End Region

#Region " MasterForm events "

    Private Sub MasterForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        qsubLogCurrentForm(Me)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MasterForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        New22October2014_Closed(Me, e)
    End Sub

    Friend Sub WBarHelpFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WBarHelpFiles.Click, BtnGoToHelp.Click
        qsubHTMLHelp()
    End Sub

    Private Sub WBarAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles WBarAbout.Click
        qsubAboutHelp()
    End Sub

    Private Sub ButtonCancelProgressBar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancelProgressBar.Click
        bmCancelPBar = True
        ButtonCancelProgressBar.Enabled = False
    End Sub

    Private Sub qlblHelpTip_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles qlblHelpTip.MouseHover
        qToolTip1.SetToolTip(qlblHelpTip, qlblHelpTip.Text)
    End Sub

#End Region

    ''' <summary>
    ''' The posting file of the journal voucher (almJVArray) in the custom upload layout: saved to
    ''' smUSCcopyfile, then copied to the clipboard, unless the progress bar was cancelled.
    ''' </summary>
    Friend Sub qsubSaveJVPostingFile()
        salPage = modfunJVCreateUploadFile(smSSJournalCustomUploadCreate, almJVArray)
        If bmCancelPBar OrElse salPage.Count = 0 Then Return
        modDatasubSaveAnyFile(smUSCcopyfile, "Posting file", salPage, False)
        Dim ta As New ArrayList
        For i As Integer = 0 To salPage.Count - 1
            ta.Add(CStr(salPage(i)).Replace(smFeed, ""))
        Next
        qsubCopyToClipboard(ta, True, smUSCcopyfile)
    End Sub
End Class
