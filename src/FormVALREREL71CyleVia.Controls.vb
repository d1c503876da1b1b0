Partial Class FormVALREREL71CyleVia

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel

    ''' <summary>
    ''' Reset on each schedule fill and set only when the convertible date is filled in; it decides
    ''' whether the Totals row shows the column 5 total.
    ''' </summary>
    Private bDoingAConvertibleBond As Boolean = False
    Private bIShowedColumnFNarrowWidthMessage As Boolean = False
    ''' <summary>
    ''' Set when a cash-basis report run stops before the final record; in the matching year it adds
    ''' the "through ..." wording to the recap titles.
    ''' </summary>
    Private bIShowedScheduleTerminationMessage As Boolean = False
    ''' <summary>
    ''' These four keep the last row's fields 22 and 23 that parsed; a row that fails to parse
    ''' leaves them as they were.
    ''' </summary>
    Private dAnnualBookValue As Double = 0.0
    Private dAnnualDeferralBalance As Double = 0.0
    Private dprincipal As Double
    Private dQuarterlyBookValue As Double = 0.0
    Private dQuarterlyDeferralBalance As Double = 0.0

    Private Const c02BO_Premium As Integer = 2
    Private Const c03BO_Date As Integer = 3
    Private Const c04Annual_Discount As Integer = 4
    Private Const c05Annual_Premium As Integer = 5
    Private Const c22Income_Accrual As Integer = 22
    Private Const c29BO_Discount As Integer = 29
    Private Const c30InvestorName As Integer = 30
    Private Const c31CostBasis As Integer = 31
    Private Const c36PercentorAnnual As Integer = 36
    Private Const c37ConvertibleDate As Integer = 37
    Private Const c38ConvertibleRate As Integer = 38
    Private Const c43CallDate As Integer = 43
    Private Const c44CallPercent As Integer = 44
    Private Const c45Purchased_Interest As Integer = 45
    Private Const c46NetSale As Integer = 46
    ''' <summary>
    ''' Both names share index 47: samRecord(47) is read as the cash interest total, and saFName(47)
    ''' as the tax-year name.
    ''' </summary>
    Private Const c47CodeForFootnote As Integer = 47
    Private Const c47TaxYear As Integer = 47
    Private Const c66CompoundingCash As Integer = 66
    Private Const c67CodeForTotalAtImport As Integer = 67
    Private dexpense As Double
    Private dincome As Double
    Private dnoterate As Double

    Private bLVwasCopied As Boolean

    Private bIShowedTwice As Boolean
    Private dpayment As Double

End Class
