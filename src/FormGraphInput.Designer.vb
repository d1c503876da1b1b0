<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormGraphInput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents PanelInput As System.Windows.Forms.Panel
    Friend WithEvents LabelFields As System.Windows.Forms.Label
    Friend WithEvents ListBoxFields As System.Windows.Forms.ListBox
    Friend WithEvents LabelAmount As System.Windows.Forms.Label
    Friend WithEvents ComboBoxAmount As System.Windows.Forms.ComboBox
    Friend WithEvents LabelColumn As System.Windows.Forms.Label
    Friend WithEvents ComboBoxColumn As System.Windows.Forms.ComboBox
    Friend WithEvents btnGraph As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelInput = New System.Windows.Forms.Panel()
        Me.LabelFields = New System.Windows.Forms.Label()
        Me.ListBoxFields = New System.Windows.Forms.ListBox()
        Me.LabelAmount = New System.Windows.Forms.Label()
        Me.ComboBoxAmount = New System.Windows.Forms.ComboBox()
        Me.LabelColumn = New System.Windows.Forms.Label()
        Me.ComboBoxColumn = New System.Windows.Forms.ComboBox()
        Me.btnGraph = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PanelInput.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelInput
        '
        Me.PanelInput.Controls.Add(Me.LabelFields)
        Me.PanelInput.Controls.Add(Me.ListBoxFields)
        Me.PanelInput.Controls.Add(Me.LabelAmount)
        Me.PanelInput.Controls.Add(Me.ComboBoxAmount)
        Me.PanelInput.Controls.Add(Me.LabelColumn)
        Me.PanelInput.Controls.Add(Me.ComboBoxColumn)
        Me.PanelInput.Controls.Add(Me.btnGraph)
        Me.PanelInput.Controls.Add(Me.btnClose)
        Me.PanelInput.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelInput.Name = "PanelInput"
        Me.PanelInput.Size = New System.Drawing.Size(220, 600)
        Me.PanelInput.TabIndex = 0
        '
        'LabelFields
        '
        Me.LabelFields.Location = New System.Drawing.Point(8, 8)
        Me.LabelFields.Name = "LabelFields"
        Me.LabelFields.Size = New System.Drawing.Size(200, 16)
        Me.LabelFields.Text = "Graph totals by field:"
        '
        'ListBoxFields
        '
        Me.ListBoxFields.Location = New System.Drawing.Point(8, 26)
        Me.ListBoxFields.Name = "ListBoxFields"
        Me.ListBoxFields.Size = New System.Drawing.Size(200, 212)
        Me.ListBoxFields.TabIndex = 1
        '
        'LabelAmount
        '
        Me.LabelAmount.Location = New System.Drawing.Point(8, 246)
        Me.LabelAmount.Name = "LabelAmount"
        Me.LabelAmount.Size = New System.Drawing.Size(200, 16)
        Me.LabelAmount.Text = "Amount field to total:"
        '
        'ComboBoxAmount
        '
        Me.ComboBoxAmount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxAmount.Location = New System.Drawing.Point(8, 264)
        Me.ComboBoxAmount.Name = "ComboBoxAmount"
        Me.ComboBoxAmount.Size = New System.Drawing.Size(200, 21)
        Me.ComboBoxAmount.TabIndex = 2
        '
        'LabelColumn
        '
        Me.LabelColumn.Location = New System.Drawing.Point(8, 296)
        Me.LabelColumn.Name = "LabelColumn"
        Me.LabelColumn.Size = New System.Drawing.Size(200, 16)
        Me.LabelColumn.Text = "Column to graph:"
        '
        'ComboBoxColumn
        '
        Me.ComboBoxColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxColumn.Location = New System.Drawing.Point(8, 314)
        Me.ComboBoxColumn.Name = "ComboBoxColumn"
        Me.ComboBoxColumn.Size = New System.Drawing.Size(200, 21)
        Me.ComboBoxColumn.TabIndex = 3
        '
        'btnGraph
        '
        Me.btnGraph.Location = New System.Drawing.Point(8, 348)
        Me.btnGraph.Name = "btnGraph"
        Me.btnGraph.Size = New System.Drawing.Size(96, 24)
        Me.btnGraph.TabIndex = 4
        Me.btnGraph.Text = "Graph F6"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(112, 348)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(96, 24)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "Close F4"
        '
        'ListView2
        '
        Me.ListView2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListView2.FullRowSelect = True
        Me.ListView2.GridLines = True
        Me.ListView2.HideSelection = False
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(680, 200)
        Me.ListView2.TabIndex = 6
        Me.ListView2.UseCompatibleStateImageBehavior = False
        Me.ListView2.View = System.Windows.Forms.View.Details
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'FormGraphInput
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(900, 600)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.PanelInput)
        Me.KeyPreview = True
        Me.Name = "FormGraphInput"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Graph Input"
        Me.PanelInput.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
