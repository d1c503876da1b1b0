' Provides the form's busy and progress indicators and a column-limited search over list views.
' Two in-form group boxes act as progress bars driven by one routine in three phases: set up,
' update, hide. A separate busy box shows a text message, and messages for the separate
' progress-bar forms are sent to whichever form belongs to the live worker thread. The search
' routine sets shared option-box fields, asks which column to search, opens the find dialog and
' then clears those fields, so the order of these steps matters.
Imports System.Data.OleDb
Imports Microsoft.Win32
Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region " (NonListView) Bring up graph or image questions form"

    ''' <summary>
    ''' Returns True only when pThread exists and is still running; any exception while reading it
    ''' also gives False.
    ''' </summary>
    Friend Function qfunIspThreadAlive() As Boolean
        Try
            If pThread IsNot Nothing AndAlso pThread.IsAlive Then Return True
        Catch
        End Try
        Return False
    End Function

    Friend Sub psubInitializealProgressBar()
        ' Each call replaces the list, so it holds exactly the two progress group boxes
        ' afterwards.
        alProgressBar = New ArrayList
        alProgressBar.Add(qBoxGraph)
        alProgressBar.Add(QBoxPB)
    End Sub

    ''' <summary>
    ''' qDo selects the phase; only phase 1 sets the bar's Maximum, so phase 2 calls rely on an
    ''' earlier phase 1 call with the same bar.
    ''' </summary>
    Friend Sub qsubDoingPBar(ByVal myqBox As GroupBox, ByVal myqB As ProgressBar, ByVal qDo As Integer, ByVal qmsg As String, ByVal icurrent As Integer, ByVal imaximum As Integer)
        '** 1=Init 2=Do 3=Finieto
        Select Case qDo
            Case 1
                With myqBox
                    .Height = 50
                    ' The box is resized and repositioned only when it is narrower than 300, so a
                    ' box that was already widened keeps its layout on later set-up calls.
                    If myqBox.Width < 300 Then
                        .Width = 400
                        .Left = 200
                        .Top = 200
                        myqB.Left = 5
                        myqB.Width = myqBox.Width - 10
                        myqB.Top = 20
                    End If
                    .Text = " " & qmsg & " "
                    With myqB
                        ' A maximum below 1 becomes 10, which keeps the bar usable when the total
                        ' is unknown or zero.
                        If imaximum < 1 Then imaximum = 10
                        .Maximum = imaximum
                        .Value = icurrent
                        .Visible = True
                    End With
                    .Visible = True
                    .BringToFront()
                    .Refresh()
                End With
            ' A small current value is raised to 2% of the caller's imaximum so the bar visibly
            ' moves: with imaximum 500 the floor is 10, so a current of 3 is shown as 10. The
            ' value is then capped at the bar's own Maximum.
            Case 2
                '*********************************************(Don't "Get over" with one second)
                If icurrent < (imaximum * 0.02D) Then icurrent = CInt(imaximum * 0.02D)
                If icurrent > myqB.Maximum Then icurrent = myqB.Maximum
                ' An empty message keeps the existing caption.
                If qmsg <> "" Then
                    myqBox.Text = qmsg
                End If

                myqB.Value = icurrent
            ' Hides only the box; the bar's value and maximum stay as they are until the next
            ' set-up call.
            Case 3
                myqBox.Visible = False

        End Select
    End Sub
#End Region    '(NonListView) Bring up graph or image questions form

#Region " (NonListView) Doing..."

    ''' <summary>
    ''' The box is laid out only when it is not yet visible; while it is visible, later calls only
    ''' replace the label text, and those calls add no " ..." suffix. Any exception is ignored.
    ''' </summary>
    Friend Sub qsubDoing(ByVal bOnOff As Boolean, ByVal qmsg As String)
        Try
            '* show that we are doing something (which may take a while)
            If bOnOff Then
                If Not qGroupBoxDoing.Visible Then
                    Dim myqBox As GroupBox = qGroupBoxDoing
                    With myqBox    'qGroupBoxDoing
                        .Height = 80
                        .Width = 300
                        .Left = 200
                        .Top = 200
                    End With
                    Dim myqP As Panel = qPanelDoing
                    With myqP
                        ' With the fixed 80 by 300 box, the panel becomes 58 high and 280 wide,
                        ' and the label inside it becomes 276 wide and 54 high.
                        .Height = qGroupBoxDoing.Height - 22
                        .Width = qGroupBoxDoing.Width - 20
                        .Left = 10
                        .Top = 12
                        .Visible = True

                    End With
                    Dim myql As Label = qlblDoing
                    With myql
                        .Width = qPanelDoing.Width - 4
                        .Left = 2
                        .Height = qPanelDoing.Height - 4
                        .Top = 4
                        qlblDoing.Text = qmsg & " ..." & smFeed
                    End With

                    With myqBox
                        .Visible = True
                        .BringToFront()
                        .Refresh()
                    End With
                Else
                    qlblDoing.Text = qmsg
                    qlblDoing.Refresh()
                End If
            Else
                ' Sending the box to the back keeps it from covering other controls once it is
                ' hidden.
                qGroupBoxDoing.Visible = False
                qGroupBoxDoing.SendToBack()
            End If
        Catch
        End Try
    End Sub
#End Region    '(NonListView) Doing...

#Region " (NonListView) Bring up FBarForm (progressbar form)"

    Friend Sub psubProgressBarMessage(ByVal bOn As Boolean, ByVal smessage As String)
        Try
            ' pThread is checked first, so if both threads are alive the message goes to
            ' FPBarForm. If neither is alive, nothing happens.
            If ModForm.qfunIspThreadAlive Then
                If bOn Then
                    FPBarForm.LabelMessage.Visible = True
                    FPBarForm.LabelMessage.Text = smessage
                    FPBarForm.LabelMessage.Refresh()
                Else
                    FPBarForm.LabelMessage.Visible = False
                    FPBarForm.LabelMessage.Text = ""
                    FPBarForm.LabelMessage.Refresh()
                End If
            ElseIf ModForm.qfunIsoThreadAlive Then


                If bOn Then
                    ' On this form the surrounding progress controls are refreshed as well, so the
                    ' message and the bar are redrawn together.
                    FPBarFormP2014.LabelMessage.Visible = True
                    FPBarFormP2014.LabelMessage.Text = smessage
                    FPBarFormP2014.LabelMessage.Refresh()
                    FPBarFormP2014.LabelMessage.BringToFront()
                    FPBarFormP2014.GboxProgression.Refresh()
                    FPBarFormP2014.PbarProgress.Refresh()
                    FPBarFormP2014.lblCount.Refresh()
                    FPBarFormP2014.Refresh()
                Else
                    FPBarFormP2014.LabelMessage.Visible = False
                    FPBarFormP2014.LabelMessage.Text = ""
                    FPBarFormP2014.LabelMessage.Refresh()
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region    '(NonListView) Bring up FBarForm (progressbar form)

#Region " (ListView) Find Cell..."
    Friend Sub qsubFind(ByVal myform As Form, ByVal TheirListView As ListView)
        FindListView = TheirListView
        ' A list with fewer than two items returns before any shared state is changed.
        If FindListView.Items.Count < 2 Then Exit Sub
        Try
            FindListView.SelectedItems.Clear()
        Catch
        End Try
        ' These fields tell the option box to offer FindListView's columns and must be set before
        ' it is called.
        bmOptionBoxIsForFindListView = True
        imOptionBoxIsForFindListViewColumn = -1
        smOptionBoxIsForFindListViewColumnName = ""
        alFormOptionArray = New ArrayList
        smHelpDescription = ""
        ' Any result other than "C" counts as a choice; the chosen column index is then read back
        ' from smHelpDescription.
        If ModForm.qfunOptionBox(myform, "Search which column", "Which column to search", "C", "C", "", True) <> "C" Then
            imOptionBoxIsForFindListViewColumn = CInt(smHelpDescription)
            smOptionBoxIsForFindListViewColumnName = FindListView.Columns(imOptionBoxIsForFindListViewColumn).Text
            Dim frmFind As New FormFind
            Try
                frmFind.ShowDialog(Me)
                ' The column number is stored only if the dialog returns without an exception.
                imFindListViewColumnNumber = imOptionBoxIsForFindListViewColumn
            Catch ex As Exception
                Dim smMessage As String = Err.Description & smFeed & smFeed & ex.ToString & smFeed
                Dim sError As String = "An error occurred trying to open (or while operating within) module: " & frmFind.Name & smFeed
                qsubInternalError(sError, smMessage)
            Finally
                ' Runs whether or not the dialog failed, so the cursor is reset and the dialog is
                ' always disposed.
                Cursor = Cursors.Default
                frmFind.Dispose()
            End Try
        End If
        ' Resets the shared option-box state so later option-box calls do not behave as a column
        ' chooser.
        alFormOptionArray = New ArrayList
        smHelpDescription = ""
        bmOptionBoxIsForFindListView = False
        imOptionBoxIsForFindListViewColumn = -1
        smOptionBoxIsForFindListViewColumnName = ""
    End Sub
#End Region    '(ListView) Find Cell...

    Public Sub New()
        qreadFileOutArray = New ArrayList
        bqAskFileImportOpenQuestion = True
        qfMyImportingForm = New Form
        ' Five-element array, since New String(4) gives indexes 0 to 4; aBreak below gets three
        ' elements.
        saqMouseHover = New String(4) {}
        bqMustEnd = False
        sqFullFileName = Nothing
        bqFullFileNameOkay = False
        iPageNumber = 0
        iPageLine = 0
        bInitializePrint = True
        iPageBegin = 0
        iPageEnd = 0
        iReportCopies = 0
        bPrintingIsDone = False
        iPrintLoop = 0
        aBreak = New String(2) {}
        sShellProgramName = ""
        qCoordinate = New Point
        qX = 0
        qY = 0
        qIndex = -1
        qMenu = New ContextMenu
        bqClipboardCopiedOK = False
        qMenuEditItems = New MenuItem("EditDefault")
        qrect = New Rectangle(10, 10, 10, 10)
        InitializeComponent()
        MyBase.Cursor = Cursors.Default
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is disposed only on explicit disposal, while the base class is
        ' always called.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
