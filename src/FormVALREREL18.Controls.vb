Option Strict Off
Option Explicit On

' Designer part of FormVALREREL18: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL18

    Dim alCredit As ArrayList
    Dim alDebit As ArrayList
    Dim alKeepJV1 As ArrayList
    Dim alkeepJV2 As ArrayList
    Dim alSTarray As ArrayList
    Dim bBlankRowsWerePasted As Boolean
    Dim bDoTotalsOnly As Boolean
    Dim bFirstRowPastedOkay As Boolean
    Dim bThisWasAHeaderRow As Boolean
    Dim iActualImportedRecords As Integer
    Dim iAmImportErrorCount As Integer
    Dim iCodeColumns As Integer
    Dim iCountOfMethod6RecordsFinalizedBySystem As Integer
    Dim irecordscount As Integer
    Dim iRecordsWereSwitched As Integer
    Dim sCellTitle As String
    Dim sCodeColumnNames() As String
    Dim sdesc0 As String
    Dim sdesc1 As String
    Dim soldWorksheetName As String
    Dim sRTB2 As String
    Dim sSingleWorksheetName As String
    Dim sWorksheetName As String
    Dim sWorksheetRow As String

End Class
