''' <summary>
''' The progress window of the 2014 thread: Nthread runs it (MasterForm.qsubPBarBeginThread2014)
''' while the work goes on, and qsubPBarEndThread2014 closes it. Tag reads "Open" once it
''' shows, which the starting thread waits for.
''' </summary>
Public Class FormProgressBarP2014
    Inherits System.Windows.Forms.Form

    Friend WithEvents GboxProgression As System.Windows.Forms.GroupBox
    Friend WithEvents PbarProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelMessage As System.Windows.Forms.Label
    Friend WithEvents lblCount As System.Windows.Forms.Label
    ''' <summary>
    ''' btnCancel is created invisible. Showing the form enables it but does not reveal it.
    ''' </summary>
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.GboxProgression = New System.Windows.Forms.GroupBox()
        Me.PbarProgress = New System.Windows.Forms.ProgressBar()
        Me.LabelMessage = New System.Windows.Forms.Label()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.GboxProgression.SuspendLayout()
        Me.SuspendLayout()
        '
        'GboxProgression
        '
        Me.GboxProgression.Controls.Add(Me.PbarProgress)
        Me.GboxProgression.Controls.Add(Me.lblCount)
        Me.GboxProgression.Controls.Add(Me.LabelMessage)
        Me.GboxProgression.Location = New System.Drawing.Point(8, 8)
        Me.GboxProgression.Name = "GboxProgression"
        Me.GboxProgression.Size = New System.Drawing.Size(384, 100)
        Me.GboxProgression.TabIndex = 0
        Me.GboxProgression.TabStop = False
        Me.GboxProgression.Text = "Processing"
        '
        'PbarProgress
        '
        Me.PbarProgress.Location = New System.Drawing.Point(10, 22)
        Me.PbarProgress.Name = "PbarProgress"
        Me.PbarProgress.Size = New System.Drawing.Size(364, 20)
        Me.PbarProgress.TabIndex = 0
        '
        'lblCount
        '
        Me.lblCount.Location = New System.Drawing.Point(10, 48)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Size = New System.Drawing.Size(364, 16)
        Me.lblCount.TabIndex = 1
        '
        'LabelMessage
        '
        Me.LabelMessage.Location = New System.Drawing.Point(10, 68)
        Me.LabelMessage.Name = "LabelMessage"
        Me.LabelMessage.Size = New System.Drawing.Size(364, 26)
        Me.LabelMessage.TabIndex = 2
        Me.LabelMessage.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(160, 114)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Visible = False
        '
        'FormProgressBarP2014
        '
        Me.ClientSize = New System.Drawing.Size(400, 146)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GboxProgression)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FormProgressBarP2014"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Please wait"
        Me.GboxProgression.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Private Sub FormProgressBar_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        btnCancel.Enabled = True
        ' Tag turns "Open" only in the Shown event, after the first display, not at construction.
        Me.Tag = "Open"
    End Sub

    ''' <summary>
    ''' The user asks to stop: bmCancelPBar tells the running work to end; the work closes the
    ''' window when it stops.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bmCancelPBar = True
        ' The button stays disabled after one click. It is re-enabled only by the Shown handler.
        btnCancel.Enabled = False
        LabelMessage.Text = "Cancelling ..."
        LabelMessage.Visible = True
    End Sub

    ''' <summary>
    ''' Closing by the control box while the work still runs counts as Cancel.
    ''' </summary>
    Private Sub FormProgressBar_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Either Tag "Closed" or bmClosePBar True lets the window close. Otherwise the close is
        ' refused, and an unset Tag counts as an empty string, which is not "Closed".
        If CStr(Me.Tag) <> "Closed" AndAlso Not bmClosePBar Then
            bmCancelPBar = True
            e.Cancel = True
        End If
    End Sub

End Class
