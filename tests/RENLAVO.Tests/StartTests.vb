' The start: System.txt, the company table and licence globals of ModCustomer, the
' System Menu (FormSystem) on the sample data shipped in data/, and the licence and demo rules.
Imports System.Windows.Forms
Imports RENLAVO

''' <summary>
''' Every test here reads and writes the program's module-level globals and the process's current
''' folder, so each one starts the program afresh on its own temporary folder and puts back any
''' global it changes.
''' </summary>
Public Class StartTests

    ' data/ of the checkout, found from the test assembly's folder upward.
    Private Shared Function DataFolder() As String
        ' Walks up from the test assembly's folder, and the first ancestor that holds
        ' data/System.txt wins, so the tests find the sample data however deep the build output
        ' sits.
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, "data", "System.txt")) Then Return Path.Combine(d.FullName, "data")
            d = d.Parent
        End While
        ' Reached only after the walk passes the root, where Parent is Nothing, without finding
        ' data/System.txt.
        Throw New FileNotFoundException("data/System.txt")
    End Function

    ' A scratch copy of data/, as the README's start command makes.
    Private Shared Function WorkCopy() As String
        ' The Guid in "N" format gives a new folder name on each call, so no test sees another
        ' test's edits to the sample files.
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-start-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        ' Only the files directly in data/ are copied; subfolders are not.
        For Each sFile As String In Directory.GetFiles(DataFolder())
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Return sWork
    End Function

    ' A folder holding only the given System.txt lines, made the working folder.
    Private Shared Sub ReadSystem(ParamArray saLines() As String)
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-system-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        ' Writes exactly the given lines, so an empty argument becomes a blank line in System.txt.
        File.WriteAllLines(Path.Combine(sWork, "System.txt"), saLines)
        ' The working folder is changed before the read is called, and it stays changed for
        ' whatever runs next in the process.
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.psubModCustomerReadSystem()
    End Sub

    Private Shared Function LabelTexts(ByVal f As FormSystem) As String
        ' Joins the text of each control directly on PanelScreens, each followed by "|", so a test
        ' can look for one screen label without knowing its position; controls nested deeper are
        ' not included.
        Dim s As String = ""
        For Each c As Control In f.PanelScreens.Controls
            s &= c.Text & "|"
        Next
        Return s
    End Function

    <Fact>
    Public Sub StartOnSampleDataShowsCompaniesAndSwitchesCompany()
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        ' pfunStartUp takes the working folder and must return True before any of the globals
        ' below are checked.
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(WorkCopy()))

        ' The shipped System.txt gives 18 companies, and start-up makes company 1, a PPQ company,
        ' current, which sets its master file and field counts.
        Assert.Equal(18, ModCustomer.imCompanyCount)
        Assert.Equal(1, ModCustomer.imCompanyNumber)
        Assert.Equal("PPQ", moddata.smAPPU)
        Assert.Equal("Master1.ppq", ModCustomer.sqFileMaster)
        Assert.True(ModCustomer.bShortFile)
        Assert.Equal(26, moddata.ibShortCount)
        Assert.Equal(25, ModCustomer.imMaxImport)

        Dim f As New FormSystem
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            ' ListView1 has one item per company with zero-based indexes, so item 2 is company 3,
            ' as the selection below shows.
            Assert.Equal(18, f.ListView1.Items.Count)
            Assert.Equal("Demo Company - Fixed Assets", f.ListView1.Items(2).Text)
            ' PPQ: its six reports listed and the record listing among the screens.
            Assert.Equal(6, f.ListView2.Items.Count)
            Assert.Contains("PREPAID EXPENSES record", LabelTexts(f))

            ' Choosing the fixed assets company rebuilds the screens and reports for FXQ.
            f.ListView1.Items(2).Selected = True
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal(3, ModCustomer.imCompanyNumber)
            Assert.Equal("FXQ", moddata.smAPPU)
            Assert.Equal("Master3.fxq", ModCustomer.sqFileMaster)
            ' Field 26 of the FXQ layout is checked to show that the field names were rebuilt for
            ' the new application.
            Assert.Equal("Book Value", moddata.saFName(26))
            Assert.Contains("FIXED ASSETS record", LabelTexts(f))
            Assert.Equal("Trial Balance Subsidiary Listing", f.ListView2.Items(2).Text)

            ' The Amortization Schedules company: no reports list, a screen that opens its menu.
            f.ListView1.Items(17).Selected = True
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal("VALREREL", moddata.smAPPU)
            Assert.Contains("Amortization Schedules", LabelTexts(f))
            Assert.Equal(0, f.ListView2.Items.Count)
        Finally
            ' Closing and disposing in Finally keeps a failed assertion from leaving the form open
            ' for later tests.
            f.Close()
            f.Dispose()
        End Try
    End Sub

    ' The build's own expiration date is permanent and the copy a demo; a past date refuses.
    <Fact>
    Public Sub ExpiredDateRefusesAndTheDemoIsATrialCopy()
        ' The expiration date is a shared global, so it is saved here and put back in Finally.
        Dim sHoldExpiry As String = ModCustomer.smExpirationDate
        Try
            Assert.False(ModCustomer.pfunLicenseHasExpired())
            Assert.True(moddata.ModForm.qfunTrialDemo())
            ' A date long past counts as expired.
            ModCustomer.smExpirationDate = "01/01/2000"
            Assert.True(ModCustomer.pfunLicenseHasExpired())
            ' A date that cannot be read does not let the copy run.
            ModCustomer.smExpirationDate = ""
            Assert.True(ModCustomer.pfunLicenseHasExpired())
        Finally
            ' Restores the build's own date even when an assertion fails.
            ModCustomer.smExpirationDate = sHoldExpiry
        End Try
    End Sub

    <Fact>
    Public Sub SystemTxtGivesCompaniesInFileOrderAndInitializeCopiesTheChosenRow()
        ' Each company line is split on tabs, and the fields go into the company's row by their
        ' zero-based position: "Company" is 0, the application code 1, the name 2, the master file
        ' 3 and "First" or "Second" 4; the blank line between them is not counted as a company.
        ReadSystem("Company" & vbTab & "fxq" & vbTab & "FIXED ASSETS" & vbTab & "Master1.fxq" & vbTab & "First",
                   "",
                   "Company" & vbTab & "valrerel" & vbTab & "SCHEDULES" & vbTab & "Master2.valrerel" & vbTab & "Second" & vbTab & "Demo" & vbTab & "D72M01001")
        Assert.Equal(2, ModCustomer.imCompanyCount)
        ' Row 2, column 4 holds "Second", the fifth tab field of the second company line.
        Assert.Equal("Second", ModCustomer.samCompanies(2, 4))
        ' The first line has only five fields, so a later column such as 17 is an empty string.
        Assert.Equal("", ModCustomer.samCompanies(1, 17))
        ' The start makes company 1 current.
        Assert.Equal("FXQ", moddata.smAPPU)
        ' Row 0 holds a copy of the current company's row, here company 1.
        Assert.Equal("First", ModCustomer.samCompanies(0, 4))

        ' Setting the company number and then calling psubmodCustomerInitialize copies that
        ' company's row into row 0 and takes the application code from it upper-cased, so
        ' "valrerel" becomes "VALREREL".
        ModCustomer.imCompanyNumber = 2
        ModCustomer.psubmodCustomerInitialize()
        Assert.Equal("VALREREL", moddata.smAPPU)
        Assert.Equal(moddata.smAPPU, moddata.smAPPSubU)
        Assert.Equal("Master2.valrerel", ModCustomer.sqFileMaster)
        Assert.Equal("Second", ModCustomer.samCompanies(0, 4))
        ' The field after "Demo" in the second company line ends up in smVALRERELGroups.
        Assert.Equal("D72M01001", ModFASBClients.smVALRERELGroups)
    End Sub

    <Fact>
    Public Sub MasterFileLayoutMatchesTheShippedDefaultRecordsAndLeavesRoomForBondFields()
        ' The extension after the dot, upper-cased, is the application code, for example
        ' "Master3.fxq" gives "FXQ" before the layout for it is built.
        For Each sCompany As String In {"Master1.ppq", "Master2.deq", "Master3.fxq", "Master4.acr"}
            moddata.smAPPU = UCase(Path.GetExtension(sCompany).Substring(1))
            ' Each of these four applications gets a 30-field layout whose field 30 is ID.
            ModCustomer.psubModCustomerPPQ()
            Assert.Equal(30, moddata.imMaxFields)
            Assert.Equal("ID", moddata.saFName(30))
            ' The sample Default record carries its application's Method 1; the rest is the layout's
            ' own Default record.
            Dim asDefault As String() = Split(File.ReadAllLines(Path.Combine(DataFolder(), sCompany))(0), vbTab)
            ' Tab field 5 of the first line in each sample master file is "1", and the test sets
            ' it to "0" before comparing the whole line.
            Assert.Equal("1", asDefault(5))
            asDefault(5) = "0"
            ' With that one field reset, the joined line must equal the Default record built from
            ' the layout.
            Assert.Equal(moddata.modfundataReturnADefaultRecord(), Join(asDefault, vbTab))
        Next
        ' The bond screens add fields 31 to 75 right after this layout.
        Assert.True(UBound(moddata.saFName) >= 75)
        ' The field type string is 31 characters long.
        Assert.Equal(31, Len(moddata.ModsFieldType))
    End Sub

    ' The sample data with more System.txt lines, started as the README's start command starts it.
    Private Shared Function StartWith(ParamArray saLines() As String) As String
        ' The extra lines go after the shipped System.txt lines, so the sample companies stay and
        ' the added settings are read as well.
        Dim sWork As String = WorkCopy()
        File.AppendAllLines(Path.Combine(sWork, "System.txt"), saLines)
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        ' Each call restarts the program on its own new copy, so the globals come from that copy.
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        Return sWork
    End Function

    ' MaintainALogOnNotes: running a report from the System Menu adds a notes check line to
    ' NotesBytes1.txt (the notes file's bytes, 11 here).
    <Fact>
    Public Sub NotesLogGetsALineWhenAReportIsRun()
        ' The appended "MaintainALogOnNotes" line with "T" turns the notes log on for this start.
        Dim sWork As String = StartWith("MaintainALogOnNotes" & vbTab & "T")
        ' One notes line: a 12-digit key, a tab and an 11-character note, and the test expects 11
        ' as the last field of the log line.
        File.WriteAllLines(Path.Combine(sWork, ModID.smmodIDNotesFileName), {"000000000001" & vbTab & "Renewal due"})
        Try
            LoanPortfolioScreensTests.RunSta(Sub()
                                                 Dim f As New FormSystem
                                                 f.Show()
                                                 Application.DoEvents()
                                                 Using New LoanPortfolioScreensTests.ScreenCloser(f)
                                                     ' The calls go in the order a click makes them:
                                                     ' selection, then MouseDown, then Click, on report
                                                     ' item 2, which the log names "Report #3".
                                                     f.ListView2.Items(2).Selected = True
                                                     LoanPortfolioScreensTests.CallPrivate(f, "ListView2_MouseDown", f.ListView2, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                     LoanPortfolioScreensTests.CallPrivate(f, "ListView2_Click", f.ListView2, EventArgs.Empty)
                                                 End Using
                                                 f.Close()
                                             End Sub)
        Finally
            ' The option is a shared global, so it is turned off again even when the run fails.
            ModCustomer.bmMaintainALogOnNotes = False
        End Try
        ' The first log line is split on tabs: field 1 names the screen and the last field holds
        ' the number.
        Dim saLine() As String = Split(File.ReadAllLines(Path.Combine(sWork, "NotesBytes1.txt"))(0), vbTab)
        Assert.Equal("Screen: Report #3", saLine(1))
        Assert.Equal("11", saLine(UBound(saLine)))
    End Sub

    ' WhatsNew: the System Menu shows What's New for PPQ, and the label opens its text (S96).
    <Fact>
    Public Sub WhatsNewLabelOpensItsText()
        StartWith("WhatsNew" & vbTab & "T")
        Dim sShown As String = ""
        Try
            LoanPortfolioScreensTests.RunSta(Sub()
                                                 Dim f As New FormSystem
                                                 f.Show()
                                                 Application.DoEvents()
                                                 ' The label text is compared after trimming.
                                                 Assert.Equal("What's New", Trim(f.LabelOptions.Text))
                                                 ' The timer is started before the label handler
                                                 ' runs; on each 100 ms tick it reads the text of
                                                 ' every open help window and closes it.
                                                 Using tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                                                     AddHandler tmr.Tick, Sub()
                                                                              For Each h As FormHelpRTB In Application.OpenForms.OfType(Of FormHelpRTB)().ToList()
                                                                                  sShown = h.RTB1.Text
                                                                                  h.Close()
                                                                              Next
                                                                          End Sub
                                                     tmr.Start()
                                                     LoanPortfolioScreensTests.CallPrivate(f, "LabelOptions_MouseUp", f.LabelOptions, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                 End Using
                                                 f.Close()
                                             End Sub)
        Finally
            ' Turns What's New off again for later tests, even on failure.
            ModCustomer.bmWhatsNew = False
        End Try
        Assert.StartsWith("What's New in this current release", sShown)
    End Sub

    ' SSWhatTheyHave AU (the sample data): "Allocate & Format a file" opens the paste screen (closed
    ' by the test) in mode AU; with A alone the System Menu offers "Allocate a file" instead.
    <Fact>
    Public Sub SpreadsheetOptionsShowTheirLabelAndOpenThePasteScreenInTheirMode()
        ' No extra lines, so the spreadsheet setting is the one in the sample data.
        StartWith()
        Dim sMode As String = ""
        LoanPortfolioScreensTests.RunSta(Sub()
                                             Dim f As New FormSystem
                                             f.Show()
                                             Application.DoEvents()
                                             ' In a WinForms label "&&" shows one "&", since a
                                             ' single "&" marks a mnemonic.
                                             Assert.Contains("Allocate && Format a file", LabelTexts(f))
                                             Using tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                                                 AddHandler tmr.Tick, Sub()
                                                                          For Each p As FormVALREREL65 In Application.OpenForms.OfType(Of FormVALREREL65)().ToList()
                                                                              ' The mode is read while the paste screen is open,
                                                                              ' then the screen is closed if it is visible.
                                                                              sMode = ModCustomer.smSSWhich
                                                                              If p.Visible Then p.Close()
                                                                          Next
                                                                      End Sub
                                                 tmr.Start()
                                                 Using New LoanPortfolioScreensTests.ScreenCloser(f)
                                                     LoanPortfolioScreensTests.CallPrivate(f, "LabelSSBoth_MouseUp", f.LabelSSBoth, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                                 End Using
                                             End Using
                                             ' Changing the setting and calling psubDisplayCompany
                                             ' directly rebuilds the screen labels without
                                             ' starting the program again.
                                             ModCustomer.smSSWhatTheyHave = "A"
                                             LoanPortfolioScreensTests.CallPrivate(f, "psubDisplayCompany")
                                             Assert.Contains("Allocate a file", LabelTexts(f))
                                             ' Checking that "Format a file" is absent shows the
                                             ' combined label is gone, not just that another label
                                             ' was added.
                                             Assert.DoesNotContain("Format a file", LabelTexts(f))
                                             f.Close()
                                         End Sub)
        ' The mode captured while the paste screen was open must be AU.
        Assert.Equal("AU", sMode)
    End Sub

    ' A link of the System Menu's help text goes to the program that opens links (xdg-open, here
    ' stubs/Opener on the tests' PATH), with the demo's subject, and no error shows.
    <Fact>
    Public Sub HelpMailLinkIsHandedToTheOpener()
        StartWith()
        ' A unique log path is handed through the environment so the opener program writes what it
        ' receives there.
        Dim sLog As String = Path.Combine(Path.GetTempPath(), "renlavo-opener-" & Guid.NewGuid().ToString("N") & ".txt")
        Environment.SetEnvironmentVariable("OPENER_STANDIN_LOG", sLog)
        Dim alMessages As List(Of String) = Nothing
        Try
            LoanPortfolioScreensTests.RunSta(Sub()
                                                 Dim f As New FormSystem
                                                 f.Show()
                                                 Application.DoEvents()
                                                 Using c As New LoanPortfolioScreensTests.ScreenCloser(f)
                                                     LoanPortfolioScreensTests.CallPrivate(f, "RTB1_LinkClicked", f.RTB1, New LinkClickedEventArgs("mailto:support@vendor.example"))
                                                     ' The collected messages are taken before the closer
                                                     ' is disposed, so the assert after RunSta can read
                                                     ' them.
                                                     alMessages = c.Messages
                                                 End Using
                                                 f.Close()
                                             End Sub)
            ' The opener runs as a separate process, so the test waits up to 50 times 100 ms, five
            ' seconds, for the log file to appear.
            For i As Integer = 1 To 50
                If File.Exists(sLog) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Empty(alMessages)
            ' The link reaches the opener with a subject made of the company name and "Demo"
            ' added.
            Assert.StartsWith("mailto:support@vendor.example?subject=PREPAID EXPENSES Demo&body=", File.ReadAllText(sLog))
        Finally
            ' The variable is cleared and the log deleted even on failure, so later tests do not
            ' pick them up.
            Environment.SetEnvironmentVariable("OPENER_STANDIN_LOG", Nothing)
            File.Delete(sLog)
        End Try
    End Sub

End Class
