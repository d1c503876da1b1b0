' Shows an editable rich text box that ModDocumentation fills with smHelpDescription, placed lower
' and further right than the plain text form. Resize keeps the box 10 pixels in from the top left
' and 40 pixels smaller than the form in both dimensions. The popup handler works out which
' control the menu is for and stores its location in ModForm.qX and qY. It builds the same exit
' and open-another-form menu and passes it through ModForm's menu helpers with bmRTB True. Each
' "Another Yellow Form" click opens a further instance modally, so these forms nest until each one
' is closed.
Imports System.Drawing.Printing
Imports System.Windows.Forms.Control

Public Class FormMarketingRTB : Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Dim myInitialFont As Font

    Private Sub FormMarketingRTB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call psubResizeTextbox()

        Me.Left = 600
        Me.Top = 400

        Dim myTest As String = smFeed & cmBold & "Initial load for MyRTB" & smFeed & smFeed & smFeed

        Call ModDocumentation.psubModDocCreateRichTextBox(MyRTB, True, smHelpDescription)
        ' Set after the fill call so the box ends up editable.
        MyRTB.ReadOnly = False

    End Sub
    Private Sub FormMarketingRTB_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Call psubResizeTextbox()

    End Sub
    Private Sub psubResizeTextbox()
        With MyRTB
            .Left = 10
            .Top = 10
            ' For example, a 300 by 200 form gives a 260 by 160 box at 10,10.
            .Height = Me.Height - 40
            .Width = Me.Width - 40
        End With

    End Sub
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup

        Dim mySourceControl As Control = Me.ContextMenu1.SourceControl
        Dim bmSourceControlIsAbox As Boolean = False

        ' Cases are tried in order. With no source control, MyRTB is used, and it counts as a box
        ' only when qfunWasIClicked reports it clicked. Otherwise MyRTB is used only when it
        ' reports clicked, and any other source control leaves bmSourceControlIsAbox False.
        Select Case True
            Case mySourceControl Is Nothing
                mySourceControl = Me.MyRTB
                Dim mybmWasIClicked As Boolean = ModForm.qfunWasIClicked(Me.MyRTB)
                If mybmWasIClicked Then
                    bmSourceControlIsAbox = ModForm.qfunAmIABox(mySourceControl)
                End If


            Case ModForm.qfunWasIClicked(Me.MyRTB)
                mySourceControl = Me.MyRTB
                bmSourceControlIsAbox = ModForm.qfunAmIABox(mySourceControl)
        End Select


        Dim tmpName As String = UCase(mySourceControl.Name)
        Dim X As Integer = mySourceControl.Location.X
        Dim Y As Integer = mySourceControl.Location.Y


        Dim contMenu As New ContextMenu


        ' Location of the chosen control relative to its parent, stored in ModForm for its menu
        ' code.
        ModForm.qX = X
        ModForm.qY = Y
        With contMenu.MenuItems
            Dim x1 As String = "E&xit"
            Dim y1 As New EventHandler(AddressOf Exit_Click)
            .Add(x1, y1)
            .Add("-")

            Dim p As New EventHandler(AddressOf psubShowMarketing_click)
            .Add("Another Yellow Form", p)

        End With


        Try
            bmRTB = True
            ModForm.qMenu = New ContextMenu
            ModForm.qMenu.MenuItems.Clear()

            ModForm.QsubBoxMenuAddTo(contMenu)

        Catch
            ContextMenu1.MenuItems.Clear()


        End Try

        ' For a box, the menu reset and QsubBoxMenuAddTo run a second time on the same contMenu,
        ' and a failure again empties ContextMenu1.
        If bmSourceControlIsAbox Then


            Try
                ModForm.qMenu = New ContextMenu
                ModForm.qMenu.MenuItems.Clear()

                ModForm.QsubBoxMenuAddTo(contMenu)


            Catch
                ContextMenu1.MenuItems.Clear()


            End Try
        End If
        ModForm.qsubAreMenusIdentical(ContextMenu1, contMenu)
    End Sub
    Private Sub Exit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()

    End Sub
    Private Sub psubShowMarketing_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frmMarketing As New FormMarketingRTB

        frmMarketing.ShowDialog(Me)
        frmMarketing.Dispose()


    End Sub
    Private Sub TextBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyRTB.DoubleClick

    End Sub
    Private Sub MyOctober2014_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        Call ModForm.New22October2014_Closed(sender, New System.EventArgs)

    End Sub

End Class
