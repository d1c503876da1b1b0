Partial Class FormSpreadImport
    Inherits RENLAVO.MasterForm

    Private bListViewWasDisplayed As Boolean = False
    Private iMaxImportColumns As Integer = 40
    Private sExcelFileName As String = "MyImportFile.xlsx"
    Private sRetainThisFileName As String = ""
    Private sFilesToOpenName As String = "FilesFormSI" & CStr(ModCustomer.imCompanyNumber) & ".txt"
    Private mFilesOpened As System.Windows.Forms.MenuItem
    Private sPreviousOpenedFile As String
    Private bOpenedFileOkay As Boolean = False
    Private bReadImportFile As Boolean = False
    Private sThreadFileName As String = ""
    Private mMenuFileOpen As System.Windows.Forms.MenuItem = New System.Windows.Forms.MenuItem()
    Private alPastedArray As System.Collections.ArrayList
    Private bListViewWasOpened As Boolean = False
    Private alMoveCursorArray As System.Collections.ArrayList
    Private iField14 As Integer = moddata.iaFLen(14)
    Private ifield15 As Integer = moddata.iaFLen(15)
    Private bIAskedAboutClosing As Boolean = False
    Private bcancelclosing As Boolean = False
    Private bClosedOkay As Boolean = False
    Private bWhichRTB As Boolean = True
    Private sDiskFileNameToUse As String = "ImportColumns" & CStr(ModCustomer.imCompanyNumber) & ".txt"
    Private allabelsA As System.Collections.ArrayList
    Private allabelsB As System.Collections.ArrayList
    Private alBoxes As System.Collections.ArrayList
    Private iCurrentBox As System.Windows.Forms.TextBox = TB1
    Friend biaminitializing As Boolean = True
    Private iFile(1, 1) As Integer
    Private iView(1, 1) As Integer
    Private iW(2, 2) As Integer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents Tbox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblA1 As System.Windows.Forms.Label
    Friend WithEvents LblB1 As System.Windows.Forms.Label
    Friend WithEvents lblHeading As System.Windows.Forms.Label
    Friend WithEvents lblA9 As System.Windows.Forms.Label
    Friend WithEvents lblA8 As System.Windows.Forms.Label
    Friend WithEvents lblA7 As System.Windows.Forms.Label
    Friend WithEvents lblA6 As System.Windows.Forms.Label
    Friend WithEvents lblA5 As System.Windows.Forms.Label
    Friend WithEvents lblA4 As System.Windows.Forms.Label
    Friend WithEvents lblA3 As System.Windows.Forms.Label
    Friend WithEvents lblA2 As System.Windows.Forms.Label
    Friend WithEvents lblA13 As System.Windows.Forms.Label
    Friend WithEvents lblA12 As System.Windows.Forms.Label
    Friend WithEvents lblA11 As System.Windows.Forms.Label
    Friend WithEvents lblA10 As System.Windows.Forms.Label
    Friend WithEvents lblA16 As System.Windows.Forms.Label
    Friend WithEvents lblA15 As System.Windows.Forms.Label
    Friend WithEvents lblA14 As System.Windows.Forms.Label
    Friend WithEvents lblA19 As System.Windows.Forms.Label
    Friend WithEvents lblA18 As System.Windows.Forms.Label
    Friend WithEvents lblA17 As System.Windows.Forms.Label
    Friend WithEvents lblA20 As System.Windows.Forms.Label
    Friend WithEvents lblA30 As System.Windows.Forms.Label
    Friend WithEvents TB1 As System.Windows.Forms.TextBox
    Friend WithEvents TB2 As System.Windows.Forms.TextBox
    Friend WithEvents TB3 As System.Windows.Forms.TextBox
    Friend WithEvents TB4 As System.Windows.Forms.TextBox
    Friend WithEvents TB5 As System.Windows.Forms.TextBox
    Friend WithEvents TB6 As System.Windows.Forms.TextBox
    Friend WithEvents TB7 As System.Windows.Forms.TextBox
    Friend WithEvents TB8 As System.Windows.Forms.TextBox
    Friend WithEvents TB9 As System.Windows.Forms.TextBox
    Friend WithEvents TB10 As System.Windows.Forms.TextBox
    Friend WithEvents TB11 As System.Windows.Forms.TextBox
    Friend WithEvents TB12 As System.Windows.Forms.TextBox
    Friend WithEvents TB13 As System.Windows.Forms.TextBox
    Friend WithEvents TB14 As System.Windows.Forms.TextBox
    Friend WithEvents TB15 As System.Windows.Forms.TextBox
    Friend WithEvents TB16 As System.Windows.Forms.TextBox
    Friend WithEvents TB17 As System.Windows.Forms.TextBox
    Friend WithEvents TB18 As System.Windows.Forms.TextBox
    Friend WithEvents TB19 As System.Windows.Forms.TextBox
    Friend WithEvents TB20 As System.Windows.Forms.TextBox
    Friend WithEvents TB30 As System.Windows.Forms.TextBox
    Friend WithEvents LblB2 As System.Windows.Forms.Label
    Friend WithEvents LblB3 As System.Windows.Forms.Label
    Friend WithEvents lblB4 As System.Windows.Forms.Label
    Friend WithEvents lblB5 As System.Windows.Forms.Label
    Friend WithEvents lblB6 As System.Windows.Forms.Label
    Friend WithEvents lblB7 As System.Windows.Forms.Label
    Friend WithEvents lblB8 As System.Windows.Forms.Label
    Friend WithEvents lblB9 As System.Windows.Forms.Label
    Friend WithEvents lblB10 As System.Windows.Forms.Label
    Friend WithEvents lblB11 As System.Windows.Forms.Label
    Friend WithEvents lblB12 As System.Windows.Forms.Label
    Friend WithEvents lblB13 As System.Windows.Forms.Label
    Friend WithEvents lblB14 As System.Windows.Forms.Label
    Friend WithEvents lblB15 As System.Windows.Forms.Label
    Friend WithEvents lblB16 As System.Windows.Forms.Label
    Friend WithEvents lblB17 As System.Windows.Forms.Label
    Friend WithEvents lblB18 As System.Windows.Forms.Label
    Friend WithEvents lblB19 As System.Windows.Forms.Label
    Friend WithEvents lblB20 As System.Windows.Forms.Label
    Friend WithEvents lblB30 As System.Windows.Forms.Label
    Friend WithEvents lblClick1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblClick2 As System.Windows.Forms.Label
    Friend WithEvents PanelReplaceMasterFile As System.Windows.Forms.Panel
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents RBYes As System.Windows.Forms.RadioButton
    Friend WithEvents RBNo As System.Windows.Forms.RadioButton
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents PanelFields As System.Windows.Forms.Panel
    Friend WithEvents LblA21 As System.Windows.Forms.Label
    Friend WithEvents LblA22 As System.Windows.Forms.Label
    Friend WithEvents TB21 As System.Windows.Forms.TextBox
    Friend WithEvents TB22 As System.Windows.Forms.TextBox
    Friend WithEvents LblB21 As System.Windows.Forms.Label
    Friend WithEvents LblB22 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LblANotes As System.Windows.Forms.Label
    Friend WithEvents TBNotes As System.Windows.Forms.TextBox
    Friend WithEvents LblBNotes As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelF6 As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
