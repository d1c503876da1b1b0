Option Strict Off
Option Explicit On

' Designer part of FormVALREREL17: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL17

    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Rebuilt at the start of each list fill and emptied at its end, so positions in alDebit and
    ''' alCredit are valid only during that call.
    ''' </summary>
    Dim alCredit As ArrayList
    Dim alDebit As ArrayList
    ''' <summary>
    ''' Each fill resets this to False. BLANK and subtotal rows set it True and NOCALC or SKIP rows
    ''' set it False, while detail rows leave it alone, so it reflects the last such row.
    ''' </summary>
    Dim bBlankRowsWerePasted As Boolean
    Dim bCheatTheTaxMan As Boolean
    Dim bDisplayDateForFutureSKIPS As Boolean
    ''' <summary>
    ''' Every fill overwrites this from bAlwaysDoTotalsOnly, so a value set elsewhere does not carry
    ''' into the next fill.
    ''' </summary>
    Dim bDoTotalsOnly As Boolean
    Dim bExcludeF1enlarge As Boolean
    Dim bLTDeferralRecognitionEqualsThisMonths As Boolean
    Dim bOurExcelFileExists As Boolean
    Dim bRecognizeLTPercentageAsPercentage As Boolean
    Dim dCancellationPriorAmountLT As Double
    Dim dCancellationPriorAmountSD As Double
    Dim dNewDeferrals As Double
    ''' <summary>
    ''' Each fill zeroes this and counts ERROR rows in it. It is zeroed again once the error summary
    ''' is written, so a nonzero value afterwards means the 99-row limit was passed or the run was
    ''' canceled.
    ''' </summary>
    Dim iAmImportErrorCount As Integer
    Dim iBeginDateAdjustment As Integer
    Dim iKeepMyFormHeight As Integer
    Dim iLongTermMonths As Integer
    Dim iOriginalFiscalYear As Integer
    Dim iOriginalLTDefinition As Integer
    Dim sExcelFileName As String
    Dim sJVChoice As String
    ''' <summary>
    ''' Built once when the form is created, so it uses the company number current at that moment.
    ''' </summary>
    Dim sJVFileName As String = "JVFileChoices17-" & ModCustomer.imCompanyNumber & ".txt"
    ''' <summary>
    ''' Keys the LD recap entries and is the counter account for roll, transfer and cancellation
    ''' postings.
    ''' </summary>
    Dim sLDAccount As String
    Dim sLDName As String
    Dim sParametersChanged As String
    ''' <summary>
    ''' Rebuilt from empty on each fill and then written to RTB2.
    ''' </summary>
    Dim sRTB2 As String
    Dim sSingleWorksheetName As String
    Dim sTCAccount As String
    Dim sTCName As String
    Dim sTDAccount As String
    Dim sTDName As String
    Dim sWashAccountNumber As String

    ' Key codes compared with smKeyDown in FormJournalPaste_KeyDown.
    Const vbKeyEscape As Integer = Keys.Escape
    Const vbKeyF1 As Integer = Keys.F1
    Const vbKeyF2 As Integer = Keys.F2
    Const vbKeyF3 As Integer = Keys.F3
    Const vbKeyC As Integer = Keys.C
    Const vbKeyF4 As Integer = Keys.F4
    Const vbKeyF5 As Integer = Keys.F5
    Const vbKeyF6 As Integer = Keys.F6
    Const vbKeyV As Integer = Keys.V
    Const vbKeyF7 As Integer = Keys.F7
    Const vbKeyF8 As Integer = Keys.F8
    Const vbKeyF9 As Integer = Keys.F9
    Const vbKeyF11 As Integer = Keys.F11

End Class
