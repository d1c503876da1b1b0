Partial Class FormVALREREL59

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label

    Private alchangesArrayData As ArrayList
    Private alChangesArrayKey As ArrayList
    Private alDPchanges As ArrayList
    Private dprincipal As Double
    Private sExcelReportFileNameOpened As String
    Private sFinalMatDate As String
    Private sMatDateBox As String
    Private sNoteRateBox As String
    Private sOutRow1() As String
    Private sPrincipalBox As String
    Private sPurchaseDateBox As String
    Private sPurchasePricebox As String
    Private sStartDate As String
    Private sStartDateShort As String

End Class
