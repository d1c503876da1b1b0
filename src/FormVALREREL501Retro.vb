' Declares the state of a Windows Forms screen built on MasterForm: a rich text box, a list view,
' a menu strip with its items, and many counters, totals arrays, flags and label strings with
' preset values. Field initializers run when an instance is created, before the constructor body
' calls InitializeComponent, so each initialized field already holds its value when designer setup
' begins. Dispose releases the components container, if one exists, and then hands off to the base
' form.
#Region "Imports"
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic

Imports System.Drawing.Printing
Imports System.ComponentModel
#End Region

Partial Public Class FormVALREREL501Retro
    Inherits MasterForm
    ''' <summary>
    ''' Stays Nothing unless assigned, which is why Dispose checks it before calling Dispose on it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' Each menu object is created at declaration, so it exists before InitializeComponent runs.
    ''' </summary>
    Private menustrip1 As New MenuStrip
    Private menuFileOpen As New ToolStripMenuItem
    Private menuFilePasteRecords As New ToolStripMenuItem
    Private menuFilePrintPrefs As New ToolStripMenuItem
    Private menuFileBondPrefs As New ToolStripMenuItem
    Private menuFileAppendA As New ToolStripMenuItem
    Private menuFileAppendB As New ToolStripMenuItem
    Private menuFileReports As New ToolStripMenuItem
    Private menuFileCopy As New ToolStripMenuItem
    Private menuFileCalculator As New ToolStripMenuItem
    Private menufileExit As New ToolStripMenuItem
    Private menufileMarketingScreen As New ToolStripMenuItem
    Private menufileMarketingExpandLV As New ToolStripMenuItem
    Private menuViewListViewPrefs As New ToolStripMenuItem
    Private menuViewListViewFontSize As New ToolStripMenuItem
    Private menuReportsReportList As New ToolStripMenuItem
    Private menuReportsThisScreen As New ToolStripMenuItem
    Private menuHelpTopics As New ToolStripMenuItem
    Private menuHelpEnlarge As New ToolStripMenuItem
    Private menuHelpAbout As New ToolStripMenuItem
    Private menuHelpPrices As New ToolStripMenuItem
    Private menuHelpEmail As New ToolStripMenuItem
    Private menuHelpCall As New ToolStripMenuItem

    ''' <summary>
    ''' A VB array bound is the upper index, so dFourFeesBookValue(4) has five slots, indices 0
    ''' through 4.
    ''' </summary>
    Dim dFourFeesBookValue(4) As Double, iAmIndividualLoansCount As Int32 = 0
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    ''' <summary>
    ''' The column names and par label start with these values until code changes them.
    ''' </summary>
    Dim sParOrPrincipal As String = "Par/Principal",  sColumnnameP As String = "P-Q", sColumnnameT As String = "T-U", sColumnnameX As String = "X-Y", sCalcDateRetain As String = ""
    Dim bSignsWereReversed As Boolean = False,  iSignsWereReversed As Integer = 0
    Dim alBalanceChanges As New ArrayList, alPaydownChanges As New ArrayList,  alPaydownErrorList As New ArrayList,  bDisplayExpenseAsNegative As Boolean = False
    ''' <summary>
    ''' This uses the older MenuItem type rather than ToolStripMenuItem, and a click on it runs
    ''' DisplayExpenseNegative_Click.
    ''' </summary>
    Dim mMenuDisplayExpenseAsNegative As New MenuItem("With next import, display expense as negative", AddressOf DisplayExpenseNegative_Click)
    ''' <summary>
    ''' Bounds give four slots for dFourFeesTotal, a 4 by 4 grid (16 cells) for each extensions
    ''' array, and a 4 by 7 grid (28 cells) for each totals array; dSubtotalsOnlyThresholdCount is
    ''' an Integer set to 25000.
    ''' </summary>
    Dim bDoingPDF As Boolean = False,  dFourFeesTotal(3) As Double,  sFourFeesID As String = "",  dGroupTotalExtensions(3,3) As Double,  dWorksheetTotalExtensions(3,3) As Double,  dFileTotalExtensions(3,3) As Double,  alindex As New ArrayList,  dGroupTotals(3,6) As Double,  dWorksheetTotals(3,6) As Double,  bAlwaysDoTotalsOnly As Boolean = False,  bDoTotalsOnly As Boolean = False,  iActualImportedRecords As Integer = 0,  bRecordsAndSubTotals As Boolean = True,  dSubtotalsOnlyThresholdCount As Integer = 25000,  sJVChoice As String = "1"
    ''' <summary>
    ''' The name is built once per instance from ModCustomer.imCompanyNumber, so a company number of
    ''' 7 gives "JVFileChoices501-7.txt", and a later change to that number does not alter this
    ''' field.
    ''' </summary>
    Dim sJVFileName As String = "JVFileChoices501-" & ModCustomer.imCompanyNumber & ".txt", bThereWereErrors As Boolean = False,  iMaxImportColumns As Integer = 400,  bTheFileWasImported As Boolean = False,  iMaturedEarly As Int32 = 0,  bDoingIssueCosts As Boolean = False,  bIShowedDemoMessage As Boolean = False,  bThisIsSecondPass As Boolean = False,  iSecondPeriodMonths As Int32 = 0
    Dim sScheduleTotalLines As String = "", iAmScheduleTotalLines As Int32 = 0, sRTB2 As String = "", bIncludeTheJournal As Boolean = True
    Dim bNewRecordsReport As Boolean = False,  bZeroBalanceReport As Boolean = False,  bTakeAllThisMonth As Boolean = False,  bInterestAccrualReport As Boolean = False,  sAccrualJVisFor As String = "",  sExtraReportTitle As String = ""
    Dim bParAmortizationReport As Boolean = False,  sParAmortizeThruDate As String = ""
    Dim sExcelReportFileName As String = "", sExcelReportFileNameOpened As String = "", bIncludeDetail As Boolean = True, bUseReportView As Boolean = False
    Dim bFirstRowPastedOkay As Boolean = False, sExcelFileName As String, bOurExcelFileExists As Boolean = False, alReDoArray As New ArrayList,   sWasDate As String = "",  bTheyPasted As Boolean = True,  sCalcDate As String = "",  bUseYield As Boolean = False
    Dim iAmImportErrorCount As Integer = 0,  bIamsecondRBchange As Boolean = False
    ''' <summary>
    ''' These MenuItem objects all start with the caption "Assigned".
    ''' </summary>
    Dim mMenuF5 As New MenuItem("Assigned")
    Dim bLVwasCopied As Boolean = False,  bErrorOccurred As Boolean = True
    Dim bIAmReadingSAMrecords As Boolean = False,  iKeepMyFormHeight As Integer
    Dim alMoveCursorArray As ArrayList,  sRTBLinks() As String,  bIAmLoaded As Boolean = False
    Dim mMenuF2 As New MenuItem("Assigned"),  mmenuF8 As New MenuItem("Assigned")
    Dim mmenuF11 As New MenuItem("Assigned"),  mMenuF3 As New MenuItem("Assigned")
    Dim mMenuRefresh As New MenuItem("Assigned"),  mMenuOpenExcel As New MenuItem("Assigned"),  mMenuKen As New MenuItem("Assigned")
    ''' <summary>
    ''' The loan figures start at zero, except that payments per year starts at 2 and days in year
    ''' starts at 360.
    ''' </summary>
    Dim dprincipal As Double = 0, dnoterate As Double = 0, dterm As Double = 0,  dpayment As Double = 0,  dEIR As Double = 0,  dpaymentsperyear As Double = 2,  ddaysinyear As Double = 360,  dadjustedprincipal As Double = 0
    Dim dincome As Double = 0,  dexpense As Double = 0,  ddeferral As Double = 0,  dEIRoverride As Double = 0
    Dim sExpense As String = "Premium",  sIncome As String = "Discount",  sPrincipal As String = "Par",  sPurchase As String = "Begin",  sMature As String = "Mature",  sPD As String = "EI"

    ''' <summary>
    ''' Field initializers have already run when InitializeComponent is called here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Owned components are released only on an explicit dispose, not on finalization, and the base
    ''' form is disposed last in both cases.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
