Partial Class FormVALRERELMenu
    Inherits MasterForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LBar4 As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LabelEsc As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LBar6 As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LabelF1 As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles
#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LBar2 As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVALRERELMenu))
        Me.PanelScreens = New System.Windows.Forms.Panel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelF4 = New System.Windows.Forms.Label()
        Me.LabelF1 = New System.Windows.Forms.Label()
        Me.LBar6 = New System.Windows.Forms.Label()
        Me.LBar2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelExplain = New System.Windows.Forms.Label()
        Me.LBar4 = New System.Windows.Forms.Label()
        Me.LabelEsc = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LblDemo = New System.Windows.Forms.Label()
        Me.LabelOmnibus = New System.Windows.Forms.Label()
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LinkLabel2)
        Me.PanelScreens.Controls.Add(Me.LinkLabel1)
        Me.PanelScreens.Controls.Add(Me.Label2)
        Me.PanelScreens.Controls.Add(Me.Label1)
        Me.PanelScreens.Controls.Add(Me.LabelF4)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 324)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 60)
        Me.PanelScreens.TabIndex = 106
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Location = New System.Drawing.Point(656, 36)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(110, 23)
        Me.LinkLabel2.TabIndex = 94
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "email a question"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(10, 30)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(112, 20)
        Me.LinkLabel1.TabIndex = 93
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Prices, how to order"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Navy
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Location = New System.Drawing.Point(136, 29)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(500, 18)
        Me.Label2.TabIndex = 91
        Me.Label2.Tag = "SKIP"
        Me.Label2.Text = "Sample Ledger Works, LLC"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label1.Location = New System.Drawing.Point(136, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(500, 18)
        Me.Label1.TabIndex = 90
        Me.Label1.Tag = "SKIP"
        Me.Label1.Text = "Accounting Amortization Software by"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelF4
        '
        Me.LabelF4.BackColor = System.Drawing.Color.Transparent
        Me.LabelF4.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF4.ForeColor = System.Drawing.Color.Black
        Me.LabelF4.Image = CType(resources.GetObject("LabelF4.Image"), System.Drawing.Image)
        Me.LabelF4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF4.Location = New System.Drawing.Point(650, 12)
        Me.LabelF4.Name = "LabelF4"
        Me.LabelF4.Size = New System.Drawing.Size(136, 16)
        Me.LabelF4.TabIndex = 85
        Me.LabelF4.Text = "       Finished  F4"
        Me.LabelF4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(10, 12)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(110, 16)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       Help  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(580, 412)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 59)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(196, 432)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 59)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Navy
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label3.Location = New System.Drawing.Point(136, 396)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(336, 16)
        Me.Label3.TabIndex = 92
        Me.Label3.Tag = "SKIP"
        Me.Label3.Text = "View results  -  Print results  -  Copy results to Excel"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label3.Visible = False
        '
        'LabelExplain
        '
        Me.LabelExplain.BackColor = System.Drawing.Color.Transparent
        Me.LabelExplain.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelExplain.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExplain.ForeColor = System.Drawing.Color.Black
        Me.LabelExplain.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelExplain.Location = New System.Drawing.Point(44, 404)
        Me.LabelExplain.Name = "LabelExplain"
        Me.LabelExplain.Size = New System.Drawing.Size(96, 28)
        Me.LabelExplain.TabIndex = 89
        Me.LabelExplain.Text = "FASB 91 methods also calculate a rate"
        Me.LabelExplain.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelExplain.Visible = False
        '
        'LBar4
        '
        Me.LBar4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar4.Location = New System.Drawing.Point(428, 452)
        Me.LBar4.Name = "LBar4"
        Me.LBar4.Size = New System.Drawing.Size(3, 37)
        Me.LBar4.TabIndex = 87
        Me.LBar4.Visible = False
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(548, 476)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(68, 16)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Visible = False
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(20, 240)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(760, 72)
        Me.ListView1.TabIndex = 107
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Function"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Method"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Double click a row to open the screen."
        Me.ColumnHeader3.Width = 610
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = " No."
        Me.ColumnHeader4.Width = 40
        '
        'LblDemo
        '
        Me.LblDemo.BackColor = System.Drawing.Color.White
        Me.LblDemo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDemo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblDemo.Location = New System.Drawing.Point(304, 120)
        Me.LblDemo.Name = "LblDemo"
        Me.LblDemo.Size = New System.Drawing.Size(160, 23)
        Me.LblDemo.TabIndex = 108
        Me.LblDemo.Tag = ""
        Me.LblDemo.Text = "LblDemo = Demo message"
        Me.LblDemo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblDemo.Visible = False
        '
        'LabelOmnibus
        '
        Me.LabelOmnibus.BackColor = System.Drawing.SystemColors.Info
        Me.LabelOmnibus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelOmnibus.Location = New System.Drawing.Point(492, 68)
        Me.LabelOmnibus.Name = "LabelOmnibus"
        Me.LabelOmnibus.Size = New System.Drawing.Size(236, 120)
        Me.LabelOmnibus.TabIndex = 109
        Me.LabelOmnibus.Tag = "SKIP"
        Me.LabelOmnibus.Text = "LabelOmnibus"
        Me.LabelOmnibus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelOmnibus.Visible = False
        '
        'FormVALRERELMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(784, 398)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LabelOmnibus)
        Me.Controls.Add(Me.LblDemo)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.LabelEsc)
        Me.Controls.Add(Me.LBar4)
        Me.Controls.Add(Me.LabelExplain)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar6)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormVALRERELMenu"
        Me.ShowInTaskbar = True
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.LabelExplain, 0)
        Me.Controls.SetChildIndex(Me.LBar4, 0)
        Me.Controls.SetChildIndex(Me.LabelEsc, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.Controls.SetChildIndex(Me.LblDemo, 0)
        Me.Controls.SetChildIndex(Me.LabelOmnibus, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelExplain As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LblDemo As System.Windows.Forms.Label

#Disable Warning IDE1006 ' Naming Styles
    Friend WithEvents LabelOmnibus As System.Windows.Forms.Label
#Enable Warning IDE1006 ' Naming Styles

End Class
