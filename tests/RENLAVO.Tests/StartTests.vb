' The start (issue 3): System.txt, the company table and licence globals of ModCustomer, the
' System Menu (FormSystem) on the sample data shipped in data/, and the licence and demo rules.
Imports System.Windows.Forms
Imports RENLAVO

Public Class StartTests

    ' data/ of the checkout, found from the test assembly's folder upward.
    Private Shared Function DataFolder() As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, "data", "System.txt")) Then Return Path.Combine(d.FullName, "data")
            d = d.Parent
        End While
        Throw New FileNotFoundException("data/System.txt")
    End Function

    ' A scratch copy of data/, as the README's start command makes.
    Private Shared Function WorkCopy() As String
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-start-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(DataFolder())
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Return sWork
    End Function

    ' A folder holding only the given System.txt lines, made the working folder.
    Private Shared Sub ReadSystem(ParamArray saLines() As String)
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-system-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        File.WriteAllLines(Path.Combine(sWork, "System.txt"), saLines)
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.smLicensee = ""
        ModCustomer.psubModCustomerReadSystem()
    End Sub

    Private Shared Function LabelTexts(ByVal f As FormSystem) As String
        Dim s As String = ""
        For Each c As Control In f.PanelScreens.Controls
            s &= c.Text & "|"
        Next
        Return s
    End Function

    <Fact>
    Public Sub StartOnSampleDataShowsCompaniesAndSwitchesCompany()
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(WorkCopy()))

        Assert.Equal(18, ModCustomer.imCompanyCount)
        Assert.Equal(1, ModCustomer.imCompanyNumber)
        Assert.Equal("PPQ", moddata.smAPPU)
        Assert.Equal("Master1.ppq", ModCustomer.sqFileMaster)
        Assert.True(ModCustomer.bShortFile)
        Assert.Equal(26, moddata.ibShortCount)

        Dim f As New FormSystem
        Try
            f.Show()
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal(18, f.ListView1.Items.Count)
            Assert.Equal("Demo Company - Fixed Assets", f.ListView1.Items(2).Text)
            ' PPQ: its five reports listed and the record listing among the screens.
            Assert.Equal(5, f.ListView2.Items.Count)
            Assert.Contains("PREPAID EXPENSES record", LabelTexts(f))

            ' Choosing the fixed assets company rebuilds the screens and reports for FXQ.
            f.ListView1.Items(2).Selected = True
            System.Windows.Forms.Application.DoEvents()
            Assert.Equal(3, ModCustomer.imCompanyNumber)
            Assert.Equal("FXQ", moddata.smAPPU)
            Assert.Equal("Master3.fxq", ModCustomer.sqFileMaster)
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
            f.Close()
            f.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub ExpiredDateRefusesAndTrialDemoFollowsIt()
        Dim sHoldDate As String = moddata.smDate
        Dim sHoldExpiry As String = ModCustomer.smExpirationDate
        Dim bHoldShort As Boolean = ModCustomer.bShortFile
        Try
            moddata.smDate = "06/15/2030"
            ModCustomer.smExpirationDate = "06/16/2030"
            Assert.False(ModCustomer.pfunLicenseHasExpired())
            ' The software does not operate on its expiration date.
            ModCustomer.smExpirationDate = "06/15/2030"
            Assert.True(ModCustomer.pfunLicenseHasExpired())
            ModCustomer.smExpirationDate = "01/01/2000"
            Assert.True(ModCustomer.pfunLicenseHasExpired())
            ' A date that cannot be read does not let the copy run.
            ModCustomer.smExpirationDate = ""
            Assert.True(ModCustomer.pfunLicenseHasExpired())
            ModCustomer.smExpirationDate = "12/31/2199"
            Assert.False(ModCustomer.pfunLicenseHasExpired())

            ModCustomer.bShortFile = False
            Assert.False(moddata.ModForm.qfunTrialDemo())
            ModCustomer.smExpirationDate = "06/16/2030"
            Assert.True(moddata.ModForm.qfunTrialDemo())
            ModCustomer.smExpirationDate = "12/31/2199"
            ModCustomer.bShortFile = True
            Assert.True(moddata.ModForm.qfunTrialDemo())
        Finally
            moddata.smDate = sHoldDate
            ModCustomer.smExpirationDate = sHoldExpiry
            ModCustomer.bShortFile = bHoldShort
        End Try
    End Sub

    <Fact>
    Public Sub WithoutLicenseeTheCopyStaysADemoWithItsCap()
        ReadSystem("ShortFile" & vbTab & "F", "ShortCount" & vbTab & "26",
                   "Company" & vbTab & "ppq" & vbTab & "PREPAID EXPENSES" & vbTab & "Master1.ppq" & vbTab & "Co")
        Assert.True(ModCustomer.bShortFile)
        Assert.Equal(26, moddata.ibShortCount)
    End Sub

    <Fact>
    Public Sub SystemTxtGivesCompaniesInFileOrderAndInitializeCopiesTheChosenRow()
        ReadSystem("Company" & vbTab & "fxq" & vbTab & "FIXED ASSETS" & vbTab & "Master1.fxq" & vbTab & "First",
                   "ExpirationDate" & vbTab & "12/31/2199",
                   "",
                   "Company" & vbTab & "valrerel" & vbTab & "SCHEDULES" & vbTab & "Master2.valrerel" & vbTab & "Second" & vbTab & "Demo" & vbTab & "D72M01001")
        Assert.Equal(2, ModCustomer.imCompanyCount)
        Assert.Equal("12/31/2199", ModCustomer.smExpirationDate)
        Assert.Equal("Second", ModCustomer.samCompanies(2, 4))
        Assert.Equal("", ModCustomer.samCompanies(1, 17))
        ' The start makes company 1 current.
        Assert.Equal("FXQ", moddata.smAPPU)
        Assert.Equal("First", ModCustomer.samCompanies(0, 4))

        ModCustomer.imCompanyNumber = 2
        ModCustomer.psubmodCustomerInitialize()
        Assert.Equal("VALREREL", moddata.smAPPU)
        Assert.Equal(moddata.smAPPU, moddata.smAPPSubU)
        Assert.Equal("Master2.valrerel", ModCustomer.sqFileMaster)
        Assert.Equal("Second", ModCustomer.samCompanies(0, 4))
        Assert.Equal("D72M01001", ModFASBClients.smVALRERELGroups)
    End Sub

    <Fact>
    Public Sub MasterFileLayoutMatchesTheShippedDefaultRecordsAndLeavesRoomForBondFields()
        For Each sCompany As String In {"Master1.ppq", "Master2.deq", "Master3.fxq", "Master4.acr"}
            moddata.smAPPU = UCase(Path.GetExtension(sCompany).Substring(1))
            ModCustomer.psubModCustomerPPQ()
            Assert.Equal(30, moddata.imMaxFields)
            Assert.Equal("ID", moddata.saFName(30))
            ' The sample Default record carries its application's Method 1; the rest is the layout's
            ' own Default record.
            Dim asDefault As String() = Split(File.ReadAllLines(Path.Combine(DataFolder(), sCompany))(0), vbTab)
            Assert.Equal("1", asDefault(5))
            asDefault(5) = "0"
            Assert.Equal(moddata.modfundataReturnADefaultRecord(), Join(asDefault, vbTab))
        Next
        ' The bond screens add fields 31 to 75 right after this layout.
        Assert.True(UBound(moddata.saFName) >= 75)
        Assert.Equal(31, Len(moddata.ModsFieldType))
    End Sub

End Class
