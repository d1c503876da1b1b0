Option Strict Off
Option Explicit On

' Designer part of FormVALREREL15: the controls its code and its InitializeComponent use, and the form's
' own fields.
Partial Public Class FormVALREREL15

    ''' <summary>
    ''' alKeepJV1 holds each journal amount as "#0.00" text, and alkeepJV2 holds the packed entry
    ''' added in the same step, so both lists grow together.
    ''' </summary>
    Dim alKeepJV1 As ArrayList
    Dim alkeepJV2 As ArrayList
    Dim alSTarray As ArrayList
    Dim bBlankRowsWerePasted As Boolean
    Dim bFirstRowPastedOkay As Boolean
    Dim iActualImportedRecords As Integer
    Dim iAmImportErrorCount As Integer
    ''' <summary>
    ''' Number of header cells beyond the fourth, from 0 to 4; it sets how many code columns and
    ''' graph levels are filled.
    ''' </summary>
    Dim iCodeColumns As Integer
    Dim irecordscount As Integer
    Dim iRecordsWereSwitched As Integer
    Dim sCellTitle As String
    Dim sCodeColumnNames() As String


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LabelF5 = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.LabelF9 = New System.Windows.Forms.Label
        Me.LabelF11 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.DP1 = New System.Windows.Forms.DateTimePicker
        Me.LabelCopyRow = New System.Windows.Forms.Label
        Me.TboxCopyRow = New System.Windows.Forms.TextBox
        Me.LabelMonthsToCalculate = New System.Windows.Forms.Label
        Me.CBFontSize = New System.Windows.Forms.ComboBox
        Me.RTB2 = New System.Windows.Forms.RichTextBox
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'LabelF3
        '
        Me.LabelF3.Location = New System.Drawing.Point(5, 4)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(96, 36)
        Me.LabelF3.Text = "F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelF3.Visible = False
        '
        'LabelF5
        '
        Me.LabelF5.Location = New System.Drawing.Point(105, 4)
        Me.LabelF5.Name = "LabelF5"
        Me.LabelF5.Size = New System.Drawing.Size(96, 36)
        Me.LabelF5.Text = "F5"
        Me.LabelF5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelF5.Visible = False
        '
        'LabelF7
        '
        Me.LabelF7.Location = New System.Drawing.Point(205, 4)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(96, 36)
        Me.LabelF7.Text = "F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelF7.Visible = False
        '
        'LabelF8
        '
        Me.LabelF8.Location = New System.Drawing.Point(305, 4)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(96, 36)
        Me.LabelF8.Text = "F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelF8.Visible = False
        '
        'LabelF9
        '
        Me.LabelF9.Location = New System.Drawing.Point(405, 4)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(96, 36)
        Me.LabelF9.Text = "F9"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelF9.Visible = False
        '
        'LabelF11
        '
        Me.LabelF11.Location = New System.Drawing.Point(505, 4)
        Me.LabelF11.Name = "LabelF11"
        Me.LabelF11.Size = New System.Drawing.Size(96, 36)
        Me.LabelF11.Text = "F11"
        Me.LabelF11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelF11.Visible = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(605, 4)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 36)
        Me.Label7.Text = ""
        Me.Label7.Visible = False
        '
        'DP1
        '
        Me.DP1.Location = New System.Drawing.Point(5, 44)
        Me.DP1.Name = "DP1"
        Me.DP1.Size = New System.Drawing.Size(200, 20)
        '
        'LabelCopyRow
        '
        Me.LabelCopyRow.Location = New System.Drawing.Point(210, 46)
        Me.LabelCopyRow.Name = "LabelCopyRow"
        Me.LabelCopyRow.Size = New System.Drawing.Size(96, 18)
        Me.LabelCopyRow.Text = "Copied from row"
        Me.LabelCopyRow.Visible = False
        '
        'TboxCopyRow
        '
        Me.TboxCopyRow.MaxLength = 15
        Me.TboxCopyRow.Location = New System.Drawing.Point(308, 45)
        Me.TboxCopyRow.Name = "TboxCopyRow"
        Me.TboxCopyRow.Size = New System.Drawing.Size(28, 20)
        Me.TboxCopyRow.Text = "1"
        Me.TboxCopyRow.Visible = False
        '
        'LabelMonthsToCalculate
        '
        Me.LabelMonthsToCalculate.Location = New System.Drawing.Point(340, 46)
        Me.LabelMonthsToCalculate.Name = "LabelMonthsToCalculate"
        Me.LabelMonthsToCalculate.Size = New System.Drawing.Size(140, 18)
        Me.LabelMonthsToCalculate.Text = "Months to Calculate"
        Me.LabelMonthsToCalculate.Visible = False
        '
        'CBFontSize
        '
        Me.CBFontSize.MaxDropDownItems = 50
        Me.CBFontSize.Location = New System.Drawing.Point(484, 44)
        Me.CBFontSize.Name = "CBFontSize"
        Me.CBFontSize.Size = New System.Drawing.Size(44, 21)
        Me.CBFontSize.Text = "1"
        Me.CBFontSize.Visible = False
        '
        'RTB2
        '
        Me.RTB2.BackColor = System.Drawing.Color.White
        Me.RTB2.ReadOnly = True
        Me.RTB2.TabStop = False
        Me.RTB2.Location = New System.Drawing.Point(5, 66)
        Me.RTB2.Name = "RTB2"
        Me.RTB2.Size = New System.Drawing.Size(472, 226)
        Me.RTB2.Text = ""
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.ReadOnly = True
        Me.RTB1.TabStop = False
        Me.RTB1.Location = New System.Drawing.Point(480, 66)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.Size = New System.Drawing.Size(304, 226)
        Me.RTB1.Text = ""
        '
        'ListView1
        '
        Me.ListView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.Location = New System.Drawing.Point(0, 296)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(784, 224)
        '
        'FormVALREREL15
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 520)
        Me.Controls.Add(Me.LabelF3)
        Me.Controls.Add(Me.LabelF5)
        Me.Controls.Add(Me.LabelF7)
        Me.Controls.Add(Me.LabelF8)
        Me.Controls.Add(Me.LabelF9)
        Me.Controls.Add(Me.LabelF11)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DP1)
        Me.Controls.Add(Me.LabelCopyRow)
        Me.Controls.Add(Me.TboxCopyRow)
        Me.Controls.Add(Me.LabelMonthsToCalculate)
        Me.Controls.Add(Me.CBFontSize)
        Me.Controls.Add(Me.RTB2)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.ListView1)
        Me.Name = "FormVALREREL15"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Dim bLVwasCopied As Boolean
    Dim bTheFileWasImported As Boolean


End Class
