Option Strict Off
Option Explicit On

' Designer part of FormVALREREL20New: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL20New

    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Journal postings, kept in step with alKeepJV1 amounts; after the row loop, keys made of
    ''' "SD"/"SC" and an index are replaced by the account text from alDebit/alCredit.
    ''' </summary>
    Dim alkeepJV2 As ArrayList
    Dim bBlankRowsWerePasted As Boolean
    ''' <summary>
    ''' Reset from bAlwaysDoTotalsOnly on every fill; when True, only the first data row gets a list
    ''' line, though every row still adds to totals.
    ''' </summary>
    Dim bDoTotalsOnly As Boolean
    ''' <summary>
    ''' When True, the fill moves the date to the 15th plus iSecondPeriodMonths - 1 months and
    ''' derives samRecord(24) from alPass1Interest.
    ''' </summary>
    Dim bThisIsSecondPass As Boolean
    Dim iActualImportedRecords As Integer
    Dim iAmImportErrorCount As Integer
    ''' <summary>
    ''' From 0 to 4, one for each header cell after the fourth; set only when a header row is read,
    ''' otherwise it keeps its last value.
    ''' </summary>
    Dim iCodeColumns As Integer
    ''' <summary>
    ''' Counts data rows only, for the demo and licence limits.
    ''' </summary>
    Dim irecordscount As Integer
    Dim sCodeColumnNames() As String

    Dim bTheFileWasImported As Boolean


End Class
