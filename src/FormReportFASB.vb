' Holds only private state for this partial form class derived from MasterForm: untyped ArrayList
' collections, two string arrays, two TextBox references, a MenuItem, a report format string, a
' line string, an Integer subtotal and a components container, none initialized here, so each
' starts as Nothing (the Integer as zero) until other members of the class assign it.
Partial Public Class FormReportFASB

    Inherits MasterForm

#Region " Windows Form Designer generated code "

    Private alABQImportFileNames As ArrayList
    Private JVMenu As System.Windows.Forms.MenuItem
    Private sMatrixHeadings() As String



    Private alMoveCursorArray As ArrayList

    Private salFields As ArrayList
    Private balBoxes As ArrayList
    Private alWork As ArrayList
    Private sList As ArrayList
    Private aTestArray As ArrayList
    Private alIDs As ArrayList
    Private alHistoryFiles As ArrayList

    Private bStartBox As TextBox
    Private bTempHelpBox As TextBox









    Dim alFutureExportRecords As ArrayList
    Dim smFutureDates() As String
    Private alFutureKeys As ArrayList
    Private alFAmount As ArrayList
    Private alFThisPeriod As ArrayList
    Private alFAccum As ArrayList
    Private alFBalance As ArrayList
    Private alFSalvage As ArrayList
    Private alFEndedTerm As ArrayList

    Dim alReportExport As ArrayList
    Private sReportFormat As String
    Private iSubTotal As Integer
    Private sLine As String
    Dim salLines As ArrayList


    Private components As System.ComponentModel.IContainer

#End Region

End Class
