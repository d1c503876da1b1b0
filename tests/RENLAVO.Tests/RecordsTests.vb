' Master-file records: the Record Listing (SetupEdit) and its Field Editing screen
' (FieldsABC), spreadsheet import and edit-using (FormSpreadSheet), MyReports, description files
' and allocation methods, on a scratch copy of the sample PPQ company (company 1 of data/).
' The screens are driven as a user drives them: their routines are called, and the modal screens
' they open are answered by ScreenDriver.
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports RENLAVO

Public Class RecordsTests

#Region "Set-up"

    Private Shared Function FolderHolding(sRelative As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sRelative)) Then Return Path.GetDirectoryName(Path.Combine(d.FullName, sRelative))
            d = d.Parent
        End While
        Throw New FileNotFoundException(sRelative)
    End Function

    ' A scratch copy of data/ (and this part's import files) made the current folder, company 1
    ' (PPQ) loaded and its Master File read, as the System Menu leaves them.
    Private Shared Function PpqWorkFolder() As String
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-records-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("data", "System.txt")))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("tests", "RENLAVO.Tests", "data", "ImportRecords.txt")), "ImportRecords.*")
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.psubModCustomerReadSystem()
        ' The start reads the user preferences next (the printer fonts among them).
        ModCustomer.modCustomerGetUserPrefs()
        ModCustomer.psubModCustomerPPQ()
        moddata.almRecords = moddata.modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master File")
        ' The System Menu's Load sizes the calculation fields.
        ReDim moddata.amCF(14)
        ' The System Menu names the description files' value columns after the company's fields.
        ModRENLAVO.smXAPPFileNames(1) = "General Ledger Number" & moddata.cmChar & moddata.iaFLen(9) & moddata.cmChar & "S80"
        Return sWork
    End Function

    Private Shared Function MasterLines() As List(Of String())
        Dim l As New List(Of String())
        For Each sLine As String In File.ReadAllLines(ModCustomer.sqFileMaster)
            If sLine.Trim() <> "" Then l.Add(Split(" " & vbTab & sLine, vbTab))
        Next
        Return l
    End Function

    Private Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    Private Shared Sub SetPrivate(o As Object, sName As String, value As Object)
        o.GetType().GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(o, value)
    End Sub

    ' Windows Forms wants a single-threaded apartment; a step that hangs fails instead.
    Private Shared Sub RunSta(body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    body()
                                Catch ex As Exception
                                    err = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        If Not t.Join(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("a screen was left open")
        If err IsNot Nothing Then Throw New Exception(err.ToString())
    End Sub

    ' Answers the modal screens that open while a routine runs: a message box gets its default
    ' button (or the answer given), a screen of a given type gets the action given for it, once.
    Private Class ScreenDriver
        Implements IDisposable
        Private ReadOnly tmr As New System.Windows.Forms.Timer With {.Interval = 100}
        Private ReadOnly actions As New Dictionary(Of Type, Action(Of Form))
        Private ReadOnly everyActions As New Dictionary(Of Type, Action(Of Form))
        Friend ReadOnly Messages As New List(Of String)
        Friend Answer As String = ""

        Sub New()
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        Sub OnScreen(t As Type, a As Action(Of Form))
            actions(t) = a
        End Sub

        ' The action is taken for every screen of that type that opens.
        Sub OnEveryScreen(t As Type, a As Action(Of Form))
            everyActions(t) = a
        End Sub

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not f.Visible Then Continue For
                If TypeOf f Is FormMessageBox Then
                    ' The box clears smHelpDescription as it loads: its text is read from the box.
                    Messages.Add(CType(f, FormMessageBox).RTB1.Text)
                    Dim s As String = Answer
                    If s = "" Then s = Left(Trim(moddata.smMsgBox(3)) & "Y", 1)
                    moddata.smMsgBox(1) = s
                    CallPrivate(f, "psubclose")
                ElseIf TypeOf f Is FormError Then
                    Messages.Add(moddata.smHelpDescription)
                    f.Close()
                ElseIf actions.ContainsKey(f.GetType()) Then
                    Dim a As Action(Of Form) = actions(f.GetType())
                    actions.Remove(f.GetType())
                    a(f)
                ElseIf everyActions.ContainsKey(f.GetType()) Then
                    everyActions(f.GetType())(f)
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    ' The Record Listing as the System Menu opens it, shown so that its Load runs; new IDs are
    ' assigned by the system so no ID question is asked.
    Private Shared Function OpenRecordListing() As SetupEdit
        Dim f As New SetupEdit
        f.Show()
        Application.DoEvents()
        SetPrivate(f, "bSystemAssignsIDs", True)
        Return f
    End Function

    ' On the Field Editing screen: types a description and clicks Finished.
    Private Shared Function FinishWithDescription(sDescription As String) As Action(Of Form)
        Return Sub(f As Form)
                   Dim fields As FieldsABC = CType(f, FieldsABC)
                   fields.tboxDesc.Text = sDescription
                   CallPrivate(fields, "psubF4")
               End Sub
    End Function

#End Region

#Region "Record Listing"

    ' F6: a new record copied from the Default record is saved with the next ID and calculated.
    <Fact>
    Public Sub AddedRecordIsSavedWithTheNextIdAndCalculated()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim iBefore As Integer = MasterLines().Count
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FieldsABC), FinishWithDescription("Added by test"))
                       Dim f As SetupEdit = OpenRecordListing()
                       CallPrivate(f, "psubCreateNewRecord", 0)
                       CallPrivate(f, "psubF4")
                   End Using
                   Dim l As List(Of String()) = MasterLines()
                   Assert.Equal(iBefore + 1, l.Count)
                   Dim rec As String() = l(l.Count - 1)
                   Assert.Equal("Added by test", rec(1))
                   ' The new ID is zero-filled as the Master File's IDs are.
                   Assert.Equal(Format(iBefore, "000000000000"), rec(30))
                   Assert.Equal(moddata.smDate, rec(23))
               End Sub)
    End Sub

    ' F6, the fields typed, then Tab into the blank debit account: the sets of accounts the other
    ' records use are offered, and the one picked is saved with the record.
    <Fact>
    Public Sub AddedRecordTakesTheAccountSetPickedFromOtherRecords()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim sOffered As String = ""
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FormOptionBox), Sub(b As Form)
                                                              Dim lv As ListView = CType(b, FormOptionBox).ListView1
                                                              sOffered = moddata.smHelpDescription
                                                              lv.Items(1).Selected = True
                                                              CallPrivate(b, "ListView1_DoubleClick", lv, EventArgs.Empty)
                                                          End Sub)
                       d.OnScreen(GetType(FieldsABC), Sub(screen As Form)
                                                          Dim fields As FieldsABC = CType(screen, FieldsABC)
                                                          fields.tboxDesc.Text = "Typed by test"
                                                          fields.tboxAcquired.Text = "01/01/2026"
                                                          fields.tboxAmount.Text = "6000"
                                                          fields.tboxTerm.Text = "12"
                                                          ' The box it opens is answered on a later tick.
                                                          fields.BeginInvoke(Sub()
                                                                                 CallPrivate(fields, "tboxDesc_Enter", fields.tboxGLDebit, EventArgs.Empty)
                                                                                 CallPrivate(fields, "psubF4")
                                                                             End Sub)
                                                      End Sub)
                       Dim f As SetupEdit = OpenRecordListing()
                       CallPrivate(f, "psubCreateNewRecord", 0)
                       CallPrivate(f, "psubF4")
                   End Using
                   Assert.Contains("3 different sets", sOffered)
                   Dim rec As String() = MasterLines().Last()
                   Assert.Equal("Typed by test", rec(1))
                   Assert.Equal({"6200", "1400"}, {rec(9), rec(10)})
               End Sub)
    End Sub

    ' F7: the selected record's changed field is saved by a click on Finished F4, and its amounts
    ' are calculated again. The screen's labels show at the top over the base form's button bar,
    ' whose buttons (Escape, F4) answer no click.
    <Fact>
    Public Sub EditedRecordIsSavedAndRecalculated()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim iBefore As Integer = MasterLines().Count
                   Dim bBarShows As Boolean = True
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FieldsABC), Sub(screen As Form)
                                                          Dim fields As FieldsABC = CType(screen, FieldsABC)
                                                          bBarShows = fields.GetChildAtPoint(New System.Drawing.Point(fields.btnEscape.Left + 2, fields.btnEscape.Top + 2), GetChildAtPointSkip.Invisible) Is fields.PanelHelp
                                                          fields.tboxDesc.Text = "Edited by test"
                                                          CallPrivate(fields, "LabelF4_MouseUp", fields.LabelF4, New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0))
                                                      End Sub)
                       Dim f As SetupEdit = OpenRecordListing()
                       SetPrivate(f, "iRow", 1)
                       CallPrivate(f, "psubEditSelectedRecord", 1)
                       CallPrivate(f, "psubF4")
                   End Using
                   Dim l As List(Of String()) = MasterLines()
                   Assert.False(bBarShows)
                   Assert.Equal(iBefore, l.Count)
                   Assert.Equal("Edited by test", l(1)(1))
                   Assert.Equal(moddata.smDate, l(1)(23))
               End Sub)
    End Sub

    ' F5: a copy of the selected record keeps its fields and gets a new ID.
    <Fact>
    Public Sub DuplicatedRecordCopiesTheSelectedRecordUnderANewId()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim source As String() = MasterLines()(2)
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FieldsABC), Sub(screen As Form) CallPrivate(screen, "psubF4"))
                       Dim f As SetupEdit = OpenRecordListing()
                       SetPrivate(f, "iRow", 2)
                       CallPrivate(f, "psubCreateNewRecord", 1)
                       CallPrivate(f, "psubF4")
                   End Using
                   Dim l As List(Of String()) = MasterLines()
                   Dim copy As String() = l(l.Count - 1)
                   Assert.NotEqual(source(30), copy(30))
                   Assert.Equal(source(1), copy(1))
                   Assert.Equal(source(4), copy(4))
                   Assert.Equal(source(9), copy(9))
               End Sub)
    End Sub

    ' F9 flags the record; Finished removes it from the Master File.
    <Fact>
    Public Sub DeletedRecordIsRemovedFromTheMasterFile()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim l0 As List(Of String()) = MasterLines()
                   Dim sGone As String = l0(1)(30)
                   Using d As New ScreenDriver
                       Dim f As SetupEdit = OpenRecordListing()
                       SetPrivate(f, "iRow", 1)
                       CallPrivate(f, "psubDeleteRecord")
                       CallPrivate(f, "psubF4")
                   End Using
                   Dim l As List(Of String()) = MasterLines()
                   Assert.Equal(l0.Count - 1, l.Count)
                   Assert.DoesNotContain(l, Function(r) r(30) = sGone)
                   Assert.Equal("Default", l(0)(30))
               End Sub)
    End Sub

    ' F9 a second time takes the flag off again: nothing is deleted.
    <Fact>
    Public Sub SecondDeleteUndoesTheFlag()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim iBefore As Integer = MasterLines().Count
                   Using d As New ScreenDriver
                       Dim f As SetupEdit = OpenRecordListing()
                       SetPrivate(f, "iRow", 1)
                       CallPrivate(f, "psubDeleteRecord")
                       CallPrivate(f, "psubDeleteRecord")
                       Assert.NotEqual("Delete", f.ListView1.Items(1).SubItems(0).Text)
                       CallPrivate(f, "psubF4")
                   End Using
                   Assert.Equal(iBefore, MasterLines().Count)
               End Sub)
    End Sub

    ' A value keyed in on a Master File that holds only the Default record: Enter finds nothing
    ' and says so.
    <Fact>
    Public Sub SearchWithOnlyTheDefaultRecordFindsNothing()
        RunSta(Sub()
                   PpqWorkFolder()
                   File.WriteAllLines(ModCustomer.sqFileMaster, {File.ReadAllLines(ModCustomer.sqFileMaster)(0)})
                   Using d As New ScreenDriver
                       Dim f As SetupEdit = OpenRecordListing()
                       Assert.Equal(1, f.ListView1.Items.Count)
                       CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.X))
                       CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.Return))
                       Assert.Contains(d.Messages, Function(s) s.Contains("Unable to Find: X"))
                       CallPrivate(f, "psubEscape")
                   End Using
               End Sub)
    End Sub

    ' View > Notes on the list chosen three times (include, exclude, include): the choice saved
    ' is to show them.
    <Fact>
    Public Sub NotesIncludedAgainAfterExcludingAreSavedAsShown()
        RunSta(Sub()
                   Dim sWork As String = PpqWorkFolder()
                   Using d As New ScreenDriver
                       Dim f As SetupEdit = OpenRecordListing()
                       For i As Integer = 1 To 3
                           CallPrivate(f, "IncludeNotes_Click", f, EventArgs.Empty)
                       Next
                       CallPrivate(f, "psubEscape")
                   End Using
                   Dim sFile As String = Directory.GetFiles(sWork, "SetupEditppq1.txt", SearchOption.AllDirectories).Single()
                   Assert.Equal("Y", File.ReadAllLines(sFile)(1))
               End Sub)
    End Sub

    ' The demo refuses a record beyond its cap, and the Field Editing screen never opens.
    <Fact>
    Public Sub DemoCapRefusesTheNextRecord()
        RunSta(Sub()
                   PpqWorkFolder()
                   Assert.True(ModCustomer.bShortFile)
                   Dim iBefore As Integer = MasterLines().Count
                   Dim bOpened As Boolean = False
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FieldsABC), Sub(screen As Form)
                                                          bOpened = True
                                                          CallPrivate(screen, "psubF4")
                                                      End Sub)
                       Dim f As SetupEdit = OpenRecordListing()
                       moddata.ibShortCount = f.ListView1.Items.Count
                       CallPrivate(f, "psubCreateNewRecord", 0)
                       CallPrivate(f, "psubF4")
                       Assert.Contains(d.Messages, Function(s) s.Contains("maximum"))
                   End Using
                   Assert.False(bOpened)
                   Assert.Equal(iBefore, MasterLines().Count)
               End Sub)
    End Sub

    ' F2 on the Field Editing screen opens the record's Notes; the note typed there is saved under
    ' the record's ID in the company's own notes file: company 2 (DEQ), chosen on the System Menu,
    ' shows none on its record of the same ID, and company 1 chosen again shows it.
    <Fact>
    Public Sub NoteOpenedByF2IsSavedUnderTheRecordId()
        Dim alShown As New List(Of String)
        RunSta(Sub()
                   PpqWorkFolder()
                   moddata.smPPQdemoMessageHasBeenDisplayed = True
                   ' The System Menu's Load sets print settings for the session; they are put back
                   ' after it closes, as the other tests find them (with its bmMultipleScreens a
                   ' print preview closed before its pages are drawn cancels the report).
                   Dim bMultipleScreens As Boolean = moddata.bmMultipleScreens
                   Dim bBlankLine As Boolean = moddata.bmPrintBlankLineAfterBoxedTitle
                   Dim sys As New FormSystem
                   sys.Show()
                   Application.DoEvents()
                   For Each iCompany As Integer In {1, 2, 1}
                       sys.ListView1.Items(iCompany - 1).Selected = True
                       Application.DoEvents()
                       Using d As New ScreenDriver
                           d.OnScreen(GetType(FormNotes), Sub(n As Form)
                                                              alShown.Add(CType(n, FormNotes).TextBox1.Text)
                                                              If alShown.Count = 1 Then CType(n, FormNotes).TextBox1.Text = "Renewal due June"
                                                              CallPrivate(n, "FormNotes_KeyDown", n, New KeyEventArgs(Keys.F4))
                                                          End Sub)
                           ' The Notes screen it opens is answered on a later tick.
                           d.OnScreen(GetType(FieldsABC), Sub(screen As Form) screen.BeginInvoke(Sub()
                                                                                                     CallPrivate(screen, "FieldsABC_KeyDown", screen, New KeyEventArgs(Keys.F2))
                                                                                                     CallPrivate(screen, "psubF4")
                                                                                                 End Sub))
                           Dim f As SetupEdit = OpenRecordListing()
                           SetPrivate(f, "iRow", 2)
                           CallPrivate(f, "psubEditSelectedRecord", 1)
                           CallPrivate(f, "psubF4")
                       End Using
                   Next
                   sys.Close()
                   moddata.bmMultipleScreens = bMultipleScreens
                   moddata.bmPrintBlankLineAfterBoxedTitle = bBlankLine
               End Sub)
        Assert.Equal({"", "", "Renewal due June"}, alShown)
        Assert.Contains("000000000002" & vbTab & "Renewal due June", File.ReadAllLines("NotesMaster1.txt"))
    End Sub

    ' Notes opened for January's history (as a report on a history month opens them): a note saved
    ' then does not write January's notes over the current notes file.
    <Fact>
    Public Sub NoteSavedWithHistoryNotesOpenKeepsTheCurrentNotes()
        PpqWorkFolder()
        File.WriteAllLines("NotesMaster1.txt", {"000000000001" & vbTab & "Renewal due June"})
        Directory.CreateDirectory("EOM2026File1")
        File.WriteAllLines(Path.Combine("EOM2026File1", "202601NotesMaster1.txt"), {"000000000001" & vbTab & "Renewal due"})
        ModID.modIDNotesCloseNotes()
        ModID.modIDsubNotesOpen("01/31/2026")
        Assert.Equal("Renewal due", ModID.modIDfunNotesGetANote("000000000001"))
        ModID.modIDsubNotesSaveANote("000000000002", "Paid")
        ModID.modIDsubSaveTheNotesFile()
        ModID.modIDNotesCloseNotes()
        Assert.Contains("000000000001" & vbTab & "Renewal due June", File.ReadAllLines("NotesMaster1.txt"))
    End Sub

    ' F8 adds 600 to a calculated record: it goes on from the month after its Calculated Through
    ' date, so saving does not take that month again.
    <Fact>
    Public Sub AdjustmentStartsTheMonthAfterTheBalance()
        RunSta(Sub()
                   PpqWorkFolder()
                   For Each bAdjust As Boolean In {False, True}
                       Using d As New ScreenDriver
                           d.OnScreen(GetType(FormGetOneValue), Sub(g As Form)
                                                                    CType(g, FormGetOneValue).TextBox1.Text = "600"
                                                                    CallPrivate(g, "LabelF4_MouseUp", g, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                                End Sub)
                           d.OnScreen(GetType(FieldsABC), Sub(screen As Form) screen.BeginInvoke(Sub()
                                                                                                     If bAdjust Then CallPrivate(screen, "FieldsABC_KeyDown", screen, New KeyEventArgs(Keys.F8)) Else CType(screen, FieldsABC).tboxDesc.Text = "Calculated"
                                                                                                     CallPrivate(screen, "psubF4")
                                                                                                 End Sub))
                           Dim f As SetupEdit = OpenRecordListing()
                           SetPrivate(f, "iRow", 2)
                           CallPrivate(f, "psubEditSelectedRecord", 1)
                           CallPrivate(f, "psubF4")
                       End Using
                   Next
                   Dim rec As String() = MasterLines()(2)
                   Dim dThru As Date = Date.ParseExact(rec(23), "MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
                   Assert.Equal(New Date(dThru.Year, dThru.Month, 1).AddMonths(1).ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture), rec(18))
                   ' Nothing is taken yet from the Alternate amount and term.
                   Assert.Equal({CDec(rec(19)), CDec(rec(20))}, {CDec(rec(26)), CDec(rec(28))})
               End Sub)
    End Sub

#End Region

#Region "Spreadsheets"

    Private Shared Sub WriteFieldTable()
        ' Field Table: A description, B begin date, C amount, D method, E term, F and G the GL
        ' accounts (line 0 "F": add to the Master File).
        Dim al As New List(Of String) From {"F"}
        For i As Integer = 1 To 31
            al.Add(" ")
        Next
        al(1) = "A" : al(3) = "B" : al(4) = "C" : al(6) = "D" : al(7) = "E" : al(9) = "F" : al(10) = "G"
        File.WriteAllLines("ImportColumns" & ModCustomer.imCompanyNumber & ".txt", al)
    End Sub

    Private Shared Sub ImportFile(sFile As String)
        ModCustomer.bmSSAddNew = True
        WriteFieldTable()
        Using d As New ScreenDriver
            Dim f As New FormSpreadSheet
            f.Show()
            Application.DoEvents()
            Dim rows As ArrayList = CType(CallPrivate(f, "pfunFileRows", Path.GetFullPath(sFile)), ArrayList)
            CallPrivate(f, "psubStepTwo", rows)
            CallPrivate(f, "psubStepThree")
        End Using
    End Sub

    ' The worksheet rows (header row skipped) are added with new IDs.
    <Fact>
    Public Sub ImportFromTabTextAddsItsRows()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim iBefore As Integer = MasterLines().Count
                   ImportFile("ImportRecords.txt")
                   Dim l As List(Of String()) = MasterLines()
                   Assert.Equal(iBefore + 2, l.Count)
                   Assert.Equal("Office lease deposit", l(iBefore)(1))
                   ' The import stores amounts with the thousands separator ("1,200.00").
                   Assert.Equal(1200D, CDec(l(iBefore)(4)))
                   Assert.Equal("6300", l(iBefore)(9))
                   Assert.Equal("Trade show booth", l(iBefore + 1)(1))
                   Assert.NotEqual(l(iBefore)(30), l(iBefore + 1)(30))
                   ' Its blank Method cell takes the Default record's method: its own balance and term.
                   Assert.Equal({"1", "600.00", "6"}, {l(iBefore + 1)(6), l(iBefore + 1)(26), l(iBefore + 1)(28)})
               End Sub)
    End Sub

    ' An empty Field Table file (ImportColumns1.txt) is read as no choices: the screen opens
    ' with the default columns (A description, B begin date, C amount, D term) and imports by them.
    <Fact>
    Public Sub ImportWithAnEmptyFieldTableFileUsesTheDefaultColumns()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim iBefore As Integer = MasterLines().Count
                   ModCustomer.bmSSAddNew = True
                   File.WriteAllText("ImportColumns" & ModCustomer.imCompanyNumber & ".txt", "")
                   Using d As New ScreenDriver
                       Dim f As New FormSpreadSheet
                       f.Show()
                       Application.DoEvents()
                       CallPrivate(f, "psubStepTwo", New ArrayList From {Join({"Parking deposit", "01/01/2027", "300.00", "12"}, vbTab)})
                       CallPrivate(f, "psubStepThree")
                   End Using
                   Dim l As List(Of String()) = MasterLines()
                   Assert.Equal(iBefore + 1, l.Count)
                   Assert.Equal({"Parking deposit", "300.00", "12"}, {l(iBefore)(1), l(iBefore)(4), l(iBefore)(7)})
               End Sub)
    End Sub

    <Fact>
    Public Sub ImportFromCsvAddsItsRows()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim iBefore As Integer = MasterLines().Count
                   ImportFile("ImportRecords.csv")
                   Dim l As List(Of String()) = MasterLines()
                   Assert.Equal(iBefore + 1, l.Count)
                   Assert.Equal("Website hosting", l(iBefore)(1))
               End Sub)
    End Sub

    ' Records copied out (Step 1 layout), one description changed, read back: that record
    ' is updated in place and no record is added.
    <Fact>
    Public Sub EditUsingASpreadsheetUpdatesTheRecordOfTheSameId()
        RunSta(Sub()
                   PpqWorkFolder()
                   ModCustomer.bmSSAddNew = False
                   Dim l0 As List(Of String()) = MasterLines()
                   Using d As New ScreenDriver
                       Dim f As New FormSpreadSheet
                       f.Show()
                       Application.DoEvents()
                       ' Its Escape label shows, not the base form's button bar (whose F4 answers no click).
                       Dim pEsc As System.Drawing.Point = f.PointToClient(f.LabelEsc.PointToScreen(New System.Drawing.Point(f.LabelEsc.Width \ 2, f.LabelEsc.Height \ 2)))
                       Assert.NotSame(f.PanelHelp, f.GetChildAtPoint(pEsc, GetChildAtPointSkip.Invisible))
                       CallPrivate(f, "psubStepOne")
                       Dim rows As New ArrayList
                       For Each sLine As String In Clipboard.GetText().Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                           If sLine.Trim() <> "" Then rows.Add(sLine)
                       Next
                       Assert.Equal(l0.Count, rows.Count)
                       rows(1) = "Changed in a worksheet" & CStr(rows(1)).Substring(CStr(rows(1)).IndexOf(vbTab))
                       CallPrivate(f, "psubStepTwo", rows)
                       CallPrivate(f, "psubStepThree")
                   End Using
                   Dim l As List(Of String()) = MasterLines()
                   Assert.Equal(l0.Count, l.Count)
                   Assert.Equal("Changed in a worksheet", l(1)(1))
                   Assert.Equal(l0(1)(30), l(1)(30))
                   Assert.Equal(l0(2)(1), l(2)(1))
               End Sub)
    End Sub

    ' A row cut short after its amount (fewer columns than the fields read) is reported as
    ' short; the other rows are still checked.
    <Fact>
    Public Sub EditUsingASpreadsheetReportsAShortRow()
        RunSta(Sub()
                   PpqWorkFolder()
                   ModCustomer.bmSSAddNew = False
                   Using d As New ScreenDriver
                       Dim f As New FormSpreadSheet
                       f.Show()
                       Application.DoEvents()
                       CallPrivate(f, "psubStepOne")
                       Dim rows As New ArrayList
                       For Each sLine As String In Clipboard.GetText().Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                           If sLine.Trim() <> "" Then rows.Add(sLine)
                       Next
                       rows(1) = String.Join(vbTab, CStr(rows(1)).Split(CChar(vbTab)).Take(5))
                       CallPrivate(f, "psubStepTwo", rows)
                       Assert.Contains("Row 2 contains insufficient number of columns.", f.RTB1.Text)
                       Assert.Equal(rows.Count - 2, CType(f.GetType().GetField("alnew", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ArrayList).Count)
                   End Using
               End Sub)
    End Sub

    ' A worksheet ID already in the Master File is refused on import.
    <Fact>
    Public Sub ImportRefusesAnIdAlreadyInTheMasterFile()
        RunSta(Sub()
                   PpqWorkFolder()
                   ModCustomer.bmSSAddNew = True
                   WriteFieldTable()
                   Dim lines As List(Of String) = File.ReadAllLines("ImportColumns1.txt").ToList()
                   lines(30) = "H"
                   File.WriteAllLines("ImportColumns1.txt", lines)
                   Dim sTaken As String = MasterLines()(1)(30)
                   Using d As New ScreenDriver
                       Dim f As New FormSpreadSheet
                       f.Show()
                       Application.DoEvents()
                       Dim rows As New ArrayList From {Join({"Duplicate ID", "01/01/2027", "100.00", "1", "12", "6300", "1400", CStr(CLng(sTaken))}, vbTab)}
                       CallPrivate(f, "psubStepTwo", rows)
                       Assert.Equal(0, CType(f.GetType().GetField("alnew", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ArrayList).Count)
                       Assert.False(f.LabelStep3.Visible)
                   End Using
               End Sub)
    End Sub

#End Region

#Region "MyReports, description files and allocation methods"

    ' A new MyReports definition is saved to MyReports.txt.
    <Fact>
    Public Sub MyReportsDefinitionIsSaved()
        RunSta(Sub()
                   Dim sWork As String = PpqWorkFolder()
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FieldsMyReports), Sub(screen As Form)
                                                                CType(screen, FieldsMyReports).TboxDescription.Text = "Balances by vendor"
                                                                CallPrivate(screen, "psubF4")
                                                            End Sub)
                       Dim f As New SetupEditMyReports
                       f.Show()
                       Application.DoEvents()
                       CallPrivate(f, "psubCreateNewRecord", 0)
                       CallPrivate(f, "psubF4")
                   End Using
                   Dim sFile As String = Directory.GetFiles(sWork, "MyReports.txt", SearchOption.AllDirectories).Single()
                   Assert.Contains(File.ReadAllLines(sFile), Function(s) s.StartsWith("Balances by vendor" & vbTab))
               End Sub)
    End Sub

    ' The Subtotal Fields hold at most five fields (the default limit): six are refused,
    ' five are taken.
    <Fact>
    Public Sub MyReportsRefusesMoreSubtotalFieldsThanTheLimit()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim bSix As Boolean = True
                   Dim bFive As Boolean = False
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FieldsMyReports), Sub(screen As Form) screen.BeginInvoke(Sub()
                                                                                                     Dim fields As FieldsMyReports = CType(screen, FieldsMyReports)
                                                                                                     fields.TboxName.Text = "1,2,6,13,14,15"
                                                                                                     bSix = CBool(CallPrivate(screen, "pfunCleanUpSubtotals"))
                                                                                                     fields.TboxName.Text = "1,2,6,13,14"
                                                                                                     bFive = CBool(CallPrivate(screen, "pfunCleanUpSubtotals"))
                                                                                                     fields.TboxDescription.Text = "Five subtotals"
                                                                                                     CallPrivate(screen, "psubF4")
                                                                                                 End Sub))
                       Dim f As New SetupEditMyReports
                       f.Show()
                       Application.DoEvents()
                       CallPrivate(f, "psubCreateNewRecord", 0)
                       CallPrivate(f, "psubF4")
                   End Using
                   Assert.False(bSix)
                   Assert.True(bFive)
               End Sub)
    End Sub

    ' A value and description entered in the GL names Description File are saved to it by
    ' Finished, also after Print Descriptions.
    <Fact>
    Public Sub DescriptionFileIsSaved()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim sFile As String = ModCustomer.samCompanies(0, 9)
                   Dim iBefore As Integer = File.ReadAllLines(sFile).Count(Function(s) s.Trim() <> "")
                   ModCustomer.imDescriptionFile = 9
                   Using d As New ScreenDriver
                       Dim f As New FormDescriptions
                       f.Show()
                       Application.DoEvents()
                       ' Typed into the new row's cells, then Print Descriptions and Finished are clicked.
                       f.DG1.CurrentCell = New DataGridCell(iBefore, 1)
                       f.DG1(iBefore, 0) = "9999"
                       f.DG1(iBefore, 1) = "Suspense"
                       f.DG1.CurrentCell = New DataGridCell(iBefore, 0)
                       d.OnEveryScreen(GetType(PrintPreviewDialog), Sub(v As Form) v.Close())
                       CallPrivate(f, "LabelF3_MouseUp", f.LabelF3, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       CallPrivate(f, "LabelF4_MouseUp", f.LabelF4, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       f.Close()
                   End Using
                   Dim lines As String() = File.ReadAllLines(sFile)
                   Assert.Contains(lines, Function(s) s = "9999" & vbTab & "Suspense")
                   Assert.Equal(iBefore + 1, lines.Count(Function(s) s.Trim() <> ""))
               End Sub)
    End Sub

    ' A Method and its Recipients are saved to the Methods and Recipients files.
    <Fact>
    Public Sub AllocationMethodAndRecipientsAreSaved()
        RunSta(Sub()
                   PpqWorkFolder()
                   Using d As New ScreenDriver
                       Dim f As New SetupEditPMethods
                       f.Show()
                       Application.DoEvents()
                       f.tboxName.Text = "emp"
                       f.tboxDescription.Text = "Allocate by employee count"
                       CallPrivate(f, "btnAddMethod_Click", f, EventArgs.Empty)
                       f.tboxRecipient.Text = "001" : f.tboxRecipientName.Text = "Sales" : f.tboxUnits.Text = "3"
                       CallPrivate(f, "btnAddRecipient_Click", f, EventArgs.Empty)
                       f.tboxRecipient.Text = "002" : f.tboxRecipientName.Text = "Service" : f.tboxUnits.Text = "1"
                       CallPrivate(f, "btnAddRecipient_Click", f, EventArgs.Empty)
                       CallPrivate(f, "psubF4")
                   End Using
                   Assert.Contains(File.ReadAllLines(ModAllocate.smMasterMethodNames), Function(s) s = "EMP" & vbTab & "Allocate by employee count")
                   Dim centers As String() = File.ReadAllLines(ModAllocate.smMasterCostCenters)
                   Assert.Equal(2, centers.Length)
                   Assert.Equal("EMP" & vbTab & "001" & vbTab & "Sales" & vbTab & "3", centers(0))
               End Sub)
    End Sub

    ' Allocation: the longest Method Name found in the account wins (SQUARE, not SQ), each
    ' Recipient takes its share of the Units, and the last takes the rounding remainder.
    <Fact>
    Public Sub AllocationSplitsByUnitsWithTheRemainderOnTheLastRecipient()
        ModAllocate.almMethods = New ArrayList From {"SQ" & vbTab & "short", "SQUARE" & vbTab & "long"}
        ModAllocate.almCostCenters = New ArrayList From {"SQUARE" & vbTab & "01" & vbTab & "A" & vbTab & "1",
                                                        "SQUARE" & vbTab & "02" & vbTab & "B" & vbTab & "2",
                                                        "SQ" & vbTab & "99" & vbTab & "C" & vbTab & "1"}
        ModCustomer.salPage = New ArrayList
        ListViewStateReset()
        Dim alIn As New ArrayList From {ModAllocate.modfunAllocatePackJVArray("6100square", "Rent", "January", "D", 100D, ""),
                                        ModAllocate.modfunAllocatePackJVArray("1400", "Prepaid", "January", "C", 100D, "")}
        Dim alOut As ArrayList = ModAllocate.modfunAllocateAllocate(alIn, False, True)
        Assert.True(ModAllocate.bmDidAnyAllocationsOccur)
        Assert.Equal(3, alOut.Count)
        ModAllocate.modsubAllocateUnpackJVArray(CStr(alOut(0)))
        Assert.Equal("610001", ModGlobals.smJVGLNumber)
        Assert.Equal(33.33D, ModAllocate.dmJournalAmount)
        ModAllocate.modsubAllocateUnpackJVArray(CStr(alOut(1)))
        Assert.Equal("610002", ModGlobals.smJVGLNumber)
        Assert.Equal(66.67D, ModAllocate.dmJournalAmount)
        Assert.Equal(CStr(alIn(1)), CStr(alOut(2)))
    End Sub

    ' A Recipient "77*999" goes in the Method's place and its part after "*" at the end.
    <Fact>
    Public Sub AllocationWrapsARecipientWithAnAsterisk()
        ModAllocate.almMethods = New ArrayList From {"EMP" & vbTab & ""}
        ModAllocate.almCostCenters = New ArrayList From {"EMP" & vbTab & "77*999" & vbTab & "" & vbTab & "1"}
        ModCustomer.salPage = New ArrayList
        ListViewStateReset()
        Dim alOut As ArrayList = ModAllocate.modfunAllocateAllocate(New ArrayList From {ModAllocate.modfunAllocatePackJVArray("EMP8800", "", "", "D", 10D, "")}, False, False)
        ModAllocate.modsubAllocateUnpackJVArray(CStr(alOut(0)))
        Assert.Equal("778800999", ModGlobals.smJVGLNumber)
        Assert.Equal(10D, ModAllocate.dmJournalAmount)
    End Sub

    Private Shared Sub ListViewStateReset()
        ModListView.MLV = New ArrayList
        ModListView.MLVColumns = New ArrayList
    End Sub

#End Region

#Region "Export, allocation of pasted journal rows and the record view"

    ' The rows of a report view (cells joined by "|"), and the view closed.
    Private Shared Function ReadReportView(rows As List(Of String)) As Action(Of Form)
        Return Sub(v As Form)
                   For Each item As ListViewItem In CType(v, FormReportView).ListView1.Items
                       rows.Add(String.Join("|", item.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(c) c.Text)))
                   Next
                   v.Close()
               End Sub
    End Function

    ' On the Report Options screen (modal, as the System Menu opens it): "Continue Export F4" is
    ' clicked, then the action given (if any) is taken. Posted, so that the screens it opens are
    ' answered by the driver.
    Private Shared Function ContinueExport(after As Action(Of Form)) As Action(Of Form)
        Return Sub(f As Form)
                   f.BeginInvoke(New Action(Sub()
                                                CallPrivate(f, "LabelCRTRecords_MouseUp", CType(f, FormReport).LabelExportGo, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                If after IsNot Nothing Then after(f)
                                            End Sub))
               End Sub
    End Function

    ' Continue Export on the Report Options screen opens the Export Options screen; the
    ' fields typed there (ID, Description, Amount), saved with F2, are the columns of the export
    ' file.
    <Fact>
    Public Sub ExportWritesTheFieldsTypedOnTheExportOptionsScreen()
        RunSta(Sub()
                   Dim sWork As String = PpqWorkFolder()
                   ModCustomer.imReportNumber = 99
                   ModCustomer.samReports(0, 1) = "Export records"
                   ModCustomer.samReports(0, 2) = "READ CW00 SW01 EW04"
                   ModCustomer.bmReportPrinter = False
                   ' The summary goes to the report view (the print preference), not the print preview.
                   bmUseReportView = True
                   Using d As New ScreenDriver
                       d.OnEveryScreen(GetType(FormReportView), Sub(v As Form) v.Close())
                       d.OnScreen(GetType(FormExport), Sub(screen As Form)
                                                           CType(screen, FormExport).TBox1.Text = "30,1,4"
                                                           CallPrivate(screen, "psubSave")
                                                           CallPrivate(screen, "psubclose")
                                                       End Sub)
                       d.OnEveryScreen(GetType(PrintPreviewDialog), Sub(v As Form) v.Close())
                       d.OnEveryScreen(GetType(FormViewClipboard), Sub(v As Form) v.Close())
                       d.OnScreen(GetType(FormReport), ContinueExport(Nothing))
                       Using f As New FormReport
                           f.ShowDialog()
                       End Using
                   End Using
                   bmUseReportView = False
                   Dim saExport As String() = File.ReadAllLines(Directory.GetFiles(sWork, ModCustomer.samCompanies(0, 15), SearchOption.AllDirectories).Single())
                   Assert.Contains("000000000001" & vbTab & "Insurance premium 2026" & vbTab & "12000.00", saExport)
                   Assert.Equal(3, saExport.Count(Function(s) s.Split(CChar(vbTab)).Length = 3))
               End Sub)
    End Sub

    ' Esc on the Export Options screen returns to the Report Options screen: nothing is exported.
    <Fact>
    Public Sub EscapeFromTheExportOptionsExportsNothing()
        RunSta(Sub()
                   Dim sWork As String = PpqWorkFolder()
                   ModCustomer.imReportNumber = 99
                   ModCustomer.samReports(0, 1) = "Export records"
                   ModCustomer.samReports(0, 2) = "READ CW00 SW01 EW04"
                   Dim bStillOpen As Boolean = False
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FormExport), Sub(screen As Form) CallPrivate(screen, "psubEscape"))
                       d.OnScreen(GetType(FormReport), ContinueExport(Sub(f As Form)
                                                                          bStillOpen = f.Visible
                                                                          f.Close()
                                                                      End Sub))
                       Using f As New FormReport
                           f.ShowDialog()
                       End Using
                   End Using
                   Assert.True(bStillOpen)
                   Assert.Empty(Directory.GetFiles(sWork, ModCustomer.samCompanies(0, 15), SearchOption.AllDirectories))
               End Sub)
    End Sub

    ' Pasted journal rows (A account, B amount, C description) are allocated by the Method
    ' in the account and written to the upload file.
    <Fact>
    Public Sub PastedJournalIsAllocatedAndWrittenToTheUploadFile()
        RunSta(Sub()
                   Dim sWork As String = PpqWorkFolder()
                   ModAllocate.almMethods = New ArrayList
                   ModAllocate.almCostCenters = New ArrayList
                   File.WriteAllLines(ModAllocate.smMasterMethodNames, {"EMP" & vbTab & "By employees"})
                   File.WriteAllLines(ModAllocate.smMasterCostCenters, {"EMP" & vbTab & "01" & vbTab & "Sales" & vbTab & "3", "EMP" & vbTab & "02" & vbTab & "Service" & vbTab & "1"})
                   Clipboard.SetText(Join({"Account" & vbTab & "Amount" & vbTab & "Description",
                                           "6100EMP" & vbTab & "400.00" & vbTab & "Rent",
                                           "1400" & vbTab & "-400.00" & vbTab & "Prepaid rent"}, vbCrLf))
                   ' The X clipboard answers once the paste text is offered.
                   Dim dtWait As Date = Now.AddSeconds(5)
                   Do While Not Clipboard.GetText().Contains("Prepaid rent") AndAlso Now < dtWait
                       Application.DoEvents()
                   Loop
                   Using d As New ScreenDriver
                       d.OnEveryScreen(GetType(FormReportView), Sub(v As Form) v.Close())
                       d.OnEveryScreen(GetType(FormViewClipboard), Sub(v As Form) v.Close())
                       Dim f As New FormVALREREL65
                       f.Show()
                       Application.DoEvents()
                       CallPrivate(f, "btnf2_Click", f, EventArgs.Empty)
                       Assert.Equal(3, f.ListView1.Items.Count)
                       f.TboxJV.Text = "JV7"
                       f.TBoxDescription.Text = "Monthly rent"
                       CallPrivate(f, "btnf7_Click", f, EventArgs.Empty)
                       f.Close()
                   End Using
                   Dim sUpload As String = File.ReadAllText(Directory.GetFiles(sWork, ModCustomer.samCompanies(0, 17), SearchOption.AllDirectories).Single())
                   Assert.Contains("610001" & vbTab & "Sales" & vbTab & "Rent" & vbTab & "300.00", sUpload)
                   Assert.Contains("610002" & vbTab & "Service" & vbTab & "Rent" & vbTab & "100.00", sUpload)
                   Assert.Contains("1400" & vbTab & vbTab & "Prepaid rent" & vbTab & vbTab & "400.00", sUpload)
               End Sub)
    End Sub

    ' A record chosen on the View a record screen is shown with its fields and its
    ' amortization month by month until nothing is left.
    <Fact>
    Public Sub ViewARecordShowsItsFieldsAndItsSchedule()
        RunSta(Sub()
                   PpqWorkFolder()
                   Dim rows As New List(Of String)
                   Using d As New ScreenDriver
                       d.OnScreen(GetType(FormReportView), ReadReportView(rows))
                       Dim f As New FormViewPPQ
                       f.Show()
                       Application.DoEvents()
                       f.ListView1.Items(0).Selected = True
                       CallPrivate(f, "psubOkayToView")
                       f.Close()
                   End Using
                   Assert.Contains(rows, Function(s) s.Contains("Insurance premium 2026"))
                   Assert.Contains(rows, Function(s) s.StartsWith("01/2026|1,000.00|1,000.00|11,000.00|11"))
                   Assert.StartsWith("12/2026|1,000.00|12,000.00|0.00|0", rows(rows.Count - 1))
               End Sub)
    End Sub

    ' The View a record screen's load and sort workers set its label, list and repaint on the
    ' screen's thread: a sort with a totals line shown takes the line out and puts it back last.
    <Fact>
    Public Sub ViewARecordLoadsAndSortsOnTheScreensThread()
        RunSta(Sub()
                   PpqWorkFolder()
                   ModListView.smFormReportViewTotals = "TOTALS:" & moddata.cmChar & "23,400.00"
                   Dim f As New FormViewPPQ
                   Dim iWorkerWrites As Integer = 0
                   AddHandler f.LabelExplain.TextChanged, Sub() If f.LabelExplain.InvokeRequired Then iWorkerWrites += 1
                   AddHandler f.ListView1.Invalidated, Sub() If f.ListView1.InvokeRequired Then iWorkerWrites += 1
                   AddHandler f.Invalidated, Sub() If f.InvokeRequired Then iWorkerWrites += 1
                   Try
                       f.Show()
                       Application.DoEvents()
                       For Each iCol As Integer In {1, 1}
                           CallPrivate(f, "ListView1_ColumnClick", f.ListView1, New ColumnClickEventArgs(iCol))
                       Next
                       Assert.Equal(4, f.ListView1.Items.Count)
                       Assert.Equal("TOTALS:", f.ListView1.Items(3).Text)
                       Assert.Equal("Software maintenance", f.ListView1.Items(0).SubItems(1).Text)
                       Assert.Equal(0, iWorkerWrites)
                   Finally
                       ModListView.smFormReportViewTotals = ""
                       f.Close()
                   End Try
               End Sub)
    End Sub

#End Region

End Class
