Option Strict Off
Option Explicit On

' Designer part of FormVALREREL78: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL78

    Friend WithEvents BtnDisplay As System.Windows.Forms.Button
    Friend WithEvents BtnEIR As System.Windows.Forms.Button
    Friend WithEvents BtnPayment As System.Windows.Forms.Button
    Friend WithEvents BtnPrincipal As System.Windows.Forms.Button
    Friend WithEvents BtnRate As System.Windows.Forms.Button
    Friend WithEvents BtnTerm As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents RB7 As System.Windows.Forms.RadioButton
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Set when the first pasted row's column 6 header starts with "ACQ". It renames column 2 to
    ''' Cost/Premium and retitles the recap premium line. When discount recognition totals zero, it
    ''' also drops the recap discount line.
    ''' </summary>
    Dim bColumnFisAcquisitionCosts As Boolean
    ''' <summary>
    ''' Set by the same header check when the prefix is "ISS". It is cleared at the start of each
    ''' listing. Alone or with bDoingIssueCosts, it renames column 1 to Cost/Discount and can skip
    ''' the recap premium line.
    ''' </summary>
    Dim bColumnFisIssueCosts As Boolean
    ''' <summary>
    ''' Set when a GAINONSALE header appears in column 8 or later, and iField36GainOnSaleIsActive
    ''' then keeps that column index. Only the first match is kept.
    ''' </summary>
    Dim bField36GainOnSaleIsActive As Boolean
    ''' <summary>
    ''' True once a purchased-interest header has been matched, so ifield45Column holds a real
    ''' index. It decides whether subitem 11 and its totals are filled. It is cleared again when a
    ''' second-pass period crosses into the next calendar year.
    ''' </summary>
    Dim bField45Active As Boolean
    ''' <summary>
    ''' Reset together with iField47CashBasisBondWasSoldinaPriorYear before each listing. When true,
    ''' the summary adds a note giving that count with singular or plural wording.
    ''' </summary>
    Dim bField47CashBasisBondWasSoldinaPriorYear As Boolean
    Dim bOKtoImportColumnHeaders As Boolean
    Dim bOurExcelFileExists As Boolean
    ''' <summary>
    ''' Reset to False at the start of each listing.
    ''' </summary>
    Dim bUseYield As Boolean
    Dim dadjustedprincipal As Double
    Dim ddaysinyear As Double
    Dim ddeferral As Double
    Dim dEIR As Double
    Dim dEIRoverride As Double
    Dim dexpense As Double
    ''' <summary>
    ''' Each listed row adds its field 24 here, split by bond kind. The recap then reloads the two
    ''' fields from the bucket totals dTotals(1, 2) and dTotals(2, 2). With RBPremiumIsMinus
    ''' checked, the portfolio row shows discounts minus premiums.
    ''' </summary>
    Dim dGroupRecognitionDiscounts As Double
    Dim dGroupRecognitionPremiums As Double
    Dim dincome As Double
    ''' <summary>
    ''' Shown as subitem 6 of each bond row, so it flows into total position 6 and the coupon
    ''' interest recap line.
    ''' </summary>
    Dim dMyCouponInterest As Double
    Dim dNoteRate As Double
    Dim dpayment As Double
    Dim dpaymentsperyear As Double
    Dim dprincipal As Double
    Dim dterm As Double
    ''' <summary>
    ''' Snapshotted before each row check, and a rise marks the rejected row as an error. Above 99
    ''' the import stops. Once reported in the summary, the count is zeroed.
    ''' </summary>
    Dim iAmImportErrorCount As Integer
    ''' <summary>
    ''' Zeroed at the start of each listing.
    ''' </summary>
    Dim ibShortCountOkayToImport As Integer
    ''' <summary>
    ''' Counts bonds left out of the listing because, with RB9 checked, their field 3 month falls
    ''' after the thru date.
    ''' </summary>
    Dim iExcludedRecordsCount As Integer
    Dim iField36GainOnSaleIsActive As Integer
    ''' <summary>
    ''' Zero means no matching header. Otherwise it is the header's index in the pasted row, which
    ''' is 7 or higher because the scan starts there.
    ''' </summary>
    Dim ifield45Column As Integer
    Dim ifield46Column As Integer
    Dim iField47CashBasisBondWasSoldinaPriorYear As Integer
    Dim ifield47Column As Integer
    Dim iKeepMyFormHeight As Integer
    Dim sExcelFileName As String
    Dim sExpense As String
    Dim sIncome As String
    ''' <summary>
    ''' Summary text built during the listing: imported and error counts, files and sheets, recap
    ''' and warnings. It is handed to RTB2 at the end, and cmRed and cmBold markers inside it carry
    ''' the styling.
    ''' </summary>
    Dim sRTB2 As String
    Dim sRTBLinks() As String
    ''' <summary>
    ''' Holds the sheet part of the last file-and-sheet entry that split cleanly. It stays empty
    ''' when none does.
    ''' </summary>
    Dim sSingleWorksheetName As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String

    ' Positions in samRecord of the bond record fields this screen moves between while building the
    ' journal voucher (same positions the sibling straight-line screens use by number), and the
    ' posting-file column of samCompanies.
    Friend Enum ifld
        ''' <summary>
        ''' Each value is an index into samRecord, so the numbers must match the record layout.
        ''' Missing values such as 7 and 16 are positions this screen does not name.
        ''' </summary>
        AmoDateXCEL = 1
        AmoentryDate = 2
        CostCenter = 3
        CrLine = 4
        OldAccum = 5
        IntType = 6
        Summary = 8
        CompLine = 9
        CostCenterComp = 10
        DrSummary = 11
        DrObject = 12
        DrLine = 13
        OrigMeth = 14
        AmoOrigNam = 15
        OldCarryVal = 17
        ''' <summary>
        ''' Has the same value 17 as OldCarryVal. As the samCompanies column it indexes a different
        ''' array.
        ''' </summary>
        SSU_JVFile = 17
        BonusCost = 18
        CapCosts = 19
        StdCost = 20
        OrigEndDt = 22
        CurrentDollar = 24
        FairAmort = 27
        BooksCrPd = 28
        DivXCEL = 29
        ProcFee = 30
        NextAmoDt = 31
        BookValue = 33
        AnnualRate = 36
        OldAmount = 40
        ConvReq = 42
        BondsOn = 43
    End Enum

End Class
