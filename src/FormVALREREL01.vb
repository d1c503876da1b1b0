' Declares the state of a Windows Forms screen derived from MasterForm: designer controls, a
' MenuStrip with its ToolStrip menu items, older MenuItem entries, flags, text buffers and Double
' fields named for principal, note rate, term, payment and payments per year. All these fields are
' initialized inline, so VB creates them after MyBase.New returns and before InitializeComponent
' runs. Two fields copy module-level values once at construction, so later changes to those module
' values do not reach an open form. Dispose releases the components container and then the base
' form.
Imports System.Drawing.Printing
Imports System.ComponentModel

Partial Public Class FormVALREREL01

   Inherits MasterForm

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

#Region " Windows Form Designer generated code "

   ''' <summary>
   ''' WithEvents lets methods attach to these controls' events through Handles clauses; each stays
   ''' Nothing until assigned.
   ''' </summary>
   Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
   Friend WithEvents ListView1 As System.Windows.Forms.ListView
   Friend WithEvents PanelScreens As System.Windows.Forms.Panel
   Friend WithEvents LBAR8 As System.Windows.Forms.Label
   Friend WithEvents LBar4 As System.Windows.Forms.Label
   Friend WithEvents LabelF3 As System.Windows.Forms.Label
   Friend WithEvents LBar6 As System.Windows.Forms.Label
   Friend WithEvents LBar3 As System.Windows.Forms.Label
   Friend WithEvents LabelF2 As System.Windows.Forms.Label
   Friend WithEvents LabelF1 As System.Windows.Forms.Label
   Friend WithEvents LBar2 As System.Windows.Forms.Label
   Friend WithEvents Panel1 As System.Windows.Forms.Panel
   Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
   Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
   Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
   Friend WithEvents LabelInput As System.Windows.Forms.Label
   Friend WithEvents LabelCalculated As System.Windows.Forms.Label

#End Region

#Region " Added Region "

#End Region

#Region " ALL Variables "

#Region " Variable Inits "

    ''' <summary>
    ''' Each menu object is created along with the form instance, before the constructor body runs,
    ''' so it already exists when InitializeComponent is called.
    ''' </summary>
    Private menustrip1 As New System.Windows.Forms.MenuStrip()
    Private menuFileOpen As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFilePasteRecords As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFilePrintPrefs As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFileBondPrefs As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFileAppendA As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFileAppendB As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFileReports As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFileCopy As New System.Windows.Forms.ToolStripMenuItem()
    Private menuFileCalculator As New System.Windows.Forms.ToolStripMenuItem()
    Private menufileExit As New System.Windows.Forms.ToolStripMenuItem()
    Private menufileMarketingScreen As New System.Windows.Forms.ToolStripMenuItem()
    Private menufileMarketingExpandLV As New System.Windows.Forms.ToolStripMenuItem()
    Private menuViewListViewPrefs As New System.Windows.Forms.ToolStripMenuItem()
    Private menuViewListViewFontSize As New System.Windows.Forms.ToolStripMenuItem()
    Private menuReportsReportList As New System.Windows.Forms.ToolStripMenuItem()
    Private menuReportsThisScreen As New System.Windows.Forms.ToolStripMenuItem()
    Private menuHelpTopics As New System.Windows.Forms.ToolStripMenuItem()
    Private menuHelpEnlarge As New System.Windows.Forms.ToolStripMenuItem()
    Private menuHelpAbout As New System.Windows.Forms.ToolStripMenuItem()
    Private menuHelpPrices As New System.Windows.Forms.ToolStripMenuItem()
    Private menuHelpEmail As New System.Windows.Forms.ToolStripMenuItem()
    Private menuHelpCall As New System.Windows.Forms.ToolStripMenuItem()

    Private bDoingPDF As Boolean = False
    Private bTurnOffSomeFunctions As Boolean = False
    ''' <summary>
    ''' Kept as text; its default of 12 agrees with dpaymentsperyear below.
    ''' </summary>
    Private sOriginalPaymentsPerYear As String = "12"
    ''' <summary>
    ''' Like bIamAfile, this copies ModFASBClients.sFASBClientCode once when the form is built, and
    ''' later changes to that module field are not seen here.
    ''' </summary>
    Private sIWasFASBClientCode As String = ModFASBClients.sFASBClientCode
    Private sDORNETECInitialGoToRate As String = ""
    Private bIWasCalledByImport As Boolean = False

    Private sLabelTermText As String = ""
    Private sLabelTermToolTipText As String = ""
    Private sBalloonLabelTermText As String = ""
    ''' <summary>
    ''' This takes the cross-app flag once, at construction. An open form keeps this value even if
    ''' ModDocVALREREL.bmUSCcrossapp changes afterwards.
    ''' </summary>
    Private bIamAfile As Boolean = ModDocVALREREL.bmUSCcrossapp
    Private saccrue As String = ""
    Private bIamsecondRBchange As Boolean = False
    Private sballoon As String = "Balloon"
    ''' <summary>
    ''' MenuItem belongs to the older ContextMenu API, matching ContextMenu1, whereas the MenuStrip
    ''' entries above are ToolStripMenuItem objects; each of these starts with the text Assigned.
    ''' </summary>
    Private mMenuF5 As New MenuItem("Assigned")
    Private bLVwasCopied As Boolean = False
    ''' <summary>
    ''' Unlike the other flags, this one starts as True.
    ''' </summary>
    Private bErrorOccurred As Boolean = True
    Private bIAmReadingSAMrecords As Boolean = False

    Private iKeepMyFormHeight As Integer
    ''' <summary>
    ''' This field, sRTBLinks and alBoxes have no initializer and are Nothing until assigned, so
    ''' code that reads them first has to allow for that.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private sRTBLinks() As String
    Private bIAmLoaded As Boolean = False

    Private mMenuF2 As New MenuItem("Assigned")
    Private mMenuF3 As New MenuItem("Assigned")
    Private mMenuRefresh As New MenuItem("Assigned")
    Private mmenuF6 As New MenuItem("Assigned")

#End Region

    Private dprincipal As Double = 0.0R
    Private dnoterate As Double = 0.0R
    Private dterm As Double = 0.0R
    Private dOurTerm As Double = 0.0R
    Private dpayment As Double = 0.0R
    Private dEIR As Double = 0.0R
    ''' <summary>
    ''' The defaults are 12 payments per year and a 360-day year, while the other amounts start at
    ''' zero.
    ''' </summary>
    Private dpaymentsperyear As Double = 12.0R
    Private ddaysinyear As Double = 360.0R
    Private dadjustedprincipal As Double = 0.0R
    Private dincome As Double = 0.0R
    Private dexpense As Double = 0.0R
    Private ddeferral As Double = 0.0R
    Private dEIRoverride As Double = 0.0R

    Private dtermballoon As Double = 0.0R

    Private dTermForCalcs As Double = 0.0R
    Private alBoxes As ArrayList

    ''' <summary>
    ''' Holds a reference to one TextBox and is Nothing until set.
    ''' </summary>
    Private iCurrentBox As TextBox

#End Region

    ''' <summary>
    ''' MasterForm's construction runs first, then the field initializers, then InitializeComponent.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from finalization, so the managed container is
        ' left alone; a Nothing container is also skipped.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base form releases its own resources whichever path was
        ' taken.
        MyBase.Dispose(disposing)
    End Sub

End Class
