Partial Public Class FormReportU04
    Inherits MasterForm

    ''' <summary>
    ''' The file name is built once when the form is constructed; a later change to imCompanyNumber
    ''' does not rename it.
    ''' </summary>
    Private sJVFormat As String = "JVDisplay" & imCompanyNumber & ".txt"

    Dim JVMenu As System.Windows.Forms.MenuItem
    Dim bDidNotesChange As Boolean = False

    ''' <summary>
    ''' Starts True; anything that reads it before a run sees the final month as calculated.
    ''' </summary>
    Dim bFinalMonthWasCalculated As Boolean = True

    Dim bIsOutputMatrix As Boolean = False
    Dim bIsOutputMatrixOneLine As Boolean = False
    ''' <summary>
    ''' Not allocated here; stays Nothing until a ReDim gives it a size.
    ''' </summary>
    Dim sMatrixHeadings() As String
    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds 8 by 2 totals (indexes 0-7 and 0-1).
    ''' </summary>
    Dim dMatrixTotals(7, 1) As Decimal
    Dim iMatrixCounter As Integer = 0
    ''' <summary>
    ''' Three entries, indexes 0-2.
    ''' </summary>
    Dim sEachRecordGL(2) As String
    Dim bIToldThemAboutDetailUpload As Boolean = False
    Dim bAuditRecap As Boolean = False
    Dim bAuditRecapWasTrue As Boolean = False
    Dim bAuditRecapDetail As Boolean = False
    Dim bAuditReport As Boolean = False
    Dim sAuditFile1 As String = ""
    Dim sAuditFile2 As String = ""
    Dim sAuditDateFrom As String = ""
    Dim sAuditDateThru As String = ""
    Dim sAuditPath1 As String = ""
    Dim sAuditPath2 As String = ""
    ''' <summary>
    ''' 11 by 6 values, indexes 0-10 and 0-5.
    ''' </summary>
    Dim dAudit(10, 5) As Decimal

    ''' <summary>
    ''' Declared without New, so it is Nothing until assigned; calling Add before then throws
    ''' NullReferenceException. The same holds for every ArrayList field below declared without New.
    ''' </summary>
    Dim alMoveCursorArray As ArrayList
    ''' <summary>
    ''' A new MenuItem is created for each form instance, not shared between forms.
    ''' </summary>
    Dim mFileMenu As New MenuItem 'Provides the File Menu and menu entries.
    Dim sFileMenuText As String = ""
    Dim slbldp1text As String = "Click here to insert displayed date"
    Dim bdp1WasEntered As Boolean = False 'USED FOR ENTERING DATES INTO SCREEN FIELDS.
    ''' <summary>
    ''' Starts as Nothing, not an empty string. VB "=" comparison treats Nothing and "" as equal,
    ''' but "Is Nothing" does not.
    ''' </summary>
    Dim sReportError As String = Nothing
    Dim bOkayToCreate As Boolean = False
    Dim salFields As ArrayList
    ''' <summary>
    ''' 31 slots, indexes 0 through 30.
    ''' </summary>
    Dim saFValues(30) As String
    Dim iLboxNumber As Integer = 0
    Dim iFieldNumberValue As Integer = 0
    Dim iFieldsToSearch As Integer = 0
    Dim bLetMeThrough As Boolean = False
    Dim bUpdatingFieldValues As Boolean = False
    Dim bUpdatingTBoxValues As Boolean = False
    Dim iTbox As Integer = 0
    Dim balBoxes As ArrayList
    Dim sMyReportName As String = Nothing
    ''' <summary>
    ''' 7 periods by 3 slots, indexes 0-6 and 0-2; kept the same shape as saDatesPrint so one index
    ''' addresses both.
    ''' </summary>
    Dim saDates(6, 2) As String  ' has from and thru date for each period, not displayed, entered at the period screen.
    Dim saDatesPrint(6, 2) As String ' has from and thru date for each period, displayed on the columns
    Dim bOkayToSaveMaster As Boolean = False
    Dim alWork As ArrayList
    Dim iWorkCount As Integer = 0
    Dim sList As ArrayList
    Dim aTestArray As ArrayList
    Dim alIDs As ArrayList 'SELECTED IDS or extracted ids from files, used to loop through all IDS in a report
    Dim alHistoryFiles As ArrayList
    Dim sHistoryFileName As String = ""
    Dim iMaturityCount(3) As Integer
    Dim sIDNumberDescription As String = ""
    ''' <summary>
    ''' Year is taken from characters 6-9 of smDate and month from 0-1, giving a six-character
    ''' year-then-month key that sorts in date order as a string. This runs as a field initializer
    ''' when the form is constructed, so smDate must already hold at least ten characters, or
    ''' Substring throws ArgumentOutOfRangeException.
    ''' </summary>
    Dim sCalcDate1 As String = moddata.smDate.Substring(6, 4) & moddata.smDate.Substring(0, 2)
    ''' <summary>
    ''' Copied from sCalcDate1 at construction, so the calculation range starts as a single month.
    ''' </summary>
    Dim sCalcDate2 As String = sCalcDate1
    Dim bStartBox As TextBox
    Dim cTempControl As New Control 'Used to set next control focus.
    Dim iBoxSelectionStartHelp As Integer = 0
    Dim iboxSelectionLengthHelp As Integer = 0
    Dim bTempHelpBox As TextBox
    Dim bColumnsShifted As Boolean = False
    Dim bGroupKeyFieldInUse As Boolean = False 'If true, SetKey must disregard phantom group key field (in relative position 0) when searching files.
    Dim dJournalSwitches As Decimal = 0
    Dim bRunReportAgain As Boolean = False
    Dim bIHaveShownReportsInfo As Boolean = False
    Dim bIJustDisplayedFieldValue As Boolean = False
    Dim bLeaveBoxesAlone As Boolean = False
    Dim bDisplayingDateHelp As Boolean = False
    ''' <summary>
    ''' Read from ModAllocate once at construction; later changes there are not picked up by this
    ''' form instance.
    ''' </summary>
    Dim sHistoryCostCenterFileName As String = ModAllocate.smMasterCostCenters
    Dim sHistoryMethodsFileName As String = ModAllocate.smMasterMethodNames

    Dim sWhichGLtoAllocateAndExpand As String = "N"
    Dim bWasFileExpanded As Boolean = False  'If TRUE, DO NOT EXPAND OR ALLOCATE DURING FUTURE PROJECTION (ONCE OR).
    Dim iExpandedRecords As Integer = 0
    ''' <summary>
    ''' Like sJVFormat, fixed at construction from the company number then in effect.
    ''' </summary>
    Dim sProjectionDatesFile As String = "DailyDates" & imCompanyNumber & ".txt"
    Dim dDollarWtdPctBegin As Decimal = 0
    Dim dDollarWtdPctEnd As Decimal = 0
    Dim iExcludeBeginDates As Integer = 0
    Dim dexcludeBeginDatesAmount As Decimal = 0
    Dim dDollarWeightedRemainingBegin As Decimal = 0
    Dim dDollarWeightedRemainingEnd As Decimal = 0
    Dim dAmountWtdPctBegin As Decimal = 0
    Dim dAmountWtdPctEnd As Decimal = 0
    Dim dAmountWeightedTermBegin As Decimal = 0
    Dim dAmountWeightedTermEnd As Decimal = 0
    Dim dCalcDollarsRemainBegin As Decimal = 0
    Dim dCalcDollarsRemainEnd As Decimal = 0
    Dim dCalcDollarsTermBegin As Decimal = 0
    Dim dCalcDollarsTermEnd As Decimal = 0
    Dim alFutureExportRecords As ArrayList 'USED AS A WORK LIST SO AS TO WORK WITH ONE FUTURE RECORD AT A TIME.
    Dim bmAreTheseMyFiles As Boolean = True 'ASSUMES NO HISTORY WAS CREATED DURING THE CURRENT APPEND CONSTRUCTION (SET AT THE SELECTION SCREEN).
    Dim imProjectionMonths As Integer = 0
    ''' <summary>
    ''' Not allocated here; stays Nothing until sized, so reading a length first throws.
    ''' </summary>
    Dim smFutureDates() As String 'Holds the dates for the future months or periods.
    Dim sEnd As String = ""
    Dim bRolloverFutureAmounts As Boolean = False
    Dim dRolloverInflation As Decimal = 0
    Dim iRolloverRecordsCreated As Integer = 0
    'Export Totals (COUNT AND AMOUNT)
    Dim alFutureKeys As ArrayList
    Dim alFAmount As ArrayList
    Dim alFThisPeriod As ArrayList
    Dim alFAccum As ArrayList
    Dim alFBalance As ArrayList
    Dim alFSalvage As ArrayList
    Dim alFEndedTerm As ArrayList
    Dim dOKImportCountTotal As Decimal = 0
    Dim dOKImportAmountTotal As Decimal = 0
    Dim bAlternateExportFormat As Boolean = False
    'MasterForm Variables.
    Friend isubtotals(3) As Integer
    '1-Accumulate ID, 2 Sub Accumulate SubAccumulate, 3 end accumulate end accumulate.
    Dim alReportExport As ArrayList
    Dim sXAPPDescription As String = ""
    Dim sExportCalcDate As String = ""
    Dim bCreateMultipleExportRecords As Boolean = False
    ''' <summary>
    ''' Starts at one month, so an export calculates a single month unless changed.
    ''' </summary>
    Dim iExportCalculateMonths As Integer = 1
    Dim bThisReportCanHaveMultiples As Boolean = True
    ''' <summary>
    ''' 2 by 2, indexes 0-1 in each dimension.
    ''' </summary>
    Dim dSpanTotals(1, 1) As Decimal
    Dim bAlternateBeginDateMayCauseProblem As Boolean = False
    Dim sReportFormat As String
    Dim sDo(10) As String
    Dim iSubsCount As Integer = 0
    Dim iSubs(5) As Integer
    Dim iSubTotal As Integer
    Dim iaIDCount(10) As Integer
    ''' <summary>
    ''' 11 by 12 totals, indexes 0-10 and 0-11.
    ''' </summary>
    Dim daTotals(10, 11) As Decimal 'HOLDS THE GRAND TOTALS.
    Dim sLine As String
    Dim sShortReportName As String = Nothing
    Dim salLines As ArrayList
    Dim iSection As Integer = 0
    Dim iUsed As Integer = 0
    Dim sRecordBreak(6) As String
    Dim sTotalBreak(6) As String
    ''' <summary>
    ''' 51 slots, indexes 0-50; daworkerS and daworkerL below have the same size.
    ''' </summary>
    Dim daWorker(50) As Decimal
    Dim daworkerS(50) As Decimal
    Dim daworkerL(50) As Decimal
    Dim iMin As Integer = 0
    Dim iMax As Integer = 0
    Dim iTaskNumber As Integer = 0
    Dim iw(2, 2) As Integer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields are assigned in InitializeComponent; Handles clauses attach through them,
    ''' so assigning a different control to one of these fields moves its handlers to the new
    ''' control.
    ''' </summary>
    Friend WithEvents PanelCalc As System.Windows.Forms.Panel

    ''' <summary>
    ''' Field initializers above run before InitializeComponent, so none of them may touch the
    ''' WithEvents controls, which are still Nothing at that point.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing when the designer added no components; MyBase.Dispose must
        ' still run either way.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
