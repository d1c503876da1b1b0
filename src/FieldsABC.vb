' Holds the per-instance state of a partial form class derived from MasterForm: unit amounts and
' error flags, undo values for pasted and edited fields, function-key menu items, lists of boxes,
' panels and labels, and text selection positions.
Imports System.Data.OleDb
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Public Class FieldsABC
    Inherits MasterForm

    Private sACRNotes As String
    Private MenuFileCopy As MenuItem
    ''' <summary>
    ''' A class-level Dim declares a Private field, as with the other Dim fields here; the unit
    ''' String fields below must be converted before any arithmetic with these Doubles.
    ''' </summary>
    Dim dRemainingRTB7Units As Double
    Dim dBeginningUnits As Double
    Dim bIAlreadyAdjustedThisRecord As Boolean
    Dim bUnitsError As Boolean
    Dim bThereReallyWereFieldErrors As Boolean
    Dim bUnitsWereChanged As Boolean
    Dim bUnitsWereChangedSinceLastTime As Boolean
    Dim sUnitsErrorMessage As String
    Dim sIncomingUnits As String
    Dim sIncomingUnitsTotal As String
    Dim sIncomingUnitsUsed As String
    Dim sincomingUnitsRemain As String
    Dim sOutgoingUnits As String

    ''' <summary>
    ''' With no size given, this array stays Nothing until assigned or ReDim'd, so indexing it
    ''' earlier throws NullReferenceException.
    ''' </summary>
    Dim sAutoPasteRestoreValues() As String
    Dim bAutoPasteUndoIsActive As Boolean

    'declarations for Notes F2 function
    Dim bIsNotesActive As Boolean
    Dim bAskAboutGLAccounts As Boolean
    Dim bXAPPLabelWasUpdated As Boolean

    Dim sThisFieldHelp As String
    Dim sF4Text As String
    Dim sF5Text As String
    Dim bFieldValueChanged As Boolean
    Dim alMoveCursorArray As ArrayList
    Dim MenuF4 As MenuItem
    Dim MenuF6 As MenuItem
    Dim MenuF7 As MenuItem
    Dim MenuF12 As MenuItem
    Dim iJustDidField As Integer
    Dim bRefreshDoc As Boolean
    Dim bAmILoaded As Boolean

    Private iDP1TextBoxNumber As Integer
    Private slbldp1text As String
    Private bdp1WasEntered As Boolean

    ''' <summary>
    ''' ArrayList holds Object, so items read back need a cast; each list is Nothing until
    ''' constructed.
    ''' </summary>
    Private alBoxes As ArrayList
    Private iBoxCount As Integer
    Private alPanels As ArrayList
    Private alLabels As ArrayList
    Private iTracer As Integer
    Private tboxCurrent As TextBox
    Private btnMouse As Button
    Private aRestoreValues() As String
    Private sOldValue As String
    Private iFKey As Integer
    Private aDataTypeList As Integer(,)
    Private bAreFieldsOkay As Boolean
    Private bOkayToEnd As Boolean
    Private bIAmDefault As Boolean

    Private sRetain As String
    Private dNewRecordBalance As Decimal
    Private iBeginSelection As Integer
    Private iEndSelection As Integer
    Private iView As Integer(,)
    Private iW As Integer(,)
    ''' <summary>
    ''' WithEvents allows Handles clauses on this label's events.
    ''' </summary>
    Friend WithEvents LBar1 As System.Windows.Forms.Label
    Private bCalcDateWasBlank As Boolean

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
