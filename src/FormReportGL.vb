''' <summary> Base form for the gl reports. </summary>
Partial Public Class FormReportGL
    Inherits MasterForm

    ''' <summary> For loading history records. </summary>
    Private bDisplayHistory As Boolean

    ''' <summary>
    ''' Nothing until ReDim sizes it, so indexing it first throws NullReferenceException. A ReDim
    ''' without Preserve also resets every element to 0.
    ''' </summary>
    Private dtempworker() As Double
    ''' <summary> for the yyyymm dims used in cumulative options. </summary>
    Private dbal(,) As Double
    ''' <summary> Month being calculated.  Stupid dates are MM/DD/CCYY </summary>
    Private sCurrentMonthCalcDate As String
    ''' <summary> If this is an output report.  If this is the output report, then various sql things should not be used:
    ''' the where statement .AND [Group] = @ ....  Otherwise, some items will not be in the report. </summary>
    Private bIamAlphaReport As Boolean
    ''' <summary> Insert into Sort/Select statement to group to determine SubTotals. ( [ST1], ....) </summary>
    Private sGrapher As String
    ''' <summary> 1, except zero for 2nd stage subtotaling.  Needed only when, for example, you have multiple reductions in one subtotal.</summary>
    Private iFirstSTReducer As Integer
    ''' <summary> True if we are to create a file for use with grapher program. </summary>
    Private bSaveGrapher As Boolean
    ''' <summary> Contributes to the grapher file name. </summary>
    Private sSaveIDName As String
    ''' <summary> For output report, 1 for just amounts, 2 for cost + amounts, 3 for costs only. </summary>
    Private iTriggerGraph As Integer
    ''' <summary> If true, then we will include zero optional records that do not appear in GL file, 
    ''' for future months. </summary>
    Private bIncludeMultipleExportBalances As Boolean
    ''' <summary> If true, display notes at bottom of each record. </summary>
    Private bDisplayNotes As Boolean
    ''' <summary> If true, only include record if there are notes. </summary>
    Private bOnlyIncludeNotes As Boolean
    ''' <summary> similar to above, just determined later in processing </summary>
    Private b2FinalMonthWasCalculated As Boolean
    ''' <summary>  Create report records that cover each projection month (output or bookmark). </summary>
    Private b2CreateMultipleExportRecords As Boolean
    ''' <summary> Mainly designed for yes/no report where the results will be read into a custom table; this
    ''' causes the final calculated records to be in a particular order and format, even when we would not
    ''' output all detail records on a yes/no report. </summary>
    Private b2isOutputMatrix As Boolean
    ''' <summary> If there is more than one results format, then create multiple matrix rows.</summary>
    Private b2CreateMultipleRows As Boolean
    ''' <summary> If we just need one output reocrd, not many. </summary>
    Private b2IsOutputMatrixOneLine As Boolean
    ''' <summary> The audit report can be programmed in one big, messy chunk with ff. subs.  2nd.  If the audit recap
    ''' detail screen is set with an operator "Both", then we need to bypass the record output here, rather 
    ''' than within each individual report. </summary>
    Private b2AuditRecapDetail As Boolean
    ''' <summary> The audit report can be programmed in one big, messy chunk with ff subs.
    ''' If the screen is set to a recap and we only want the summary totals with no detail records, write it out. Events fall through. </summary>
    Private b2AuditRecapRecordsOnly As Boolean
    ''' <summary>The audit report can be programmed in one big, messy chunk with ff subs.
    ''' indicate that this value started as true; then the subsequent detailed record printing
    ''' routine will be skipped because of the check in sub execute audit.
    ''' This is necessary if I am passing along old, 2008-type audit files from the report writing calling routine.
    ''' This differs from B2AuditRecapWasTrue only in that the latter is used on each individual report, while
    ''' this is used on the subroutine that does all of the processing </summary>
    Private b2AuditRecapWasTrue As Boolean
    ''' <summary>If true, create 2 export records for each one in the GL asset.  One has amounts, then we create
    ''' a second using the GL Balance history records.  This affects the asset and the NetB347
    ''' and the future record routine that converts to the old intermediate format. </summary>
    Private b2IncludeMultipleExportBalances As Boolean
    ''' <summary> We are going to use new TB format! </summary>
    Private bUseNewTBFormat As Boolean
    '''<summary> If true, then we cancelled a report on the gl balance history file, but one is being run; so we
    '''have to take care of a bug in open GL balance file routine where we do not close the database. </summary>
    Private bIWasbmReportDetail As Boolean
    ''' <summary>One column per ID range for each of the individual ID ranges. </summary>
    Private sIDColumn() As String
    ''' <summary>
    ''' Starts False like every Boolean field here. b2CreateMultipleRows is a separate field with
    ''' its own value, so setting one leaves the other unchanged.
    ''' </summary>
    Private bCreateMultipleRows As Boolean
    ''' <summary> Second part of a variable in Execute Reporting that is at the printing level execution. </summary>
    Private sSortSetPrintWork As String
    ''' <summary> This identifies reports such as the re trial balance report, which is normal printing and
    ''' no subtotaling, versus prior reporting with some subtotaling. </summary>
    Private sNormalPrint As String
    ''' <summary> TB must release a report with TAA code where we put five separate value extra columns consisting 
    ''' of analysis values, such as SL, UL, etc. and 2 extra dates.  By default, these extra fields 
    ''' should go at the end, but they can be placed before the NOT IN (xxx) code.  If we then SET
    ''' subtotal 1 on the sort, select screen with two order numbers in one sub total, then this report might want
    ''' to print an extra line with the letter S in column five, which only shows up on rows where we subtotal
    ''' the detail records one more time.  Besides this variable, you also must use these three subs in
    ''' Sort/Select:
    ''' 1.  CheckSubtotal1
    ''' 2.  GetThisSubTotalsData
    ''' 3.  BreakAnExtraLine.</summary>
    Private bNewTBAddExtraLine As Boolean
    ''' <summary> Trial balance must have extra usage fields, etc. </summary>
    Private bAddMoreTBStuff As Boolean
    ''' <summary> We must output both recap and detail </summary>
    Private bAuditRecapRecordsOnly As Boolean
    ''' <summary> This came from the collection file we are reading.  For assets, it tells us
    ''' whether recap, detail, or mixed recap data.  This means that we have to positively use
    ''' the bool variable AuditRecapOnly or AuditReportDetail for data output. </summary>
    Private bMixedRecapStuff As String
    ''' <summary> If true, display the Alternates when applicable, and allow this processing to take place.
    ''' button starts out false when the report window is openeded and the record read for the first time. </summary>
    Private bDisplayAlternates As Boolean
    ''' <summary> A menu item </summary>
    Private AltMenu As System.Windows.Forms.MenuItem
    ''' <summary> Use JE screen 1 format or 2 format </summary>
    Private sJVFormat As String
    ''' <summary> A menu item </summary>
    Private JVMenu As System.Windows.Forms.MenuItem
    ''' <summary> A men item. </summary>
    Private NotesMenu As System.Windows.Forms.MenuItem

    ''' <summary> This is part of bDisplayNotes </summary>
    Private bAlwaysIncludeNotes As Boolean

    '''<summary> True only if a record had change with notes over the report limits; this means I can save it
    '''now that it is fixed without running into the problem where I keep saving it as I move midpoint through
    '''the week.</summary>
    Private bDidNotesChange As Boolean

    ''' <summary> If true, then the month-end calculation has also been run. </summary>
    Private bFinalMonthWasCalculated As Boolean

    ''' <summary>  
    ''' <para>Decide if this is a matrix output report or not. To determine this you must go 
    ''' into Sort/Select and search for month-end calculated output report and do a describe bmReview command.  Currently
    ''' you still have to go in and turn MonthlyCalculationReview to true!!!! 
    ''' Never mind, I'm not sure I still need MonthlyCalculationReview; therefore, the report writing program, after choosing
    ''' whether we are running month-end or on-demand, an ID range, and subtotal for a month-end report, then chooses the 
    ''' programs for the month-end output program. This program uses the third programming option on the sort/select 
    ''' screen, GetIsThisTheOutputMatrix().</para></summary>
    Private bIsOutputMatrix As Boolean

    ''' <summary>If true, it probably means that I am trying to write a text file with
    ''' one line and then moving on; in other words, I am not trying to group several report lines
    ''' together on one line.  This might be replaced by the opposite of 
    ''' the bCreateMultipleRows variable.</summary>
    Private bIsOutputMatrixOneLine As Boolean
    ''' <summary>  This matrix output means that we populate the arrays in the sort/select program 
    ''' to then use in the execute reporting program of FormReportGL.</summary>
    Private sMatrixHeadings() As String
    ''' <summary>  This will hold the full list of headings that I need for the graph program.</summary>
    Private sMatrixGraphHeadings() As String
    ''' <summary> Holds totals for one row if doing matrix. </summary>
    Private dMatrixTotals(,) As Double
    ''' <summary> An accumulator matrix array value for people who want this. </summary>
    Private dMatrixTotalsAccum(,) As Double
    ''' <summary> Balance matrix array value. </summary>
    Private dmatrixTotalsBal(,) As Double
    ''' <summary> Cost matrix array value. </summary>
    Private dMatrixTotalsCost(,) As Double
    ''' <summary> iCounter.  In the matrix subs, various things take place that need a
    ''' boolean value. </summary>
    Private iMatrixCounter As Integer
    ''' <summary> An array used on many reports where I create several different columns 
    ''' based on one parent amount. </summary>
    Private sEachRecordGL() As String
    ''' <summary> We have interspersed the audit report with export output report, so stop including
    ''' legacy records amount data in final reports. </summary>
    Private bIToldThemAboutDetailUpload As Boolean

    ''' <summary> True if this record is part of the recap audit report. </summary>
    Private bAuditRecap As Boolean

    ''' <summary>
    ''' VB names ignore case, so only the 2 separates this field from b2AuditRecapWasTrue. Mixing
    ''' the two up compiles without error. It starts False.
    ''' </summary>
    Private bAuditRecapWasTrue As Boolean
    ''' <summary> True if to display detail data. </summary>
    Private bAuditRecapDetail As Boolean
    ''' <summary> If selecting this report in another calling program, such as Execute
    ''' reporting for the month-end output program, then we want to grab the comparison
    ''' values that were selected and be calculated for that calling program.</summary>
    Private bAuditReport As Boolean
    ''' <summary> When we compare amounts between two files, Get this file name. </summary>
    Private sAuditFile1 As String
    ''' <summary> Second file to compare against. </summary>
    Private sAuditFile2 As String
    ''' <summary> Beginning date range </summary>
    Private sAuditDateFrom As String
    ''' <summary> Ending date range  </summary>
    Private sAuditDateThru As String
    ''' <summary> Set to TBFMeasuresPath in GetAuditFiles </summary>
    Private sAuditPath1 As String
    ''' <summary> Set to From TBFMeasures not current TBFMeasues </summary>
    Private sAuditPath2 As String
    ''' <summary> Report array. </summary>
    Private dAudit(,) As Double
    ''' <summary> Holds four or more compare reports. </summary>
    Private alMoveCursorArray As System.Collections.ArrayList
    ''' <summary> A menu item. </summary>
    Private mFileMenu As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Starts as Nothing, not an empty string. The &amp; operator treats Nothing as empty, but
    ''' calling a member such as Length on it before it is assigned throws.
    ''' </summary>
    Private sFileMenuText As String

    ''' <summary> Rollover this control to see your completion status. </summary>
    Private slbldp1text As String
    ''' <summary> If cost center, gl, other report.  </summary>
    Private bdp1WasEntered As Boolean

    ''' <summary> After I print a report and I put some line stuff around it, pass the errors
    ''' to this variable to send to user.</summary>

    Private sReportError As String
    ''' <summary>True if we can execute the report.</summary>
    Private bOkayToCreate As Boolean
    ''' <summary> Variable for the field numbers on the item selection screen. </summary>
    Private salFields As System.Collections.ArrayList
    ''' <summary> This is in arary form for the sorted values.</summary>
    Private saFValues() As String
    ''' <summary> Holds box number so I can check boxes by the array number. </summary>
    Private iLboxNumber As Integer

    ''' <summary> Stores the screen's field number based on the saFields array and then translated using the
    ''' alsfields number referred to in the doing the total field loop on the program. </summary>
    Private iFieldNumberValue As Integer
    ''' <summary> How many fields to search for the field check when choose F6 in search box or F12 
    ''' to process a multiple mask search.</summary>
    Private iFieldsToSearch As Integer
    ''' <summary> Used when there was an error in one of the searches to let this value through when we 
    ''' execute the report, even when something is in error.  Generally not used unless necessary
    ''' for specific values. </summary>
    Private bLetMeThrough As Boolean

    ''' <summary> This variable is used when you run F12 and get the mask screen back; as you step
    ''' through the mask values, you can copy the next values automatically or ignore them. </summary>
    Private bUpdatingFieldValues As Boolean
    ''' <summary> When you hit step forward or step back one box, this boolean is true so we set the new
    ''' values into the input boxes.   </summary>
    ''' <remarks> One value we need to watch out for because it has subtle different meanins is
    ''' UpdatingFieldValues; when I mean something different, I will simple store things away in a box. </remarks>
    Private bUpdatingTBoxValues As Boolean
    ''' <summary> Since they can be named many different things and stored many different places. </summary>
    Private iTbox As Integer
    ''' <summary> Holds all of our ID text boxes to make them easier to work with.</summary>
    Private balBoxes As System.Collections.ArrayList

    ''' <summary> Holds a report name. </summary>
    Private sMyReportName As String

    ''' <summary>Holds the array dates to then put into the array for use in this program.</summary>
    Private saDates(,) As String
    ''' <summary>Holds multiple dates in a converted format for when I print at the top of the screen.</summary>
    Private saDatesPrint(,) As String

    ''' <summary> sQuestions if a bool was okay to save. </summary>
    Private bOkayToSaveMaster As Boolean

    ''' <summary> Variable to hold the ID range for certain reports. </summary>
    Private alWork As System.Collections.ArrayList
    ''' <summary> Holds the ID range.  This is obviously a convoluted programming technique
    ''' that should get fixed some day.  The Count is numOfIDRows * 2, not numOfIDRows.</summary>
    Private iWorkCount As Integer
    ''' <summary>In Determine what ID ranges have beeng changed, this holds the values.  We create
    ''' it once and then clear it as often as necessary, rather than create over and over and chomp memory.</summary>
    Private sList As System.Collections.ArrayList

    ''' <summary>This is used to test things.</summary>
    Private aTestArray As System.Collections.ArrayList

    ''' <summary> This holds the values that we set on whether to print date columns or not on reports
    ''' with multiple sets of dates. First column is the column of the dates use ID number; five rows
    ''' within this column hold the 5-length ID numbers.</summary>
    Private alIDs As System.Collections.ArrayList

    ''' <summary> Holds Thx and GL history files for the current ID numbers. </summary>
    Private alHistoryFiles As System.Collections.ArrayList

    ''' <summary> THX0638L.mdb.  Special types of history files. </summary>
    Private sHistoryFileName As String
    ''' <summary> Holds the number of books, 1 to 5.  At this level, this will always be 1. </summary>
    Private iMaturityCount() As Integer

    ''' <summary> Loads based on doing documents, etc. </summary>
    Private sIDNumberDescription As String
    ''' <summary> This might change if we do more than one report in the Report runint</summary>
    Private sCalcDate1 As String
    ''' <summary> This might change if we do more than one report in the Report runint</summary>
    Private sCalcDate2 As String

    ''' <summary> Holds the last box selected on executing a control, because someone might use
    ''' this to find the control from which we came. </summary>
    Private bStartBox As System.Windows.Forms.TextBox
    ''' <summary>  Holds the div, dept, or ordinal number value that a new control value should get. </summary>
    Private cTempControl As System.Windows.Forms.Control

    ''' <summary> Holds current selection start and length information for the item box. </summary>
    Private iBoxSelectionStartHelp As Integer
    ''' <summary> Holds helpful CC selected values.</summary>
    Private iboxSelectionLengthHelp As Integer
    ''' <summary>the various Item* controls.</summary>
    Private bTempHelpBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Starts False. A new instance of the form always begins with columns treated as not shifted.
    ''' </summary>
    Private bColumnsShifted As Boolean
    ''' <summary> True if we are using grouping values in certain jounal entry reports.  Don't know why it
    ''' is by JVreport. </summary>
    Private bGroupKeyFieldInUse As Boolean

    ''' <summary> Has 10 bits, one for each option on the jj values screen.  Consult documentation on
    ''' word processing usage for the journal entry supplement.  If all of these are true, then everything is
    ''' included.</summary>
    Private dJournalSwitches As Double

    ''' <summary> This variable primarily assists in two cases:
    ''' 1.  We are creating double-entry notes for those people who correct the entries
    ''' 2.  We have lost the saDates array that we are using, and we need to use a completely different
    ''' method to get at the date information and, in fact, blank out the database date work to access
    ''' the file information (Reversal date).  </summary>
    Private bRunReportAgain As Boolean
    ''' <summary> Bool variable.  Next time we leave the particular database field, we want to make sure that
    ''' we have displayed the information about showing extra report information.</summary>
    Private bIHaveShownReportsInfo As Boolean

    ''' <summary>See the formal help message in search to see that we had a value in a field and pressed the insert function to
    ''' look at the soucre of that value as it appears on the screen, but we want to know the value behind it.</summary>
    Private bIJustDisplayedFieldValue As Boolean

    ''' <summary>For the Cost Center report, allow the addition of the couple of extra field boxes that we need
    '''depending upon the cost center reports, but we don't want to move anything on the screen. </summary>
    Private bLeaveBoxesAlone As Boolean
    ''' <summary> With an option, recall an iterative history process to thus execture reporting for a range
    ''' of previous months by executing either a double-click on the DP1 box and keeping it down or 
    ''' holding a key down.</summary>
    Private bDisplayingDateHelp As Boolean
    ''' <summary> Used when clicking on the Cost Center History Expand button and we have an expanded file from which
    ''' we can expand data.</summary>
    Private sHistoryCostCenterFileName As String
    ''' <summary> Used to identify History methods file for some programs. </summary>
    Private sHistoryMethodsFileName As String
    ''' <summary> Identifies the incoming file type from which we will start the expansion process.</summary>
    Private sWhichGLtoAllocateAndExpand As String
    ''' <summary> When we are expanding, used for future processing.</summary>
    Private bWasFileExpanded As Boolean
    ''' <summary> How many expanded records.</summary>
    Private iExpandedRecords As Integer
    ''' <summary> The file that contains the projection dates. </summary>
    Private sProjectionDatesFile As String
    ''' <summary> Beginning percents for future allocation and amortization </summary>
    Private dDollarWtdPctBegin As Double
    ''' <summary> Ending percents for future allocation and amortization </summary>
    Private dDollarWtdPctEnd As Double
    ''' <summary> Exclude beginning dates up to and including the projection date to use
    ''' when projecting. </summary>
    Private iExcludeBeginDates As Integer
    ''' <summary> In case we need this to store and calculate along the way.</summary>
    Private dexcludeBeginDatesAmount As Double
    ''' <summary> Remaining dollars weighted remaining term calculated in future periods</summary>
    Private dDollarWeightedRemainingBegin As Double
    ''' <summary> Remaining dollars for the weighted remaining term so that it does not go negative
    ''' in the diminishing balance table. </summary>
    Private dDollarWeightedRemainingEnd As Double
    ''' <summary> For future terms, calculate the amount that each beginning and ending term
    ''' must be calculated based on the initial percents and the amortized amount of 
    ''' the gain or loss. </summary>
    Private dAmountWtdPctBegin As Double
    ''' <summary> Ending portion of the new amount of the rollover gain or loss. </summary>
    Private dAmountWtdPctEnd As Double
    ''' <summary> Beginning remaining months to use to calculate the amortized new 
    ''' beginning and ending grand amount. </summary>
    Private dAmountWeightedTermBegin As Double
    ''' <summary> Ending remaining months to use to calculate the amortized new 
    ''' beginning and ending grand amount. </summary>
    Private dAmountWeightedTermEnd As Double
    '''<summary> Beginning of the calculated dollars weighted remaining term. </summary>
    Private dCalcDollarsRemainBegin As Double
    '''<summary> Ending of the calculated dollars weighted remaining term no wider than 1 or 0 (positive even if overpaid. </summary>
    Private dCalcDollarsRemainEnd As Double
    '''<summary> Beginning of the calculated dollars weighted initial remaining term. </summary>
    Private dCalcDollarsTermBegin As Double
    '''<summary> Ending of the calculated dollars weighted initial remaining term, which can go negative if overpaid. </summary>
    Private dCalcDollarsTermEnd As Double

    ''' <summary> This is a safety factor so if we have two rows with the same ID, key, 
    ''' dates, and such but different layouts to thus hold different data in various ID ranges and 
    ''' categorizations, we can differentiate between these export rows and thus create both,
    ''' one for each time we come across the data but we must be careful not to create more 
    ''' later on.</summary>
    Private alFutureExportRecords As System.Collections.ArrayList
    ''' <summary> If true, then assume these are my records until someone reads the export record.
    ''' This solves a problem with a routine so all I have to do is set up future projections
    ''' and so the export routine works off of past months instead of internally repeating the
    ''' same future projection numbers as what I already have in my projection month. </summary>
    Private bmAreTheseMyFiles As Boolean
    ''' <summary> For future months, how many will I go out in the projections. </summary>
    Private imProjectionMonths As Integer
    ''' <summary> Identifies the future projection months that we can expand. </summary>
    Private smFutureDates() As String
    ''' <summary>
    ''' Starts as Nothing until assigned. Comparing it with = "" is True while it is Nothing, but
    ''' String.Equals on it throws.
    ''' </summary>
    Private sEnd As String
    ''' <summary> An in-process report where we 
    ''' read an asset's records into the computer, find various values in the past
    ''' month, and increment them for inflation and rollover to the new year so the user can
    ''' better update her budget.</summary>
    Private bRolloverFutureAmounts As Boolean
    ''' <summary>
    ''' Starts at 0 when the form is created. It is a Double, so any amount scaled by it carries
    ''' binary rounding rather than exact cents.
    ''' </summary>
    Private dRolloverInflation As Double
    ''' <summary> Increments when we create a new record. </summary>
    Private iRolloverRecordsCreated As Integer

    ''' <summary> These alarrays start reports from just an export row that was previously created
    ''' that we need to re-create and match this key with those found in the other arrays. It allows
    ''' us thus to start with the export record from any earlier file run from this reporting program and Mirage Files.</summary>
    Private alFutureKeys As System.Collections.ArrayList
    ''' <summary> Mirage in-work future record for the amount field. </summary>
    Private alFAmount As System.Collections.ArrayList
    ''' <summary> Mirage in-work future record for Gain1 +  field. </summary>
    Private alFThisPeriod As System.Collections.ArrayList
    ''' <summary> Mirage in-work future record for Gain2 + field. </summary>
    Private alFAccum As System.Collections.ArrayList
    ''' <summary> Mirage in-work future record for the asset or gain 3 end dollars field.</summary>
    Private alFBalance As System.Collections.ArrayList
    ''' <summary> Salvage value. </summary>
    Private alFSalvage As System.Collections.ArrayList
    ''' <summary> Ended term flag values. </summary>
    Private alFEndedTerm As System.Collections.ArrayList
    ''' <summary> Accumulate counts. </summary>
    Private dOKImportCountTotal As Double
    ''' <summary> Accumlator </summary>
    Private dOKImportAmountTotal As Double
    ''' <summary> If true, then we will expand the export file based on an alternate file from which the
    ''' amounts flow but we will only include timing data that correspondes to the original file's
    ''' export data for those that exist. </summary>
    Private bAlternateExportFormat As Boolean
    ''' <summary> Deletes ion export. </summary>
    Friend isubtotals() As Integer

    ''' <summary>In export record program, holds a batch of export records to later read out for GL hsitory.</summary>
    Private alReportExport As System.Collections.ArrayList
    ''' <summary> Holds generally the account number for this ID number. </summary>
    Private sXAPPDescription As String
    ''' <summary> The report calc date in MM/01/CCYY for the monthly bookmark report.  I could 
    ''' probably solve the entire bookmark problem by calculating everything on a set of monthly files
    ''' or being able to calculate on historical files.</summary>
    Private sExportCalcDate As String
    ''' <summary> If true, then this report/database processing will output more than one record.</summary>
    Private bCreateMultipleExportRecords As Boolean
    ''' <summary> When using the create report file program, and this is true, them more than 
    ''' one month will be calculated.  This is used currently with the GetMultipleExportRecords.</summary>
    Private iExportCalculateMonths As Integer
    ''' <summary> Must be set in couple of spots in sort/select and used to look 
    ''' for sub total number only in two places in execute reporting.  Means that we have selected
    ''' by the user a specific range of ID numbers for which only the first number will be used for subtotaling,
    ''' with no new sub total created with the ending number in the range. </summary>
    Private bThisReportCanHaveMultiples As Boolean
    ''' <summary> Spanned totals. </summary>
    Private dSpanTotals(,) As Double
    ''' <summary> Multiple begin dates and end dates. </summary>
    Private bAlternateBeginDateMayCauseProblem As Boolean
    ''' <summary> 0 for simple editor reporting. </summary>
    Private sReportFormat As String
    ''' <summary> what is subnumbers do? Check each row, the first row one item at a time ID * .
    ''' the second row to see the subtotals are * 1</summary>
    Private sDo() As String
    ''' <summary> Number of subtotals. </summary>
    Private iSubsCount As Integer
    ''' <summary> Matches number of subtotals array, to give each one its number for printing. </summary>
    Private iSubs() As Integer
    ''' <summary> How many in one subtotal.</summary>
    Private iSubTotal As Integer
    ''' <summary> How many keys math the report value. In truth this is used by three different values.
    ''' Therefore, I need to see if I can bring this into at least 2 values and then debug this thing.</summary>
    Private iaIDCount() As Integer
    ''' <summary> In asset reports, this array holds five dimensions in the second dimension, has anywhere from 1 to 1000
    ''' first array amounts for each subtotal row and column for reports with $ functions by month. Therefore, get the number of keys
    ''' and the first dimension of the array, and thus get the report type from the second dimensions, 
    ''' so if I have six monthly reports, run it through six times and create the first dimension of the array,
    ''' with the second dimension as 0 = begin, 2 = period, 3 = accumulated, 4 = ending balance.  I basically need to try
    ''' these in a report really fast and then debug.  </summary>
    Private daTotals(,) As Double
    ''' <summary> Make a report line that is sent to the report file, causing the report to be printed.</summary>
    Private sLine As String
    ''' <summary> The name of the report with any types of _01 or _02 .or R01 for multiple sort orders stuff keyed in
    ''' to thus create different output file names with different sort orders.</summary>
    Private sShortReportName As String
    ''' <summary> Write the records for one subtotal group into this arraylist for easier printing. </summary>
    Private salLines As System.Collections.ArrayList
    ''' <summary> Could send to different arrary lists for different file or subtotal lines. </summary>
    Private iSection As Integer
    ''' <summary> Query for the sending report columns, used when we call the query two sql statements. </summary>
    Private iUsed As Integer
    ''' <summary> (15) find where breaks are needed in the detail field. </summary>
    Private sRecordBreak() As String
    ''' <summary> 15 for now. </summary>
    Private sTotalBreak() As String
    ''' <summary> This may be used when changing a balance and an array call gets too long, and
    ''' needs to get a worker array created, filed, and then sent back. </summary>
    Private daWorker() As Double
    ''' <summary>Needed this to be double for this type of worker. </summary>
    Private daworkerS() As Double
    ''' <summary> (1999,48) For now this should hold enough information.</summary>
    Private daworkerL() As Double

    '''<summary> Holds min ID value rows in a report array. </summary>
    Private iMin As Integer
    '''<summary> Holds max ID row in an array.  This is needed  primarily for audit reports where we miss one thing. </summary>
    Private iMax As Integer
    '''<summary> PUT FIVE IN WITHOUT THE I COUNTER. </summary>
    Private iTaskNumber As Integer
    '''<summary> Temp count of the .i value in i report arrays.</summary>
    Private iw(,) As Integer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The designer fields below are declared WithEvents. Any Handles clause for one of them
    ''' follows whatever object the field holds, so assigning a new control moves those handlers to
    ''' it and drops them from the old one.
    ''' </summary>
    Friend WithEvents PanelCalc As System.Windows.Forms.Panel
    Friend WithEvents lblCalc As System.Windows.Forms.Label
    Friend WithEvents lblCalcFrom As System.Windows.Forms.Label
    Friend WithEvents lblCaclThru As System.Windows.Forms.Label
    Friend WithEvents tboxCalcFrom As System.Windows.Forms.TextBox
    Friend WithEvents tboxCalcThru As System.Windows.Forms.TextBox
    Friend WithEvents PanelAcq As System.Windows.Forms.Panel
    Friend WithEvents tboxAcqThru As System.Windows.Forms.TextBox
    Friend WithEvents lblAcqThru As System.Windows.Forms.Label
    Friend WithEvents lblAcqFrom As System.Windows.Forms.Label
    Friend WithEvents lblAcq As System.Windows.Forms.Label
    Friend WithEvents tboxAcqFrom As System.Windows.Forms.TextBox
    Friend WithEvents tboxReviewThru As System.Windows.Forms.TextBox
    Friend WithEvents lblReview As System.Windows.Forms.Label
    Friend WithEvents tboxReviewFrom As System.Windows.Forms.TextBox
    Friend WithEvents tboxAltBeginThru As System.Windows.Forms.TextBox
    Friend WithEvents lblAltBegin As System.Windows.Forms.Label
    Friend WithEvents tboxAltBeginFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblTakePrior As System.Windows.Forms.Label
    Friend WithEvents tboxTakePriorFrom As System.Windows.Forms.TextBox
    Friend WithEvents tboxReportName As System.Windows.Forms.TextBox
    Friend WithEvents PanelFields As System.Windows.Forms.Panel
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents PanelValues As System.Windows.Forms.Panel
    Friend WithEvents lblValues As System.Windows.Forms.Label
    Friend WithEvents tboxValues As System.Windows.Forms.TextBox
    Friend WithEvents PanelDisposed As System.Windows.Forms.Panel
    Friend WithEvents tboxDisposedThru As System.Windows.Forms.TextBox
    Friend WithEvents tboxDisposedFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblDisposed As System.Windows.Forms.Label
    Friend WithEvents PanelReportName As System.Windows.Forms.Panel
    Friend WithEvents lblReportName As System.Windows.Forms.Label
    Friend WithEvents tboxValuesDisplay As System.Windows.Forms.TextBox
    Friend WithEvents tboxTakePriorThru As System.Windows.Forms.TextBox
    Friend WithEvents lblReportFormat As System.Windows.Forms.Label
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents lblNavigate As System.Windows.Forms.Label
    Friend WithEvents BtnF7 As System.Windows.Forms.Button
    ''' <summary>
    ''' One ToolTip component can hold a separate tip text for every control on the form. Each text
    ''' is set per control rather than on the label itself.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu

End Class
