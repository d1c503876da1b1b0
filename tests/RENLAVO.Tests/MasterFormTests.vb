' MasterForm, moddata, the shared dialogs and the help: print preferences, the
' list font size, help and About, the marketing screen, and the rules these rest on
' (master records, their calculation, locks, list sorting, the option box). The modal screens the
' program opens are answered by ScreenAnswers, as a user would answer them.
Imports System.Reflection
Imports System.Windows.Forms
Imports RENLAVO

Public Class MasterFormTests

#Region "Set-up"

    Private Shared Function FolderHolding(sRelative As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sRelative)) Then Return Path.GetDirectoryName(Path.Combine(d.FullName, sRelative))
            d = d.Parent
        End While
        Throw New FileNotFoundException(sRelative)
    End Function

    ' A scratch copy of data/ made the current folder, with company 1 (PPQ) loaded as the System
    ' Menu leaves it.
    Private Shared Function PpqWorkFolder() As String
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-masterform-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("data", "System.txt")))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.psubModCustomerReadSystem()
        ModCustomer.psubModCustomerPPQ()
        Return sWork
    End Function

    Private Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase).Invoke(o, args)
    End Function

    ' Answers the screens the program shows modally: a message box with Answer (or its default),
    ' any other screen with the action given for its type.
    Private Class ScreenAnswers
        Implements IDisposable
        Private ReadOnly tmr As New Timer With {.Interval = 100}
        Private ReadOnly actions As New Dictionary(Of Type, Action(Of Form))
        Friend Answer As String = ""

        Sub New()
            AddHandler tmr.Tick, AddressOf Tick
            tmr.Start()
        End Sub

        Sub OnScreen(t As Type, a As Action(Of Form))
            actions(t) = a
        End Sub

        Private Sub Tick(sender As Object, e As EventArgs)
            For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                If Not f.Visible Then Continue For
                If TypeOf f Is FormMessageBox Then
                    Dim s As String = Answer
                    If s = "" Then s = Left(Trim(moddata.smMsgBox(3)) & "Y", 1)
                    moddata.smMsgBox(1) = s
                    CallPrivate(f, "psubclose")
                ElseIf actions.ContainsKey(f.GetType()) Then
                    Dim a As Action(Of Form) = actions(f.GetType())
                    actions.Remove(f.GetType())
                    a(f)
                End If
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            tmr.Stop()
            tmr.Dispose()
        End Sub
    End Class

    ' A straight-line record: acquired 01/01/2024, 1,200.00 over 12 months, method 1.
    Private Shared Function StraightLineRecord() As String
        Dim sa(30) As String
        sa(0) = " "
        For i As Integer = 1 To 30
            sa(i) = ""
        Next
        sa(1) = "Copier" : sa(3) = "01/01/2024" : sa(4) = "1200.00" : sa(5) = "0.00" : sa(6) = "1" : sa(7) = "12"
        sa(19) = "0.00" : sa(20) = "0" : sa(30) = "7"
        moddata.samRecord = sa
        Return moddata.modPack()
    End Function

#End Region

#Region "Jobs"

    ' Print Preferences, changed and Finished with "Save changes?" answered Yes, are written to
    ' THRIFTYPParams.txt in the file's ten positions and taken into the print globals.
    <Fact>
    Public Sub PrintPreferencesAreSavedToTheParamsFile()
        PpqWorkFolder()
        moddata.smPrinterFontFileName = "THRIFTYPFontPrint.bin"
        ModColor.modColorSubGetPrinterFont()
        Dim f As New FormPrintPrefs
        Try
            Using d As New ScreenAnswers
                d.Answer = "Y"
                f.Show()
                Application.DoEvents()
                f.UD2.Value = 7
                f.UD3.Value = 3
                f.UpDown1.Value = 12
                CallPrivate(f, "psubClose")
            End Using
        Finally
            f.Dispose()
        End Try
        Dim alLines As ArrayList = moddata.modDataFunReadAnyFileNew(ModRENLAVO.smPrintPrefFile, "Print Preferences")
        Assert.Equal(10, alLines.Count)
        Assert.Equal("3", alLines(0))
        Assert.Equal("7", alLines(1))
        Assert.Equal("12", alLines(2))
        Assert.Equal(7, ModGlobals.imPixels)
        Assert.Equal(3, ModGlobals.imSTPixels)
    End Sub

    ' View, Font: Size only, Largest gives the lists of the current screen the largest list
    ' font and keeps the size in entry 7 of the preferences file.
    <Fact>
    Public Sub ListFontSizeFromTheViewMenuResizesTheListsAndIsKept()
        PpqWorkFolder()
        moddata.modDatasubSaveAnyFileNew(ModRENLAVO.smPrintPrefFile, "Print Preferences", New ArrayList From {"0", "0", "11", "F", "F", "T", "T/8", "T", "F", "F"}, True)
        Dim f As New Form
        Dim lv As New ListView
        f.Controls.Add(lv)
        Try
            ModColor.psubModColorSetControlColors(f)
            ModColor.msize10.PerformClick()
            Assert.Equal(ModColor.FColors.LblFont10.Font.Size, lv.Font.Size)
            Assert.Equal("10", ModColor.sModReportViewFontSize)
            Assert.EndsWith("/10", CStr(moddata.modDataFunReadAnyFileNew(ModRENLAVO.smPrintPrefFile, "Print Preferences")(6)))
        Finally
            f.Dispose()
        End Try
    End Sub

    ' Help, About opens the help window on the About topic.
    <Fact>
    Public Sub AboutOpensTheHelpWindowOnTheAboutTopic()
        PpqWorkFolder()
        Dim sShown As String = Nothing
        Using d As New ScreenAnswers
            d.OnScreen(GetType(FormHelpRTB), Sub(h As Form)
                                                 sShown = CType(h, FormHelpRTB).RTB1.Text
                                                 h.Close()
                                             End Sub)
            ModForm.qsubAboutHelp_Click(Nothing, EventArgs.Empty)
        End Using
        Assert.NotNull(sShown)
        Assert.Contains("Thrifty System", sShown)
        Assert.Equal("", moddata.smHelpDescription)
    End Sub

    ' Help text added after what a box already shows keeps both, and a link in it opens its topic.
    <Fact>
    Public Sub HelpTextAddedWithALinkKeepsTheEarlierText()
        Using rtb As New RichTextBox
            ModDocumentation.psubModDocCreateRichTextBox(rtb, True, "See the schedule below.")
            ModDocumentation.psubModDocCreateRichTextBox(rtb, False, moddata.cmLink & "A01More")
            Assert.Contains("See the schedule below.", rtb.Text)
            Assert.Equal("A01", moddata.smLinks(rtb.Text.IndexOf("More")))
        End Using
    End Sub

    ' The marketing screen shows the text it is given, editable.
    <Fact>
    Public Sub MarketingScreenShowsItsTextEditable()
        PpqWorkFolder()
        moddata.smHelpDescription = "Amortization made simple." & moddata.smFeed & "Call for a free demo."
        Dim f As New FormMarketingRTB
        Try
            f.Show()
            Application.DoEvents()
            Assert.Contains("Call for a free demo.", f.MyRTB.Text)
            Assert.False(f.MyRTB.ReadOnly)
        Finally
            f.Close()
            f.Dispose()
        End Try
    End Sub

#End Region

#Region "Rules"

    ' A master record unpacks into samRecord(1..30) and packs back to the same TAB line.
    <Fact>
    Public Sub UnpackThenPackGivesBackTheTabRecord()
        moddata.smAPPU = "PPQ"
        Dim sLine As String = StraightLineRecord()
        moddata.samRecord = New String(30) {}
        moddata.modUnpack(sLine)
        Assert.Equal(0, moddata.imError)
        Assert.Equal("Copier", moddata.samRecord(1))
        Assert.Equal("1200.00", moddata.samRecord(4))
        Assert.Equal("7", moddata.samRecord(30))
        Assert.Equal(sLine, moddata.modPack())
    End Sub

    ' Calculating the master file through 06/30/2024 gives a straight-line record six months of
    ' 100.00, and leaves the Default record alone.
    <Fact>
    Public Sub MasterFileCalculationGivesStraightLineAmounts()
        PpqWorkFolder()
        Dim sDefault As String = moddata.modfundataReturnADefaultRecord()
        moddata.almRecords = New ArrayList From {sDefault, StraightLineRecord()}
        ModForm.qsubCalculateMasterFile("06/30/2024", "06/30/2024", "")
        Assert.Equal(sDefault, moddata.almRecords(0))
        moddata.modUnpack(moddata.almRecords(1))
        Assert.Equal("06/30/2024", moddata.samRecord(23))
        Assert.Equal("100.00", moddata.samRecord(24))
        Assert.Equal("600.00", moddata.samRecord(25))
        Assert.Equal("600.00", moddata.samRecord(26))
        Assert.Equal("6", moddata.samRecord(27))
        Assert.Equal("6", moddata.samRecord(28))
    End Sub

    ' The "M" lock holds its lock file against a second opening until it is unlocked.
    <Fact>
    Public Sub LockHoldsTheLockFileUntilUnlocked()
        PpqWorkFolder()
        ModCustomer.bmWeb = False
        ModForm.qsubLock("M")
        Assert.Equal(0, moddata.imError)
        Assert.ThrowsAny(Of Exception)(Sub()
                                           Using fs As New FileStream(Path.Combine("Locks", "LockM.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                                           End Using
                                       End Sub)
        ModForm.qsubUnLock("M")
        Using fs As New FileStream(Path.Combine("Locks", "LockM.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
        End Using
    End Sub

    ' A list sorted by a column of amounts sorts them as numbers (9 before 10 before 100). The list
    ' is created, as on a screen: a list view without its window is not sorted.
    <Fact>
    Public Sub ColumnSortComparesAmountsAsNumbers()
        Dim lv As New ListView
        lv.CreateControl()
        For Each s As String In {"100", "9", "10"}
            lv.Items.Add(New ListViewItem({"row " & s, s}))
        Next
        lv.ListViewItemSorter = New ModListView.ListViewItemComparer(1)
        lv.Sort()
        Assert.Equal({"9", "10", "100"}, lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())
    End Sub

    ' Sort keys of an amount field put negative amounts first, the largest negative first, sorted
    ' as the record listing sorts them (as text) and as the reports do (ordinally).
    <Fact>
    Public Sub AmountSortKeysOrderNegativeAmountsFirst()
        PpqWorkFolder()
        Dim saAmounts() As String = {"-100.00", "-5.00", "12.50", "100.00"}
        Dim alKeys As New ArrayList
        For i As Integer = UBound(saAmounts) To 0 Step -1
            alKeys.Add(ModSort.pfunModSort(6, saAmounts(i), "M", 10) & moddata.cmChar & saAmounts(i))
        Next
        Dim alOrdinal As New ArrayList(alKeys)
        alKeys.Sort()
        alOrdinal.Sort(StringComparer.Ordinal)
        Assert.Equal(saAmounts, alKeys.Cast(Of String)().Select(Function(k) Split(k, moddata.cmChar)(1)).ToArray())
        Assert.Equal(saAmounts, alOrdinal.Cast(Of String)().Select(Function(k) Split(k, moddata.cmChar)(1)).ToArray())
    End Sub

    ' The option box returns the row picked (double click) by its index, and Cancel as "C".
    <Fact>
    Public Sub OptionBoxReturnsThePickedRowIndex()
        PpqWorkFolder()
        moddata.alFormOptionArray = New ArrayList From {"Fewest" & moddata.cmChar & "One posting", "More" & moddata.cmChar & "A posting a record"}
        Dim sAnswer As String
        Using d As New ScreenAnswers
            d.OnScreen(GetType(FormOptionBox), Sub(b As Form)
                                                   Dim lv As ListView = CType(b, FormOptionBox).ListView1
                                                   lv.Items(1).Selected = True
                                                   CallPrivate(b, "ListView1_DoubleClick", lv, EventArgs.Empty)
                                               End Sub)
            sAnswer = ModForm.qfunOptionBox(ModForm, "Pick a display", "Journal Voucher display option", "C", "C", "", True)
        End Using
        Assert.Equal("Y", sAnswer)
        Assert.Equal("1", moddata.smHelpDescription)
        Assert.Equal("More", moddata.smOptionBoxColumn1Value)

        Using d As New ScreenAnswers
            d.OnScreen(GetType(FormOptionBox), Sub(b As Form) CType(b, FormOptionBox).btnCancel.PerformClick())
            sAnswer = ModForm.qfunOptionBox(ModForm, "Pick a display", "Journal Voucher display option", "C", "C", "", True)
        End Using
        Assert.Equal("C", sAnswer)
    End Sub

    ' A message box whose Yes and No buttons carry captions answers No to the No caption's letter
    ' ("YNC-P-O": O), while C still cancels when a caption starts with C too ("YNC-Cash-Lifetime").
    <Fact>
    Public Sub MessageBoxCaptionLetterAnswersItsButton()
        PpqWorkFolder()
        For Each sCase As String In {"ON-P-O", "CC-Cash-Lifetime"}
            Dim k As Keys = If(sCase(0) = "O"c, Keys.O, Keys.C)
            Dim bPressed As Boolean = False
            Using tmr As New Timer With {.Interval = 100}
                AddHandler tmr.Tick, Sub()
                                         For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                             If Not (f.Visible AndAlso TypeOf f Is FormMessageBox) Then Continue For
                                             If bPressed Then
                                                 ' The letter left the box open: close it unanswered.
                                                 moddata.smMsgBox(1) = "-"
                                                 CallPrivate(f, "psubclose")
                                             Else
                                                 bPressed = True
                                                 CallPrivate(f, "FormMessageBox_KeyDown", f, New KeyEventArgs(k))
                                             End If
                                         Next
                                     End Sub
                tmr.Start()
                Assert.Equal(sCase.Substring(1, 1), ModForm.qfunMsgBox("Pick one", "Caption letters", "YNC" & sCase.Substring(2), "", ""))
            End Using
        Next
    End Sub

#End Region

End Class
