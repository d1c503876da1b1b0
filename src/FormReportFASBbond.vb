' Holds the instance state of a partial form class derived from MasterForm, declared only as
' fields, so each starts at its type's default (Nothing for strings, arrays and ArrayLists, False
' for Booleans, zero for numbers) until some code assigns it. Option Strict Off permits implicit
' narrowing conversions and late binding throughout the class, while Option Explicit On still
' forces every variable to be declared. The imports bring printing, OleDb data access, GDI+
' drawing, component-model, interop and PdfSharp types into scope.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports System.Data.OleDb

Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Partial Public Class FormReportFASBbond
    Inherits MasterForm

    'this is the FASB report
    Private sDollarRate As String
    Private sDollarEIR As String
    Private sMSG As String
    Private sEICode As String
    Private bFASBFuture As Boolean
    Private sFASBFutureFromDate As String

    Private bNewTBAddExtraLine As Boolean
    ''' <summary>
    ''' Declared without bounds, this array is Nothing until it is sized with ReDim, so reading an
    ''' element or its Length before then throws a NullReferenceException.
    ''' </summary>
    Private sIDColumn() As String
    Private iJVSection As Integer
    Private sSendToPrinterText As String

    'these are used when reading from abq datapackage
    Private bIsFASB As Boolean 'this is the future fasb86 section data entry
    Private sABQFileNames As String
    Private alABQImportFileNames As ArrayList
    Private sIorEJournalCode As String
    Private bDoesTrialContainReversalRecords As Boolean
    Private iActualReversalRecordCount As Integer
    Private iEIRRecalcCodes() As Integer
    Private iEffectiveRateChangeCount As Integer
    Private iNewLoanCount As Integer
    'review section data entry:
    Private bFinalized As Boolean
    Private iFinalized As Integer 'keeps track how many times the review routine is run in finalization
    Private sJVFormat As String
    ''' <summary>
    ''' Menu references start as Nothing, so any use must follow the assignment of an actual
    ''' MenuItem.
    ''' </summary>
    Private JVMenu As System.Windows.Forms.MenuItem
    Private bDidNotesChange As Boolean
    Private bFinalMonthWasCalculated As Boolean
    Private bIsOutputMatrix As Boolean
    Private bIsOutputMatrixOneLine As Boolean
    Private sMatrixHeadings() As String
    ''' <summary>
    ''' This two-dimensional Decimal array also has no bounds until ReDim; Decimal keeps money
    ''' totals free of binary floating-point rounding, so adding 0.10 ten times gives exactly 1.00.
    ''' </summary>
    Private dMatrixTotals(,) As Decimal
    Private iMatrixCounter As Integer

    Private sEachRecordGL() As String
    Private bIToldThemAboutDetailUpload As Boolean
    Private bAuditRecap As Boolean
    Private bAuditRecapWasTrue As Boolean 'in reports dont sum detail lines or per original gl lines to match the auditrecaps
    Private bAuditRecapDetail As Boolean
    Private bAuditReport As Boolean
    Private sAuditFile1 As String
    Private sAuditFile2 As String
    Private sAuditDateFrom As String
    Private sAuditDateThru As String
    Private sAuditPath1 As String
    Private sAuditPath2 As String
    ''' <summary>
    ''' Like the other unsized rectangular arrays, it needs ReDim before use, and a ReDim without
    ''' Preserve wipes any totals it already held.
    ''' </summary>
    Private dAudit(,) As Decimal
    Private alMoveCursorArray As ArrayList
    Private mFileMenu As System.Windows.Forms.MenuItem

    Private sFileMenuText As String
    Private slbldp1text As String
    Private bdp1WasEntered As Boolean
    Private sReportError As String

#Region "search section variables"
    Private bOkayToCreate As Boolean

    ''' <summary>
    ''' ArrayList stores Object elements, so values read back are converted implicitly under Option
    ''' Strict Off; a bad conversion surfaces as an InvalidCastException at runtime rather than as a
    ''' compile error.
    ''' </summary>
    Private salFields As ArrayList
    Private saFValues() As String

    Private iLboxNumber As Integer
    Private iFieldNumberValue As Integer
    Private iFieldsToSearch As Integer
    Private bLetMeThrough As Boolean
    Private bUpdatingFieldValues As Boolean
    Private bUpdatingTBoxValues As Boolean
    Private iTbox As Integer
    Private balBoxes As ArrayList
#End Region

    Private sMyReportName As String
    ''' <summary>
    ''' Both date tables are two-dimensional String arrays; ReDim Preserve may change only the last
    ''' dimension, so growing the first one discards existing entries.
    ''' </summary>
    Private saDates(,) As String
    Private saDatesPrint(,) As String
    Private bOkayToSaveMaster As Boolean

    'more
    Private alWork As ArrayList
    Private iWorkCount As Integer

    Private sList As ArrayList
    Private aTestArray As ArrayList
    Private alIDs As ArrayList
    Private alHistoryFiles As ArrayList
    Private sHistoryFileName As String
    Private sHistoryFileNamePriorMonth As String
    Private iMaturityCount() As Integer
    Private sIDNumberDescription As String
    Private sCalcDate1 As String
    Private sCalcDate2 As String

    Private bStartBox As System.Windows.Forms.TextBox
    Private cTempControl As System.Windows.Forms.Control
    Private iBoxSelectionStartHelp As Integer
    Private iboxSelectionLengthHelp As Integer
    Private bTempHelpBox As System.Windows.Forms.TextBox
    Private bColumnsShifted As Boolean
    Private bGroupKeyFieldInUse As Boolean
    Private dJournalSwitches As Decimal
    Private bRunReportAgain As Boolean
    Private bIHaveShownReportsInfo As Boolean
    Private bIJustDisplayedFieldValue As Boolean
    Private bLeaveBoxesAlone As Boolean
    Private bDisplayingDateHelp As Boolean


    Private sHistoryCostCenterFileName As String
    Private sHistoryMethodsFileName As String
    Private sWhichGLtoAllocateAndExpand As String
    Private bWasFileExpanded As Boolean
    Private iExpandedRecords As Integer

    'new for future
    Private sProjectionDatesFile As String
    ''' <summary>
    ''' These Decimal accumulators start at 0D, so a total that is never assigned reads as zero
    ''' rather than as missing.
    ''' </summary>
    Private dDollarWtdPctBegin As Decimal
    Private dDollarWtdPctEnd As Decimal
    Private iExcludeBeginDates As Integer
    Private dexcludeBeginDatesAmount As Decimal
    Private dDollarWeightedRemainingBegin As Decimal
    Private dDollarWeightedRemainingEnd As Decimal
    Private dAmountWtdPctBegin As Decimal
    Private dAmountWtdPctEnd As Decimal
    Private dAmountWeightedTermBegin As Decimal
    Private dAmountWeightedTermEnd As Decimal
    Private dCalcDollarsRemainBegin As Decimal
    Private dCalcDollarsRemainEnd As Decimal
    Private dCalcDollarsTermBegin As Decimal
    Private dCalcDollarsTermEnd As Decimal
    Private alFutureExportRecords As ArrayList
    Private bmAreTheseMyFiles As Boolean
    Private imProjectionMonths As Integer
    Private smFutureDates() As String
    Private sEnd As String
    ''' <summary>
    ''' Booleans default to False, so rollover stays off until something sets this flag.
    ''' </summary>
    Private bRolloverFutureAmounts As Boolean 'for future amounts - where rows have same ids
    Private dRolloverInflation As Decimal 'rollover will summarize  the amounts
    Private iRolloverRecordsCreated As Integer

    ''' <summary>
    ''' Each of these ArrayLists is Nothing until created with New; calling Add on one before that
    ''' throws a NullReferenceException.
    ''' </summary>
    Private alFutureKeys As ArrayList
    Private alFAmount As ArrayList
    Private alFThisPeriod As ArrayList
    Private alFAccum As ArrayList
    Private alFBalance As ArrayList
    Private alFSalvage As ArrayList
    Private alFEndedTerm As ArrayList
    Private dOKImportCountTotal As Decimal
    Private dOKImportAmountTotal As Decimal

    Private bAlternateExportFormat As Boolean
    ''' <summary>
    ''' Friend makes this array reachable from any code in the same assembly, unlike the Private
    ''' fields around it.
    ''' </summary>
    Friend isubtotals() As Integer 'for reports with one line per input line - these are the number of detail lines for each input line
    Private alReportExport As ArrayList
    Private sXAPPDescription As String
    Private sExportCalcDate As String
    ''' <summary>
    ''' Defaults to False, so only a single export record is produced unless something sets this
    ''' flag.
    ''' </summary>
    Private bCreateMultipleExportRecords As Boolean 'bond with no account number can have subs
    Private iExportCalculateMonths As Integer
    Private bThisReportCanHaveMultiples As Boolean
    ''' <summary>
    ''' Another unsized Decimal table; it needs ReDim before its first indexed write.
    ''' </summary>
    Private dSpanTotals(,) As Decimal
    Private bAlternateBeginDateMayCauseProblem As Boolean

    Private sReportFormat As String
    Private sDo() As String
    Private iSubsCount As Integer
    Private iSubs() As Integer
    Private iSubTotal As Integer
    Private iaIDCount() As Integer
    Private daTotals(,) As Decimal
    Private sLine As String
    Private sShortReportName As String

    Private salLines As ArrayList
    ''' <summary>
    ''' As an Integer it starts at 0 until assigned a section number.
    ''' </summary>
    Private iSection As Integer 'six sections

    Private iUsed As Integer

    Private sRecordBreak() As String
    Private sTotalBreak() As String
    ''' <summary>
    ''' These three one-dimensional Decimal arrays are separate variables, each sized independently
    ''' by ReDim.
    ''' </summary>
    Private daWorker() As Decimal
    Private daworkerS() As Decimal
    Private daworkerL() As Decimal
    Private iMin As Integer
    Private iMax As Integer
    Private iTaskNumber As Integer
    ''' <summary>
    ''' Integer table with no bounds until ReDim.
    ''' </summary>
    Private iw(,) As Integer

    ''' <summary>
    ''' Typed as the IContainer that Windows Forms designer code uses to track components; it is
    ''' Nothing until assigned.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

End Class
