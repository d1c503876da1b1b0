' The one-loan and one-bond calculator screens as the Amortization Schedules menu opens
' them: the screen made for its menu code in the sample VALREREL company (18), shown, and set up by
' its Load (help text in the right panel, its own menu bar or menu strip, saved input or defaults read, the
' screen marked loaded).
Imports System.Reflection
Imports System.Windows.Forms
Imports RENLAVO

Public Class CalculatorScreensLoadTests

    Private Shared Function CheckoutFolder(ByVal sFile As String) As String
        Dim d As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While d IsNot Nothing
            If File.Exists(Path.Combine(d.FullName, sFile)) Then Return d.FullName
            d = d.Parent
        End While
        Throw New FileNotFoundException(sFile)
    End Function

    ' A scratch copy of data/ started as the System Menu starts it, the VALREREL company current,
    ' and menu code sCode chosen as FormVALRERELMenu chooses it (working files and record set).
    Private Shared Sub StartScreen(ByVal sCode As String)
        Dim sRoot As String = CheckoutFolder(Path.Combine("data", "System.txt"))
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-calcload-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(Path.Combine(sRoot, "data"))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        moddata.smPPQdemoMessageHasBeenDisplayed = True
        Assert.True(Global.RENLAVO.My.MyApplication.pfunStartUp(sWork))
        ModListView.alProgressBar = New ArrayList
        ModCustomer.imCompanyNumber = 18
        ModCustomer.psubmodCustomerInitialize()
        ModDocVALREREL.bmUSCcrossapp = False
        ModDocVALREREL.smUSCchoice = sCode
        ModDocVALREREL.modsetVALRERELWorkingFileNames(sCode)
        ModDocVALREREL.modsubUSCsetSamRecord(sCode)
    End Sub

    Private Shared Function Member(ByVal o As Object, ByVal sName As String) As Object
        Const bf As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase
        Dim p As PropertyInfo = o.GetType().GetProperty(sName, bf)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(sName, bf).GetValue(o)
    End Function

    ' Each calculator opens set up, not blank: its Load builds the help text and the screen's own
    ' menu bar (File, Edit, View, Help at least) and reads the input, and marks the screen loaded.
    <Theory>
    <InlineData("42", "", "FormVALREREL42")>
    <InlineData("48", "", "FormVALREREL48")>
    <InlineData("52", "", "FormVALREREL52")>
    <InlineData("54", "", "FormVALREREL54")>
    <InlineData("58", "", "FormVALREREL58")>
    <InlineData("61", "", "FormVALREREL61")>
    <InlineData("70", "", "FormVALREREL70")>
    <InlineData("71", "", "FormVALREREL71Bonds")>
    <InlineData("71", "CYLEVIA", "FormVALREREL71CyleVia")>
    <InlineData("76", "", "FormVALREREL76")>
    Public Sub CalculatorOpensWithHelpMenuAndInput(ByVal sCode As String, ByVal sClient As String, ByVal sForm As String)
        StartScreen(sCode)
        ModFASBClients.sFASBClientCode = sClient
        modDocVALREREL.bmBondsAreCompoundInterest = (sClient = "CYLEVIA")
        Try
            Using f As Form = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
                Assert.Equal(sForm, f.GetType().Name)
                f.Show()
                Application.DoEvents()
                Assert.True(CBool(Member(f, "bIAmLoaded")))
                Assert.NotEqual("", CType(Member(f, "RTB1"), RichTextBox).Text.Trim())
                ' The bond screen (071) puts the 2019 menu strip in place of the form's menu.
                Dim ms As MenuStrip = f.Controls.OfType(Of MenuStrip)().FirstOrDefault()
                Assert.True(If(ms IsNot Nothing, ms.Items.Count, f.Menu.MenuItems.Count) >= 4)
                f.Close()
            End Using
        Finally
            ModFASBClients.sFASBClientCode = ""
            modDocVALREREL.bmBondsAreCompoundInterest = False
        End Try
    End Sub

End Class
