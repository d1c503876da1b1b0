Partial Class FormVALREREL61

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' alKeepJV1 holds each journal amount as "#0.00" text, and alkeepJV2 holds the packed line for
    ''' it. psubFillListViewForPPQ resets both at the start and adds to them in pairs.
    ''' </summary>
    Private alKeepJV1 As ArrayList
    Private alkeepJV2 As ArrayList
    ''' <summary>
    ''' Each entry is split on cmChar into at least eight list cells. The entries are listed only
    ''' when there are more than one, and the list is emptied after any run with OK records.
    ''' </summary>
    Private alSTarray As ArrayList
    ''' <summary>
    ''' Cleared at the start of each fill, then set by SKIP, ST and GT rows.
    ''' </summary>
    Private bBlankRowsWerePasted As Boolean
    ''' <summary>
    ''' Set when a first row flagged as headings still parses as a normal record. While it is set,
    ''' the header parsing that renames columns is skipped.
    ''' </summary>
    Private bFirstRowPastedOkay As Boolean
    ''' <summary>
    ''' Makes the fill move the date ahead by iSecondPeriodMonths. It then subtracts the first-pass
    ''' amounts kept in alPass1Interest from each row.
    ''' </summary>
    Private bThisIsSecondPass As Boolean
    ''' <summary>
    ''' Counts ERROR rows. The fill stops once it passes 99, and it is zeroed after the recap prints
    ''' it.
    ''' </summary>
    Private iAmImportErrorCount As Integer
    ''' <summary>
    ''' Ranges from 0 to 4, one for each extra header field. It caps how many backslash-separated
    ''' parts of field 13 become list cells.
    ''' </summary>
    Private iCodeColumns As Integer
    ''' <summary>
    ''' Counts listed OK data rows. In a short file it is compared with ibShortCount, and any
    ''' nonzero count enables mMenuF2 and mMenuF3.
    ''' </summary>
    Private irecordscount As Integer
    Private mMenuF2 As MenuItem
    Private mMenuF3 As MenuItem
    Private mMenuF5 As MenuItem

    Private bAlwaysDoTotalsOnly As Boolean
    Private bCancellationsFileShouldExist As Boolean
    Private bDoGraphs As Boolean
    Private bExcludeF1enlarge As Boolean
    Private bIShowedDemoMessage As Boolean
    Private bRecordsAndSubTotals As Boolean
    Private bShowFutureRecordsAsBlankIfCalculatingAPriorDate As Boolean
    Private bTheyHaveTheTaxOption As Boolean
    Private dSubtotalsOnlyThresholdCount As Integer
    Private iLongTermMonths As Integer
    Private sCancellationsFile As String
    Private sPercentFile As String
    Private sPercentSheetName As String

    Private alCancellationRecords As ArrayList
    Private bDoTheCancellationsLookup As Boolean
    Private bLVwasCopied As Boolean
    Private bTheFileWasImported As Boolean
    Private iMaxImportColumns As Integer
    Private sExcelReportFileNameOpened As String

    Private alCancellationDates As ArrayList
    Private bDemoCancellationMessageWasDisplayedAlready As Boolean
    Private iCancellationFileErrors As Integer
    Private sCancellationFileErrorMessages As String

End Class
