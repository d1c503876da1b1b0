Partial Class FormSystem : Inherits MasterForm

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
    Private iFormIncreaser As Integer = 40
    Private sMeOldText As String
    Private bDisplayReportList As Boolean = True
    Private FileMenuChange As MenuItem
    Private Filler As ListViewItem
    Private iAmReport As Integer = -99
    Private bCompanyOkay As Boolean = False
    Private iW(5, 5) As Integer
    Private bDetailOnly As Boolean = False
    Private saScreen As ArrayList
    Private saHelp As ArrayList
    Private bMouseLeft As Boolean = False
    Private iListView2Column1Width As Integer = 0
    Private bEOMonth As Boolean = False
    Private alMoveCursorArray As ArrayList
    Private bDescriptionLabel As Boolean = False
    Private sp As String = "     -  "
    Private iOriginalListView2Width As Integer
    Private iKeepMyFormHeight As Integer
    Private mmenuLabelOptions As New MenuItem("Tailor Soft&ware Options", AddressOf btnF3_Click)
    Private sRTBLinks() As String
    Private mColorOn As MenuItem
    Private mColorOff As MenuItem
    Private mUserPrefs As New MenuItem("&User Preferences", AddressOf psubUserPrefs)
    Private mAccountingPeriod As MenuItem
    Private mAccountingPeriodDash As MenuItem
    Private components As System.ComponentModel.IContainer

    Friend WithEvents LabelJournal As Label
    Friend WithEvents PanelReports As Panel
    Friend WithEvents PanelCompanies As Panel
    Friend WithEvents lblCompanies As Label
    Friend WithEvents lblLicensedTo As Label
    Friend WithEvents lblCompanyName As Label
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ListView1 As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ListView2 As ListView
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader3 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ContextMenu1 As ContextMenu
    Friend WithEvents lblClick5 As Label
    Friend WithEvents RTB1 As RichTextBox
    Friend WithEvents RTB2 As RichTextBox
    Friend WithEvents RTBHeader As RichTextBox
    Friend WithEvents RTB3 As RichTextBox
    Friend WithEvents RTB4 As RichTextBox
    Friend WithEvents tboxFocus As TextBox
    Friend WithEvents ContextMenu2 As ContextMenu
    Friend WithEvents RTB5 As RichTextBox
    Friend WithEvents LabelSSEditUsing As Label
    Friend WithEvents LabelSSImport As Label
    Friend WithEvents LabelSSExport As Label
    Friend WithEvents LabelRecords As Label
    Friend WithEvents PanelScreens As Panel
    Friend WithEvents LabelAllocations As Label
    Friend WithEvents LabelFuture As Label
    Friend WithEvents LabelMyReports As Label
    Friend WithEvents LabelGlNames As Label
    Friend WithEvents LabelTypeNames As Label
    Friend WithEvents LabelLinkNames As Label
    Friend WithEvents LabelLocationNames As Label
    Friend WithEvents LabelPrintPrefs As Label
    Friend WithEvents LabelTips As Label
    Friend WithEvents LabelOptions As Label
    Friend WithEvents LabelAbout As Label
    Friend WithEvents LabelVendorNames As Label
    Friend WithEvents LabelOrder As Label
    Friend WithEvents LBar1 As Label
    Friend WithEvents LBar2 As Label
    Friend WithEvents LabelDescriptions As Label
    Friend WithEvents LabelSSAllocate As Label
    Friend WithEvents LabelALFA As Label
    Friend WithEvents LabelSSUpload As Label
    Friend WithEvents LabelSSBoth As Label
    Friend WithEvents LblProgress As Label
    Friend WithEvents PanelSystem As Panel
    Friend WithEvents LabelQuickTotals As Label
    Friend WithEvents LabPaste As Label
    Friend WithEvents LabelView As Label
    Friend WithEvents LabelGraph As Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
