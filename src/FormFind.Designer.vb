<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFind
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents LabelFind As System.Windows.Forms.Label
    Friend WithEvents CBMatchCase As System.Windows.Forms.CheckBox
    Friend WithEvents BtnPrevious As System.Windows.Forms.Button
    Friend WithEvents BtnNext As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LabelFound As System.Windows.Forms.Label
    Friend WithEvents LabelFound2 As System.Windows.Forms.Label
    Friend WithEvents LabelColumn As System.Windows.Forms.Label
    Friend WithEvents LabelRow As System.Windows.Forms.Label
    Friend WithEvents LabelCounter As System.Windows.Forms.Label
    Public WithEvents ButtonStop As System.Windows.Forms.Button
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormFind))
        Me.BtnPrevious = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.LabelFind = New System.Windows.Forms.Label()
        Me.CBMatchCase = New System.Windows.Forms.CheckBox()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelFound = New System.Windows.Forms.Label()
        Me.LabelFound2 = New System.Windows.Forms.Label()
        Me.LabelColumn = New System.Windows.Forms.Label()
        Me.LabelRow = New System.Windows.Forms.Label()
        Me.LabelCounter = New System.Windows.Forms.Label()
        Me.ButtonStop = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnPrevious
        '
        Me.BtnPrevious.Location = New System.Drawing.Point(100, 50)
        Me.BtnPrevious.Name = "BtnPrevious"
        Me.BtnPrevious.Size = New System.Drawing.Size(84, 28)
        Me.BtnPrevious.TabIndex = 1
        Me.BtnPrevious.Text = "&Previous"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(36, 4)
        Me.TextBox1.MaxLength = 100
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(296, 20)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "may"
        '
        'LabelFind
        '
        Me.LabelFind.Location = New System.Drawing.Point(2, 6)
        Me.LabelFind.Name = "LabelFind"
        Me.LabelFind.Size = New System.Drawing.Size(34, 16)
        Me.LabelFind.TabIndex = 3
        Me.LabelFind.Tag = "SKIP"
        Me.LabelFind.Text = "Find:"
        '
        'CBMatchCase
        '
        Me.CBMatchCase.Checked = True
        Me.CBMatchCase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBMatchCase.Location = New System.Drawing.Point(4, 28)
        Me.CBMatchCase.Name = "CBMatchCase"
        Me.CBMatchCase.Size = New System.Drawing.Size(264, 20)
        Me.CBMatchCase.TabIndex = 4
        Me.CBMatchCase.TabStop = False
        Me.CBMatchCase.Text = "Match &partial cell  if checked, otherwise full cell"
        '
        'BtnNext
        '
        Me.BtnNext.Location = New System.Drawing.Point(190, 50)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(78, 28)
        Me.BtnNext.TabIndex = 2
        Me.BtnNext.Text = "&Next"
        '
        'BtnClose
        '
        Me.BtnClose.Location = New System.Drawing.Point(274, 50)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(64, 28)
        Me.BtnClose.TabIndex = 5
        Me.BtnClose.Text = "&Close"
        '
        'LabelFound
        '
        Me.LabelFound.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFound.Location = New System.Drawing.Point(58, 82)
        Me.LabelFound.Name = "LabelFound"
        Me.LabelFound.Size = New System.Drawing.Size(280, 18)
        Me.LabelFound.TabIndex = 6
        Me.LabelFound.Tag = "SKIP"
        Me.LabelFound.Text = "Found"
        Me.LabelFound.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelFound.UseMnemonic = False
        '
        'LabelFound2
        '
        Me.LabelFound2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFound2.Location = New System.Drawing.Point(58, 104)
        Me.LabelFound2.Name = "LabelFound2"
        Me.LabelFound2.Size = New System.Drawing.Size(280, 18)
        Me.LabelFound2.TabIndex = 7
        Me.LabelFound2.Tag = "SKIP"
        Me.LabelFound2.Text = "Found2"
        Me.LabelFound2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelFound2.UseMnemonic = False
        '
        'LabelColumn
        '
        Me.LabelColumn.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelColumn.Location = New System.Drawing.Point(-2, 82)
        Me.LabelColumn.Name = "LabelColumn"
        Me.LabelColumn.Size = New System.Drawing.Size(54, 18)
        Me.LabelColumn.TabIndex = 8
        Me.LabelColumn.Tag = "SKIP"
        Me.LabelColumn.Text = "Column"
        Me.LabelColumn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelColumn.UseMnemonic = False
        '
        'LabelRow
        '
        Me.LabelRow.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRow.Location = New System.Drawing.Point(0, 104)
        Me.LabelRow.Name = "LabelRow"
        Me.LabelRow.Size = New System.Drawing.Size(52, 18)
        Me.LabelRow.TabIndex = 9
        Me.LabelRow.Tag = "SKIP"
        Me.LabelRow.Text = "Row Value"
        Me.LabelRow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelRow.UseMnemonic = False
        '
        'LabelCounter
        '
        Me.LabelCounter.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCounter.Location = New System.Drawing.Point(8, 56)
        Me.LabelCounter.Name = "LabelCounter"
        Me.LabelCounter.Size = New System.Drawing.Size(72, 18)
        Me.LabelCounter.TabIndex = 10
        Me.LabelCounter.Tag = "SKIP"
        Me.LabelCounter.Text = "Row"
        Me.LabelCounter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelCounter.UseMnemonic = False
        '
        'ButtonStop
        '
        Me.ButtonStop.Location = New System.Drawing.Point(274, 28)
        Me.ButtonStop.Name = "ButtonStop"
        Me.ButtonStop.Size = New System.Drawing.Size(64, 20)
        Me.ButtonStop.TabIndex = 11
        Me.ButtonStop.TabStop = False
        Me.ButtonStop.Text = "&Stop"
        Me.ButtonStop.Visible = False
        '
        'FormFind
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(356, 130)
        Me.Controls.Add(Me.ButtonStop)
        Me.Controls.Add(Me.LabelCounter)
        Me.Controls.Add(Me.LabelRow)
        Me.Controls.Add(Me.LabelColumn)
        Me.Controls.Add(Me.BtnPrevious)
        Me.Controls.Add(Me.LabelFound2)
        Me.Controls.Add(Me.LabelFound)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.CBMatchCase)
        Me.Controls.Add(Me.LabelFind)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormFind"
        Me.ShowInTaskbar = False
        Me.Text = "Find"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
