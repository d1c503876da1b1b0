Partial Public Class FormReport
    Inherits MasterForm

#Region "Class Global Declarations"
#Region "Variable Declarations"
    'ith detail variables definition
    Dim alHistoryFirstDateIDs As ArrayList
    ''' <summary>
    ''' Class-level Dim fields are Private to FormReport and start at their type defaults: False for
    ''' Boolean, 0 for numbers, and Nothing for strings, lists and arrays. Each ArrayList here must
    ''' be created with New before Add or Count is called on it.
    ''' </summary>
    Dim alHistoryFirstDateDates As ArrayList
    ''' <summary>
    ''' ArrayList stores every item as Object, so values read back must be cast to the type that was
    ''' added, and a wrong cast fails only at run time.
    ''' </summary>
    Dim salpageRecaps As ArrayList
    Dim alMLVRecaps As ArrayList
    Dim alHistoryReconDuplicateRecords As ArrayList
    Dim sHRC() As String
    Dim alHistoryReconMethod5BegBalances As ArrayList
    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until ReDim gives them a size. ReDim without
    ''' Preserve also clears anything already stored.
    ''' </summary>
    Dim sMTX() As String  'for matrix reports
    Dim alHistoryRecapIDs As ArrayList  'this is my global id file for history lookups
    Dim alHistoryRecapAmounts As ArrayList 'this is the amounts I use for history based on which recapfile is set to be used
    'g07 separated memory arrays for multiple execution


    'g07 end

    'BeginNewTBStuff
    'EndNewTBStuff
#End Region
#End Region

    ''' <summary>
    ''' These use the older MenuItem and ContextMenu classes, not ToolStripMenuItem or
    ''' ContextMenuStrip. Items of one kind cannot be added to menus of the other.
    ''' </summary>
    Dim AltMenu As System.Windows.Forms.MenuItem
    Dim JVMenu As System.Windows.Forms.MenuItem

    'MATRIX REPORT CODE
    Dim sMatrixHeadings() As String
    Dim sMatrixGraphHeadings() As String


    'added fr audit of dec1997 files
    Dim alMoveCursorArray As ArrayList
    Dim salFields As ArrayList
    Dim balBoxes As ArrayList
    Dim alWork As ArrayList
    Dim sList As ArrayList
    Dim aTestArray As ArrayList
    Dim alIDs As ArrayList
    Dim alHistoryFiles As ArrayList
    ''' <summary>
    ''' This holds a reference to a box that already exists on the form. Assigning it creates no
    ''' control and copies no text.
    ''' </summary>
    Dim bStartBox As TextBox
    Dim bTempHelpBox As TextBox 'so I can tell which box has focus

    Dim alFutureExportRecords As ArrayList
    Dim smFutureDates() As String

    Dim alFutureKeys As ArrayList
    Dim alFAmount As ArrayList
    Dim alFThisPeriod As ArrayList
    Dim alFAccum As ArrayList
    Dim alFBalance As ArrayList
    Dim alFSalvage As ArrayList
    Dim alFEndedTerm As ArrayList

    Dim alReportExport As ArrayList
    Dim sReportFormat As String
    Dim iSubTotal As Integer
    Dim sLine As String
    Dim salLines As ArrayList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
