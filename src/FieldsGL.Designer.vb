Partial Class FieldsGL
    Inherits MasterForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
    Friend WithEvents LBar2 As System.Windows.Forms.Label
    Friend WithEvents lblBasicInfo As System.Windows.Forms.Label
    Friend WithEvents RTB1 As System.Windows.Forms.RichTextBox
    Friend WithEvents PanelFields As System.Windows.Forms.Panel
    Friend WithEvents LabelTest As System.Windows.Forms.Label
    Friend WithEvents TextBoxTest As System.Windows.Forms.TextBox
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents PanelPost As System.Windows.Forms.Panel
    Friend WithEvents TB1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TB2 As System.Windows.Forms.TextBox
    Friend WithEvents TB3 As System.Windows.Forms.TextBox
    Friend WithEvents TB4 As System.Windows.Forms.TextBox
    Friend WithEvents TB5 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelWrongYear As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FieldsGL))
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF8 = New System.Windows.Forms.Label
        Me.LabelF9 = New System.Windows.Forms.Label
        Me.LabelF7 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LBar4 = New System.Windows.Forms.Label
        Me.LabelF4 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar3 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.lblBasicInfo = New System.Windows.Forms.Label
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.PanelFields = New System.Windows.Forms.Panel
        Me.TextBoxTest = New System.Windows.Forms.TextBox
        Me.LabelTest = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelPost = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.TB5 = New System.Windows.Forms.TextBox
        Me.TB4 = New System.Windows.Forms.TextBox
        Me.TB3 = New System.Windows.Forms.TextBox
        Me.TB2 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TB1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.LabelWrongYear = New System.Windows.Forms.Label
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.PanelFields.SuspendLayout()
        Me.PanelPost.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF8)
        Me.PanelScreens.Controls.Add(Me.LabelF9)
        Me.PanelScreens.Controls.Add(Me.LabelF7)
        Me.PanelScreens.Controls.Add(Me.Label2)
        Me.PanelScreens.Controls.Add(Me.LBar4)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LBar6)
        Me.PanelScreens.Controls.Add(Me.LBar3)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LBar2)
        Me.PanelScreens.Location = New System.Drawing.Point(2, 50)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 26)
        Me.PanelScreens.TabIndex = 94
        '
        'LabelF8
        '
        Me.LabelF8.BackColor = System.Drawing.Color.Transparent
        Me.LabelF8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelF8.Image = CType(resources.GetObject("LabelF8.Image"), System.Drawing.Image)
        Me.LabelF8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF8.Location = New System.Drawing.Point(444, 4)
        Me.LabelF8.Name = "LabelF8"
        Me.LabelF8.Size = New System.Drawing.Size(140, 16)
        Me.LabelF8.TabIndex = 91
        Me.LabelF8.Tag = ""
        Me.LabelF8.Text = "        View History  F8"
        Me.LabelF8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF9
        '
        Me.LabelF9.BackColor = System.Drawing.Color.Transparent
        Me.LabelF9.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF9.ForeColor = System.Drawing.Color.Black
        Me.LabelF9.Image = CType(resources.GetObject("LabelF9.Image"), System.Drawing.Image)
        Me.LabelF9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF9.Location = New System.Drawing.Point(288, 4)
        Me.LabelF9.Name = "LabelF9"
        Me.LabelF9.Size = New System.Drawing.Size(106, 16)
        Me.LabelF9.TabIndex = 90
        Me.LabelF9.Text = "       Print values  F3"
        Me.LabelF9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF7
        '
        Me.LabelF7.BackColor = System.Drawing.Color.Transparent
        Me.LabelF7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelF7.Image = CType(resources.GetObject("LabelF7.Image"), System.Drawing.Image)
        Me.LabelF7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF7.Location = New System.Drawing.Point(144, 4)
        Me.LabelF7.Name = "LabelF7"
        Me.LabelF7.Size = New System.Drawing.Size(106, 16)
        Me.LabelF7.TabIndex = 89
        Me.LabelF7.Tag = ""
        Me.LabelF7.Text = "       Get a value  F7"
        Me.LabelF7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Location = New System.Drawing.Point(416, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(3, 26)
        Me.Label2.TabIndex = 88
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(600, 0)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 26)
        Me.LBar4.TabIndex = 87
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(700, 4)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(84, 16)
        Me.LabelF4.TabIndex = 85
        Me.LabelF4.Text = "      Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(610, 4)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(68, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(690, 0)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 26)
        Me.LBar6.TabIndex = 66
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(266, 0)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 26)
        Me.LBar3.TabIndex = 58
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(2, 4)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(122, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Expand Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(132, 0)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 26)
        Me.LBar2.TabIndex = 55
        '
        'lblBasicInfo
        '
        Me.lblBasicInfo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblBasicInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBasicInfo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblBasicInfo.Location = New System.Drawing.Point(8, 84)
        Me.lblBasicInfo.Name = "lblBasicInfo"
        Me.lblBasicInfo.Size = New System.Drawing.Size(468, 16)
        Me.lblBasicInfo.TabIndex = 95
        Me.lblBasicInfo.Tag = ""
        Me.lblBasicInfo.Text = "Adding ID 123456789012 "
        Me.lblBasicInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RTB1
        '
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.Location = New System.Drawing.Point(484, 80)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(304, 300)
        Me.RTB1.TabIndex = 96
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RTB1"
        '
        'PanelFields
        '
        Me.PanelFields.AutoScroll = True
        Me.PanelFields.AutoScrollMargin = New System.Drawing.Size(1, 10)
        Me.PanelFields.AutoScrollMinSize = New System.Drawing.Size(15, 15)
        Me.PanelFields.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelFields.ContextMenu = Me.ContextMenu1
        Me.PanelFields.Controls.Add(Me.TextBoxTest)
        Me.PanelFields.Controls.Add(Me.LabelTest)
        Me.PanelFields.Location = New System.Drawing.Point(4, 164)
        Me.PanelFields.Name = "PanelFields"
        Me.PanelFields.Size = New System.Drawing.Size(480, 216)
        Me.PanelFields.TabIndex = 97
        '
        'TextBoxTest
        '
        Me.TextBoxTest.ContextMenu = Me.ContextMenu1
        Me.TextBoxTest.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxTest.Location = New System.Drawing.Point(200, 1)
        Me.TextBoxTest.MaxLength = 50
        Me.TextBoxTest.Name = "TextBoxTest"
        Me.TextBoxTest.Size = New System.Drawing.Size(275, 20)
        Me.TextBoxTest.TabIndex = 1
        Me.TextBoxTest.Text = "TextBoxTest"
        '
        'LabelTest
        '
        Me.LabelTest.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTest.Location = New System.Drawing.Point(4, 4)
        Me.LabelTest.Name = "LabelTest"
        Me.LabelTest.Size = New System.Drawing.Size(192, 20)
        Me.LabelTest.TabIndex = 0
        Me.LabelTest.Text = "LabelTest"
        Me.LabelTest.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelPost
        '
        Me.PanelPost.AutoScroll = True
        Me.PanelPost.AutoScrollMargin = New System.Drawing.Size(1, 10)
        Me.PanelPost.AutoScrollMinSize = New System.Drawing.Size(15, 15)
        Me.PanelPost.BackColor = System.Drawing.SystemColors.ControlLight
        Me.PanelPost.ContextMenu = Me.ContextMenu1
        Me.PanelPost.Controls.Add(Me.LabelWrongYear)
        Me.PanelPost.Controls.Add(Me.Label6)
        Me.PanelPost.Controls.Add(Me.Label5)
        Me.PanelPost.Controls.Add(Me.Label4)
        Me.PanelPost.Controls.Add(Me.TB5)
        Me.PanelPost.Controls.Add(Me.TB4)
        Me.PanelPost.Controls.Add(Me.TB3)
        Me.PanelPost.Controls.Add(Me.TB2)
        Me.PanelPost.Controls.Add(Me.Label3)
        Me.PanelPost.Controls.Add(Me.TB1)
        Me.PanelPost.Controls.Add(Me.Label1)
        Me.PanelPost.Location = New System.Drawing.Point(4, 104)
        Me.PanelPost.Name = "PanelPost"
        Me.PanelPost.Size = New System.Drawing.Size(480, 56)
        Me.PanelPost.TabIndex = 98
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(416, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 20)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Offset Acct"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(352, 4)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Check#"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(130, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(78, 20)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Description"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB5
        '
        Me.TB5.ContextMenu = Me.ContextMenu1
        Me.TB5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB5.Location = New System.Drawing.Point(416, 24)
        Me.TB5.MaxLength = 12
        Me.TB5.Name = "TB5"
        Me.TB5.Size = New System.Drawing.Size(60, 20)
        Me.TB5.TabIndex = 6
        Me.TB5.Text = "1000"
        '
        'TB4
        '
        Me.TB4.ContextMenu = Me.ContextMenu1
        Me.TB4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB4.Location = New System.Drawing.Point(352, 24)
        Me.TB4.MaxLength = 20
        Me.TB4.Name = "TB4"
        Me.TB4.Size = New System.Drawing.Size(60, 20)
        Me.TB4.TabIndex = 5
        '
        'TB3
        '
        Me.TB3.ContextMenu = Me.ContextMenu1
        Me.TB3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB3.Location = New System.Drawing.Point(128, 24)
        Me.TB3.MaxLength = 100
        Me.TB3.Name = "TB3"
        Me.TB3.Size = New System.Drawing.Size(220, 20)
        Me.TB3.TabIndex = 4
        Me.TB3.Text = "Description"
        '
        'TB2
        '
        Me.TB2.ContextMenu = Me.ContextMenu1
        Me.TB2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB2.Location = New System.Drawing.Point(64, 24)
        Me.TB2.MaxLength = 16
        Me.TB2.Name = "TB2"
        Me.TB2.Size = New System.Drawing.Size(60, 20)
        Me.TB2.TabIndex = 3
        Me.TB2.Text = "0.00"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(68, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Amount"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB1
        '
        Me.TB1.ContextMenu = Me.ContextMenu1
        Me.TB1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TB1.Location = New System.Drawing.Point(2, 24)
        Me.TB1.MaxLength = 12
        Me.TB1.Name = "TB1"
        Me.TB1.Size = New System.Drawing.Size(60, 20)
        Me.TB1.TabIndex = 1
        Me.TB1.Text = "TB1"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelWrongYear
        '
        Me.LabelWrongYear.BackColor = System.Drawing.Color.Tomato
        Me.LabelWrongYear.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWrongYear.Location = New System.Drawing.Point(230, 4)
        Me.LabelWrongYear.Name = "LabelWrongYear"
        Me.LabelWrongYear.Size = New System.Drawing.Size(78, 20)
        Me.LabelWrongYear.TabIndex = 10
        Me.LabelWrongYear.Tag = "SKIP"
        Me.LabelWrongYear.Text = "Not This Year!"
        Me.LabelWrongYear.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelWrongYear.Visible = False
        '
        'FieldsGL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 531)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.PanelPost)
        Me.Controls.Add(Me.PanelFields)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.lblBasicInfo)
        Me.Controls.Add(Me.PanelScreens)
        Me.Name = "FieldsGL"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Tag = "Sys"
        Me.Text = "SetUp Edit records"
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.lblBasicInfo, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.PanelFields, 0)
        Me.Controls.SetChildIndex(Me.PanelPost, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.PanelFields.ResumeLayout(False)
        Me.PanelFields.PerformLayout()
        Me.PanelPost.ResumeLayout(False)
        Me.PanelPost.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
