' Declares the state of a Windows Forms form derived from MasterForm: designer-managed controls
' plus a large set of private fields holding flags, counters, lists, menu items and numeric and
' caption defaults. The controls include rich text boxes, a list view with column headers, paired
' input and calculated text boxes with buttons, radio buttons, date pickers, context menus and
' labels. Construction runs the base constructor, then the field initializers, then
' InitializeComponent, which creates the controls. Dispose frees the designer's container before
' handing off to the base class. With Option Strict Off, late binding and implicit narrowing
' conversions are allowed throughout the class.
Option Strict Off
Option Explicit On

Imports System.io
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Data.OleDb
Partial Public Class FormVALREREL49
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Every WithEvents control field is Nothing until InitializeComponent runs, so no control may
    ''' be touched earlier in this constructor.
    ''' </summary>
    Public Sub New()
        ' This call must be the first statement; VB runs the field initializers declared below
        ' right after it, so those defaults are in place before InitializeComponent starts.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The Overloads Overrides pair replaces the base Dispose(Boolean), so this runs for both
    ''' explicit disposal and finalization.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from the finalizer, and other managed objects
        ' such as the container must not be touched then.
        If disposing Then
            ' The container may never have been created, so the Nothing check avoids a
            ' NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whatever the flag is, so the form's own resources are still released.
        MyBase.Dispose(disposing)
    End Sub


    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; assigning a new instance to one of
    ''' these fields moves its handlers to that instance.
    ''' </summary>
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label


#End Region

    ''' <summary>
    ''' These start at False and zero, so every new form instance begins with no recorded
    ''' exclusions.
    ''' </summary>
    Private bIToldThemAboutExcludedRecords As Boolean = False
    Private iTotalRecordsExcluded As Integer = 0
    Private iExcludedRecordsCount As Integer = 0
    ''' <summary>
    ''' The brackets around String only escape the keyword; the type is the same as plain String.
    ''' </summary>
    Private sThisYearQC As [String] = ""
    Private sLastYearQC As [String] = ""
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    Friend WithEvents LabelInput As System.Windows.Forms.Label
    Friend WithEvents LabelCalculated As System.Windows.Forms.Label
    Friend WithEvents LabelPrincipal As System.Windows.Forms.Label
    Friend WithEvents LabelRate As System.Windows.Forms.Label
    Friend WithEvents LabelExpense As System.Windows.Forms.Label
    Friend WithEvents LabelPayment As System.Windows.Forms.Label
    Friend WithEvents LabelTerm As System.Windows.Forms.Label
    Friend WithEvents LabelIncome As System.Windows.Forms.Label
    Friend WithEvents TboxPrincipal As System.Windows.Forms.TextBox
    Friend WithEvents TboxRate As System.Windows.Forms.TextBox
    Friend WithEvents TboxPayment As System.Windows.Forms.TextBox
    Friend WithEvents TboxTerm As System.Windows.Forms.TextBox
    Friend WithEvents TboxIncome As System.Windows.Forms.TextBox
    Friend WithEvents TboxExpense As System.Windows.Forms.TextBox
    Friend WithEvents TboxPrincipalC As System.Windows.Forms.TextBox
    Friend WithEvents LabelClick As System.Windows.Forms.Label
    Friend WithEvents BtnPrincipal As System.Windows.Forms.Button
    Friend WithEvents BtnRate As System.Windows.Forms.Button
    Friend WithEvents BtnPayment As System.Windows.Forms.Button
    Friend WithEvents BtnTerm As System.Windows.Forms.Button
    Friend WithEvents TboxRateC As System.Windows.Forms.TextBox
    Friend WithEvents TboxPaymentC As System.Windows.Forms.TextBox
    Friend WithEvents TboxTermC As System.Windows.Forms.TextBox
    Friend WithEvents BtnEIR As System.Windows.Forms.Button
    Friend WithEvents TboxEIRC As System.Windows.Forms.TextBox
    Friend WithEvents ColumnHeader0 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents BtnDisplay As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RB7 As System.Windows.Forms.RadioButton
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelCopyRow As System.Windows.Forms.Label
    Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox

    ''' <summary>
    ''' This list has no initializer and stays Nothing until assigned, unlike alIDindex and
    ''' alReDoArray, which are created with the form.
    ''' </summary>
    Private alIDNumbers As System.Collections.ArrayList
    Private bColumnFisIssueCosts As Boolean = False
    ''' <summary>
    ''' A default of 21; it is an ordinary field, so it can be changed at run time.
    ''' </summary>
    Private iMaxImportColumns As Integer = 21
    Private bTheFileWasImported As Boolean = False
    ''' <summary>
    ''' Declared without bounds, the array is Nothing until a ReDim or an assignment gives it
    ''' elements.
    ''' </summary>
    Private Group() As Double
    Private bInterestAmoNETreport As Boolean = False
    Private alIDindex As System.Collections.ArrayList = New System.Collections.ArrayList
    ''' <summary>
    ''' One of the few flags that start True; the others are bIncludeTheJournal, bIncludeDetail,
    ''' bTheyPasted and bErrorOccurred.
    ''' </summary>
    Private bOKtoImportColumnHeaders As Boolean = True
    Private sImportHeader As String = ""
    Private sGroupHeader As String = ""
    Private bDoingRowHeaderReport As Boolean = False
    Private iMatured As Integer = 0
    Private iMaturedEarly As Integer = 0
    Private bDoingIssueCosts As Boolean = False
    Private bIShowedDemoMessage As Boolean = False
    ''' <summary>
    ''' Another list with no initializer; it is Nothing until assigned.
    ''' </summary>
    Private alPass1Interest As System.Collections.ArrayList
    Private bThisIsSecondPass As Boolean = False
    Private iSecondPeriodMonths As Integer = 0
    Private sScheduleTotalLines As String = ""
    Private iAmScheduleTotalLines As Integer = 0
    Private sRTB2 As String = ""
    Private bIncludeTheJournal As Boolean = True
    Private bNewRecordsReport As Boolean = False
    Private bZeroBalanceReport As Boolean = False
    Private bTakeAllThisMonth As Boolean = False
    Private bInterestAccrualReport As Boolean = False
    Private sAccrualJVisFor As String = ""
    Private sExtraReportTitle As String = ""
    Private bParAmortizationReport As Boolean = False
    Private sParAmortizeThruDate As String = ""
    Private sExcelReportFileName As String = ""
    Private sExcelReportFileNameOpened As String = ""
    Private bIncludeDetail As Boolean = True
    Private bUseReportView As Boolean = False
    Private bFirstRowPastedOkay As Boolean = False
    ''' <summary>
    ''' No initializer, so this string is Nothing rather than empty; a VB "=" comparison with ""
    ''' still succeeds, but member calls such as Length would throw.
    ''' </summary>
    Private sExcelFileName As String
    Private bOurExcelFileExists As Boolean = False
    ''' <summary>
    ''' Also left as Nothing, while alReDoArray two lines below is created with the form.
    ''' </summary>
    Private alPastedArray As System.Collections.ArrayList
    Private alReDoArray As System.Collections.ArrayList = New System.Collections.ArrayList
    Private sWasDate As String = ""
    Private bTheyPasted As Boolean = True
    Private sCalcDate As String = ""
    Private bUseYield As Boolean = False
    Private iAmImportErrorCount As Integer = 0
    Private bIamsecondRBchange As Boolean = False
    ''' <summary>
    ''' Each of these menu fields gets its own separate MenuItem instance with the text "Assigned",
    ''' so changing one leaves the others untouched.
    ''' </summary>
    Private mMenuF5 As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private bLVwasCopied As Boolean = False
    ''' <summary>
    ''' This flag starts True, the opposite of most flags here, so it reads True until some code
    ''' clears it.
    ''' </summary>
    Private bErrorOccurred As Boolean = True
    Private bIAmReadingSAMrecords As Boolean = False
    ''' <summary>
    ''' With no initializer, this Integer starts at 0.
    ''' </summary>
    Private iKeepMyFormHeight As Integer
    Private alMoveCursorArray As System.Collections.ArrayList
    ''' <summary>
    ''' This string array is Nothing until it is assigned or ReDim'd.
    ''' </summary>
    Private sRTBLinks() As String
    Private bIAmLoaded As Boolean = False
    Private mMenuNETReport As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuNETReport2 As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuFP As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuF2 As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mmenuF8 As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mmenuF11 As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuF3 As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuRefresh As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuOpenExcel As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    Private mMenuKen As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem("Assigned")
    ''' <summary>
    ''' Every numeric field in this group starts at 0 except dpaymentsperyear (2) and ddaysinyear
    ''' (360); any division by the zero-valued fields before they are set gives Infinity or NaN for
    ''' Double, not an exception.
    ''' </summary>
    Private dprincipal As Double = 0
    Private dnoterate As Double = 0
    Private dterm As Double = 0
    Private dpayment As Double = 0
    Private dEIR As Double = 0
    Private dpaymentsperyear As Double = 2
    Private ddaysinyear As Double = 360
    Private dadjustedprincipal As Double = 0
    Private dincome As Double = 0
    Private dexpense As Double = 0
    Private ddeferral As Double = 0
    Private dEIRoverride As Double = 0
    ''' <summary>
    ''' These strings are initial text values held by the form, one per field, each set when the
    ''' form is created.
    ''' </summary>
    Private sExpense As String = "Premium"
    Private sIncome As String = "Discount"
    Private sPrincipal As String = "Par"
    Private sPurchase As String = "Begin"
    Private sMature As String = "Mature"
    Private sPD As String = "PD"
End Class
