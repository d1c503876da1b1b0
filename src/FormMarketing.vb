' Shows a text box that fills the form, with a right-click menu and a font-size choice on
' double-click. Load sizes the box, places the form and records the box's starting font, and
' Resize keeps the box sized to the form. Each menu popup builds a new menu with an exit item and
' an item that opens the rich-text form. It then points ModForm's shared fields at this box and
' passes the new menu, along with ContextMenu1, to ModForm's menu helpers. Closing is forwarded to
' ModForm.
Imports System.Drawing.Printing
Imports System.Windows.Forms.Control

Public Class FormMarketing : Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Font the text box had at load; answering Yes, or giving any unrecognised answer, returns the
    ''' box to it.
    ''' </summary>
    Dim myInitialFont As Font

    Private Sub FormMarketing_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call psubResizeTextbox()

        Me.Left = 400
        Me.Top = 200

        myInitialFont = TextBox1.Font

    End Sub
    Private Sub FormMarketing_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call psubResizeTextbox()

    End Sub
    ''' <summary>
    ''' Uses the form's outer Width and Height rather than its client size, with the box anchored at
    ''' 0,0.
    ''' </summary>
    Private Sub psubResizeTextbox()
        With TextBox1
            .Left = 0
            .Top = 0
            .Height = Me.Height
            .Width = Me.Width
        End With

    End Sub
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim contMenu As New ContextMenu
        With contMenu.MenuItems

            Dim x As String = "E&xit"
            Dim y As New EventHandler(AddressOf Exit_Click)
            .Add(x, y)

            .Add("-")

            Dim p As New EventHandler(AddressOf psubShowMarketing_click)
            .Add("Another Yellow Form", p)
        End With

        Try
            ' Set before the ModForm call so that call sees this form's text box as qBox; bmRTB is
            ' False here and True in the rich-text form.
            qBox = TextBox1
            bmRTB = False

            ModForm.qMenu = New ContextMenu
            ModForm.qMenu.MenuItems.Clear()

            ModForm.QsubBoxMenuAddTo(contMenu)

        Catch
            ContextMenu1.MenuItems.Clear()

        End Try
        ModForm.qsubAreMenusIdentical(ContextMenu1, contMenu)

    End Sub
    Private Sub Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmMarketing As New FormMarketingRTB

        ' Shown modally; Dispose runs only once the dialog has closed, because a form shown with
        ' ShowDialog is not disposed on closing.
        frmMarketing.ShowDialog(Me)
        frmMarketing.Dispose()


    End Sub
    Private Sub TextBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.DoubleClick
        Dim myMsg As String = "Select font, Alex" & smFeed
        myMsg = myMsg & "Yes = Regular size" & smFeed
        myMsg = myMsg & "No  = Smaller" & smFeed
        Dim myResponse As String = ModForm.qfunMsgBox(myMsg, "Font size", "YN", "Y", "")

        ' Starting value, kept when qfunMsgBox returns anything other than Y or N.
        Dim myFont As Font = myInitialFont

        Select Case myResponse
            Case "Y"
                myFont = myInitialFont

            Case "N"
                myFont = FColors.LblmarketingBold7.Font
        End Select
        TextBox1.Font = myFont
        TextBox1.Refresh()

    End Sub
    Private Sub MyOctober2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Call ModForm.New22October2014_Closed(sender, New System.EventArgs)

    End Sub

End Class
