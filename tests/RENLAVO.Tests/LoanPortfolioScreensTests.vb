' Loan portfolio screens (issue 10): each screen, chosen by its code as the calculator menu
' chooses it (ModRENLAVO.modTHRIFTYGetForm "VALREREL"), opens set up: its Load has run, its
' menus are built (what is behind them can be reached) and its help box is filled.
Imports System.Reflection
Imports System.Windows.Forms
Imports RENLAVO

Public Class LoanPortfolioScreensTests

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
    Private Shared Sub PpqWorkFolder()
        Dim sWork As String = Path.Combine(Path.GetTempPath(), "renlavo-loanscreens-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sWork)
        For Each sFile As String In Directory.GetFiles(FolderHolding(Path.Combine("data", "System.txt")))
            File.Copy(sFile, Path.Combine(sWork, Path.GetFileName(sFile)))
        Next
        Directory.SetCurrentDirectory(sWork)
        ModCustomer.psubModCustomerReadSystem()
        ModCustomer.psubModCustomerPPQ()
    End Sub

    ' The screen opened for a code: shown, its Load has set bIAmLoaded, its File menu (MainMenu or
    ' the 2019 menu strip) holds the import and exit items, and RTB1 holds the screen's help.
    <Theory>
    <InlineData("141", "", False, "FormVALREREL141")>
    <InlineData("310", "", False, "FormVALREREL310")>
    <InlineData("10", "", True, "FormVALREREL502Retro")>
    <InlineData("80", "", False, "FormVALREREL80")>
    <InlineData("84", "", False, "FormVALREREL84")>
    <InlineData("84", "ELTALIO", False, "FormVALREREL84ELTALIO")>
    <InlineData("500", "", False, "FormVALREREL500RetroLoans")>
    <InlineData("584", "", False, "FormVALREREL584RetroMCA")>
    <InlineData("99", "", False, "FormVALRERELCompareDirectories")>
    Public Sub PortfolioScreenOpensWithItsMenusAndHelp(sCode As String, sClient As String, bRetro502 As Boolean, sForm As String)
        PpqWorkFolder()
        Dim sHoldClient As String = ModFASBClients.sFASBClientCode
        Dim bHold501 As Boolean = moddata.bmVALREREL501Retro
        ModFASBClients.sFASBClientCode = sClient
        moddata.bmVALREREL502Retro = bRetro502
        ModDocVALREREL.smUSCchoice = sCode
        Dim f As Form = Nothing
        Try
            f = ModRENLAVO.modTHRIFTYGetForm("VALREREL")
            Assert.Equal(sForm, f.GetType().Name)
            f.Show()
            Application.DoEvents()

            Assert.True(CBool(f.GetType().GetField("bIAmLoaded", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))

            Dim alFileItems As New List(Of String)
            Dim ms As MenuStrip = f.Controls.OfType(Of MenuStrip)().FirstOrDefault()
            If ms IsNot Nothing Then
                alFileItems.AddRange(CType(ms.Items(0), ToolStripMenuItem).DropDownItems.Cast(Of ToolStripItem).Select(Function(t) t.Text))
            Else
                alFileItems.AddRange(f.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
            End If
            Assert.Contains("E&xit", alFileItems)
            Assert.Contains(alFileItems, Function(s) s.Contains("&Import") OrElse s.Contains("&Open") OrElse s.Contains("&Excel"))

            Dim rtb As RichTextBox = CType(f.GetType().GetProperty("RTB1", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), RichTextBox)
            Assert.True(rtb.Text.Trim().Length > 100, "RTB1 holds no help")
        Finally
            If f IsNot Nothing Then f.Close() : f.Dispose()
            ModFASBClients.sFASBClientCode = sHoldClient
            moddata.bmVALREREL502Retro = False
            moddata.bmVALREREL501Retro = bHold501
        End Try
    End Sub

End Class
