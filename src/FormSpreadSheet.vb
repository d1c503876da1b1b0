Option Strict Off
Option Explicit On

Partial Public Class FormSpreadSheet
    Inherits RENLAVO.MasterForm
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        'Required by the Windows Form Designer
        components = New System.ComponentModel.Container()
        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.
        'Do not modify it using the code editor.
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSpreadSheet))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblOldMasterCount = New System.Windows.Forms.Label
        Me.lblMasterFileNewCount = New System.Windows.Forms.Label
        Me.tboxTester = New System.Windows.Forms.TextBox
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.RTB1 = New System.Windows.Forms.RichTextBox
        Me.PanelScreens = New System.Windows.Forms.Panel
        Me.LabelF3 = New System.Windows.Forms.Label
        Me.LabelEsc = New System.Windows.Forms.Label
        Me.LabelStep3 = New System.Windows.Forms.Label
        Me.LabelStep1 = New System.Windows.Forms.Label
        Me.LabelF2 = New System.Windows.Forms.Label
        Me.LabelF1 = New System.Windows.Forms.Label
        Me.LabelStep2 = New System.Windows.Forms.Label
        Me.LBar7 = New System.Windows.Forms.Label
        Me.Lbar5 = New System.Windows.Forms.Label
        Me.Lbar8 = New System.Windows.Forms.Label
        Me.LBar6 = New System.Windows.Forms.Label
        Me.LBar3 = New System.Windows.Forms.Label
        Me.LBar2 = New System.Windows.Forms.Label
        Me.LblImportImage = New System.Windows.Forms.Label
        Me.LabelSlide = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.PanelProgressBarContainer.SuspendLayout()
        Me.qBoxGraph.SuspendLayout()
        Me.PanelScreens.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblOldMasterCount
        '
        Me.lblOldMasterCount.BackColor = System.Drawing.Color.Transparent
        Me.lblOldMasterCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOldMasterCount.ForeColor = System.Drawing.Color.Black
        Me.lblOldMasterCount.Location = New System.Drawing.Point(2, 61)
        Me.lblOldMasterCount.Name = "lblOldMasterCount"
        Me.lblOldMasterCount.Size = New System.Drawing.Size(290, 18)
        Me.lblOldMasterCount.TabIndex = 26
        Me.lblOldMasterCount.Tag = ""
        Me.lblOldMasterCount.Text = "Master File before count: 99999"
        '
        'lblMasterFileNewCount
        '
        Me.lblMasterFileNewCount.BackColor = System.Drawing.Color.Transparent
        Me.lblMasterFileNewCount.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMasterFileNewCount.ForeColor = System.Drawing.Color.Black
        Me.lblMasterFileNewCount.Location = New System.Drawing.Point(492, 61)
        Me.lblMasterFileNewCount.Name = "lblMasterFileNewCount"
        Me.lblMasterFileNewCount.Size = New System.Drawing.Size(292, 18)
        Me.lblMasterFileNewCount.TabIndex = 27
        Me.lblMasterFileNewCount.Tag = ""
        Me.lblMasterFileNewCount.Text = "Master File after count: 99999"
        Me.lblMasterFileNewCount.Visible = False
        '
        'tboxTester
        '
        Me.tboxTester.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tboxTester.Location = New System.Drawing.Point(320, 504)
        Me.tboxTester.MaxLength = 9999999
        Me.tboxTester.Multiline = True
        Me.tboxTester.Name = "tboxTester"
        Me.tboxTester.Size = New System.Drawing.Size(72, 20)
        Me.tboxTester.TabIndex = 28
        Me.tboxTester.TabStop = False
        Me.tboxTester.Text = "tboxTester"
        Me.tboxTester.Visible = False
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.AddExtension = False
        Me.SaveFileDialog1.FileName = "doc1"
        Me.SaveFileDialog1.RestoreDirectory = True
        Me.SaveFileDialog1.Title = "Save a backup copy of the Master File"
        '
        'ListView1
        '
        Me.ListView1.BackColor = System.Drawing.Color.White
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11})
        Me.ListView1.ContextMenu = Me.ContextMenu1
        Me.ListView1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListView1.ForeColor = System.Drawing.Color.Black
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(0, 316)
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(790, 119)
        Me.ListView1.TabIndex = 32
        Me.ListView1.TabStop = False
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Row"
        Me.ColumnHeader1.Width = 36
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "ID"
        Me.ColumnHeader2.Width = 46
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Description "
        Me.ColumnHeader3.Width = 205
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Additional Description"
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Begin Date"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 75
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Amount"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 90
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Term"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 40
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "BookValue 01/01/2005"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader8.Width = 130
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "GL to Debit"
        Me.ColumnHeader9.Width = 110
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "GL To Credit"
        Me.ColumnHeader10.Width = 110
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Review"
        Me.ColumnHeader11.Width = 75
        '
        'RTB1
        '
        Me.RTB1.BackColor = System.Drawing.Color.White
        Me.RTB1.ContextMenu = Me.ContextMenu1
        Me.RTB1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RTB1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB1.ForeColor = System.Drawing.Color.Black
        Me.RTB1.Location = New System.Drawing.Point(1, 78)
        Me.RTB1.Name = "RTB1"
        Me.RTB1.ReadOnly = True
        Me.RTB1.Size = New System.Drawing.Size(799, 94)
        Me.RTB1.TabIndex = 33
        Me.RTB1.TabStop = False
        Me.RTB1.Text = "RichTextBox1"
        '
        'PanelScreens
        '
        Me.PanelScreens.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.PanelScreens.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelScreens.Controls.Add(Me.LabelF3)
        Me.PanelScreens.Controls.Add(Me.LabelEsc)
        Me.PanelScreens.Controls.Add(Me.LabelStep3)
        Me.PanelScreens.Controls.Add(Me.LabelStep1)
        Me.PanelScreens.Controls.Add(Me.LabelF2)
        Me.PanelScreens.Controls.Add(Me.LabelF1)
        Me.PanelScreens.Controls.Add(Me.LabelStep2)
        Me.PanelScreens.Location = New System.Drawing.Point(0, 252)
        Me.PanelScreens.Name = "PanelScreens"
        Me.PanelScreens.Size = New System.Drawing.Size(800, 60)
        Me.PanelScreens.TabIndex = 43
        '
        'LabelF3
        '
        Me.LabelF3.BackColor = System.Drawing.Color.Transparent
        Me.LabelF3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF3.ForeColor = System.Drawing.Color.Black
        Me.LabelF3.Image = CType(resources.GetObject("LabelF3.Image"), System.Drawing.Image)
        Me.LabelF3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF3.Location = New System.Drawing.Point(180, 3)
        Me.LabelF3.Name = "LabelF3"
        Me.LabelF3.Size = New System.Drawing.Size(172, 18)
        Me.LabelF3.TabIndex = 87
        Me.LabelF3.Text = "       Open Excel  F3"
        Me.LabelF3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEsc
        '
        Me.LabelEsc.BackColor = System.Drawing.Color.Transparent
        Me.LabelEsc.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelEsc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEsc.ForeColor = System.Drawing.Color.Black
        Me.LabelEsc.Image = CType(resources.GetObject("LabelEsc.Image"), System.Drawing.Image)
        Me.LabelEsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelEsc.Location = New System.Drawing.Point(660, 3)
        Me.LabelEsc.Name = "LabelEsc"
        Me.LabelEsc.Size = New System.Drawing.Size(120, 18)
        Me.LabelEsc.TabIndex = 75
        Me.LabelEsc.Text = "      Escape"
        Me.LabelEsc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStep3
        '
        Me.LabelStep3.BackColor = System.Drawing.Color.Transparent
        Me.LabelStep3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelStep3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStep3.ForeColor = System.Drawing.Color.Black
        Me.LabelStep3.Image = CType(resources.GetObject("LabelStep3.Image"), System.Drawing.Image)
        Me.LabelStep3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelStep3.Location = New System.Drawing.Point(516, 30)
        Me.LabelStep3.Name = "LabelStep3"
        Me.LabelStep3.Size = New System.Drawing.Size(272, 18)
        Me.LabelStep3.TabIndex = 59
        Me.LabelStep3.Text = "       Step 3"
        Me.LabelStep3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelStep3.Visible = False
        '
        'LabelStep1
        '
        Me.LabelStep1.BackColor = System.Drawing.Color.Transparent
        Me.LabelStep1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelStep1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStep1.ForeColor = System.Drawing.Color.Black
        Me.LabelStep1.Image = CType(resources.GetObject("LabelStep1.Image"), System.Drawing.Image)
        Me.LabelStep1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelStep1.Location = New System.Drawing.Point(2, 30)
        Me.LabelStep1.Name = "LabelStep1"
        Me.LabelStep1.Size = New System.Drawing.Size(202, 18)
        Me.LabelStep1.TabIndex = 57
        Me.LabelStep1.Text = "       Step 1"
        Me.LabelStep1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF2
        '
        Me.LabelF2.BackColor = System.Drawing.Color.Transparent
        Me.LabelF2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF2.ForeColor = System.Drawing.Color.Black
        Me.LabelF2.Image = CType(resources.GetObject("LabelF2.Image"), System.Drawing.Image)
        Me.LabelF2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF2.Location = New System.Drawing.Point(376, 3)
        Me.LabelF2.Name = "LabelF2"
        Me.LabelF2.Size = New System.Drawing.Size(216, 18)
        Me.LabelF2.TabIndex = 56
        Me.LabelF2.Text = "       Edit Default record  F2"
        Me.LabelF2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelF1
        '
        Me.LabelF1.BackColor = System.Drawing.Color.Transparent
        Me.LabelF1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelF1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelF1.ForeColor = System.Drawing.Color.Black
        Me.LabelF1.Image = CType(resources.GetObject("LabelF1.Image"), System.Drawing.Image)
        Me.LabelF1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelF1.Location = New System.Drawing.Point(4, 3)
        Me.LabelF1.Name = "LabelF1"
        Me.LabelF1.Size = New System.Drawing.Size(164, 18)
        Me.LabelF1.TabIndex = 3
        Me.LabelF1.Text = "       All  field values  F1"
        Me.LabelF1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelStep2
        '
        Me.LabelStep2.BackColor = System.Drawing.Color.Transparent
        Me.LabelStep2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LabelStep2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStep2.ForeColor = System.Drawing.Color.Black
        Me.LabelStep2.Image = CType(resources.GetObject("LabelStep2.Image"), System.Drawing.Image)
        Me.LabelStep2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelStep2.Location = New System.Drawing.Point(212, 30)
        Me.LabelStep2.Name = "LabelStep2"
        Me.LabelStep2.Size = New System.Drawing.Size(294, 18)
        Me.LabelStep2.TabIndex = 65
        Me.LabelStep2.Text = "       Step 2"
        Me.LabelStep2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelStep2.Visible = False
        '
        'LBar7
        '
        Me.LBar7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar7.Location = New System.Drawing.Point(324, 448)
        Me.LBar7.Name = "LBar7"
        Me.LBar7.Size = New System.Drawing.Size(3, 34)
        Me.LBar7.TabIndex = 86
        Me.LBar7.Visible = False
        '
        'Lbar5
        '
        Me.Lbar5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar5.Location = New System.Drawing.Point(248, 448)
        Me.Lbar5.Name = "Lbar5"
        Me.Lbar5.Size = New System.Drawing.Size(3, 34)
        Me.Lbar5.TabIndex = 85
        Me.Lbar5.Visible = False
        '
        'Lbar8
        '
        Me.Lbar8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbar8.Location = New System.Drawing.Point(36, 484)
        Me.Lbar8.Name = "Lbar8"
        Me.Lbar8.Size = New System.Drawing.Size(80, 2)
        Me.Lbar8.TabIndex = 84
        Me.Lbar8.Visible = False
        '
        'LBar6
        '
        Me.LBar6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar6.Location = New System.Drawing.Point(228, 452)
        Me.LBar6.Name = "LBar6"
        Me.LBar6.Size = New System.Drawing.Size(3, 21)
        Me.LBar6.TabIndex = 66
        Me.LBar6.Visible = False
        '
        'LBar3
        '
        Me.LBar3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar3.Location = New System.Drawing.Point(156, 448)
        Me.LBar3.Name = "LBar3"
        Me.LBar3.Size = New System.Drawing.Size(3, 21)
        Me.LBar3.TabIndex = 58
        Me.LBar3.Visible = False
        '
        'LBar2
        '
        Me.LBar2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LBar2.Location = New System.Drawing.Point(100, 452)
        Me.LBar2.Name = "LBar2"
        Me.LBar2.Size = New System.Drawing.Size(3, 21)
        Me.LBar2.TabIndex = 55
        Me.LBar2.Visible = False
        '
        'LblImportImage
        '
        Me.LblImportImage.BackColor = System.Drawing.Color.Transparent
        Me.LblImportImage.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.LblImportImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblImportImage.ForeColor = System.Drawing.Color.Black
        Me.LblImportImage.Image = CType(resources.GetObject("LblImportImage.Image"), System.Drawing.Image)
        Me.LblImportImage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblImportImage.Location = New System.Drawing.Point(428, 500)
        Me.LblImportImage.Name = "LblImportImage"
        Me.LblImportImage.Size = New System.Drawing.Size(144, 14)
        Me.LblImportImage.TabIndex = 57
        Me.LblImportImage.Text = "       LblImportImage"
        Me.LblImportImage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblImportImage.Visible = False
        '
        'LabelSlide
        '
        Me.LabelSlide.BackColor = System.Drawing.Color.Transparent
        Me.LabelSlide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelSlide.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSlide.ForeColor = System.Drawing.Color.Black
        Me.LabelSlide.Location = New System.Drawing.Point(636, 224)
        Me.LabelSlide.Name = "LabelSlide"
        Me.LabelSlide.Size = New System.Drawing.Size(64, 14)
        Me.LabelSlide.TabIndex = 58
        Me.LabelSlide.Tag = ""
        Me.LabelSlide.Text = "Slide up"
        Me.LabelSlide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.RestoreDirectory = True
        '
        'FormSpreadSheet
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ControlLight
        Me.ClientSize = New System.Drawing.Size(784, 541)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.Add(Me.LabelSlide)
        Me.Controls.Add(Me.LblImportImage)
        Me.Controls.Add(Me.RTB1)
        Me.Controls.Add(Me.PanelScreens)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.tboxTester)
        Me.Controls.Add(Me.lblMasterFileNewCount)
        Me.Controls.Add(Me.lblOldMasterCount)
        Me.Controls.Add(Me.LBar2)
        Me.Controls.Add(Me.LBar3)
        Me.Controls.Add(Me.LBar6)
        Me.Controls.Add(Me.Lbar5)
        Me.Controls.Add(Me.LBar7)
        Me.Controls.Add(Me.Lbar8)
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Name = "FormSpreadSheet"
        Me.Tag = "I01"
        Me.Text = "Spreadsheet Interface"
        Me.Controls.SetChildIndex(Me.Lbar8, 0)
        Me.Controls.SetChildIndex(Me.LBar7, 0)
        Me.Controls.SetChildIndex(Me.Lbar5, 0)
        Me.Controls.SetChildIndex(Me.LBar6, 0)
        Me.Controls.SetChildIndex(Me.LBar3, 0)
        Me.Controls.SetChildIndex(Me.LBar2, 0)
        Me.Controls.SetChildIndex(Me.lblOldMasterCount, 0)
        Me.Controls.SetChildIndex(Me.lblMasterFileNewCount, 0)
        Me.Controls.SetChildIndex(Me.tboxTester, 0)
        Me.Controls.SetChildIndex(Me.ListView1, 0)
        Me.Controls.SetChildIndex(Me.PanelScreens, 0)
        Me.Controls.SetChildIndex(Me.RTB1, 0)
        Me.Controls.SetChildIndex(Me.LblImportImage, 0)
        Me.Controls.SetChildIndex(Me.LabelSlide, 0)
        Me.Controls.SetChildIndex(Me.PanelProgressBarContainer, 0)
        Me.Controls.SetChildIndex(Me.qBoxGraph, 0)
        Me.PanelProgressBarContainer.ResumeLayout(False)
        Me.qBoxGraph.ResumeLayout(False)
        Me.PanelScreens.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    ''' <summary>
    ''' Clears the replace flag before closing, so nothing reads it as true after the error message.
    ''' </summary>
    Private Sub psubBailOut()
        ' Reset the busy display first so the form is not left in its working state while the
        ' message is shown.
        qsubDoing(False, "")
        bmReplaceMasterFileWithImportedRecords = False

        Dim sTemp As String = "An internal problem has occurred." & smFeed
        sTemp &= "In order to protect your records, this program will close." & smFeed & smFeed
        sTemp &= "No changes have or will be made to the Master File." & smFeed
        ' The message lines are joined with smFeed, and the text from qfunPadForBiggerMsgBox(400)
        ' is appended to widen the box.
        moddata.ModForm.qfunMsgBox(sTemp & qfunPadForBiggerMsgBox(400), "Internal error", "K", "K", "2")
        Me.Close()
    End Sub


    ''' <summary>
    ''' Builds a new MainMenu from scratch, then swaps it into MainMenu1 at the end. The File, Edit,
    ''' Window and Help layout depends on bmSSAddNew and on trial mode.
    ''' </summary>
    Private Sub psubMyMainMenu()
        ' This must run first, because the loops below read qFileMenuFiles right after it.
        ModListView.psubmodLVReadMenuFiles(sFilesToOpenName)

        Dim I As Integer
        ' qFileMenuFiles is used from index 1, so slot 0 gets no handler. The handlers are
        ' attached here, before the items are moved into the "Import previous file" submenu below.
        For I = 1 To UBound(qFileMenuFiles)
            AddHandler qFileMenuFiles(I).Click, AddressOf SetFileNameFalse_Click
        Next I

        Dim MN As New MainMenu

        With MN.MenuItems()

            ' The first title reuses the caption of the main form's first menu, so both File menus
            ' read the same.
            .Add(moddata.ModForm.MainMenu1.MenuItems(0).Text)

            ' Count - 1 picks the title just added, so the items below go under it.
            With MN.MenuItems(MN.MenuItems.Count - 1).MenuItems
                .Add("Open E&xcel", AddressOf btnf3_Click)
                .Add("-")
                mMenuFileOpen.Visible = bmSSAddNew
                ' In trial mode neither import item is added, so this menu holds only Open Excel,
                ' a separator and Escape.
                If qfunTrialDemo() = False Then
                    mMenuFileOpen = New MenuItem("&Import a file", AddressOf OpenFile_Click)
                    mMenuFileOpen.Visible = bmSSAddNew
                    .Add(mMenuFileOpen)
                    mFilesOpened = New MenuItem("Import &previous file")
                    ' The same MenuItem objects are moved in here, so they keep the Click handlers
                    ' attached above.
                    For I = 1 To UBound(qFileMenuFiles)
                        mFilesOpened.MenuItems.Add(qFileMenuFiles(I))
                    Next I
                    .Add(mFilesOpened)           'add a sub menu structure
                    ' Slot 1 must exist. If its text is blank there are no previous files, so the
                    ' submenu is disabled.
                    If Trim(qFileMenuFiles(1).Text) = "" Then mFilesOpened.Enabled = False
                    mFilesOpened.Visible = bmSSAddNew
                    If bmSSAddNew = True Then
                        .Add("-")
                    End If
                End If

                .Add("&Escape. Do not change Master File", AddressOf btnEscape_Click)

                ' Both values are taken after the Escape item is added. iFile(0, 0) is the index
                ' of this form's File title, and iFile(0, 1) is the index of its last item.
                iFile(0, 0) = MN.MenuItems.Count - 1         'Get Level of menu title for this form
                iFile(0, 1) = MN.MenuItems(iFile(0, 0)).MenuItems.Count - 1

            End With


            .Add(WBarEdit)

            ' When bmSSAddNew is True the Window menu is left out entirely.
            If bmSSAddNew = False Then
                .Add("&Window")
                ' Enabled copies LabelF2.Visible at build time, so a later change to the label is
                ' not reflected until the menu is rebuilt.
                MN.MenuItems(MN.MenuItems.Count - 1).MenuItems.Add("Edit &Default Record", AddressOf btnf2_Click).Enabled = LabelF2.Visible
            End If

            .Add("&Help")
            With MN.MenuItems(MN.MenuItems.Count - 1).MenuItems
                .Add(WBarHelpFiles)
                .Add("-")
                .Add("&Convert existing records to this system", AddressOf lblClick1_Click)
                If bmSSAddNew = False Then
                    ' The caption uses saFName(4) and saFName(26) as they are at build time.
                    .Add("A&djust " & saFName(4) & ", " & saFName(26) & ", Term", AddressOf lblClick2_Click)
                End If
                .Add("-")
                .Add("&Field listing", AddressOf FieldListing_Click)
                .Add("-")

                .Add(WBarAbout)
            End With

        End With

        ' Clearing first means the merge replaces the form's menu rather than adding to it.
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(MN)
    End Sub

    ''' <summary>
    ''' The file name is relative, so it is looked up in the current directory. For example, company
    ''' 3 reads "ImportColumns3.txt".
    ''' </summary>
    Private Sub psubLoadColumnChoices()
        'this procedure reads in a text file, if it is present,
        'for each company.

        Dim sFileName As String = "ImportColumns" & imCompanyNumber & ".txt"
        ' Index 0 holds a mode code and indexes 1 onward hold column letters. An empty file or any
        ' failure to open or read the file falls back to the defaults below.
        almColumnLetters = New System.Collections.ArrayList
        Dim s As System.IO.StreamReader = Nothing
        Try
            'WE HAVE A FILE ?
            s = System.IO.File.OpenText(sFileName)
            ' Peek returns -1 at end of file, so each remaining line is read, including blank
            ' ones.
            Do While s.Peek <> -1
                almColumnLetters.Add(s.ReadLine())
            Loop
            s.Close()
            ' A file with no lines is treated like a missing file by jumping into the Catch
            ' defaults.
            If almColumnLetters.Count = 0 Then Throw New System.IO.EndOfStreamException()
        Catch
            If s IsNot Nothing Then s.Close()

            ' With the default "F" code the replace flag stays false. The presets below need
            ' imMaxFields to be at least 7.
            almColumnLetters.Add("F")

            Dim I As Integer
            ' After this loop, Count is imMaxFields + 1. For example, with imMaxFields = 10 there
            ' are 11 entries: [0]="F", then ten blanks.
            For I = 1 To imMaxFields
                almColumnLetters.Add(" ")
            Next I

            'PRESET VALUES
            almColumnLetters(1) = "A"
            almColumnLetters(3) = "B"
            almColumnLetters(4) = "C"
            almColumnLetters(7) = "D"
        End Try

        ' With Option Strict Off, the ArrayList element is converted from Object to String here.
        Dim sCode As String = almColumnLetters(0)    'from file
        bmReplaceMasterFileWithImportedRecords = False
        ' Only an exact, case-sensitive "T" turns on replacing the Master File.
        If sCode = "T" Then
            bmReplaceMasterFileWithImportedRecords = True
        End If

    End Sub

    ''' <summary>
    ''' This relies on mFilesOpened having been built by psubMyMainMenu. Both paths skip trial mode,
    ''' so the submenu exists whenever this runs.
    ''' </summary>
    Private Sub psubUpdateClonedMenu()
        'make sure to change the cloned menu file and fill with updated data, if in use. 
        If qfunTrialDemo() = False Then
            ' The list is refreshed first, so the texts copied below are the updated ones.
            ModListView.psubmodLVUpdateMenuFileList(sPreviousOpenedFile)

            Dim I As Integer
            For I = 1 To UBound(qFileMenuFiles)
                ' Menu items are zero-based while qFileMenuFiles starts at 1, so item I - 1 shows
                ' file I.
                mFilesOpened.MenuItems(I - 1).Text = qFileMenuFiles(I).Text
            Next I
        End If
    End Sub

    ''' <summary>
    ''' Sets row notification and extra columns for the record count and mode, shows the starting
    ''' count, then shows the step 1 screen.
    ''' </summary>
    Private Sub psubInitialize()
        'this can be very messy and consume a lot of system memory and resources. A problem
        'has been noted but can`t be pinpointed as to why.
        If almRecords.Count > 5000 Then
            If bmSSAddNew = False Then
                ' Only large record sets outside add-new mode change iNotify.
                iNotify = 1000
            End If
        End If

        If bmMorePPQMethodsAreInUse = True Then
            ' The column is added through ModInvokeDelegates, not directly on ListView1.
            ModInvokeDelegates.ModInvokeListViewAddColumn(ListView1, "Method", 75, HorizontalAlignment.Left)
        End If
        ' we can use this to record Old master file count

        lblOldMasterCount.Text = "Master File count before " & Format(almRecords.Count - 1, "#,###0")
        psubSetbtnStep1()
    End Sub


    ''' <summary>
    ''' Puts the screen back at step 1: it sets the captions and tooltips for the mode, clears the
    ''' step 2 flags, hides the list and later-step controls, and reloads the overview text.
    ''' </summary>
    Private Sub psubSetbtnStep1()
        ' In add-new mode step 2 is visible from the start. Otherwise it stays hidden and uses
        ' "Step n of 3" captions.
        If bmSSAddNew = True Then
            'MUST DEFINE LABELS AND MESSAGE BOXES
            'MUST USE STEP 1 AND STEP 2 VARIABLES FOR CORRECT OPERATION

            LabelStep2.Visible = True
            ToolTip1.SetToolTip(LabelStep1, " View or edit the Field Table informing the system " & smFeed & " which worksheet columns contain values to be imported. ")
            LabelStep1.Text = "       Edit Field Table screen"
            LabelStep2.Text = "       Paste worksheet records"
        Else
            LabelStep2.Visible = False
            LabelStep2.Text = "      Step 2 of 3  Paste records copied FROM spreadsheet"

            ToolTip1.SetToolTip(LabelStep1, " Copy all records and Column field name headings to the Clipboard. ")
            LabelStep1.Text = "      Step 1 of 3  Begin"
        End If
        ' Resetting these makes step 2 run and initialize again from the start.
        bStepTwoWasExecuted = False
        bStepTwoStuffWasInitialized = False
        LabelStep3.Visible = False
        lblMasterFileNewCount.Visible = False


        ListView1.Visible = False
        ' The list is hidden, so the overview takes all the height below its top.
        RTB1.Height = iMyFormHeight - RTB1.Top


        Dim sMsg As String = ""

        If bmSSAddNew = False Then
            ' The overview is chosen by mode, "E" for edit and "A" for add-new.
            sMsg = ModCustomerSSOverview("E")
        Else
            sMsg = ModCustomerSSOverview("A")
        End If

        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, sMsg)
        'FILL ARRAY
        ReDim sRTBLinks(UBound(smLinks))
        smLinks.CopyTo(sRTBLinks, 0)
    End Sub

End Class
