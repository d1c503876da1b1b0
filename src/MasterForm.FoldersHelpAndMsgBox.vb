' Provides MasterForm's routines for releasing file locks, resolving file and folder paths, and
' showing help text, error dialogs and message dialogs. The path routines share state:
' qsubFullFileName fills sqFullFileName, sqModFullFileName and their two okay flags.
' qfunDoesFileExist, qfunGetWorkingFolder and qfunCreateNewSubFolder read those fields right after
' calling it, directly or through qfunGetWorkingFolder, so each call overwrites what the previous
' one left. The dialog routines pass their text to modal forms through shared fields such as
' smHelpDescription, smHelpFileName and smMsgBox, set them before ShowDialog, and clear the help
' fields once it returns. Help topics are short codes, which qsubQuickHelp either maps from a
' keyword or passes through unchanged.
Imports System.Drawing.Text
Imports System.IO
Imports System.Threading

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a one-letter file key to a fixed file number and releases both the lock and the open
    ''' file under that number, so a lock left by interrupted processing does not block the next
    ''' user. When bmWeb is set, nothing is released.
    ''' </summary>
    Friend Sub qsubUnLock(ByVal qFile As String)
        'POST:  qFile is unlocked.  used when processing was disrupted.

        Dim irn As Integer

10:     If bmWeb Then Exit Sub

20:     irn = 0

        ' The key is upper-cased before matching, so "d" and "D" both reach the first case. Any
        ' key not listed, including an empty string, falls to Case Else and uses 99.
        Select Case UCase(qFile)
            Case "D", "d"
30:             irn = 97
            Case "E", "e"
40:             irn = 94
            Case "P", "p"
50:             irn = 98
            Case "R", "r"
60:             irn = 95
            Case "T", "t"
70:             irn = 96
            Case Else
80:             irn = 99
        End Select

        If irn <> 0 Then
            ' Unlock runs before FileClose. If Unlock throws, the file number is still closed in
            ' the Catch.
            Try
90:             FileSystem.Unlock(irn)
100:            FileClose(irn)
            Catch ex As Exception
110:            Dim qErrMsg As String = smFeed & _
                  "The system has encountered an error with Unlocking a file." & smFeed & _
                  "Certain files allow access to one user at a time by ""Locking"" a specific file maintained in sub folder ""Locks"".  When the user is finished, the system ""Unlocks"" the file." & smFeed & smFeed & _
                  "The system is unable to ""Unlock"" the file.  This is typically because the user has not been given Network Permissions allowing for same.  Occasionally this Permission is under ""Advanced Permissions"".  Once those Permissions have been assigned, this user should exit the software and open it again.  A ""cold start"" may also be required in order to clear Locks.  If the problem persists, please contact BELTERA." & smFeed & smFeed & _
                  "MS Error:" & smFeed & _
                  ex.ToString & smFeed
                ' Closing is retried on its own, with any error discarded, so that a failed Unlock
                ' still frees the file number for reuse.
                Try
                    FileClose(irn)
                Catch ex2 As Exception
                End Try
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Windows Forms labels treat a single &amp; as a mnemonic marker, so "Save &amp; Exit" becomes
    ''' "Save &amp;&amp; Exit" and displays with one ampersand.
    ''' </summary>
    Friend Function qfunampersand(ByVal sValue As String) As String
        'PURPOSE: double up a & so only one shows on a checkbox label.

        qfunampersand = sValue.Replace("&", "&&")

    End Function

    ''' <summary>
    ''' Both flags are set to True first, so a failure left by an earlier call does not carry over.
    ''' If GetFullPath rejects the name (for example empty or invalid characters), only the flags
    ''' change, and sqFullFileName keeps the previous call's value.
    ''' </summary>
    Friend Sub qsubFullFileName(ByVal iName As String)

        bqFullFileNameOkay = True
        bqModFullFileNameOkay = True

        Try
            sqFullFileName = System.IO.Path.GetFullPath(iName)
            sqModFullFileName = sqFullFileName
        Catch ex As Exception
            bqFullFileNameOkay = False
            bqModFullFileNameOkay = False
        End Try

    End Sub
    ''' <summary>
    ''' Returns False, without touching the disk, when the name cannot be resolved to a full path.
    ''' Otherwise File.Exists answers, and it returns False for a missing file rather than throwing.
    ''' </summary>
    Friend Function qfunDoesFileExist(ByVal qFileName As String) As Boolean
        'POST:  sqFullFileName contains full file name, making sure drive and subsidiary folder are there.

        qsubFullFileName(qFileName)

        If bqFullFileNameOkay = False Then Return False

        Return System.IO.File.Exists(sqModFullFileName)

    End Function
    ''' <summary>
    ''' Resolves the name against the current directory, then cuts the full path just before the
    ''' first case-insensitive match of a separator plus the name. For example, if the current
    ''' directory is C:\App, "Locks" resolves to C:\App\Locks, InStr finds "\Locks" at position 7,
    ''' and Substring(0, 6) yields C:\App. The result is empty if the path cannot be resolved or the
    ''' search text is not found, such as for a name that already holds separators in a different
    ''' form.
    ''' </summary>
    Friend Function qfunGetWorkingFolder(ByVal qProgramName As String) As String
        'PURPOSE:  return folder not including program name.

        qfunGetWorkingFolder = ""

        qsubFullFileName(qProgramName)

        If bqFullFileNameOkay = True Then

            Dim qFind As String = System.IO.Path.DirectorySeparatorChar & qProgramName
            Dim qResults As Integer

            qResults = InStr(sqFullFileName, qFind, CompareMethod.Text)

            If qResults > 0 Then
                qfunGetWorkingFolder = sqFullFileName.Substring(0, qResults - 1)
            End If

        End If

    End Function
    ''' <summary>
    ''' Returns True if the subfolder already exists or was created under the working folder.
    ''' Returns False if the working folder cannot be found, the existence check throws, or creation
    ''' fails. On a creation failure, the reason is left in smHelpDescription for the caller to
    ''' show.
    ''' </summary>
    Friend Function qfunCreateNewSubFolder(ByVal qSubFolderName As String) As Boolean
        'PURPOSE:  This routine is used to create a subfolder.

        qfunCreateNewSubFolder = False

        Dim qFolder As String

        qFolder = qfunGetWorkingFolder(qSubFolderName)
        If Trim(qFolder) = "" Then Exit Function

        Try
            ' sqFullFileName still holds the subfolder's full path, set by the
            ' qfunGetWorkingFolder call above, so this tests the subfolder itself rather than its
            ' parent.
            If Directory.Exists(sqFullFileName) = True Then
                qfunCreateNewSubFolder = True
                Exit Function
            End If
        Catch ex As Exception
            Exit Function
        End Try

        Try
            Dim di = New DirectoryInfo(qFolder)
            ' A subfolder is created only when the parent folder already exists; a missing parent
            ' returns False without any message.
            If di.Exists = True Then
                di.CreateSubdirectory(qSubFolderName)
                qfunCreateNewSubFolder = True
            End If
        Catch ex As Exception
            smHelpDescription = "Could not create folder: " & sqFullFileName & smFeed
            smHelpDescription = smHelpDescription & ex.Message & smFeed & ex.ToString
        End Try

    End Function
    ''' <summary>
    ''' Has the standard event-handler signature so it can be attached to a menu or button click. It
    ''' ignores its arguments and opens the about topic.
    ''' </summary>
    Friend Sub qsubAboutHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        qsubAboutHelp()

    End Sub
    Friend Sub qsubAboutHelp()
        'PURPOSE: access of a help

        qsubQuickHelp("S99")

    End Sub
    ''' <summary>
    ''' Places the shared qRTBTemp box at the given left, top, width and height and fills it with
    ''' qtext. If qclose is anything other than "FALSE" (in any case), a caption label showing
    ''' qclose sits above the box.
    ''' </summary>
    Friend Sub qsubRTBHelp(ByVal qL As Integer, ByVal qT As Integer, _
                           ByVal qW As Integer, ByVal qH As Integer, _
                           ByVal qtext As String, ByVal qclose As String)
        'PURPOSE: display a window designed to permit the display of text.  the RTB must be pre_existing

        Dim bShowTopLabel As Boolean 'controls if a label appears above.

        bShowTopLabel = True

        If UCase(qclose) = "FALSE" Then bShowTopLabel = False

        If bShowTopLabel Then
            With qlblRTB
                .Top = qT
                .Left = qL
                .Width = qW - 1
                .Text = qclose
            End With
        End If

        With qRTBTemp
            If bShowTopLabel Then
                ' Overlaps the box by one pixel under the label. For example, with qT 100 and a
                ' label 20 high, the box top is 119.
                .Top = qlblRTB.Top + qlblRTB.Height - 1
            Else
                .Top = qT
            End If
            .Left = qL
            .Width = qW
            .Height = qH
            .BackColor = BtnPaste.BackColor
        End With

        psubModDocCreateRichTextBox(qRTBTemp, True, qtext)

        ' Removes the context menu so the displayed help offers no right-click actions.
        qRTBTemp.ContextMenu = Nothing

        With qRTBTemp
            .BringToFront()
            .Visible = True
            .SelectionStart = 0
        End With

        ' The label is brought to the front after the box, so it stays on top along their
        ' one-pixel overlap.
        If bShowTopLabel Then
            psubModColorSetAControlColor(qlblRTB, "DARK")
            With qlblRTB
                .BringToFront()
                .Visible = True
            End With
        End If

    End Sub
    Friend Sub qsubRTBHelpOff()
        'PURPOSE: turn off qRTBTemp

        qlblRTB.Visible = False

        qRTBTemp.Visible = False

    End Sub
    ''' <summary>
    ''' Loads entry qRTBIndex of smLinks into the given box. An index past the end or an empty entry
    ''' leaves the box unchanged. A negative index or an unset smLinks throws inside the Try and is
    ''' silently ignored.
    ''' </summary>
    Friend Sub qsubRTBGetNextLink(ByVal qRTBIndex As Integer, ByVal qRTBRich As RichTextBox)
        'PURPOSE: find the next link

        Try
            If qRTBIndex > UBound(smLinks) Then Exit Sub
            If smLinks(qRTBIndex) = "" Then Exit Sub

            psubModDocCreateRichTextBox(qRTBRich, True, smLinks(qRTBIndex))
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Uses the same bounds and empty checks as qsubRTBGetNextLink, but treats the entry as a help
    ''' code and opens it through qsubQuickHelp.
    ''' </summary>
    Friend Sub qsubRTBOpenHelpLink(ByVal qRTBIndex As Integer, _
                                   ByVal qRTBRich As RichTextBox, _
                                   ByVal qsrtbLinksIndex() As String)
        'PURPOSE: open a link

        Try
            If qRTBIndex > UBound(qsrtbLinksIndex) Then Exit Sub
            If qsrtbLinksIndex(qRTBIndex) = "" Then Exit Sub

            qsubQuickHelp(qsrtbLinksIndex(qRTBIndex))
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' With bSet True, saves smLinks into smlinksCopy; with False, restores smLinks from that copy.
    ''' The target is resized to the source's upper bound first. If either array is unset, the error
    ''' is swallowed and the target is left as it was.
    ''' </summary>
    Friend Sub qsubCopyLinks(ByVal bSet As Boolean)

        Try
            If bSet Then
                ReDim smlinksCopy(UBound(smLinks))
                smLinks.CopyTo(smlinksCopy, 0)
            Else
                ReDim smLinks(UBound(smlinksCopy))
                smlinksCopy.CopyTo(smLinks, 0)
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns iqextra spaces, for example three for 3. Zero or a negative count returns an empty
    ''' string.
    ''' </summary>
    Friend Function qfunPadForBiggerMsgBox(ByVal iqextra As Integer) As String
        'PURPOSE: in customer search window, need to look shorter.

        Dim qPad As String = ""
        Dim i As Integer = 0

        If iqextra > 0 Then
            For i = 1 To iqextra
                qPad = qPad & " "
            Next
        End If

        qfunPadForBiggerMsgBox = qPad

    End Function
    ''' <summary>
    ''' Keywords are matched in upper case and turned into topic codes, except DEALERFEES, whose
    ''' full explanatory text is used in place of a code. Any other value, such as "S99" or a link
    ''' entry, passes through unchanged.
    ''' </summary>
    Friend Sub qsubQuickHelp(ByVal sWhich As String)
        'PURPOSE: access of a linked help windows

        Dim sFileName As String = ""

        Dim qCurrentYear As String = CStr(CInt(smYear) + 1)

        Select Case UCase(sWhich)
            Case "REPORT01" : sFileName = "R01"
            Case "SETUPEDIT01" : sFileName = "C05"
            Case "SYSTEM01" : sFileName = "R03"
            Case "FORMADJUSTMENT01" : sFileName = "F70"
            Case "FIELDS01" : sFileName = "F60"
            Case "DEALERFEES"
                sFileName = "The life and recognition of a Dealer Fee is typically tied to the related loan." & smFeed
                sFileName = sFileName & smFeed
                sFileName = sFileName & "Most clients, and their external auditors, feel this can best be accomplished on our system in the following manner:" & smFeed
                sFileName = sFileName & "When creating the Dealer Fee record," & smFeed
                sFileName = sFileName & "A) Use Method 2, sum-of-the-years digits, which accelerates amortization by taking more during the earlier months," & smFeed
                sFileName = sFileName & "   thus paralleling the manner in which an underlying loan earns more interest at its outset." & smFeed
                sFileName = sFileName & "B) Establish a Term equal to the average life of all loans similar to the underlying loan." & smFeed
                sFileName = sFileName & "   That is, if a Dealer Fee is related to a new car loan, and your average life of new car loans is 47 months, then" & smFeed
                sFileName = sFileName & "   the Term for the Dealer Fee would be 47 months." & smFeed
                sFileName = sFileName & smFeed
                sFileName = sFileName & "In the event you compare monthly loan payoffs to this system and desire to 'write-down' a Dealer Fee because the loan" & smFeed
                sFileName = sFileName & "has been paid off, the system provides a simple way to accomplish this by using 'F8 Adjustment' in Field editing." & smFeed
            Case "FUTUREPROJECTIONS" : sFileName = "P01"
            Case "ALLOCATIONS" : sFileName = qfunTHRIFTYALLOCATE()
            Case "UPLOADING" : sFileName = qfunUploading()
            Case Else
                sFileName = sWhich
                Len(sFileName)
        End Select

        ' smHelpDescription holds the code or text only while the help dialog is open and is
        ' cleared at the end.
        smHelpDescription = sFileName

        Try
            Me.Cursor = Cursors.WaitCursor
30:         Dim qform As Form = New FormHelpRTB

            ' Only when smAPPU is "XXX" is the dialog given a taskbar button for the time it is
            ' shown. Errors from changing that setting are ignored.
            If smAPPU = "XXX" Then
                Try
                    qform.ShowInTaskbar = True
                Catch ex As Exception
                End Try
            End If

            ' The dialog is modal, with the active form as owner, so execution waits here until
            ' the user closes it.
            qform.ShowDialog(qfunGetActiveForm())

            If smAPPU = "XXX" Then
                Try
                    qform.ShowInTaskbar = False
                Catch ex As Exception
                End Try
            End If

            qform.Dispose()

        Catch ex As Exception
60:         qfunMsgBox(ex.ToString, "Can't open FormHelpRTB", "K", "K", "1")
        End Try

        ' The cursor is reset after both success and failure, because the error path only shows a
        ' message.
        Me.Cursor = Cursors.Default
        qsubSetCursor(0, 0)

        smHelpDescription = ""

    End Sub
    ''' <summary>
    ''' Returns a fixed topic code. The ALLOCATIONS key in qsubQuickHelp goes through here, so
    ''' changing the value changes which topic that key opens. The other small functions below
    ''' follow the same pattern, each returning one fixed code.
    ''' </summary>
    Friend Function qfunTHRIFTYALLOCATE() As String

        qfunTHRIFTYALLOCATE = "A01"

    End Function
    Friend Function qfunALLOCATEHISTORY() As String

        qfunALLOCATEHISTORY = "A02"

    End Function
    Friend Function qfunALLOCATIONS() As String

        qfunALLOCATIONS = "A90"

    End Function
    Friend Function qfunUploading() As String

        qfunUploading = "U01"

    End Function
    Friend Function qfunEOMTopic() As String

        qfunEOMTopic = "S01"

    End Function
    Friend Function QfunAddTip() As String

        QfunAddTip = "T01"

    End Function
    Friend Function QfunEditTip() As String

        QfunEditTip = "T02"

    End Function
    Friend Function QfunDeleteTip() As String

        QfunDeleteTip = "T03"

    End Function

    Friend Function QfunOptionsTip() As String

        QfunOptionsTip = "T04"

    End Function
    ''' <summary>
    ''' Builds an error message and shows it in FormError. The two known sWhich values are matched
    ''' exactly as written, without upper-casing, and append a permissions explanation; any other
    ''' value shows qMessage alone. A nonblank qMicrosoft adds the system error text.
    ''' </summary>
    Friend Sub qsubQuickError(ByVal sWhich As String, ByVal qMessage As String, ByVal qMicrosoft As String)

        Dim sMsg As String

        Select Case sWhich
            Case "MODCUSTOMER01"
                sMsg = qMessage & "  File I/O create/write/lock permissions are lacking for " & smProgram & smFeed
                sMsg = sMsg & "The program " & smProgram & " is being prevented from performing necessary disk file operations." & smFeed
                sMsg = sMsg & "Please verify this workstation has been granted file I/O authority." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
            Case "MASTERFORM01"
                sMsg = qMessage & "  Printing permissions may be lacking for " & smProgram & smFeed
                sMsg = sMsg & "The program " & smProgram & " is being prevented from accessing the default printer." & smFeed
                sMsg = sMsg & "Please verify this workstation has been granted authority." & smFeed
                sMsg = sMsg & smFeed
                sMsg = sMsg & smFeed
            Case Else
                sMsg = qMessage
        End Select

        If Trim(qMicrosoft) <> "" Then
            sMsg = sMsg & smFeed & smFeed
            sMsg = sMsg & "Microsoft error description:" & smFeed
            sMsg = sMsg & qMicrosoft & smFeed
        End If

        smHelpFileName = "Error"

        smHelpDescription = sMsg
        qsubSoundError("2")

        Dim qform As Form = New FormError

        Try
            ' If FormError cannot be shown, the same text appears in a plain MsgBox, and Finally
            ' disposes the form either way.
            qform.ShowDialog(qfunGetActiveForm())
        Catch ex As Exception
            MsgBox(sMsg, MsgBoxStyle.OkOnly, "Error")
        Finally
            qform.Dispose()
        End Try

        smHelpFileName = ""
        smHelpDescription = ""

        ' Clears the thread error flag and message, so a reported thread error is not shown a
        ' second time.
        bmThreadError = False
        smThreadErrorMessage = ""

        Dim qThreadsAlive As Boolean = True

        If qfunIsEitherThreadAlive() = False Then
            qThreadsAlive = False
        Else
            ' A second liveness check decides. If it throws, the threads are treated as alive, so
            ' the program still ends rather than continuing in an unknown state.
            Try
                qThreadsAlive = qfunIsEitherThreadAlive()
            Catch ex As Exception
                qThreadsAlive = True
            End Try
        End If

        If qThreadsAlive Then
            ' bqMustEnd is set before qsubEnd runs, so it can see that the end is forced.
            bqMustEnd = True
            qsubEnd()
        End If


    End Sub
    ''' <summary>
    ''' Chooses a help code from the form's Tag, upper-cased. Only "DES" and the import tags "I01"
    ''' and "I02" change the code. "SYS", "FIE", "SETUP", "REP" and any other tag keep the default
    ''' S04, whatever their trailing notes name.
    ''' </summary>
    Friend Sub qsubHTMLHelp()
        'PURPOSE: use some type of links for html.

        Dim qcontentPage As String = UCase(CStr(Me.Tag))
        Dim qhelpCode As String = "S04"

        Select Case qcontentPage
            Case "SYS"                                  'A06 SYSTEM MISCELLANEOUS
            Case "DES" : qhelpCode = "D01"              'D01 DESCRIPTIONS
            Case "FIE"                                  'F01 FIELDS
            Case "SETUP"                                'S04 SETUP MISCELLANEOUS
            Case "REP"                                  'REPORTS
            Case "I01", "I02" : qhelpCode = qcontentPage   'I01-I02 are Imports.
        End Select

        smHelpFileName = qhelpCode

        qsubQuickHelp(qhelpCode)

    End Sub
    ''' <summary>
    ''' Returns True only when the user closes FormThreadError with Cancel; any other result returns
    ''' False. A blank label is replaced by a default title. Only an ArithmeticException is absorbed
    ''' here.
    ''' </summary>
    Friend Function qfunCancelThread(ByVal slabel As String, ByVal smsg As String) As Boolean
        'PURPOSE: ask the user whether processing should be cancelled.

        smHelpFileName = slabel

        If Trim(smHelpFileName) = "" Then smHelpFileName = "Processing information"

        smHelpDescription = smsg

        qfunCancelThread = False

        Try
            Dim qform As New FormThreadError
            qform.ShowDialog(qfunGetActiveForm())
            Me.Cursor = Cursors.Default
            If qform.DialogResult = Windows.Forms.DialogResult.Cancel Then
                qfunCancelThread = True
            End If
            qform.Dispose()
        Catch ex As ArithmeticException
        End Try

        Me.Cursor = Cursors.Default

        smHelpFileName = ""
        smHelpDescription = ""

    End Function
    ''' <summary>
    ''' Returns the letter left in smMsgBox(1). While the dialog is open, smMsgBox(1) to smMsgBox(3)
    ''' hold the title, the upper-cased button codes and the default. A blank button code defaults
    ''' to "O" and a blank title to "Information".
    ''' </summary>
    Friend Function qfunMsgBox(ByVal qText As String, ByVal qMsg As String, ByVal qBtn As String, _
                              ByVal qdefault As String, Optional ByVal qsound As String = "") As String
        'PURPOSE:  This routine manages messages to the user.

        'PASSED:  qBtn must be Y/N; Y/N/C; or O
        '         qMsg is the Title of the Message box.
        'POST:    smMsgBox(1) will = Y or N
        'RETURNS: smMsgBox(1)

        Dim qRestartThread2014 As Boolean = False

        ' A running 2014 thread is stopped for the dialog and restarted after it closes, whichever
        ' path the dialog took.
        If qfunIs2014NthreadAlive() Then
            qsubPBarEndThread2014()
            qRestartThread2014 = True
        End If

        smHelpDescription = qText

        If Trim(qBtn) = "" Then qBtn = "O"
        If Trim(qMsg) = "" Then qMsg = "Information"

        smMsgBox(1) = qMsg
        smMsgBox(2) = UCase(qBtn)
        smMsgBox(3) = qdefault

        Dim qform As Form = New FormMessageBox


        Dim slen As Integer

        Try

            ' The dialog grows with the text length. For example, 450 characters fall in the
            ' under-500 band and give a 251 by 451 form; 1500 or more characters give 501 by 751.
            slen = Len(smHelpDescription)

            If slen < 200 Then
                qform.Height = 201
                qform.Width = 351
            ElseIf slen < 500 Then
                qform.Height = 251
                qform.Width = 451
            ElseIf slen < 800 Then
                qform.Height = 301
                qform.Width = 551
            ElseIf slen < 1200 Then
                qform.Height = 401
                qform.Width = 651
            ElseIf slen < 1500 Then
                qform.Height = 451
                qform.Width = 751
            Else
                qform.Height = 501
                qform.Width = 751
            End If


            If Trim(qsound) <> "" Then qsubSoundError(qsound)

            Try
                ' If showing the dialog with the active form as owner fails, it is retried without
                ' an owner.
                qform.ShowDialog(qfunGetActiveForm())
            Catch ex2 As Exception
                qform.ShowDialog()
            End Try

        Catch ex As Exception

            ' Reached only when FormMessageBox cannot be used. A standard MessageBox stands in,
            ' chosen from the button codes, and its result is mapped back to one letter in
            ' smMsgBox(1).
            Dim qresults As DialogResult

            qBtn = Trim(smMsgBox(2))

            ' Any code containing O or K gives OK only. Otherwise, three letters give
            ' Yes/No/Cancel, and two letters give Yes/No for Y with N or OK/Cancel for Y with C.
            If InStr(qBtn, "O") > 0 Or InStr(qBtn, "K") > 0 Then
                qresults = MessageBox.Show(qText, qMsg, MessageBoxButtons.OK, MessageBoxIcon.None)
            ElseIf Len(qBtn) = 3 Then
                qresults = MessageBox.Show(qText, qMsg, MessageBoxButtons.YesNoCancel, _
                                           MessageBoxIcon.Asterisk)
            ElseIf Len(qBtn) = 2 Then
                If InStr(qBtn, "Y") > 0 And InStr(qBtn, "N") > 0 Then
                    qresults = MessageBox.Show(qText, qMsg, MessageBoxButtons.YesNo, _
                                               MessageBoxIcon.Asterisk)

                ElseIf InStr(qBtn, "Y") > 0 And InStr(qBtn, "C") > 0 Then
                    qresults = MessageBox.Show(qText, qMsg, MessageBoxButtons.OKCancel, _
                                               MessageBoxIcon.Asterisk)

                    ' OK is turned into Yes so that a "YC" caller sees "Y", as it would from
                    ' FormMessageBox.
                    If qresults = Windows.Forms.DialogResult.OK Then
                        qresults = Windows.Forms.DialogResult.Yes
                    End If


                End If
            Else
                ' For a code that matches no layout, the error itself is shown, qresults keeps its
                ' default value, and the answer below becomes "C".
                MsgBox(ex.Message & smFeed & ex.ToString, vbCritical, "Can't open FormMessageBox screen")
            End If


            ' A closed or unrecognised result counts as Cancel, so callers always get one of O, Y,
            ' N or C from this path.
            If qresults = Windows.Forms.DialogResult.OK Then
                smMsgBox(1) = "O"
            ElseIf qresults = Windows.Forms.DialogResult.Yes Then
                smMsgBox(1) = "Y"
            ElseIf qresults = Windows.Forms.DialogResult.No Then
                smMsgBox(1) = "N"
            ElseIf qresults = Windows.Forms.DialogResult.Cancel Then
                smMsgBox(1) = "C"
            Else
                smMsgBox(1) = "C"
            End If


        Finally
            qform.Dispose()
        End Try

        If qRestartThread2014 Then
            qsubRestartThread2014()
        End If

        smHelpDescription = ""

        qfunMsgBox = smMsgBox(1)

    End Function
    ''' <summary>
    ''' Shows an OK-only message, using "K" for both the buttons and the default, with no sound.
    ''' </summary>
    Friend Sub qsubOK(ByVal sm1 As String, ByVal sm2 As String)
        'PURPOSE:  an ok message box.

        qfunMsgBox(sm1, sm2, "K", "K", "")

    End Sub

End Class
