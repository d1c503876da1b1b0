' Holds the main form's modal prompts, error reports, forced shutdown, external-program launcher
' and master-file recalculation. The prompts share the smMsgBox array: slot 1 carries the title in
' and the one-letter answer out, slot 2 the uppercase button letters, and slot 3 the default
' letter, while smHelpDescription carries the prompt text. Error routines build a message line by
' line with smFeed and pass it to qsubQuickError; the fatal paths set bqMustEnd and then stop the
' process with qsubEnd or End. Thread errors stop the progress-bar threads first, and the
' bmThreadError flag means only the first report after a reset is shown.
Imports System.IO
Imports System.Threading
Imports System.Security.Permissions

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

#Region "Msg Box Option Box"
    ''' <summary>
    ''' Shows the modal FormOptionBox and returns whatever smMsgBox(1) holds once it closes. If the
    ''' dialog itself cannot be shown, the Catch path falls back to a standard MessageBox and writes
    ''' "O", "Y", "N" or "C" into smMsgBox(1). The 2014 progress thread is stopped for the duration
    ''' of the dialog and restarted only if it was running beforehand.
    ''' </summary>
    Friend Function qfunOptionBox(ByVal CallingForm As Form, ByVal qText As String, ByVal qMsg As String, ByVal qBtn As String, ByVal qdefault As String, ByVal qsound As String, ByVal bShowX As Boolean) As String
        Dim bWasAlive As Boolean = False
        bFormOptionBoxHasAnX = bShowX
        ' The progress thread is ended before the modal dialog opens, and bWasAlive records that
        ' it must be restarted after the dialog has been disposed.
        If qfunIs2014NthreadAlive() Then
            qsubPBarEndThread2014()
            bWasAlive = True
        End If

        smHelpDescription = qText
        ' A blank button string becomes "O" (OK only) and a blank title becomes "Information", so
        ' slots 1 and 2 are never left empty.
        If Trim(qBtn) = "" Then
            qBtn = "O"
        End If
        If Trim(qMsg) = "" Then
            qMsg = "Information"
        End If
        smMsgBox(1) = qMsg
        smMsgBox(2) = UCase(qBtn)
        smMsgBox(3) = qdefault

        Dim FormOptionBox As Form = New FormOptionBox
        Try
            qsubSoundError(qsound)

            Try
                ' The active form is used as the owner; if that call throws, the dialog is shown
                ' again with no owner before the outer Catch is involved.
                FormOptionBox.ShowDialog(qfunGetActiveForm)
            Catch
                FormOptionBox.ShowDialog()
            End Try

        Catch ex As Exception  'rare/should not occur/screen changes might be required

            'may lack intellasense - i wrote the below using string instead of discrete letters
            qBtn = Trim(smMsgBox(2))
            ' The letters are re-read from smMsgBox(2), which is already uppercased. Any "O" or
            ' "K" wins first, so "OK" gives an OK box. Otherwise three letters such as "YNC" give
            ' Yes/No/Cancel. Two letters need Y plus N for Yes/No, or Y plus C for OK/Cancel.
            Dim dlMsgBxReslts As DialogResult

            'Old style is faster and per design that a cancel = no when only yes/no provided
            'could change
            If InStr(qBtn, "O") > 0 Or InStr(qBtn, "K") > 0 Then          'OK button
                dlMsgBxReslts = MessageBox.Show(qText, qMsg, MessageBoxButtons.OK, MessageBoxIcon.None)
            ElseIf Len(qBtn) = 3 Then 'Y N and/or C
                dlMsgBxReslts = MessageBox.Show(qText, qMsg, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Asterisk)
            ElseIf Len(qBtn) = 2 Then
                If InStr(qBtn, "Y") > 0 And InStr(qBtn, "N") > 0 Then   'Y/N
                    dlMsgBxReslts = MessageBox.Show(qText, qMsg, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
                ElseIf InStr(qBtn, "Y") > 0 And InStr(qBtn, "C") > 0 Then   'Y/C
                    dlMsgBxReslts = MessageBox.Show(qText, qMsg, MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk)
                    ' OK is turned into Yes so that callers of a Y/C prompt test for "Y" whichever
                    ' box was used.
                    If dlMsgBxReslts = DialogResult.OK Then dlMsgBxReslts = DialogResult.Yes
                End If
            Else
                ' Any other length shows the exception instead, and the result stays at its
                ' default value (None), which is mapped to "C" below. An unmatched two-letter
                ' string such as "NC" falls through the same way.
                MsgBox(ex.Message & smFeed & ex.ToString, MsgBoxStyle.Critical, "Can't open FormOptionBox screen")
            End If
            'handle cancel
            If dlMsgBxReslts = DialogResult.OK Then
                smMsgBox(1) = "O"
            ElseIf dlMsgBxReslts = DialogResult.Yes Then
                smMsgBox(1) = "Y"
            ElseIf dlMsgBxReslts = DialogResult.No Then
                smMsgBox(1) = "N"
            ElseIf dlMsgBxReslts = DialogResult.Cancel Then
                smMsgBox(1) = "C"
            Else
                smMsgBox(1) = "C"
            End If
        Finally
            ' Dispose sits in Finally, so the form is released whether the dialog showed or the
            ' fallback ran.
            FormOptionBox.Dispose()
        End Try

        If bWasAlive Then
            qsubRestartThread2014()
        End If

        Return smMsgBox(1)
    End Function
    ''' <summary>
    ''' Same contract as the option box, but it uses the plain MsgBox function and never creates
    ''' FormOptionBox. The answer goes into smMsgBox(1) and is returned. Formatting markers are
    ''' removed from the text first. smHelpDescription is cleared before returning, and any
    ''' exception while showing the box yields "C".
    ''' </summary>
    Friend Function qfunMsgBox2014Thread(ByVal qText As String, ByVal qMsg As String, ByVal qBtn As String, ByVal qdefault As String, ByVal qsound As String) As String

        'Same as qfunMsgBox but avoids displaying message boxes from a thread
        'ideal for all uses of qfunMsgBox during the 2014 Thread
        'if you are calling msgbox during 2014 thread, call this instead

        'NOTE:
        '    data objects should not be used for thread 2014 , rather handled with the routines below

        qText = qText.Replace(smdiamond, "").Replace(smdot, "").Replace(smsquare, "")
        ' The marker constants are removed one by one so that the plain MsgBox shows only the
        ' readable words. Adding a new marker constant needs a matching Replace here.
        qText = qText.Replace(cmRed, "").Replace(cmBox, "").Replace(cmGray, "").Replace(cmSplit, "").Replace(cmItalic, "").Replace(cmGreen, "").Replace(cmBlue, "")
        qText = qText.Replace(cmBold, "").Replace(cmFont12, "").Replace(cmfont14, "").Replace(cmUnderline, "").Replace(cmImage, "").Replace(cmLink, "").Replace(cmFont08, "")
        qText = qText.Replace(cmHalfRow, "").Replace(cmfullRow, "")


        smHelpDescription = qText
        If Trim(qBtn) = "" Then
            qBtn = "O"
        End If
        If Trim(qMsg) = "" Then
            qMsg = "Information"
        End If
        smMsgBox(1) = qMsg
        smMsgBox(2) = UCase(qBtn)
        smMsgBox(3) = qdefault

        If Trim(qsound) <> "" Then
            qsubSoundError(qsound)
        End If


        'translate OLD option box style to new MSGBOX style

        Dim dlMsgBxReslts As MsgBoxResult
        Dim bMsgBxStyle As MsgBoxStyle
        'best to make sure it's empty before beginning
        bMsgBxStyle = bMsgBxStyle And Not bMsgBxStyle
        Dim bMsgBoxErr As Boolean = False
        Try
            Dim bOverrideYesWithOK As Boolean = False
            qBtn = Trim(smMsgBox(2))
            'Old style is faster and per design that a cancel = no when only yes/no provided
            'could change
            If InStr(qBtn, "O") > 0 Or InStr(qBtn, "K") > 0 Then          'OK button
                bMsgBxStyle = MsgBoxStyle.OkOnly
            ElseIf Len(qBtn) = 3 Then 'Y N and/or C
                ' With three buttons, qdefault picks the focused button. For "N", OkCancel (1) Or
                ' AbortRetryIgnore (2) equals 3, the YesNoCancel value, and DefaultButton2 (256)
                ' makes the total 259: Yes/No/Cancel with No focused. "C" does the same with
                ' DefaultButton3 so that Cancel is focused.
                Select Case UCase(qdefault)    '1st default (Y default) , 2nd default (N) , 3rd default (cancel)
                    Case "Y"
                        bMsgBxStyle = MsgBoxStyle.YesNoCancel
                    Case "N"
                        bMsgBxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton2
                    Case "C"
                        bMsgBxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton3
                    Case Else
                        bMsgBxStyle = MsgBoxStyle.YesNoCancel
                End Select
            ElseIf Len(qBtn) = 2 Then
                If InStr(qBtn, "Y") > 0 And InStr(qBtn, "N") > 0 Then   'Y/N
                    ' For Yes/No only "N" moves the focus to the second button; any other default,
                    ' including blank, leaves Yes focused.
                    Select Case UCase(qdefault)
                        Case "Y"
                            bMsgBxStyle = MsgBoxStyle.YesNo
                        Case "N"
                            bMsgBxStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2
                        Case Else
                            bMsgBxStyle = MsgBoxStyle.YesNo
                    End Select
                ElseIf InStr(qBtn, "Y") > 0 And InStr(qBtn, "C") > 0 Then   'Y/C
                    ' Windows has no Yes/Cancel style, so OK/Cancel is shown and the flag maps OK
                    ' back to Yes after the box closes.
                    bOverrideYesWithOK = True
                    Select Case UCase(qdefault)    '1st default (Y default) , 2nd default (cancel)
                        Case "Y"
                            bMsgBxStyle = MsgBoxStyle.OkCancel
                        Case "C"
                            bMsgBxStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2
                        Case Else
                            bMsgBxStyle = MsgBoxStyle.OkCancel
                    End Select
                End If
            Else
                ' Strings of other lengths, and two-letter strings that skip both branches, get an
                ' OK-only box. An unmatched two-letter string falls through with the style still
                ' zero, which is also OkOnly.
                bMsgBxStyle = MsgBoxStyle.OkOnly
            End If
            dlMsgBxReslts = MsgBox(qText, bMsgBxStyle, qMsg)
            ' Only a Y/C prompt converts OK to Yes; a plain OK box still reports "O".
            If bOverrideYesWithOK = True And dlMsgBxReslts = MsgBoxResult.Ok Then dlMsgBxReslts = MsgBoxResult.Yes

            'handle cancel
            If dlMsgBxReslts = MsgBoxResult.Ok Then
                smMsgBox(1) = "O"
            ElseIf dlMsgBxReslts = MsgBoxResult.Yes Then
                smMsgBox(1) = "Y"
            ElseIf dlMsgBxReslts = MsgBoxResult.No Then
                smMsgBox(1) = "N"
            ElseIf dlMsgBxReslts = MsgBoxResult.Cancel Then
                smMsgBox(1) = "C"
            Else
                smMsgBox(1) = "C"
            End If
        Catch
            ' The flag is read after the Try so that any failure in building or showing the box is
            ' reported as a cancel.
            bMsgBoxErr = True
        End Try
        If bMsgBoxErr = True Then
            smMsgBox(1) = "C"
        End If

        ' The help text is cleared here, unlike in qfunOptionBox, so a later prompt does not
        ' inherit this text.
        smHelpDescription = ""
        Return smMsgBox(1)
    End Function
#End Region

#Region "As Required Questions"
    ''' <summary>
    ''' Builds a Yes/No/Cancel question around the verb in sdo, with Cancel as the default. It
    ''' returns whatever ModForm.qfunMsgBox answers: "Y" means act on all rows, "N" the selected row
    ''' only, and "C" abandons the action.
    ''' </summary>
    Friend Function qfunAskWhichRowsToCopy(ByVal sdo As String) As String
        'purpose:  if one row is highlighted, prompt to copy one or all rows.  Cancel aborts copying.
        Dim qtemp As String
        qtemp = "One row is highlighted, which could have been selected inadvertently.  Do you prefer to " & sdo & " all rows?" & smFeed
        qtemp = qtemp & smFeed
        qtemp = qtemp & "Yes = " & sdo & " all rows" & smFeed
        qtemp = qtemp & "No  = " & sdo & " selected row only" & smFeed
        qtemp = qtemp & "Cancel = cancel " & sdo & smFeed
        qtemp = qtemp & smFeed

        Return ModForm.qfunMsgBox(qtemp & ModForm.qfunPadForBiggerMsgBox(200), "Copy what?", "YNC", "C", "")
    End Function
#End Region

#Region "Program Wide Critical Tests Here"
    ''' <summary>
    ''' Checks that the program can write by creating WriteTest.txt in the user folder path. It
    ''' returns early for the web build or when qfunTrialDemo is False. On failure it shows
    ''' instructions for gaining write access and then ends the process.
    ''' </summary>
    Friend Sub qsubCanWeWriteToDisk()
        'PURPOSE: Can write/save to disk begin infanctory in folder/program path?
        'Input:    none
        'Output:   none - terminates program if not OK
        '==================================================================

        If bmWeb Then Exit Sub

        Dim bTest As Boolean = True

        Dim qdestination As String
        qdestination = modfungetVALRERELUserFolderpath() & "WriteTest.txt"

        If bTest = False Then Exit Sub
        If ModForm.qfunTrialDemo() = False Then
            Exit Sub
        End If

        Dim oStream As StreamWriter
        Try

            ' File.CreateText creates the file, or overwrites it if it exists, so repeated runs
            ' leave a single file holding the latest "OK" line and timestamp.
            oStream = File.CreateText(qdestination)
            oStream.Write("OK  " & Trim(modfunTodayTime) & smFeed)

        Catch
            ' Any failure to create or write the file is treated as missing write permission, and
            ' the help text below is built for that case.
            Dim qt As String = smFeed
            qt = qt & cmBold & cmGreen & cmFont12 & "Oops!" & smFeed
            qt = qt & smFeed
            qt = qt & "Security has been set to require Administrator permission." & smFeed
            qt = qt & "     Some security programs automatically establish this setting to protect you from malicious software." & smFeed
            qt = qt & "     However, this system will be unable to save options, parameters and other changes you might make." & smFeed
            qt = qt & smFeed
            qt = qt & "The following is provided as an aid to IT personnel and for those who may be evaluating our software on a personal or home computer." & smFeed
            qt = qt & smFeed
            qt = qt & smFeed

            qt = qt & cmBold & cmGreen & cmFont12 & """Run as Administrator"" options" & smFeed
            qt = qt & "    Desktop icon:" & smFeed
            qt = qt & "            Right click and set icon ""Properties, Compatibility, Privilege level"" to ""Run as Administrator""." & smFeed
            qt = qt & "or" & smFeed
            qt = qt & "    Folder level:" & smFeed
            qt = qt & "            Right-click the program " & smProgram & " and select ""Run as Administrator""." & smFeed
            qt = qt & cmItalic & cmFont08 & "    (Either may require Administrator level authority for access and permission)" & smFeed
            qt = qt & smFeed
            qt = qt & smFeed
            qt = qt & cmBold & cmGreen & cmFont12 & "Another option" & smFeed
            qt = qt & smFeed
            qt = qt & "As an alternative to ""Run as Administrator"" (and to generally eliminate warnings each time the program is run) ...." & smFeed
            qt = qt & "The Folder in which the software is located has most likely been set to ""Read"" only." & smFeed
            qt = qt & smFeed
            qt = qt & "The installation path is:" & smFeed
            Dim sp As String = "\" & smProgram
            ' GetFullPath resolves the bare program name against the current directory, and the
            ' Replace strips "\" plus the name to leave the folder. For example, a current
            ' directory of C:\Apps\Tool with smProgram "Tool.exe" gives C:\Apps\Tool\Tool.exe,
            ' then C:\Apps\Tool.
            Dim sProgramPath As String = System.IO.Path.GetFullPath(smProgram).Replace(sp, "")
            qt = qt & "     Full path:  " & sProgramPath & smFeed
            'System.IO.Path.GetFullPath("cmd.exe") returns something like "C:\Windows\cmd.exe"
            'C:\Windows   <- remove "\cmd.exe" from the string and you have the Windows folder's full path
            Dim sFolder As String = ""
            Try
                Dim sWords() As String
                sWords = Split(sProgramPath, "\", -1, CompareMethod.Text)
                ' The last element of the split is the innermost folder name, "Tool" in the
                ' example above. If the split fails, the program shows a short message and ends.
                sFolder = sWords(UBound(sWords, 1))
                qt = qt & "     Folder which is set as Read only is:   " & sFolder & smFeed
                qt = qt & smFeed
            Catch
                MsgBox("Error with Disk Write Path verification" & smFeed & "Please contact us at www.helpdesk.example")
                End
            End Try

            qt = qt & "Permission settings in Folder " & sFolder & smFeed
            qt = qt & "need to include ""Write""." & smFeed
            qt = qt & cmItalic & cmFont08 & "(Permission changes to a folder typically require Administrator level authority but afterward generally eliminate the need for the software to be ""Run as Administrator"")" & smFeed
            qt = qt & smFeed

            qt = qt & "This screen may remain open so you can view the Folder path." & smFeed
            qt = qt & "Afterward, click ""Finished F4"" in the upper right corner to close the software before running it again." & smFeed

            qt = qt & smFeed
            qt = qt & smFeed
            qt = qt & "Sample Software Company Inc." & smFeed
            qt = qt & smWebPage & smFeed
            qt = qt & "mailto:support@helpdesk.example" & smFeed
            qt = qt & "1-800-555-0100   (Eastern time)" & smFeed

            ' The flags are set before the help screen appears, and End follows it, so the process
            ' stops once qsubQuickHelp returns.
            smAPPU = "XXX"
            bqMustEnd = True
            qsubQuickHelp(qt)
            End

        Finally

            ' Flush and Close are wrapped in their own Try because oStream is never assigned when
            ' CreateText fails, and that call would otherwise throw here.
            Try
                oStream.Flush()
                oStream.Close()
            Catch

            End Try


        End Try

    End Sub
#End Region

#Region " Error Routines, both screen & write to file - standardize! "
    ''' <summary>
    ''' Reports a fatal file or system error, naming the active form when there is one, and then
    ''' ends the program through qsubEnd, so it never returns to its caller.
    ''' </summary>
    Friend Sub qsubFileError(ByVal sMessage As String)

        Dim sSource As String
        sSource = Nothing
        Try
            ' Form.ActiveForm is Nothing when no form of this application has focus; the resulting
            ' exception is caught and replaced by a fixed label.
            sSource = Form.ActiveForm.Name 'determine calling form
        Catch
            sSource = "During a form event"
        End Try

        'Screen error message
        sSource = sSource & smFeed
        sSource = sSource & "Email: support@helpdesk.example" & smFeed
        sSource = sSource & "Please highlight/copy this entire message.  Paste and send it to us in email." & smFeed
        sSource = sSource & "It is recommended you do not execute the software again until we've had a chance to examine this error message." & smFeed
        sSource = sSource & smFeed

        Dim sScreenMsg As String
        sScreenMsg = "System or disk file error." & smFeed
        sScreenMsg = sScreenMsg & "Program: " & sSource & smFeed
        sScreenMsg = sScreenMsg & sMessage
        qsubQuickError("None", sScreenMsg, "")

        bqMustEnd = True 'forces message box to appear blocking while program ends

        qsubEnd()


    End Sub
    ''' <summary>
    ''' Shows an OK-only notice naming the unreadable file plus extra detail, with sound "1", and
    ''' lets the caller continue.
    ''' </summary>
    Friend Sub qsubUnableReadFileDataError(ByVal sqfilename As String, ByVal sExtraMessage As String)

        Dim qtemp As String = "Unable to read data in file:" & smFeed
        qtemp = qtemp & sqfilename & smFeed
        qtemp = qtemp & smFeed
        qtemp = qtemp & sExtraMessage & smFeed
        qtemp = qtemp & smFeed

        qfunMsgBox(qtemp, "Unable to read", "O", "O", "1")

    End Sub
#End Region

#Region " Standard Display Screen "
    ''' <summary>
    ''' Plays a system sound for the codes "1" (Asterisk), "2" (Beep) or "3" (Exclamation). Blank or
    ''' other codes play nothing, and failures while playing are ignored so that a prompt is never
    ''' blocked by audio.
    ''' </summary>
    Friend Sub qsubSoundError(ByVal sqSoundNumber As String)
        'this code reviewed/proofed

        Dim qsound As String
        If Trim(sqSoundNumber) <> "" Then
            Try
                qsound = sqSoundNumber
                Select Case qsound
                    Case "1"
                        System.Media.SystemSounds.Asterisk.Play()
                    Case "2"
                        System.Media.SystemSounds.Beep.Play()
                    Case "3"
                        System.Media.SystemSounds.Exclamation.Play()
                End Select
            Catch ex As Exception
                'do nothing
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Clears the thread-error flag and message, so that qsubThreadExError will report the next
    ''' error again.
    ''' </summary>
    Friend Sub qsubThrowError()
        'use when a mid run file error, such as checking a deposit amount is negative during a read/write hits EOF

        bmThreadError = False
        smThreadErrorMessage = ""
    End Sub
    ''' <summary>
    ''' Stops all three progress-bar threads whenever it is called. It then reports only if no
    ''' thread error is already flagged. The message is kept in smThreadErrorMessage, which
    ''' qsubInternalError checks. qsubFileError then ends the program.
    ''' </summary>
    Friend Sub qsubThreadExError(ByVal qexMessage As String, ByVal qexException As String)

        'STOP PROGRESS BAR THREADS IF RUNNING
        qsubPBarEndThread2014()
        qsubPBarEndoThread()
        qsubPBarEndpThread()

        If bmThreadError = False Then
            bmThreadError = True
            smThreadErrorMessage = qexMessage & smFeed
            smThreadErrorMessage = smThreadErrorMessage & qexException & smFeed

            qsubFileError("System Thread Error:" & smFeed & smThreadErrorMessage)

        End If

    End Sub
    ''' <summary>
    ''' Builds a standard internal-error message from the program name, the calling form, any thread
    ''' details, the caller's own text and the licensee lines. It passes qMSPart separately to
    ''' qsubQuickError as the system detail.
    ''' </summary>
    Friend Sub qsubInternalError(ByVal qMyPart As String, ByVal qMSPart As String)

        'purpose: common place for all misc error messages that should not occur
        'CAUTION: if modified , don't change the line below
        Dim smRaiseError As String = "Program Name: " & smProgram & smFeed
        Dim qCallingFromModule As String
        If Form.ActiveForm Is Nothing Then
            ' When no form is active, the name of this MasterForm instance is used instead.
            qCallingFromModule = Name
        Else
            qCallingFromModule = Form.ActiveForm.Name
        End If
        smRaiseError = smRaiseError & "Calling module: " & qCallingFromModule & smFeed
        ' Thread names are added only after a thread error has been recorded. Reading Nthread or
        ' oThread is wrapped in a Try so that a thread in an odd state cannot stop the report.
        If Trim(smThreadErrorMessage) <> "" Then
            smRaiseError = smRaiseError & "Error/problem with Thread" & smFeed
            Try
                If qfunIs2014NthreadAlive() Then
                    smRaiseError = smRaiseError & ": " & Nthread.Name
                End If
                If qfunIsoThreadAlive() Then
                    smRaiseError = smRaiseError & ": " & oThread.Name
                End If
            Catch
            End Try
        End If
        smRaiseError = smRaiseError & smFeed

        smRaiseError = smRaiseError & qMyPart & smFeed
        smRaiseError = smRaiseError & smFeed
        smRaiseError = smRaiseError & "If the below error persists, please copy/paste this entire message in an email to:  support@helpdesk.example" & smFeed
        smRaiseError = smRaiseError & "Client: " & qfunampersand(smLicensee) & smFeed
        smRaiseError = smRaiseError & qfunampersand(samCompanies(0, 4)) & smFeed

        qsubQuickError("", smRaiseError, qMSPart)

    End Sub
    ''' <summary>
    ''' Shows a final OK message and then ends the process. The End statement stops execution at
    ''' once without running Dispose or Finalize, so anything unsaved at this point is lost.
    ''' </summary>
    Friend Sub qsubEnd()       'EMERGENCY termination of program
        Dim smRaiseError As String

        smRaiseError = "Due to the type of error discovered, this program will now end." & smFeed
        smRaiseError = smRaiseError & "We apologize for the inconvenience but it is the safest way to protect your records." & smFeed
        smRaiseError = smRaiseError & smFeed
        smRaiseError = smRaiseError & "Please contact us concerning this error at:" & smFeed
        smRaiseError = smRaiseError & "Sample Software Company, Inc." & smFeed
        smRaiseError = smRaiseError & "Email:" & smFeed
        smRaiseError = smRaiseError & "support@helpdesk.example" & smFeed
        smRaiseError = smRaiseError & smFeed

        qsubOK(smRaiseError, "Program will end")
        End

    End Sub
    ''' <summary>
    ''' Opens a document or link (bUseProgramName False) or runs a named program with an optional
    ''' quoted file argument (True). It shows the app-starting cursor while it works. If
    ''' Process.Start throws, it reports the path together with any notes gathered while waiting for
    ''' the file.
    ''' </summary>
    Friend Sub qsubShell(ByVal sFileToOpen As String, ByVal sProgramName As String, ByVal bUseProgramName As Boolean)

        Me.Cursor = Cursors.AppStarting

        Dim myProcess As New System.Diagnostics.Process()

        Dim qNoFileError As String
        Dim bFileExist As Boolean = False

        If bUseProgramName = False Then  'Begin loading file to open by full path 
            myProcess.StartInfo.Arguments = vbNullString
            ' Quotes keep paths that contain spaces as one file name.
            myProcess.StartInfo.FileName = Chr(34) & sFileToOpen & Chr(34)
            ' Off Windows the document or link goes to xdg-open by name: Mono 6.8 does not hand
            ' it on itself (mono/mono#19836).
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                myProcess.StartInfo.FileName = "xdg-open"
                myProcess.StartInfo.Arguments = Chr(34) & sFileToOpen & Chr(34)
            End If
        Else
            myProcess.StartInfo.FileName = sProgramName
            If Trim(sFileToOpen) <> "" Then
                myProcess.StartInfo.Arguments = Chr(34) & sFileToOpen & Chr(34)
            End If
        End If
        ' Only the document or link case asks for a maximized window; a named program keeps its
        ' own window choice.
        If bUseProgramName = False Then myProcess.StartInfo.WindowStyle = ProcessWindowStyle.Maximized 'assume sProgram did not have it's own maximize instruction

        qNoFileError = ""

        Dim qtimeout, sleeplimit As Integer

        ' Paths containing "POPULATE", in any case, are polled until the file exists. qtimeout
        ' counts the misses, and the loop gives up on the 11th miss, after 10 pauses. Each pause
        ' lasts 1 s when a worker thread is alive, or is a short empty count otherwise. Start is
        ' still attempted even if the file never appeared.
        If InStr(UCase(sFileToOpen), "POPULATE") > 0 Then

            qtimeout = 0
            If qfunIsEitherThreadAlive() Then
                Try
                    System.Threading.Thread.Sleep(500)  'so other thread does not die
                Catch
                End Try
            End If
            Do Until bFileExist = True
                If File.Exists(sFileToOpen) = True Then
                    ' Once the file is found, the note changes to explain that a later open
                    ' failure is about access rather than a missing file.
                    qNoFileError = "SSC Note:  The file exists.  The software was able to find the file.  The software is unable to open the file." & smFeed
                    qNoFileError = qNoFileError & "If the Microsoft error message indicates the file can not be found, then most likely the software is being prevented from opening the file and Microsoft is unable to generate a correct error message." & smFeed
                    qNoFileError = qNoFileError & "The problem may be due to permissions or security restrictions wherein the software is not permitted to open another executable or is denied access to the file type." & smFeed
                    bFileExist = True
                Else

                    qtimeout = qtimeout + 1
                    qNoFileError = "Note for SSC:  Attempted to find the file " & qtimeout & " times with pauses in between." & smFeed

                    If qtimeout > 10 Then
                        'avoid infinite loop
                        Exit Do
                    End If

                    If qfunIsEitherThreadAlive() Then
                        Try
                            System.Threading.Thread.Sleep(1000)  'so other thread does not die
                        Catch
                            ' If Sleep throws, an empty counting loop gives a brief pause instead.
                            For sleeplimit = 0 To 100000
                            Next sleeplimit
                        End Try
                    Else
                        For sleeplimit = 0 To 100000
                        Next sleeplimit
                    End If
                End If
            Loop
        End If
        Try
            myProcess.Start()
        Catch ex As Exception
            qsubSetDataObjectFromText("")
            Dim bGoodExcel As Boolean = True
            ' A failed "EXCEL" launch with no Excel installed shows only a short notice. Every
            ' other failure gets the full report through qsubQuickError.
            If Trim(UCase(sProgramName)) = "EXCEL" Then
                If modfunDoesExcelExist() = False Then
                    MsgBox("Excel can not be found", MsgBoxStyle.Information)
                    bGoodExcel = False
                End If
            End If
            If bGoodExcel = True Then
                qNoFileError = qNoFileError & ex.Message & smFeed
                If Trim(sFileToOpen) = "" Then
                    sFileToOpen = sProgramName
                End If
                ' The message below uses sqFullFileName after qsubFullFileName has been called
                ' with the path. A blank file name is first replaced by the program name so that
                ' the report names something.
                qsubFullFileName(sFileToOpen)
                Dim qTempMsg As String = "An error occurred trying to open:" & smFeed
                qTempMsg = qTempMsg & sqFullFileName & smFeed
                qsubQuickError("", qTempMsg, qNoFileError)
            End If
        End Try
        ' Disposing the Process object frees only this handle; it does not close the program or
        ' document that was started.
        myProcess.Dispose()
        Me.Cursor = Cursors.Default

    End Sub
#End Region

#Region " Recalc and resave Master File "
    ''' <summary>
    ''' Recalculates the master file over a date range and saves it. A blank start date becomes
    ''' smDate, and a blank end date becomes the start date, so both blank gives the single-day
    ''' range smDate to smDate. Reading comes before calculating so that the totals are computed on
    ''' the current file contents.
    ''' </summary>
    Friend Sub qsubCalcTheEntireFile(ByVal sBeginDate As String, ByVal sEndingDate As String)
        'purpose: master file already fully calculcates if called from either app
        'this equivalent 

        If Trim(sBeginDate) = "" Then sBeginDate = smDate
        If Trim(sEndingDate) = "" Then sEndingDate = sBeginDate

        qsubReadMasterFile(1)
        qsubCalculateMasterFile(sBeginDate, sEndingDate, "")

        qsubSaveMasterFile(2)

    End Sub
#End Region

#Region "Master File routines"
    ''' <summary>
    ''' imodOriginalRecordCount is set to zero before the read, so it reflects only the file being
    ''' loaded now. iDisplay, the master file name and its label are passed through to
    ''' qsubReadRENLAVOile.
    ''' </summary>
    Friend Sub qsubReadMasterFile(ByVal iDisplay As Integer)
        imodOriginalRecordCount = 0
        qsubReadRENLAVOile(iDisplay, sqFileMaster, "Master File")
    End Sub
#End Region

End Class
