Partial Class SetupEditPMethods
    Inherits MasterForm

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblMethods As Label
    Friend WithEvents ListView1 As ListView
    Friend WithEvents lblName As Label
    Friend WithEvents tboxName As TextBox
    Friend WithEvents lblDescription As Label
    Friend WithEvents tboxDescription As TextBox
    Friend WithEvents btnAddMethod As Button
    Friend WithEvents btnChangeMethod As Button
    Friend WithEvents btnDeleteMethod As Button
    Friend WithEvents lblRecipients As Label
    Friend WithEvents ListView2 As ListView
    Friend WithEvents lblRecipient As Label
    Friend WithEvents tboxRecipient As TextBox
    Friend WithEvents lblRecipientName As Label
    Friend WithEvents tboxRecipientName As TextBox
    Friend WithEvents lblUnits As Label
    Friend WithEvents tboxUnits As TextBox
    Friend WithEvents btnAddRecipient As Button
    Friend WithEvents btnChangeRecipient As Button
    Friend WithEvents btnDeleteRecipient As Button
    Friend WithEvents LabelF4 As Label
    Friend WithEvents LabelEsc As Label
    Friend WithEvents LabelF1 As Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Function pfunLabel(ByVal sText As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As Label
        Dim l As New Label
        l.Text = sText
        l.Location = New Point(x, y)
        l.Size = New Size(w, 18)
        Return l
    End Function

    Private Function pfunBox(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer) As TextBox
        Dim t As New TextBox
        t.Location = New Point(x, y)
        t.Size = New Size(w, 20)
        Return t
    End Function

    Private Function pfunButton(ByVal sText As String, ByVal x As Integer, ByVal y As Integer) As Button
        Dim b As New Button
        b.Text = sText
        b.Location = New Point(x, y)
        b.Size = New Size(118, 24)
        Return b
    End Function

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblMethods = pfunLabel("Allocation Methods", 8, 8, 300)
        Me.ListView1 = New ListView()
        With Me.ListView1
            .Location = New Point(8, 28)
            .Size = New Size(380, 250)
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .HideSelection = False
            .MultiSelect = False
            .Columns.Add("Action", 50)
            .Columns.Add("Method Name", 100)
            .Columns.Add("Description", 170)
            .Columns.Add("Recipients", 60, HorizontalAlignment.Right)
        End With
        Me.lblName = pfunLabel("Method Name", 8, 286, 100)
        Me.tboxName = pfunBox(110, 284, 120)
        Me.lblDescription = pfunLabel("Description", 8, 310, 100)
        Me.tboxDescription = pfunBox(110, 308, 278)
        Me.btnAddMethod = pfunButton("Add Method", 8, 336)
        Me.btnChangeMethod = pfunButton("Change Method", 134, 336)
        Me.btnDeleteMethod = pfunButton("Delete Method", 260, 336)

        Me.lblRecipients = pfunLabel("Recipients and Units of the selected Method", 400, 8, 380)
        Me.ListView2 = New ListView()
        With Me.ListView2
            .Location = New Point(400, 28)
            .Size = New Size(380, 250)
            .View = View.Details
            .FullRowSelect = True
            .GridLines = True
            .HideSelection = False
            .MultiSelect = False
            .Columns.Add("Recipient", 90)
            .Columns.Add("Name", 150)
            .Columns.Add("Units", 60, HorizontalAlignment.Right)
            .Columns.Add("Percent", 60, HorizontalAlignment.Right)
        End With
        Me.lblRecipient = pfunLabel("Recipient", 400, 286, 90)
        Me.tboxRecipient = pfunBox(492, 284, 120)
        Me.lblRecipientName = pfunLabel("Name", 400, 310, 90)
        Me.tboxRecipientName = pfunBox(492, 308, 288)
        Me.lblUnits = pfunLabel("Units", 620, 286, 40)
        Me.tboxUnits = pfunBox(662, 284, 118)
        Me.btnAddRecipient = pfunButton("Add Recipient", 400, 336)
        Me.btnChangeRecipient = pfunButton("Change Recipient", 526, 336)
        Me.btnDeleteRecipient = pfunButton("Delete Recipient", 652, 336)

        Me.LabelF1 = pfunLabel("       Help  F1", 8, 380, 150)
        Me.LabelEsc = pfunLabel("      Escape", 400, 380, 150)
        Me.LabelF4 = pfunLabel("      Finished   F4", 600, 380, 180)
        For Each l As Label In New Label() {Me.LabelF1, Me.LabelEsc, Me.LabelF4}
            l.BorderStyle = BorderStyle.FixedSingle
            l.Size = New Size(l.Width, 24)
            l.TextAlign = ContentAlignment.MiddleLeft
        Next

        Me.ClientSize = New Size(790, 420)
        Me.Controls.AddRange(New Control() {Me.lblMethods, Me.ListView1, Me.lblName, Me.tboxName, Me.lblDescription, Me.tboxDescription, Me.btnAddMethod, Me.btnChangeMethod, Me.btnDeleteMethod,
                                            Me.lblRecipients, Me.ListView2, Me.lblRecipient, Me.tboxRecipient, Me.lblRecipientName, Me.tboxRecipientName, Me.lblUnits, Me.tboxUnits, Me.btnAddRecipient, Me.btnChangeRecipient, Me.btnDeleteRecipient,
                                            Me.LabelF1, Me.LabelEsc, Me.LabelF4})
        Me.KeyPreview = True
        Me.Name = "SetupEditPMethods"
        Me.Text = "Allocation Methods"
    End Sub

End Class
