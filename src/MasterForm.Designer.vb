Partial Class MasterForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents WBarEdit As System.Windows.Forms.MenuItem
    Friend WithEvents WBarHelp As System.Windows.Forms.MenuItem
    Friend WithEvents qlblHelpTip As System.Windows.Forms.Label
    Friend WithEvents qToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnQTips As System.Windows.Forms.Button
    Friend WithEvents qPanelDoing As System.Windows.Forms.Panel
    Friend WithEvents qPBoxCopy As System.Windows.Forms.PictureBox
    Friend WithEvents qPBoxPaste As System.Windows.Forms.PictureBox
    Friend WithEvents lblDark As System.Windows.Forms.Label
    Friend WithEvents BtnF0 As System.Windows.Forms.Button
    Friend WithEvents qlblRTB As System.Windows.Forms.Label
    Friend WithEvents qRTBTemp As System.Windows.Forms.RichTextBox
    Friend WithEvents qRTBTemp0 As System.Windows.Forms.RichTextBox
    Friend WithEvents qHelp1 As System.Windows.Forms.PictureBox
    Friend WithEvents qHelp2 As System.Windows.Forms.PictureBox
    Friend WithEvents qHelp3 As System.Windows.Forms.PictureBox
    Friend WithEvents qHelp4 As System.Windows.Forms.PictureBox
    Friend WithEvents qHelp5 As System.Windows.Forms.PictureBox
    Friend WithEvents qHelp6 As System.Windows.Forms.PictureBox
    Friend WithEvents qHelp7 As System.Windows.Forms.PictureBox
    Friend WithEvents qImageList1 As System.Windows.Forms.ImageList
    Public WithEvents qBoxGraph As System.Windows.Forms.GroupBox
    Public WithEvents QBoxPB As System.Windows.Forms.ProgressBar
    Friend WithEvents qlblDoing As System.Windows.Forms.Label
End Class
