' Declares the controls and per-instance state of a Windows form derived from MasterForm: labels,
' text boxes, buttons, radio buttons, a list view, a rich text box and a date picker, plus flags,
' running totals and loan figures that the rest of the class reads and updates. Field initializers
' run when an instance is constructed, before the constructor calls InitializeComponent, so the
' preset file path, the cross-application flag and the context menu items already exist when the
' controls are built. Dispose releases the designer's component container and then the base form.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System
Imports System.Data.SqlClient
Imports System.Windows.Forms.ListViewItem
Imports System.Collections.Generic

Partial Public Class FormVALREREL71
	Inherits MasterForm

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Declaring the controls WithEvents lets Handles clauses elsewhere in the class bind to them,
	''' and assigning a different control to one of these fields moves those handlers to the new
	''' control.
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
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents ToolTip1 As ToolTip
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
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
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

	''' <summary>
	''' Each flag below starts False except bShowQuarterlyTotals and bErrorOccurred, so a new form
	''' begins with no PDF output, no convertible bond and no totals-only mode.
	''' </summary>
	Private bDoingPDF As Boolean = False
	Private bIShowedColumnFNarrowWidthMessage As Boolean = False
	Private bDoingAConvertibleBond As Boolean = False
	Private bTotalsOnly As Boolean = False
	''' <summary>
	''' The quarterly and annual deferral balances and book values start at zero for each new form
	''' instance and are not shared between instances.
	''' </summary>
	Private dQuarterlyDeferralBalance As Double = 0.0
	Private dQuarterlyBookValue As Double = 0.0
	Private dAnnualDeferralBalance As Double = 0.0
	Private dAnnualBookValue As Double = 0.0
	Private bImportRecordisOID As Boolean = False
	Private bImportRecordisIssueCosts As Boolean = False
	Private bIShowedScheduleTerminationMessage As Boolean = False

	''' <summary>
	''' Annual totals start off and quarterly totals start on, so a new form shows quarterly totals
	''' unless something changes these flags.
	''' </summary>
	Private bShowAnnualTotals As Boolean = False
	Private dConstantRate As Double = 0.0
	Private alBoxes As ArrayList
	Private iCurrentBox As TextBox
	''' <summary>
	''' A fiscal year ending in month 12 matches the calendar year.
	''' </summary>
	Private iEndingFiscalMonth As Integer = 12
	Private bShowQuarterlyTotals As Boolean = True

	''' <summary>
	''' Built once when the form is created, from the module-level values at that moment, so later
	''' changes to them do not move this path. No separator is added, so smVALRERELFilePath must already
	''' end with one. If smUSCchoice were "X" and imCompanyNumber 3, the file name would be
	''' "VALREREL-XMore-3Presets.txt".
	''' </summary>
	Private sQuarterFile As String = smVALRERELFilePath & "VALREREL-" & smUSCchoice & "More-" & imCompanyNumber & "Presets.txt"

	Private bIWasCalledByReports As Boolean = False

	Private bIShowedTwice As Boolean = False
	''' <summary>
	''' Boolean is a value type, so this copies bmUSCcrossapp at construction time, and later
	''' changes to the module-level value do not reach an existing form.
	''' </summary>
	Private bIamAfile As Boolean = bmUSCcrossapp
	Private bIamsecondRBchange As Boolean = False

	''' <summary>
	''' Each form instance creates its own menu items, all with the text "Assigned" until other code
	''' changes them.
	''' </summary>
	Private mMenuF5 As New MenuItem("Assigned")

	Private bLVwasCopied As Boolean = False
	''' <summary>
	''' This flag starts True, unlike the others, so code that reads it before anything clears it
	''' sees the error state.
	''' </summary>
	Private bErrorOccurred As Boolean = True
	Private bIAmReadingSAMrecords As Boolean = False
	Private iKeepMyFormHeight As Integer
	Private alMoveCursorArray As ArrayList
	Private sRTBLinks() As String
	Private bIAmLoaded As Boolean = False
	Private mMenuF2 As New MenuItem("Assigned")
	Private mMenuF3 As New MenuItem("Assigned")

	Private mMenuRefresh As New MenuItem("Assigned")
	Private mmenuF6 As New MenuItem("Assigned")

	''' <summary>
	''' Several fields are declared on each line. All loan figures start at zero except payments per
	''' year, which starts at 2.0.
	''' </summary>
	Private dprincipal As Double = 0.0, dnoterate As Double = 0.0, dterm As Double = 0.0, dpayment As Double = 0.0, dEIR As Double = 0.0, dpaymentsperyear As Double = 2.0
	''' <summary>
	''' Days in the year defaults to 360.0, while income, expense, deferral and adjusted principal
	''' start at zero.
	''' </summary>
	Private ddaysinyear As Double = 360.0, dadjustedprincipal As Double = 0.0, dincome As Double = 0.0, dexpense As Double = 0.0, ddeferral As Double = 0.0
	''' <summary>
	''' dEIRoverride is kept apart from dEIR, and both start at zero.
	''' </summary>
	Private dEIRoverride As Double = 0.0

	''' <summary>
	''' By the time InitializeComponent runs, the field initializers above have already set
	''' sQuarterFile, bIamAfile and the menu items.
	''' </summary>
	Public Sub New()
		InitializeComponent()
	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' components is Nothing until the designer adds a component to it, so the check avoids a
		' NullReferenceException. When disposing is False the call comes from finalization, and
		' other managed objects are left alone.
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		' The base Dispose runs on every path, so the form's own window resources are released
		' even when components is Nothing.
		MyBase.Dispose(disposing)
	End Sub
End Class
