' Holds shared, module-wide state for the rest of the program: feature switches, folder and file
' names, column-header arrays, key lists and global arguments. Every Boolean switch defaults to
' False and most strings default to empty, so a feature stays off until some caller assigns it.
' Values persist for the life of the process and are visible project-wide through Friend access.
Partial Module ModDocVALREREL
    Friend sDebt As String = "Debt"
    ''' <summary>
    ''' Declared without a size, so this array is Nothing until assigned and must be checked before
    ''' indexing or reading its Length.
    ''' </summary>
    Friend smVALREREL10ColumnHeadersPTX() As String
    Friend bmVALREREL584UseHistoryFiles As Boolean = False  '20160802
    Friend bmVALREREL584CalculateFinalPaymentDueDate As Boolean = False  '20160802
    Friend bmOmnibusPaydownsAreBalances As Boolean = False  'post May 2011
    Friend bmBondsAreCompoundInterest As Boolean = False
    Friend bmVALREREL16isMethod7 As Boolean = False
    ''' <summary>
    ''' Counter starting at zero, so it needs explicit resetting between uses.
    ''' </summary>
    Friend imPurgedLoansWhichWereNotPaidOff As Integer = 0  '20240728

    ''' <summary>
    ''' The extension includes its leading dot.
    ''' </summary>
    Friend smVALREREL310BrowseFileTypes As String = ".txt" '20170421
    Friend smVALREREL310ServiceBureauImportFolder As String = "ImportFiles" '20170412
    Friend smVALREREL310ExcelMasterFilesFolder As String = "MasterFiles"
    Friend smVALREREL310ServiceBureauImportFileSheetName As String = "Sheet1" '20180521
    ''' <summary>
    ''' These three ArrayLists are declared but never created with New, so each is Nothing until
    ''' assigned.
    ''' </summary>
    Friend al310ServiceBureauLoansKeys As ArrayList   '20180925
    Friend al310MasterFilePriorMonthKeys As ArrayList   '20231031
    Friend al310MasterFilePriorMonthCHANGES As ArrayList   '20231019
    Friend bmVALREREL310IsActive As Boolean = False     '20180205
    Friend smVALREREL310CustomCode As String = "" '20240719

    Friend bmVALREREL10ImportMultipleFees As Boolean = False '20160720
    Friend imVALREREL10ImportMultipleFeesColumnNumber As Integer = 0      '20160720
    Friend smVALREREL10ImportMultipleFeesTheirColumnHeaders As String = "" '20160720
    ''' <summary>
    ''' This starts as Nothing, like smVALREREL10ColumnHeadersPTX, until it is assigned.
    ''' </summary>
    Friend smVALREREL10GeneralLedgerColumnHeaderNames() As String '20160722
    Friend smVALREREL10DeferralDescription As String = "" '20160722

    Friend sUSCcallingMenu As String = ""
    Friend bmVALREREL53IsActive As Boolean = False
    Friend bmVALREREL53ColumnsAthruGonlyIsActive As Boolean = False   '20240510
    Friend bmVALREREL84IsActive As Boolean = False
    Friend smVALRERELFileDemoHiOrder As String = ""
    Friend smVALRERELExcelLayoutFile As String = "Layouts#.xls"

    'Global args
    Friend bmUSCcrossapp As Boolean = False
    ''' <summary>
    ''' Kept as the string "1" rather than a number, so it must be compared against string values.
    ''' </summary>
    Friend smUSCchoice As String = "1"
    Friend smVALRERELFilePath As String = ""
    Friend smVALRERELPresets As String = ""
    Friend smUSCcopyfile As String = ""
    Friend smUSCuploadfile As String = ""
End Module
