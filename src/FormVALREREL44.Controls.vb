Option Strict Off
Option Explicit On

' Designer part of FormVALREREL44: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL44

    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel

    Dim bOurExcelFileExists As Boolean
    Dim iKeepMyFormHeight As Integer
    Dim sExcelFileName As String
    Dim sExpense As String
    Dim sIncome As String
    Dim sRTBLinks() As String

    Const DDQuote As String = """"

End Class
