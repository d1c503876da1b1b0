' A screen that shows a picture of the column layout for the option held in
' ModDocVALREREL.smUSCchoice, with a short caption, and lets the user close it. The Load handler
' sets the title, sizes, colours, menu and key labels, then picks the image to show. The two
' Resize handlers then keep the panel, the F-key labels and the framed picture placed relative to
' the form width. The F4 and F5 key presses and label clicks go through the same click handlers as
' the menu, so every close request ends in psubclose.
Imports VB = Microsoft.VisualBasic
Public Class FormVALRERELLayouts
    Inherits MasterForm
#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region


#Region " Local data declarations"
    ''' <summary>
    ''' Holds the value of iMyFormHeight copied during Load.
    ''' </summary>
    Private iKeepMyFormHeight As Integer

    ''' <summary>
    ''' Holds LabelF5 and LabelF4, in that order, and is passed to ModForm.qsubMoveCursor both on
    ''' Load and on F1.
    ''' </summary>
    Private alMoveCursorArray As ArrayList
    Private bIAmLoaded As Boolean = False
    Private filler As ListViewItem
    Private irow As Integer = -1

    'sorting parameters
    Private bWasFileSorted As Boolean = False
    Private bIsSortingAllowed As Boolean = False
    Private aSortFiller As ArrayList
    Private sFN As String = ""
    Private iWasLastSortColumn As Integer = -1
    Private sWasSortUporDown As String = ""
    Private iSortColumns As Integer = 0
    Private alids As ArrayList
#End Region



    ''' <summary>
    ''' Builds the menu in a temporary MainMenu, then clears MainMenu1 and merges the temporary one
    ''' in, so earlier items are not duplicated. The first top-level caption is copied from
    ''' ModForm.MainMenu1 so it matches the main window.
    ''' </summary>
    Private Sub psubMyMainMenu()
        Dim TemporaryMainMenu As New System.Windows.Forms.MainMenu
        Dim mnuitem As System.Windows.Forms.Menu.MenuItemCollection
        Dim mnuitemNew As System.Windows.Forms.Menu.MenuItemCollection
        Dim mnuitemHelp As System.Windows.Forms.Menu.MenuItemCollection
        mnuitem = TemporaryMainMenu.MenuItems
        mnuitem.Add(ModForm.MainMenu1.MenuItems(0).Text)

        'under the first menu item add options
        mnuitemNew = TemporaryMainMenu.MenuItems(TemporaryMainMenu.MenuItems.Count - 1).MenuItems
        mnuitemNew.Add("&Print preferences", AddressOf PrintPrefs_Click)
        mnuitemNew.Add("-")
        mnuitemNew.Add("E&xit", AddressOf btnEscape_Click)

        If ModCustomer.bmMarketing Then
            mnuitemNew.Add("-")
            ' This entry has no handler and serves as a caption above the Marketing Screen entry.
            mnuitemNew.Add("Marketing ....")
            mnuitemNew.Add("&Marketing Screen", AddressOf psubShowMarketing_click)
        End If

        mnuitemNew = Nothing

        mnuitemHelp = TemporaryMainMenu.MenuItems(TemporaryMainMenu.MenuItems.Count - 1).MenuItems
        mnuitem.Add("&Help")
        'under the help menu u can add submenus
        With TemporaryMainMenu.MenuItems(TemporaryMainMenu.MenuItems.Count - 1).MenuItems
            .Add(WBarHelpFiles)
            .Add("-")
            .Add(WBarAbout)
        End With
        MainMenu1.MenuItems.Clear()
        MainMenu1.MergeMenu(TemporaryMainMenu)
    End Sub


    Private Sub psubInitialize()

    End Sub

    ''' <summary>
    ''' Opens the dialog only when imError is 0 after the "P" lock. The dialog is disposed in
    ''' Finally even if ShowDialog throws. The refresh and unlock sit in their own Try, so a failure
    ''' there is swallowed and the cursor is still reset.
    ''' </summary>
    Private Sub psubPrintPrefs()
        Cursor = Cursors.WaitCursor
        qsubLock("P")
        If imError = 0 Then
            Dim PPrefs As Form = New FormPrintPrefs

            Try
                PPrefs.ShowDialog(Me)
            Catch ex As Exception
                ' Joins the Err description with the full exception text for qsubInternalError.
                Dim sm As String = Err.Description & smFeed & smFeed _
                    & ex.ToString & smFeed
                Dim sm2 As String = "An error occurred trying to open " _
                    & "(or while operating within) module: " _
                    & PPrefs.Name & smFeed
                qsubInternalError(sm2, sm)
            Finally
                PPrefs.Dispose()
                Try
                    Me.Refresh()
                    qsubUnLock("P")
                Catch ex As Exception

                End Try
            End Try
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub psubOpenExcelLayouts()

    End Sub

    Private Sub psubEscape()
        psubclose()
    End Sub
    Private Sub psubF1()

        Cursor = Cursors.WaitCursor
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub
    Private Sub psubclose()
        Me.Close()
    End Sub
    Private Sub FormVALRERELLayouts_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Text = samCompanies(imCompanyNumber, 4)
        qsubSetFormSizes(Me)

        ' The form's controls are gathered only to hand to qsubSetControls, after which the list
        ' is replaced with an empty one.
        salPage = New ArrayList
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        iKeepMyFormHeight = iMyFormHeight
        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        'ModListView
        alMLVColumnNames = New ArrayList

        'move cursor
        Dim L As System.Windows.Forms.Label
        Dim K As Integer, s As String
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF5)
            .Add(LabelF4)
        End With
        ' Initialises each F-key label from its own trimmed caption.
        For K = 0 To alMoveCursorArray.Count - 1
            L = CType(alMoveCursorArray.Item(K), Label)
            modLabelInit(L, 0, True, Trim(L.Text), "", True)
        Next K

        With ToolTip1
            .SetToolTip(LabelF5, " Click to open a file with sample records. ")
            .SetToolTip(LabelF4, " Click when finished to close this screen. ")
        End With


        ' Because KeyDown checks Visible, pressing F5 does nothing while this label is hidden.
        LabelF5.Visible = False
        psubMyMainMenu()
        psubInitialize()


        Label3.Text = qfunampersand(ModDocVALREREL.modfunUSCname(ModDocVALREREL.smUSCchoice))
        Label0.Text = ""
        Label0.Left = 40
        ' Places the picture frame 5 pixels below the panel.
        Label0.Top = PanelScreens.Top + PanelScreens.Height + 5

        Dim s2 As String
        s2 = "Contiguous columns can be any 3 contiguous columns."
        With PB0
            ' For example, "14" shows PB6's image and the contiguous-columns caption. "12" and
            ' "13" share one image, and any choice not listed leaves PB0's image unchanged.
            Select Case ModDocVALREREL.smUSCchoice
                Case "9" : .Image = PBLoans.Image
                Case "10" : .Image = PBBalloon.Image
                Case "11" : .Image = PBDealer.Image
                Case "12" : .Image = PBBondsIRR.Image
                Case "13" : .Image = PBBondsIRR.Image
                Case "14", "15" : .Image = PB6.Image : LabelUnusedColumns.Text = s2
                Case "16", "20" : .Image = PB8.Image : LabelUnusedColumns.Text = s2
            End Select
            ' AutoSize sizes PB0 to its image, and any size change runs PB0_Resize, which centres
            ' the frame.
            .SizeMode = PictureBoxSizeMode.AutoSize
        End With

        PB0.Top = Label0.Top + 1
        LabelUnusedColumns.Top = Label0.Top + Label0.Height + 4

        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        Try
            ' A failure to maximise is ignored and loading carries on.
            Me.WindowState = FormWindowState.Maximized

        Catch ex As Exception

        End Try
        bIAmLoaded = True
        Me.Cursor = Cursors.Default
        ModForm.qsubMoveCursor(alMoveCursorArray)

        LabelExplain.Focus()

        Dim i As Integer = ListView1.Items.Count()


    End Sub

    ''' <summary>
    ''' The key code is stored as a string in smKeyDown and compared with Keys values: 27 Escape,
    ''' 112 F1 and 13 Enter return at once, 115 is F4 and 116 is F5. Each F-key acts only while its
    ''' label is visible.
    ''' </summary>
    Private Sub FormImportSRQ_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        moddata.smKeyDown = e.KeyCode
        Select Case moddata.smKeyDown
            Case "27", "112", "13"
                'cancel / accept / help
                Exit Sub
            Case "115"
                If LabelF4.Visible = True Then
                    Dim WBValue2 As New System.EventArgs
                    btnf4_Click(sender, WBValue2)
                End If
            Case "116"
                If LabelF5.Visible = True Then
                    Dim WBValue As New System.EventArgs
                    btnf5_Click(sender, WBValue)
                End If
        End Select

    End Sub
    Private Sub btnEscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' F4 closes the screen by the same path as Escape.
    ''' </summary>
    Private Sub btnf4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub btnf5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubOpenExcelLayouts()
    End Sub


    Private Sub PrintPrefs_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubPrintPrefs()
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim WBValue As New System.EventArgs
            btnf4_Click(sender, WBValue)
        End If

    End Sub

    Private Sub LabelF5_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF5.MouseUp
        If e.Button = MouseButtons.Left Then
            Dim WBValue As New System.EventArgs
            btnf5_Click(sender, WBValue)
        End If

    End Sub

    Private Sub LabelEsc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        Select Case e.Button
            Case MouseButtons.Left
            Case MouseButtons.Right

        End Select
    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button = MouseButtons.Left Then
            psubF1()
        End If
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on every popup. ContextMenu1 is cleared, a candidate is built in cmtemp,
    ''' and both are handed to qsubAreMenusIdentical.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim cm As Control = ContextMenu1.SourceControl
        ContextMenu1.MenuItems.Clear()
        Dim cmtemp As New System.Windows.Forms.ContextMenu
        Dim mnuitem As System.Windows.Forms.Menu.MenuItemCollection
        Dim imTCnumberOfMenus As Integer = 0
        'now, add choices to the cmtemp here:
        mnuitem = cmtemp.MenuItems

        mnuitem.Add("Exit", AddressOf btnEscape_Click)
        If imTCnumberOfMenus Then
            'these options are only present when text boxes are present:
            Try
                mnuitem.Add("-")
                QsubBoxMenuAddTo(cmtemp)
            Catch ex As Exception
            End Try
        End If
        mnuitem = Nothing
        qsubAreMenusIdentical(ContextMenu1, cmtemp)

    End Sub

    ''' <summary>
    ''' Disposes the list view and resets the shared font-change list and the sort state, so the
    ''' next form starts from these defaults.
    ''' </summary>
    Private Sub FormVALRERELLayouts_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        ListView1.Dispose()
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList

        iSortColumns = 0
        bIsSortingAllowed = False
        sFN = ""

    End Sub


    Private Sub psubShowMarketing_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim managerScreen As FormMarketingRTB = New FormMarketingRTB

        ' Shown modally and disposed once the dialog closes.
        managerScreen.ShowDialog(Me)
        managerScreen.Dispose()


    End Sub
    ''' <summary>
    ''' modColorfunHowWideAmI gives the extra width i, which every position here adds to a fixed
    ''' offset. For example, i = 200 gives a panel width of 1000, LBar4 at 756, LBar6 at 840, and
    ''' LabelF4 and LabelEsc at 850. Any exception is swallowed.
    ''' </summary>
    Private Sub FormVALRERELLayouts_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize

        Dim i As Integer = modColorfunHowWideAmI(Me)
        Dim c As Control

        Try

            PanelScreens.Width = 800 + i
            For Each c In Me.Controls
                ' The companion control is found by name, ignoring case, as the panel's name
                ' followed by "PB". It is widened to match the panel, and the search stops at the
                ' first match.
                If UCase(c.Name) = UCase(PanelScreens.Name) & "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next
            LBar4.Left = 556 + i
            LBar6.Left = 640 + i
            LabelF4.Left = 650 + i
            LabelEsc.Left = LabelF4.Left


        Catch ex As Exception

        End Try

    End Sub


    Private Sub PB0_Resize(sender As Object, e As System.EventArgs) Handles PB0.Resize
        Dim dL As Double = PB0.Width
        'now create a label 2 pixels wider than the image, and center the label and then pb0:
        dL = (800 - dL) / 2
        With Label0
            .Left = dL
            .Width = PB0.Width + 2
            .Height = PB0.Height + 2
        End With

        ' Offsetting PB0 one pixel inside Label0, which is two pixels larger, leaves a one-pixel
        ' border on every side.
        PB0.Left = Label0.Left + 1
        PB0.Top = Label0.Top + 1

        ' Keeps the caption aligned with the frame and 4 pixels below it.
        With LabelUnusedColumns
            .Left = Label0.Left
            .Top = Label0.Top + Label0.Height + 4

        End With

    End Sub
End Class
