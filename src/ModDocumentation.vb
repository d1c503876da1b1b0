Option Strict Off
Option Explicit On
Imports ThriftYLibrary
Imports System.Drawing.Printing
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System
Imports System.IO
Imports STR_THRIFTYS

Partial Module ModDocumentation

    Friend smDocVariable1 As String = ""
    Friend imDocLoop As Integer = 0
    ''' <summary>
    ''' Fills the box from marked-up help text. A value under 50 characters is treated as one topic
    ''' code or a cmChar-separated list of codes; anything longer is shown as the text itself. With
    ''' bNew False, the new text is added after what the box already holds.
    ''' </summary>
    Friend Sub psubModDocCreateRichTextBox(modRTB As RichTextBox, bNew As Boolean, sDoc As String)
        'sub routine which fills the supplied rich text box control with text to make simple documentation files
        '			format of each file is:
        '					line 1: abs file which contains the Description for each line of documentation
        '					line 2 thru n: Documentation     The rtf coding Will have a comma in front of the actual text to differentiate
        '							from the Description
        If bmUse2019ColorScheme AndAlso Not ModForm.qfunIsEitherThreadAlive() Then
            modRTB.BorderStyle = BorderStyle.None
        End If
        ' Counts PfunModDoc lookups for this fill only.
        imDocLoop = 0
        '1) Text
        If Len(sDoc) < 50 Then ' only contains full Doc or name of file where appropriate Doc can be located per references
            modRTB.Tag = sDoc 'fthelp Is set to Doc Or sDoc Is a pointer to file to be found Or a DocA, etc. reference code
            smHelpFileName = sDoc
            If InStr(sDoc, cmChar) > 0 Then
                Dim sDocArray() As String = sDoc.Split(cmChar)
                Dim ilwowarray As Integer
                Dim iloop As Integer
                ilwowarray = UBound(sDocArray)
                sDoc = ""
                For iloop = 0 To ilwowarray
                    If iloop = 0 Then
                        ' Only the first code of a list is kept in Tag, so reopening shows the
                        ' list from its first topic.
                        modRTB.Tag = sDocArray(iloop) 'save value to be used by modVRS to reopen doc if needed
                    End If
                    ' Each part goes through PfunModDoc, which returns anything not exactly 3
                    ' characters unchanged, so a list can mix codes and literal text.
                    sDoc = sDoc & PfunModDoc(sDocArray(iloop))
                Next iloop
            ElseIf Len(sDoc) = 3 Then
                ' A short value that is not exactly 3 characters stays as literal text.
                sDoc = PfunModDoc(sDoc) 'if sDoc is an exact reference (3 characters) get the doc
            End If
        Else
            smHelpFileName = ""
            ' A full text has no code to reopen by, so Tag is cleared.
            modRTB.Tag = Nothing ' value assigned to sDoc will always be whole doc - this allows multidoc to display only one tab of the loaded doc
        End If
        ' The box is made writable while filling and read-only again at the end.
        modRTB.ReadOnly = False
        modRTB.BackColor = Color.White
        If bNew Then modRTB.Clear()
        If Trim(sDoc) <> "" Then
            Try
                ' Maps character positions in the box to 3-character link codes, so it covers the
                ' text the box already holds as well as the new text. ReDim without Preserve drops
                ' all earlier link codes, even when bNew is False and old text stays.
                ReDim smLinks(Len(modRTB.Text) + Len(sDoc))
                Dim strDocArray() As String = Split(sDoc, smFeed, -1, CompareMethod.Text) 'break it up into its logical lines
                '		format of each file is:
                '					line 1: abs file which contains the Description for each line of documentation
                '					line 2 thru n: Documentation     The rtf coding Will have a comma in front of the actual text to differentiate
                '							from the Description
                Dim ilwowarray As Integer, ilinsidearrayl As Integer
                Dim iloop As Integer
                ilwowarray = UBound(strDocArray)
                For iloop = 0 To ilwowarray
                    Dim sDocElement As String = strDocArray(iloop) & smFeed ' smfeed removed in split process so put it back
                    Dim sp() As String
                    ' Needs more than 4 characters, so a bare "TIP:" is not converted. "Tip: save"
                    ' becomes a bold green "Tip  " segment followed by " save".
                    If Len(sDocElement) > 4 AndAlso UCase(sDocElement.Substring(0, 4)) = "TIP:" Then
                        Dim xsDocElement As String = sDocElement.Substring(4)
                        sDocElement = cmBold & cmGreen & "Tip  " & cmSplit & xsDocElement
                    End If
                    ' The indent goes back to 2 on every line, so indents added by images or
                    ' leading spaces last only to the end of that line.
                    modRTB.SelectionIndent = 2
                    sp = Split(sDocElement, cmSplit)
                    For ilinsidearrayl = 0 To UBound(sp)
                        ' Single-pass loop so Exit For skips the rest of this segment and moves to
                        ' the next.
                        For ixxx As Integer = 1 To 1
                            Dim ssp As String = sp(ilinsidearrayl).Replace(cmSplit, "")
                            If Trim(ssp) = "" Then
                                modRTB.SelectedText = ssp
                                Exit For
                            End If
                            modRTB.SelectionColor = Color.Black
                            '				look for the sp in the format info passed
                            '					number immediately following is # of characters in sp to be processed for formatting flags
                            '					those characters assume the specified formatting and are removed from the text to be placed into the text
                            Dim iFirstModCode As Integer = 0
                            Dim sRecord As String
                            '#@#99 formatting icon to include image in text, uses QImageList 4 and 3 position thereafter
                            If InStr(ssp, cmImage) > 0 Then
                                Try
                                    sRecord = ""
                                    ' The clipboard is borrowed to paste the image. Only non-blank
                                    ' text is put back, so any other clipboard content is lost.
                                    If Clipboard.GetDataObject.GetDataPresent(DataFormats.StringFormat) Then
                                        Try
                                            sRecord = Clipboard.GetDataObject().GetData(DataFormats.StringFormat)
                                        Catch
                                            sRecord = ""
                                        End Try
                                    End If
                                    ' Takes the two characters after the first one as the image
                                    ' number. 97 to 99 pick the three help images; any other
                                    ' number indexes qImageList1.
                                    Dim idex As Integer = CInt(ssp.Substring(1, 2))
                                    If idex = 97 Then
                                        Clipboard.SetDataObject(ModForm.qHelp1.Image)
                                    ElseIf idex = 98 Then
                                        Clipboard.SetDataObject(ModForm.qHelp2.Image)
                                    ElseIf idex = 99 Then
                                        Clipboard.SetDataObject(ModForm.qHelp3.Image)
                                    Else
                                        Clipboard.SetDataObject(ModForm.qImageList1.Images(idex))
                                    End If
                                    ' Any failure here, such as a bad number, is swallowed and the
                                    ' segment goes on as text.
                                    modRTB.Paste()
                                    modRTB.AppendText("  ")
                                    If Trim(sRecord) <> "" Then
                                        ModForm.qsubSetDataObjectFromText(sRecord)
                                    End If
                                    If Len(ssp) > 3 Then
                                        ' Drops the marker and two digits so they do not show in
                                        ' the text.
                                        ssp = ssp.Substring(3) 'move over @#99
                                        modRTB.SelectionIndent += 5
                                    Else
                                        Exit For
                                    End If
                                Catch
                                End Try
                            End If
                            '				save starting values of current font size and font style before starting so we can revert after nfont11 sets to version 10 font
                            Dim Fsize As Integer = modRTB.Font.Size
                            Dim Fstyle As FontStyle = modRTB.Font.Style
                            '#0# red text
                            '				each time a control is found retrun the value to iFirstModCode, the return to 0
                            If InStr(ssp, cmRed) > 0 Then
                                modRTB.SelectionColor = Color.Red
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#1# blue text
                            If InStr(ssp, cmBlue) > 0 Then
                                modRTB.SelectionColor = FColors.LabelcmBlue.BackColor 'Color.Blue
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#2# green text
                            If InStr(ssp, cmGreen) > 0 Then
                                modRTB.SelectionColor = Color.Green
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#3# gray text            'note:  gray does not display properly on screen - copy for verification
                            If InStr(ssp, cmGray) > 0 Then
                                modRTB.SelectionColor = Color.Gray
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#4# Bold text
                            If InStr(ssp, cmBold) > 0 Then
                                ' Bold keeps underline only when the style is exactly Underline.
                                If Fstyle = FontStyle.Underline Then
                                    Fstyle = FontStyle.Underline
                                Else
                                    Fstyle = FontStyle.Bold
                                End If
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#5# underline    combined with bold and with link below
                            If InStr(ssp, cmUnderline) > 0 Then
                                If Fstyle = FontStyle.Bold Then
                                    Fstyle = FontStyle.Bold Or FontStyle.Underline
                                Else
                                    Fstyle = FontStyle.Underline
                                End If
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#6# italic
                            If InStr(ssp, cmItalic) > 0 Then
                                ' Italic replaces any bold or underline set above.
                                Fstyle = FontStyle.Italic
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#7#8# font size
                            If InStr(ssp, cmFont08) > 0 Then
                                Fsize = 8
                                iFirstModCode = iFirstModCode + 1
                            End If
                            If InStr(ssp, cmFont10) > 0 Then
                                Fsize = 12
                                iFirstModCode = iFirstModCode + 1
                            End If
                            If InStr(ssp, cmFont12) > 0 Then
                                Fsize = 10
                                iFirstModCode = iFirstModCode + 1
                            End If
                            If InStr(ssp, cmfont14) > 0 Then
                                Fsize = 14
                                iFirstModCode = iFirstModCode + 1
                            End If
                            '#9# link detection
                            If InStr(ssp, cmLink) > 0 Then
                                ' Adds 4 to the count for the marker plus its 3-character topic
                                ' code.
                                iFirstModCode = iFirstModCode + 4
                                Dim iLinkCode As Integer = InStr(ssp, cmLink)
                                ' InStr is 1-based and Substring is 0-based, so with a
                                ' one-character marker this reads the 3 characters after it. For
                                ' "XABCMore" with the marker at position 1, the code is "ABC" and
                                ' the text is "More".
                                Dim sLinkCode As String = ssp.Substring(iLinkCode, 3)
                                ssp = ssp.Substring(iLinkCode + 3)
                                Dim sTrailingSpace As String = ""
                                ' A trailing space is split off so the underline stops at the
                                ' word. Trim also removes leading spaces.
                                If ssp <> "" AndAlso ssp.Substring(Len(ssp) - 1, 1) = " " Then
                                    sTrailingSpace = " "
                                    ssp = Trim(ssp)
                                End If
                                If Fstyle = FontStyle.Bold Then
                                    Fstyle = FontStyle.Bold Or FontStyle.Underline
                                Else
                                    Fstyle = FontStyle.Underline
                                End If
                                modRTB.SelectionColor = Color.Blue
                                ' Records the code for every character of the link text, starting
                                ' at the box's current end.
                                Dim istartpoint As Integer = Len(modRTB.Text)
                                Dim ilen As Integer = Len(ssp)
                                For l As Integer = 0 To ilen - 1
                                    smLinks(istartpoint + l) = sLinkCode
                                Next
                                modRTB.SelectionFont = New Font("Arial", Fsize, Fstyle)
                                modRTB.AppendText(ssp)
                                If sTrailingSpace = "" Then
                                    Exit For
                                Else
                                    Fstyle = FontStyle.Regular
                                    modRTB.SelectionFont = New Font("Arial", Fsize, Fstyle)
                                    modRTB.AppendText(sTrailingSpace)
                                End If
                                ' A link always ends the segment, so other codes in the same
                                ' segment do not get the general stripping below.
                                Exit For
                            End If
                            '				all commands have been used or styles assigned
                            modRTB.SelectionFont = New Font("Arial", Fsize, Fstyle)
                            '				now strip off format codes and add any spaces to be removed.
                            Dim xspace As Integer = 0
                            If Len(ssp) > iFirstModCode Then
                                ' Leading spaces after the codes become indent instead of text.
                                ' Two spaces add 6 to the indent.
                                xspace = pfunModDocClip(ssp.Substring(iFirstModCode)) ' allows for clipping of inline spaces
                                modRTB.SelectionIndent += xspace
                                ssp = ssp.Substring(iFirstModCode).TrimStart(" "c)
                            End If
                            modRTB.AppendText(ssp.TrimStart(" "c))
                            '					then strip off leading spaces only if in clip peripheries
                        Next ixxx
                    Next ilinsidearrayl
                Next iloop
            Catch e As Exception
                ' Any error replaces everything in the box, including earlier text, with this
                ' message.
                modRTB.Text = "Error in Documentation Handler"
            End Try
        End If
        modRTB.Cursor = Cursors.Default
        ' Plain web addresses also become clickable, apart from the smLinks topic links.
        modRTB.DetectUrls = True
        modRTB.SelectionStart = 0
        modRTB.SelectionLength = 0
        modRTB.ReadOnly = True
        modRTB.Visible = True
    End Sub
    ''' <summary>
    ''' Returns 3 for each leading space. Returns 0 for an empty string or one that does not start
    ''' with a space.
    ''' </summary>
    Private Function pfunModDocClip(sc As String) As Integer
        Dim added As Integer = 0
        If sc = "" OrElse sc.Substring(0, 1) <> " " Then Return 0
        For ixxx As Integer = 0 To Len(sc) - 1
            If sc.Substring(ixxx, 1) = " " Then
                added += 1
            Else
                Exit For
            End If
        Next ixxx
        Return added * 3
    End Function
    Friend Function PfunModDoc(sName As String) As String
        imDocLoop += 1
        If Len(sName) = 3 Then
            ' Uppercased, so codes are not case-sensitive.
            sName = UCase(sName)
            ' The running edition (smAPPU) picks its own lookup table. Other editions look up by
            ' the code's first letter.
            Select Case smAPPU
                Case "SLQ"
                    PfunModDoc = pfunModDocSLQ(sName)
                Case "RTQ"
                    PfunModDoc = PfunModDocRTQ(sName)
                Case "U01"
                    PfunModDoc = pfunModDocU01(sName)
                Case "U02"
                    PfunModDoc = pfunModDocU02(sName)
                Case "U04"
                    PfunModDoc = pfunModDocU04(sName)
                Case "U05"
                    PfunModDoc = pfunModDocU05(sName)
                Case "VALREREL"
                    PfunModDoc = pfunModdocVALREREL(sName)
                Case "PDQ"
                    PfunModDoc = pfunModDocPDQ(sName)
                Case "LSQ"
                    PfunModDoc = pfunModdocLSQ(sName)
                Case Else
                    Select Case sName.Substring(0, 1)
                        Case "A"
                            PfunModDoc = PfunModDocA(sName)
                        Case "B"
                            PfunModDoc = PfunModDocB(sName)
                        Case "C"
                            PfunModDoc = PfunModDocC(sName)
                        Case "E"
                            PfunModDoc = PfunModDocE(sName)
                        Case "F"
                            PfunModDoc = PfunModDocF(sName)
                        Case "H"
                            PfunModDoc = PfunModDocH(sName)
                        Case "I"
                            PfunModDoc = PfunModDocI(sName)
                        Case "M"
                            PfunModDoc = PfunModDocM(sName)
                        Case "O"
                            PfunModDoc = PfunModDocO(sName)
                        Case "P"
                            PfunModDoc = PfunModDocP(sName)
                        Case "R"
                            PfunModDoc = PfunModDocR(sName)
                        Case "S"
                            PfunModDoc = PfunModDocS(sName)
                        Case "T"
                            PfunModDoc = PfunModDocT(sName)
                        Case "U"
                            PfunModDoc = PfunModDocU(sName)
                        Case Else
                            PfunModDoc = "Documentation Category not found"
                    End Select
            End Select
        Else
            ' Anything not exactly 3 characters is returned as given.
            PfunModDoc = sName
        End If
    End Function

End Module
