Option Strict Off
Option Explicit On

''' <summary>
''' Allocation Methods screen: the Methods (almMethods, Name and Description) and, for the
''' selected Method, its Recipients and Units (almCostCenters). Percentages are each Recipient's
''' share of the Method's Units. Finished writes both files; Escape drops the changes. The caller
''' holds the "T" lock.
''' </summary>
Partial Public Class SetupEditPMethods

    ''' <summary>
    ''' True while nothing is unsaved. Every edit clears it through psubChanged. F4 and a confirmed
    ''' escape or close set it back, and the Closing handler asks before discarding only while it is
    ''' False.
    ''' </summary>
    Private bOkayToEnd As Boolean = True
    ''' <summary>
    ''' Name of the Method whose Recipients fill ListView2. An empty value means no Method is
    ''' chosen, which leaves ListView2 empty and makes pfunTestRecipient refuse every Recipient
    ''' edit.
    ''' </summary>
    Private sMethod As String = ""

    Private Sub SetupEditPMethods_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text &= " for " & samCompanies(imCompanyNumber, 4)
        ' Both lists must be loaded before psubFillMethods, because its count column scans
        ' almCostCenters for each Method.
        modAllocateReadMasterMethods()
        modAllocateReadCostCenters()
        For Each lbl As Label In New Label() {LabelF1, LabelF4, LabelEsc}
            modLabelInit(lbl, 0, True, Trim(lbl.Text), "", True)
        Next
        psubFillMethods()
        ' Selecting the first row raises ListView1_SelectedIndexChanged, which sets sMethod and
        ' fills the Recipients at once.
        If ListView1.Items.Count > 0 Then ListView1.Items(0).Selected = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub psubFillMethods()
        ListView1.Items.Clear()
        For Each sLine As String In almMethods
            ' The unpack call overwrites the shared samMethod array, so its fields are read
            ' straight after, before the next line is unpacked.
            modAllocateUnpackMethod(sLine)
            Dim lvi As New ListViewItem(" ")
            lvi.SubItems.Add(samMethod(1))
            lvi.SubItems.Add(samMethod(2))
            ' The count is the number of cost-center rows that name this Method.
            ' psubRecipientCount later updates this column in place.
            lvi.SubItems.Add(CStr(pfunRecipients(samMethod(1)).Count))
            ListView1.Items.Add(lvi)
        Next
    End Sub

    ''' <summary>
    ''' Returns indexes into almCostCenters, not the lines themselves, in ascending order. A row
    ''' matches when field 1 equals sName after trimming and ignoring case. No match gives an empty
    ''' list. It also leaves samCostCenter holding the last row unpacked.
    ''' </summary>
    Private Function pfunRecipients(ByVal sName As String) As ArrayList
        Dim al As New ArrayList
        For i As Integer = 0 To almCostCenters.Count - 1
            modAllocateUnpackCostCenter(almCostCenters(i))
            If UCase(Trim(samCostCenter(1))) = UCase(Trim(sName)) Then al.Add(i)
        Next
        Return al
    End Function

    Private Sub psubFillRecipients()
        ListView2.Items.Clear()
        If sMethod = "" Then Exit Sub
        Dim alIndexes As ArrayList = pfunRecipients(sMethod)
        ' The first pass totals the Units of this Method's Recipients. A non-numeric Units value
        ' is left out of the total and gets a blank percentage.
        Dim dTotal As Decimal = 0
        For Each i As Integer In alIndexes
            modAllocateUnpackCostCenter(almCostCenters(i))
            If IsNumeric(samCostCenter(4)) Then dTotal += CDec(samCostCenter(4))
        Next
        For Each i As Integer In alIndexes
            modAllocateUnpackCostCenter(almCostCenters(i))
            Dim lvi As New ListViewItem(samCostCenter(2))
            lvi.SubItems.Add(samCostCenter(3))
            lvi.SubItems.Add(samCostCenter(4))
            Dim sPercent As String = ""
            ' For example, Units of 30 and 10 give a total of 40, so the percentages are 75.0000
            ' and 25.0000. A zero total leaves every percentage blank instead of dividing by zero.
            If dTotal <> 0 AndAlso IsNumeric(samCostCenter(4)) Then sPercent = Format(CDec(samCostCenter(4)) / dTotal * 100, "0.0000")
            lvi.SubItems.Add(sPercent)
            ' The Tag holds the row's index in almCostCenters, which is what the change and delete
            ' buttons act on. Any add or removal shifts these indexes, so every edit refills this
            ' list to rebuild the Tags.
            lvi.Tag = i
            ListView2.Items.Add(lvi)
        Next
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' Clearing the selection also raises this event. That case keeps the previous sMethod and
        ' the boxes as they were.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        sMethod = ListView1.SelectedItems(0).SubItems(1).Text
        tboxName.Text = sMethod
        tboxDescription.Text = ListView1.SelectedItems(0).SubItems(2).Text
        psubFillRecipients()
    End Sub

    Private Sub ListView2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView2.SelectedIndexChanged
        If ListView2.SelectedItems.Count = 0 Then Exit Sub
        With ListView2.SelectedItems(0)
            tboxRecipient.Text = .SubItems(0).Text
            tboxRecipientName.Text = .SubItems(1).Text
            tboxUnits.Text = .SubItems(2).Text
        End With
    End Sub

    ''' <summary>A Name is one word, unique (any case). Returns the problem, or "".</summary>
    Private Function pfunTestName(ByVal sName As String, ByVal iSkip As Integer) As String
        If sName = "" Then Return "A Method Name is required."
        If InStr(sName, " ") > 0 Or InStr(sName, cmChar) > 0 Then Return "Characters of a Method Name must be contiguous (no spaces)."
        For i As Integer = 0 To almMethods.Count - 1
            If i <> iSkip Then
                modAllocateUnpackMethod(almMethods(i))
                ' The stored name is trimmed but sName is not, so callers pass it already trimmed
                ' and upper-cased. An iSkip of -1 checks every row. Passing the Method's own index
                ' lets a Method keep its current Name.
                If UCase(Trim(samMethod(1))) = UCase(sName) Then Return "Method " & sName & " already exists."
            End If
        Next
        Return ""
    End Function

    Private Sub psubChanged()
        bOkayToEnd = False
    End Sub

    Private Sub btnAddMethod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddMethod.Click
        ' Names are stored upper-case, so the uniqueness test is not affected by case.
        Dim sName As String = UCase(Trim(tboxName.Text))
        Dim sMsg As String = pfunTestName(sName, -1)
        If sMsg <> "" Then qsubOK(sMsg, "Method Name") : Exit Sub
        ' Field 0 is a single space, as in the cost-center rows added below.
        samMethod = New String() {" ", sName, Trim(tboxDescription.Text)}
        almMethods.Add(modAllocatePackMethod())
        psubChanged()
        ' Refilling drops the selection. The new Method is the last row because Add appends it to
        ' almMethods.
        psubFillMethods()
        ' The new Method is the one whose Recipients are entered next.
        sMethod = sName
        ListView1.Items(ListView1.Items.Count - 1).Selected = True
        psubFillRecipients()
    End Sub

    ''' <summary>A changed Name takes its Recipients along.</summary>
    Private Sub btnChangeMethod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeMethod.Click
        If ListView1.SelectedItems.Count = 0 Then qsubOK("Please select/click a Method.", "Change Method") : Exit Sub
        ' Rows of ListView1 match almMethods index for index, since psubFillMethods adds one row
        ' per line in order.
        Dim iMethod As Integer = ListView1.SelectedIndices(0)
        Dim sName As String = UCase(Trim(tboxName.Text))
        Dim sMsg As String = pfunTestName(sName, iMethod)
        If sMsg <> "" Then qsubOK(sMsg, "Method Name") : Exit Sub
        modAllocateUnpackMethod(almMethods(iMethod))
        ' The old Name is captured before samMethod is overwritten, because the Recipients are
        ' still found by it.
        Dim sOld As String = UCase(Trim(samMethod(1)))
        samMethod(1) = sName
        samMethod(2) = Trim(tboxDescription.Text)
        almMethods(iMethod) = modAllocatePackMethod()
        ' When only the Description changes, the Names are equal, so the cost-center rows are left
        ' untouched.
        If sOld <> sName Then
            For Each i As Integer In pfunRecipients(sOld)
                modAllocateUnpackCostCenter(almCostCenters(i))
                samCostCenter(1) = sName
                almCostCenters(i) = modAllocatePackCostCenter()
            Next
        End If
        psubChanged()
        psubFillMethods()
        sMethod = sName
        ListView1.Items(iMethod).Selected = True
        psubFillRecipients()
    End Sub

    Private Sub btnDeleteMethod_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteMethod.Click
        If ListView1.SelectedItems.Count = 0 Then qsubOK("Please select/click a Method.", "Delete Method") : Exit Sub
        Dim iMethod As Integer = ListView1.SelectedIndices(0)
        If qfunMsgBox("Delete Method " & sMethod & " and its Recipients?" & smFeed, "Delete Method", "YN", "N", "") <> "Y" Then Exit Sub
        Dim alIndexes As ArrayList = pfunRecipients(sMethod)
        ' Rows are removed from the highest index down, so each removal leaves the lower indexes
        ' still to be removed valid. For indexes 2 and 5, removing 5 first keeps 2 pointing at the
        ' same row. This relies on the ascending order from pfunRecipients.
        For i As Integer = alIndexes.Count - 1 To 0 Step -1
            almCostCenters.RemoveAt(CInt(alIndexes(i)))
        Next
        almMethods.RemoveAt(iMethod)
        ' Clearing sMethod empties ListView2 on the refill below and blocks Recipient edits until
        ' another Method is selected.
        sMethod = ""
        psubChanged()
        psubFillMethods()
        psubFillRecipients()
    End Sub

    Private Function pfunTestRecipient() As String
        If sMethod = "" Then Return "Please select/click a Method first."
        If Trim(tboxRecipient.Text) = "" Then Return "A Recipient is required."
        ' Only a Recipient code and numeric Units are required. The Recipient name may be blank.
        If Not IsNumeric(Trim(tboxUnits.Text)) Then Return "Units must be a number."
        Return ""
    End Function

    Private Sub btnAddRecipient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAddRecipient.Click
        Dim sMsg As String = pfunTestRecipient()
        If sMsg <> "" Then qsubOK(sMsg, "Recipient") : Exit Sub
        ' The field order (0 blank, 1 Method, 2 Recipient, 3 name, 4 Units) is the one
        ' psubFillRecipients reads back.
        samCostCenter = New String() {" ", sMethod, Trim(tboxRecipient.Text), Trim(tboxRecipientName.Text), Trim(tboxUnits.Text)}
        almCostCenters.Add(modAllocatePackCostCenter())
        psubChanged()
        psubFillRecipients()
        ' Adding changes the Method's Recipient count, so that single cell is updated instead of
        ' refilling ListView1, which would lose the selection.
        psubRecipientCount()
    End Sub

    Private Sub btnChangeRecipient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChangeRecipient.Click
        If ListView2.SelectedItems.Count = 0 Then qsubOK("Please select/click a Recipient.", "Change Recipient") : Exit Sub
        Dim sMsg As String = pfunTestRecipient()
        If sMsg <> "" Then qsubOK(sMsg, "Recipient") : Exit Sub
        ' The Tag gives the row's index in almCostCenters. The row is rebuilt under the current
        ' sMethod.
        Dim i As Integer = CInt(ListView2.SelectedItems(0).Tag)
        samCostCenter = New String() {" ", sMethod, Trim(tboxRecipient.Text), Trim(tboxRecipientName.Text), Trim(tboxUnits.Text)}
        almCostCenters(i) = modAllocatePackCostCenter()
        psubChanged()
        psubFillRecipients()
    End Sub

    Private Sub btnDeleteRecipient_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDeleteRecipient.Click
        If ListView2.SelectedItems.Count = 0 Then qsubOK("Please select/click a Recipient.", "Delete Recipient") : Exit Sub
        ' The removal shifts later indexes, and the refill that follows rebuilds the Tags to
        ' match.
        almCostCenters.RemoveAt(CInt(ListView2.SelectedItems(0).Tag))
        psubChanged()
        psubFillRecipients()
        psubRecipientCount()
    End Sub

    Private Sub psubRecipientCount()
        ' The count is taken from ListView2 after its refill.
        If ListView1.SelectedItems.Count > 0 Then ListView1.SelectedItems(0).SubItems(3).Text = CStr(ListView2.Items.Count)
    End Sub

    Private Sub psubF4()
        ' Both files are written only when something changed. In either case the flag is set
        ' before Close, so the Closing handler lets the form go without asking.
        If Not bOkayToEnd Then
            modDatasubSaveAnyFile(smMasterMethodNames, "Allocation Methods", almMethods, True)
            modDatasubSaveAnyFile(smMasterCostCenters, "Allocation Recipients", almCostCenters, True)
        End If
        bOkayToEnd = True
        Me.Close()
    End Sub

    Private Sub psubEscape()
        If Not bOkayToEnd Then
            ' Answering anything but Y keeps the form open with the edits still in memory.
            If qfunMsgBox("Changes to Allocation Methods have not been saved." & smFeed & "Are you sure you want to escape?" & smFeed, "Escape question", "YN", "N", "2") <> "Y" Then Exit Sub
        End If
        ' The flag is set before Close so that the Closing handler does not ask a second time.
        bOkayToEnd = True
        ' The lists are read again by the next user, so no unsaved change lingers.
        almMethods = New ArrayList
        almCostCenters = New ArrayList
        Me.Close()
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF4.MouseUp
        ' Only a left-button release acts, matching the F4 key.
        If e.Button = MouseButtons.Left Then psubF4()
    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button = MouseButtons.Left Then psubEscape()
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then qsubQuickHelp(qfunTHRIFTYALLOCATE())
    End Sub

    Private Sub SetupEditPMethods_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F4 : psubF4()
            Case Keys.Escape : psubEscape()
            Case Keys.F1 : qsubQuickHelp(qfunTHRIFTYALLOCATE())
        End Select
    End Sub

    ''' <summary>
    ''' Handles closing by any route other than F4 or Escape, which arrive here with the flag
    ''' already True. Setting Cancel keeps the form open with the unsaved lists intact.
    ''' </summary>
    Private Sub SetupEditPMethods_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Not bOkayToEnd Then
            If qfunMsgBox("Changes to Allocation Methods have not been saved." & smFeed & "Are you sure you want to escape?" & smFeed, "Escape question", "YN", "N", "2") <> "Y" Then
                e.Cancel = True
            Else
                bOkayToEnd = True
                ' A confirmed close discards the lists just as Escape does.
                almMethods = New ArrayList
                almCostCenters = New ArrayList
            End If
        End If
    End Sub

End Class
