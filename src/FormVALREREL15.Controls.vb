Option Strict Off
Option Explicit On

' Designer part of FormVALREREL15: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL15

    Dim alKeepJV1 As ArrayList
    Dim alkeepJV2 As ArrayList
    Dim alSTarray As ArrayList
    Dim bBlankRowsWerePasted As Boolean
    Dim bFirstRowPastedOkay As Boolean
    Dim iActualImportedRecords As Integer
    Dim iAmImportErrorCount As Integer
    Dim iCodeColumns As Integer
    Dim irecordscount As Integer
    Dim iRecordsWereSwitched As Integer
    Dim sCellTitle As String
    Dim sCodeColumnNames() As String

End Class
