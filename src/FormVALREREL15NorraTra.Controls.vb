Option Strict Off
Option Explicit On

' Designer part of FormVALREREL15NorraTra: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL15NorraTra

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
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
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
    ''' Each SC row appends "desc gl" + smdot + "desc" here. A record's column 10 is an index into
    ''' this list when graph and journal lines are built, and the list is emptied afterwards.
    ''' </summary>
    Dim alCredit As ArrayList
    ''' <summary>
    ''' Filled by SD rows in the same form as alCredit. Column 9 of a record and "SD"-prefixed
    ''' journal GL numbers index into it.
    ''' </summary>
    Dim alDebit As ArrayList
    ''' <summary>
    ''' Holds the formatted amount of each journal line and is appended in step with alkeepJV2.
    ''' </summary>
    Dim alKeepJV1 As ArrayList
    Dim alkeepJV2 As ArrayList
    ''' <summary>
    ''' Each entry splits by cmChar into at least seven fields. It is replaced only after a run with
    ''' OK records.
    ''' </summary>
    Dim alSTarray As ArrayList
    Dim bBlankRowsWerePasted As Boolean
    ''' <summary>
    ''' Copied from bAlwaysDoTotalsOnly at each run. When set, only the first data record is listed.
    ''' </summary>
    Dim bDoTotalsOnly As Boolean
    Dim bFirstRowPastedOkay As Boolean
    Dim bNull As Boolean
    ''' <summary>
    ''' On pass one, column 25 minus column 24 is stored per row. On pass two, column 24 is
    ''' rewritten from the stored figure and the calc date is shifted.
    ''' </summary>
    Dim bThisIsSecondPass As Boolean
    Dim iActualImportedRecords As Integer
    ''' <summary>
    ''' Reaching 100 stops the loop. The count is cleared once it has been reported in the recap.
    ''' </summary>
    Dim iAmImportErrorCount As Integer
    Dim iCodeColumns As Integer
    Dim iMissingColumnHValue As Integer
    ''' <summary>
    ''' Drives the demo and licence caps, the recap count and menu enabling.
    ''' </summary>
    Dim irecordscount As Integer
    Dim iRecordsWereSwitched As Integer
    ''' <summary>
    ''' It is enabled together with mMenuF3 only when a run yields at least one OK record.
    ''' </summary>
    Dim mMenuF2 As New MenuItem("Assigned")
    Dim mMenuF3 As System.Windows.Forms.MenuItem
    Dim mMenuF5 As System.Windows.Forms.MenuItem
    Dim sCellTitle As String
    Dim sCodeColumnNames() As String
    Dim sdesc0 As String
    Dim sdesc1 As String
    ''' <summary>
    ''' Summary text built during a run and written to RTB2 at the end. A cancel replaces it with
    ''' one line.
    ''' </summary>
    Dim sRTB2 As String
    Dim sSingleWorksheetName As String
    ''' <summary>
    ''' When non-empty, this and sWorksheetRow are appended to subtotal rows.
    ''' </summary>
    Dim sWorksheetName As String
    Dim sWorksheetRow As String

    Dim bLVwasCopied As Boolean
    Dim bTheFileWasImported As Boolean



End Class
