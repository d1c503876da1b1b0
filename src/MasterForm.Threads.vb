Imports System.Threading

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region " Progress bar threads "
    ' oThread and pThread do the work while FPBarForm is shown modal on the calling thread; the
    ' thread that shows the form owns it until its qsubPBarEnd*Thread closes it. The 2014 thread
    ' (Nthread) is the other way round: the work stays on the calling thread and Nthread runs
    ' FPBarFormP2014 with its own message loop.

    Private tqPBarOwnerThread As Thread

    Private Delegate Sub qsubPBarDelegate(ByVal imPBarCount As Integer, ByVal imPBarMax As Integer, ByVal sMessage As String)
    Private Delegate Sub qsubFormCloseDelegate(ByVal fForm As Form)

    Friend Function qfunIsoThreadAlive() As Boolean
        Try
            If oThread IsNot Nothing AndAlso oThread.IsAlive Then Return True
        Catch
        End Try
        Return False
    End Function

    Friend Function qfunIs2014NthreadAlive() As Boolean
        Try
            If Nthread IsNot Nothing AndAlso Nthread.IsAlive Then Return True
        Catch
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True while either progress thread runs: the worker oThread or the 2014 progress thread.
    ''' </summary>
    Friend Function qfunIsEitherThreadAlive() As Boolean
        Return qfunIsoThreadAlive() OrElse qfunIs2014NthreadAlive()
    End Function

    ''' <summary>
    ''' Step at which callers bump the bar: about one hundred bumps over imax records, never 0.
    ''' </summary>
    Friend Function qfunBumpPbar(ByVal imax As Integer) As Integer
        Dim iBump As Integer = imax \ 100
        If iBump < 1 Then iBump = 1
        Return iBump
    End Function

    Friend Sub qsubPBarStartoThread(ByVal CallingForm As Form, ByVal sMessage As String)
        psubPBarStartThread(oThread, CallingForm, sMessage)
    End Sub

    Friend Sub qsubPBarStartpThread(ByVal CallingForm As Form, ByVal sMessage As String)
        psubPBarStartThread(pThread, CallingForm, sMessage)
    End Sub

    ''' <summary>
    ''' Starts the worker and shows FPBarForm until the worker's qsubPBarEnd*Thread closes it. When
    ''' FPBarForm is already up for the other worker, the new worker runs under that same form.
    ''' </summary>
    Private Sub psubPBarStartThread(ByVal tThread As Thread, ByVal CallingForm As Form, ByVal sMessage As String)
        bmCancelPBar = False
        bmClosePBar = False
        bmThreadError = False
        smThreadErrorMessage = ""
        If FPBarForm.Visible Then
            ModInvokeDelegates.ModInvokeChangeProgressBarText(FPBarForm, FPBarForm.GboxProgression, sMessage)
            tThread.Start()
            psubWaitForThread(tThread)
            Exit Sub
        End If
        FPBarForm.Tag = ""
        FPBarForm.GboxProgression.Text = sMessage
        FPBarForm.LabelMessage.Visible = False
        FPBarForm.btnCancel.Visible = False
        FPBarForm.PbarProgress.Minimum = 0
        FPBarForm.PbarProgress.Value = 0
        FPBarForm.lblCount.Text = ""
        tqPBarOwnerThread = tThread
        tThread.IsBackground = True
        tThread.Start()
        Try
            FPBarForm.ShowDialog(CallingForm)
        Catch
            FPBarForm.ShowDialog()
        End Try
        tqPBarOwnerThread = Nothing
        ' The form is gone; let the worker finish what it does after its end call.
        psubWaitForThread(tThread)
    End Sub

    ''' <summary>
    ''' Waits for a worker to end. On the thread of FPBarForm the messages keep being handled
    ''' meanwhile, so that the worker's calls onto that thread (Invoke) are answered.
    ''' </summary>
    Private Sub psubWaitForThread(ByVal tThread As Thread)
        If FPBarForm.InvokeRequired Then
            tThread.Join()
        Else
            Do While tThread.IsAlive
                Application.DoEvents()
                Thread.Sleep(10)
            Loop
        End If
    End Sub

    Friend Sub qsubPBarBeginoThread(ByVal CallingForm As Form)
        psubPBarBeginThread(oThread)
    End Sub

    Friend Sub qsubPBarBeginpThread(ByVal CallingForm As Form)
        psubPBarBeginThread(pThread)
    End Sub

    ''' <summary>
    ''' First call of a worker: waits until FPBarForm is open so that later updates reach it.
    ''' </summary>
    Private Sub psubPBarBeginThread(ByVal tThread As Thread)
        bmThreadError = False
        smThreadErrorMessage = ""
        bmCancelPBar = False
        bmClosePBar = False
        If Thread.CurrentThread IsNot tThread Then Exit Sub
        Do While CStr(FPBarForm.Tag) <> "Open" AndAlso tqPBarOwnerThread Is tThread
            Thread.Sleep(25)
        Loop
    End Sub

    Friend Sub qsubPBarEndoThread()
        psubPBarEndThread(oThread)
    End Sub

    Friend Sub qsubPBarEndpThread()
        psubPBarEndThread(pThread)
    End Sub

    ''' <summary>
    ''' Last call of a worker: closes FPBarForm when that worker showed it.
    ''' </summary>
    Private Sub psubPBarEndThread(ByVal tThread As Thread)
        If tThread Is Nothing OrElse tqPBarOwnerThread IsNot tThread Then Exit Sub
        ' A worker that ends twice (020's copy) closes the form once: a second close would come
        ' after the dialog is over and dispose the form.
        tqPBarOwnerThread = Nothing
        bmClosePBar = True
        psubCloseAForm(FPBarForm)
    End Sub

    Private Sub psubCloseAForm(ByVal fForm As Form)
        Try
            If fForm.InvokeRequired Then
                fForm.Invoke(New qsubFormCloseDelegate(AddressOf psubCloseAForm), New Object() {fForm})
            Else
                fForm.Tag = "Closed"
                fForm.DialogResult = DialogResult.OK
                fForm.Close()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows FPBarFormP2014 on its own thread, Nthread, while the caller goes on working.
    ''' </summary>
    Friend Sub qsubPBarBeginThread2014()
        If qfunIs2014NthreadAlive() Then Exit Sub
        bmCancelPBar = False
        bmClosePBar = False
        FPBarFormP2014 = New FormProgressBarP2014
        Nthread = New Thread(AddressOf psubThread2014Run)
        Nthread.Name = "Progress2014"
        Nthread.IsBackground = True
        Nthread.SetApartmentState(ApartmentState.STA)
        Nthread.Start()
        Do While CStr(FPBarFormP2014.Tag) <> "Open" AndAlso Nthread.IsAlive
            Thread.Sleep(25)
        Loop
    End Sub

    Private Sub psubThread2014Run()
        Try
            Application.Run(FPBarFormP2014)
        Catch
        End Try
    End Sub

    Friend Sub qsubPBarEndThread2014()
        If Not qfunIs2014NthreadAlive() Then Exit Sub
        bmClosePBar = True
        psubCloseAForm(FPBarFormP2014)
        Nthread.Join(2000)
    End Sub

    ''' <summary>
    ''' Brings the 2014 bar back after a message box stopped it, with the message and count it had.
    ''' </summary>
    Friend Sub qsubRestartThread2014()
        Dim sMessage As String = qPbarMessageWas
        Dim iValue As Integer = qPbarValueWas
        Dim iMaximum As Integer = qPbarMaximumWas
        qsubPBarBeginThread2014()
        qsubPBar(0, iMaximum, sMessage)
        qsubPBar(iValue, 0, "")
    End Sub

    ''' <summary>
    ''' Moves the progress bar of the running thread: FPBarFormP2014 while Nthread runs, otherwise
    ''' FPBarForm. A count above 0 only moves the bar; 0 starts it over 0..imPBarMax with
    ''' sMessage; -1 does the same and offers the cancel button.
    ''' </summary>
    Friend Sub qsubPBar(ByVal imPBarCount As Integer, Optional ByVal imPBarMax As Integer = 0, Optional ByVal sMessage As String = "")
        Dim fBar As Form
        If qfunIs2014NthreadAlive() Then fBar = FPBarFormP2014 Else fBar = FPBarForm
        Try
            If fBar.InvokeRequired Then
                fBar.Invoke(New qsubPBarDelegate(AddressOf qsubPBar), New Object() {imPBarCount, imPBarMax, sMessage})
                Exit Sub
            End If
        Catch
            Exit Sub
        End Try
        Try
            Dim gBox As GroupBox, pBar As ProgressBar, lCount As Label, bCancel As Button
            If fBar Is FPBarFormP2014 Then
                gBox = FPBarFormP2014.GboxProgression : pBar = FPBarFormP2014.PbarProgress
                lCount = FPBarFormP2014.lblCount : bCancel = FPBarFormP2014.btnCancel
            Else
                gBox = FPBarForm.GboxProgression : pBar = FPBarForm.PbarProgress
                lCount = FPBarForm.lblCount : bCancel = FPBarForm.btnCancel
            End If
            If imPBarCount <= 0 Then
                If imPBarCount < 0 AndAlso bmCancelPBar Then Exit Sub
                If Len(sMessage) > 100 Then sMessage = sMessage.Substring(0, 100)
                If Trim(sMessage) <> "" Then gBox.Text = sMessage
                bCancel.Visible = (imPBarCount < 0)
                fBar.Cursor = If(imPBarCount < 0, Cursors.Default, Cursors.WaitCursor)
                If imPBarMax < 1 Then imPBarMax = 1
                ModInvokeDelegates.ModInvokeProgressBar(pBar, 0, imPBarMax, 0)
                imPbarMax = imPBarMax
                qPbarMessageWas = gBox.Text
                qPbarMaximumWas = imPBarMax
                imPBarCount = 0
            ElseIf Trim(sMessage) <> "" Then
                gBox.Text = sMessage
                qPbarMessageWas = sMessage
            End If
            ModInvokeDelegates.ModInvokeProgressBar(pBar, 0, -1, imPBarCount)
            imPbarCount = pBar.Value
            qPbarValueWas = pBar.Value
            lCount.Text = "Count: " & Format(pBar.Value, "#,##0")
            fBar.Refresh()
        Catch
        End Try
    End Sub
#End Region

End Class
