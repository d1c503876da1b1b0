<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReportView
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnGraph As System.Windows.Forms.Button
    Friend WithEvents btnPDF As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnExcel As System.Windows.Forms.Button
    Friend WithEvents GroupBoxReportView As System.Windows.Forms.GroupBox
    Friend WithEvents PBarReportView As System.Windows.Forms.ProgressBar

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.RTB1 = New System.Windows.Forms.RichTextBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnGraph = New System.Windows.Forms.Button()
        Me.btnPDF = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnExcel = New System.Windows.Forms.Button()
        Me.GroupBoxReportView = New System.Windows.Forms.GroupBox()
        Me.PBarReportView = New System.Windows.Forms.ProgressBar()
        Me.PanelButtons.SuspendLayout()
        Me.GroupBoxReportView.SuspendLayout()
        Me.SuspendLayout()
        '
        'RTB1
        '
        Me.RTB1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(984, 80)
        Me.RTB1.TabIndex = 0
        Me.RTB1.Text = ""
        '
        'ListView1
        '
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.btnPrint)
        Me.PanelButtons.Controls.Add(Me.btnGraph)
        Me.PanelButtons.Controls.Add(Me.btnPDF)
        Me.PanelButtons.Controls.Add(Me.btnCopy)
        Me.PanelButtons.Controls.Add(Me.btnExcel)
        Me.PanelButtons.Controls.Add(Me.btnClose)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(984, 36)
        Me.PanelButtons.TabIndex = 2
        '
        'btnPrint
        '
        Me.btnPrint.Location = New System.Drawing.Point(8, 6)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(100, 24)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "Print F8"
        '
        'btnGraph
        '
        Me.btnGraph.Location = New System.Drawing.Point(114, 6)
        Me.btnGraph.Name = "btnGraph"
        Me.btnGraph.Size = New System.Drawing.Size(100, 24)
        Me.btnGraph.TabIndex = 1
        Me.btnGraph.Text = "Graph F6"
        '
        'btnPDF
        '
        Me.btnPDF.Location = New System.Drawing.Point(220, 6)
        Me.btnPDF.Name = "btnPDF"
        Me.btnPDF.Size = New System.Drawing.Size(150, 24)
        Me.btnPDF.TabIndex = 2
        Me.btnPDF.Text = "Populate Adobe F7"
        '
        'btnCopy
        '
        Me.btnCopy.Location = New System.Drawing.Point(376, 6)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(100, 24)
        Me.btnCopy.TabIndex = 3
        Me.btnCopy.Text = "Copy F3"
        '
        'btnExcel
        '
        Me.btnExcel.Location = New System.Drawing.Point(482, 6)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(150, 24)
        Me.btnExcel.TabIndex = 4
        Me.btnExcel.Text = "Populate Excel F5"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(638, 6)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 24)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Finished F4"
        '
        'GroupBoxReportView
        '
        Me.GroupBoxReportView.Controls.Add(Me.PBarReportView)
        Me.GroupBoxReportView.Location = New System.Drawing.Point(200, 200)
        Me.GroupBoxReportView.Name = "GroupBoxReportView"
        Me.GroupBoxReportView.Size = New System.Drawing.Size(400, 50)
        Me.GroupBoxReportView.TabIndex = 3
        Me.GroupBoxReportView.TabStop = False
        Me.GroupBoxReportView.Visible = False
        '
        'PBarReportView
        '
        Me.PBarReportView.Location = New System.Drawing.Point(5, 20)
        Me.PBarReportView.Name = "PBarReportView"
        Me.PBarReportView.Size = New System.Drawing.Size(390, 20)
        Me.PBarReportView.TabIndex = 0
        '
        'FormReportView
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(984, 600)
        Me.Controls.Add(Me.GroupBoxReportView)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.PanelButtons)
        Me.Controls.Add(Me.RTB1)
        Me.KeyPreview = True
        Me.Name = "FormReportView"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report View"
        Me.PanelButtons.ResumeLayout(False)
        Me.GroupBoxReportView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
