Imports System.Collections.ObjectModel
Imports System.IO

Namespace My

    ''' <summary>
    ''' The start of the program: the System Menu (ModRENLAVO.modsystem) is the main form. Before
    ''' it loads, the working folder, the company table and licence, the user's settings and the
    ''' licence checks are taken care of.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            IsSingleInstance = False
            EnableVisualStyles = True
            SaveMySettingsOnExit = True
            ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Function OnInitialize(ByVal commandLineArgs As ReadOnlyCollection(Of String)) As Boolean
            If Not MyBase.OnInitialize(commandLineArgs) Then Return False
            Dim sWorkingFolder As String = ""
            If commandLineArgs.Count > 0 Then sWorkingFolder = commandLineArgs(0)
            Return pfunStartUp(sWorkingFolder)
        End Function

        Protected Overrides Sub OnCreateMainForm()
            MainForm = ModRENLAVO.modsystem
        End Sub

        ''' <summary>
        ''' Everything the System Menu needs before it loads. Every path of the program is relative
        ''' to the working folder: sWorkingFolder when given, else the current directory. False when
        ''' the program cannot start.
        ''' </summary>
        Friend Shared Function pfunStartUp(ByVal sWorkingFolder As String) As Boolean
            If sWorkingFolder <> "" Then Directory.SetCurrentDirectory(sWorkingFolder)

            ModCultureNumbers.ModCultSetFlag()

            ModCustomer.psubModCustomerReadSystem()
            If ModCustomer.imCompanyCount < 1 Then
                moddata.ModForm.qsubOK("No Company/File is listed in " & ModRENLAVO.smSystemParam & " of folder " & Directory.GetCurrentDirectory() & ".", "Cannot start")
                Return False
            End If

            ModCustomer.modCustomerGetUserPrefs()

            ' Licence: an expired copy ends here, and a rental copy is checked on the web.
            moddata.ModForm.qsubTestSystemDate()
            moddata.psubRentals()
            Return True
        End Function

    End Class

End Namespace
