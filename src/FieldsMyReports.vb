' Lets the user edit one report Method, held in samMethod: its title, subtotal fields, sort fields
' and a retain flag. Load sets up layout, help and tooltips, then psubInitialize copies samMethod
' into the text boxes and lists the selectable fields in LV1; clicking a listed field appends its
' number to the subtotal box. F4 validates through psubAreFieldsOkay (which starts with
' pfunCleanUpSubtotals), writes the boxes back with psubUpdateFields, renames matching cost
' centers and closes. Escape and the Closing event ask for confirmation when bmChanged or imWhat
' says work would be lost. alBoxes and alOldBoxes are parallel by index, and bOkayToEnd, bStayOut
' and bIAmInTboxHelp coordinate the event handlers.
Option Explicit On

Imports System.IO
Imports System.Runtime.InteropServices.Marshal

Public Class FieldsMyReports

    ' Name of a Method to copy from, and a Method's name before and after its editing.
    Private smCopyFromMethod As String = ""
    ''' <summary>
    ''' psubF4 compares each cost center's upper-cased name with this value as it stands, so only an
    ''' upper-case original name can match.
    ''' </summary>
    Private smOriginalMethodName As String = ""
    ''' <summary>
    ''' psubF4 upper-cases this before comparing it with smOriginalMethodName; when the two differ,
    ''' matching cost centers are renamed to it.
    ''' </summary>
    Private smProposedMethodName As String = ""

    ''' <summary>
    ''' Must run once during Load, after bamIloaded is still False, because setting the box texts
    ''' raises TextChanged and would otherwise mark the Method as changed. It builds alBoxes, fills
    ''' LV1 with the selectable fields, and snapshots the box texts into alOldBoxes for
    ''' psubUpdateFields to compare against.
    ''' </summary>
    Private Sub psubInitialize()
        'This needs to fill all boxes with alMethodArray contents and load alBoxes and alSortTypeBoxes

        '**** DO NOT PUT ANY MoveCursorArray things back in!!!! ***

        Dim i, imaxST As Integer
        ' For these application codes the subtotal limit comes from imMaxSubtotals; every other
        ' code keeps the field's default of 5.
        Select Case smAPPU
            Case "PPQ", "DEQ", "FXQ", "ACR"
                ilocalMaxSTFields = imMaxSubtotals
        End Select

        TboxDescription.Text = samMethod(1)
        TboxName.Text = samMethod(2)
        TBoxSort.Text = samMethod(3)
        lblRetainYN.Text = samMethod(4)

        ' Index layout relied on elsewhere: 0 and 1 both hold TboxDescription, 2 is TboxName (the
        ' subtotal field list) and 3 is TBoxSort. Loops that start at 1 therefore touch each box
        ' once, and other methods focus item 2 for subtotal errors and items 1 or 3 for title or
        ' sort errors.
        alBoxes = New ArrayList
        With alBoxes
            .Add(TboxDescription)
            .Add(TboxDescription)
            .Add(TboxName)
            .Add(TBoxSort)
        End With


        'Populate LV1
        With Me
            Dim myLI As ListViewItem
            Dim sdata As String
            ' Visibility rule, repeated in the sort check: for company code SLQ, fields 20 and 26
            ' to 29 are hidden whatever their length; for any other code, a field is hidden when
            ' its iaFLen is 0.
            For i = 1 To imMaxFields Step 1
                Dim bIncludeIt As Boolean = True
                Select Case UCase(samCompanies(0, 1))
                    Case "SLQ"
                        Select Case i
                            Case 20, 26 To 29
                                bIncludeIt = False
                        End Select
                    Case Else
                        If iaFLen(i) = 0 Then bIncludeIt = False
                End Select
                If bIncludeIt Then

                    sdata = saFName(i)
                    ' Date fields get a note that they subtotal at month/year level, so a user
                    ' wanting day level picks the String/Length form of the entry instead.
                    If saFType(i) = "D" Then
                        sdata += "  (At Month/Year level. Use String, Length for Day)"
                    End If
                    ' The first column holds the field number as text; LV1_MouseUp reads it back
                    ' through SubItems(0).
                    myLI = New ListViewItem(i)
                    myLI.SubItems.Add(sdata)
                    ModInvokeDelegates.ModInvokeListViewAddItem(.LV1, myLI)
                End If
            Next
        End With


        Dim itest As Integer
        alOldBoxes = New ArrayList
        With Me
            ' Index 0 takes Trim(samMethod(0)), then index 1 overwrites the same TboxDescription
            ' with Trim(samMethod(1)). The final texts are therefore samMethod 1 to 3 trimmed, and
            ' alOldBoxes(1..3) hold exactly those, which is what psubUpdateFields compares with.
            For i = 0 To alBoxes.Count - 1 Step 1
                Tempbox = CType(alBoxes(i), TextBox)
                Tempbox.Text = Trim(ModAllocate.samMethod(i))
                alOldBoxes.Add(Tempbox.Text)
                AddHandler Tempbox.KeyPress, AddressOf qsubWin7TextBoxKeyPress
            Next

        End With
    End Sub


    ''' <summary>
    ''' Checks the subtotal box as a comma list whose entries look like number, number.string or
    ''' number.string.length, optionally with a T or M marker. Returns True when the box is blank or
    ''' every entry passes. On the first failing entry it shows one message and returns False. The
    ''' box text is left unchanged. Used by psubAreFieldsOkay and before LV1 appends a field.
    ''' </summary>
    Private Function pfunCleanUpSubtotals() As Boolean


        Dim scleanline As String = TboxName.Text
        Dim bOkay As Boolean = True
        Dim smsgtext As String = ""
        If Trim(scleanline) = "" Then
            Return bOkay
        End If
        Dim itestr As Integer
        ' A single-pass loop; the Exit For statements inside it leave only the inner igo loop, and
        ' control then falls through to the message and return.
        For itestr = 1 To 1
            With Me
                Try
                    Dim sarray() As String = Split(scleanline, ",", , CompareMethod.Text)
                    For igo = 0 To UBound(sarray, 1)
                        ' igo is zero-based, so with a limit of 5 the list "1,2,3,4,5,6" fails
                        ' when igo reaches 5 on the sixth entry.
                        If igo >= ilocalMaxSTFields Then
                            bOkay = False
                            smsgtext = "Too many Subtotal Fields." & smFeed & "Maximum = " & ilocalMaxSTFields & "."
                            Exit For
                        End If
                        Dim stestagain As String = sarray(igo)
                        ' Works on a copy: every T, or every M when there is no T, is removed, so
                        ' "3T.2" is checked as "3.2". If both letters are present, only the T's
                        ' are removed and the leftover M makes the number conversion fail.
                        If InStr(stestagain, "T") > 0 Or InStr(stestagain, "M") > 0 Then
                            Dim itestinst As Integer = InStr(stestagain, "T")
                            If itestinst = 0 Then itestinst = InStr(stestagain, "M")
                            Dim stestreplacement As String = ""
                            If InStr(stestagain, "T") > 0 Then
                                stestreplacement = stestagain.Replace("T", "")
                            Else
                                stestreplacement = stestagain.Replace("M", "")
                            End If

                            stestagain = stestreplacement
                        End If
                        Dim bException As Boolean = False
                        ' For these application codes an entry of exactly "2\" counts as an
                        ' exception and skips all the number, string and length checks below.
                        If sarray(igo) = "2\" Then
                            Select Case smAPPU
                                Case "PPQ", "DEQ", "FXQ", "ACR"
                                    bException = True
                                    'define a new igo start position for the boxes at the end
                                    Dim iPotentialTotalNumberOfST As Integer = UBound(sarray, 1)
                                    Dim igoStart As Integer = ilocalMaxSTFields - 4
                            End Select
                        End If

                        If bException = False Then
                            ' Appending a dot guarantees at least two split parts. For example,
                            ' "7" becomes "7." and splits to "7" and "", and the blank second part
                            ' is later read as 0.
                            If InStr(stestagain, ".") = 0 Then
                                stestagain = stestagain & "."
                            End If
                            Dim sNumLenOnly As String() = Split(stestagain, ".", , CompareMethod.Text)
                            Dim iNumber As Integer = 0
                            Try
                                If UBound(sNumLenOnly, 1) >= 0 Then
                                    ' A blank part before the first dot comes from an empty entry,
                                    ' such as the one between the commas in "1,,2" or after a
                                    ' trailing comma.
                                    If Trim(sNumLenOnly(0)) = "" Then
                                        bOkay = False
                                        smsgtext = "Subtotal Fields has an unnecessary comma"
                                    Else
                                        Try
                                            ' CInt throws on text such as "A3"; the catch turns
                                            ' that into the invalid-number message.
                                            iNumber = CInt(sNumLenOnly(0))
                                        Catch
                                            bOkay = False
                                            smsgtext = "Invalid Subtotal Field number: " & sNumLenOnly(0)
                                        End Try
                                    End If
                                    'if a number: does field exist QB Length 0 That was in for a reason!
                                    Dim bException2 As Boolean = False
                                    If bOkay Then
                                        ' Only field numbers 1 to imMaxFields exist. For example,
                                        ' with 40 fields, "41.2" fails here and "0" fails too.
                                        If iNumber < 1 Or iNumber > imMaxFields Then
                                            bOkay = False
                                            smsgtext = "Subtotal Field number " & iNumber & " does not exist."
                                            iNumber = 0
                                            Exit For
                                        End If

                                        ' A zero-length field normally fails. Fields 16 and 17
                                        ' pass only when bmAdditionalReporting is set. Fields 5,
                                        ' 21 and 22 always pass here.
                                        If iaFLen(iNumber) = 0 Then
                                            'Do Not fail an AR Month Credits Field (16 or 17) in a Systemwide User Defined Method
                                            'Exceptions corrected for Custom Report Builder -so that self defined ST's work for FLEX -same # = length defined
                                            Select Case iNumber
                                                Case 16, 17
                                                    If bmAdditionalReporting = True Then 'using Report Builder in MyReports
                                                    Else 'user defined System report -the payment months are not allowed.
                                                        bOkay = False
                                                        smsgtext = "Subtotal Field number " & iNumber & " does not exist."
                                                        iNumber = 0
                                                        Exit For
                                                    End If
                                                Case 5, 21, 22 'user in custom report builder using self defined 2 letter code

                                                Case Else
                                                    bOkay = False
                                                    smsgtext = "Subtotal Field number " & iNumber & " does not exist."
                                                    iNumber = 0
                                                    Exit For

                                            End Select
                                        End If

                                        ' Same SLQ exclusion as the LV1 list, so fields hidden
                                        ' there cannot be typed in as subtotals either.
                                        If UCase(samCompanies(0, 1)) = "SLQ" Then
                                            Select Case iNumber
                                                Case 20, 26 To 29
                                                    bOkay = False
                                                    smsgtext = "Subtotal Field number " & iNumber & " does not exist."
                                                    iNumber = 0
                                                    Exit For
                                            End Select
                                        End If
                                        'if a number, does its test length pass
                                        If UBound(sNumLenOnly, 1) > 0 Then
                                            If Trim(sNumLenOnly(1)) = "" Then
                                                sNumLenOnly(1) = "0"
                                            End If
                                            Try
                                                Dim iNumlen As Integer = CInt(sNumLenOnly(1))
                                            Catch
                                                bOkay = False
                                                smsgtext = "Subtotal Field number " & iNumber & " has an invalid String value of: " & sNumLenOnly(1)
                                            End Try
                                        End If
                                    End If
                                    'if a length, is the length > 0
                                    If bOkay Then
                                        ' The third part follows the same rule: a blank becomes
                                        ' "0" and passes, and only a conversion failure is
                                        ' reported, as in "3.2.z".
                                        If UBound(sNumLenOnly, 1) > 1 Then
                                            If Trim(sNumLenOnly(2)) = "" Then
                                                sNumLenOnly(2) = "0"
                                            End If
                                            Try
                                                Dim iNumlen As Integer = CInt(sNumLenOnly(2))
                                            Catch
                                                bOkay = False
                                                smsgtext = "Subtotal Field number " & iNumber & " has an invalid Length value of: " & sNumLenOnly(2)
                                            End Try
                                        End If
                                    End If
                                End If
                            Catch
                            End Try
                        End If

                        ' Stops at the first failing entry so that smsgtext describes that entry
                        ' and no later one overwrites it.
                        If bOkay = False Then Exit For
                    Next
                Catch
                    ' Any unexpected exception outside the per-entry handlers is reported as a
                    ' single generic message.
                    bOkay = False
                    smsgtext = "There is an unrecognizable problem with Subtotal Fields."
                End Try
            End With
        Next
        If bOkay = False Then
            ' The message box appears only on failure; callers just test the returned value.
            qfunMsgBox(smsgtext & qfunPadForBiggerMsgBox(400), "Error with Subtotal Fields", "O", "O", "1")
        End If
        Return bOkay

    End Function

    ''' <summary>
    ''' Moves focus forward ("N") or back ("P") among the boxes. The current box is the one whose
    ''' border tboxName_Enter set to Fixed3D, and the scan starts at 1 so the duplicate entry at
    ''' index 0 is ignored. Does nothing while the help box has focus.
    ''' </summary>
    Private Sub psubNextbox(ByVal sWhich As String)
        If bIAmInTboxHelp = True Then Exit Sub
        Dim smove As String = UCase(Trim(sWhich))
        If smove = "N" Or smove = "P" Then
            Dim ihold, i As Integer
            ihold = 0
            Dim bOkay As Boolean = False
            With Me
                For i = 1 To alBoxes.Count - 1 Step 1

                    If DirectCast(alBoxes.Item(i), TextBox).BorderStyle = BorderStyle.Fixed3D Then
                        bOkay = True
                        Exit For
                    End If

                Next
                If bOkay Then

                    ' Going forward wraps: from Sort (index 3), i becomes 4, which is not below
                    ' Count 4, so focus returns to the title at index 1. Going back stops at 1 and
                    ' does not wrap.
                    If smove = "N" Then
                        i = i + 1
                        If i < alBoxes.Count Then
                        Else
                            i = 1
                        End If
                    ElseIf smove = "P" Then
                        i = i - 1
                        If i < 1 Then
                            i = 1
                        End If
                    Else
                        Exit Sub
                    End If
                Else
                    ' When no box is highlighted yet, focus goes to the title box.
                    i = 1
                End If

                DirectCast(alBoxes.Item(i), TextBox).Focus()
            End With

        Else

        End If
    End Sub

    ''' <summary>
    ''' Opens help topic "M01", then reapplies the cursor-label arrangement to the bottom labels
    ''' that Load built.
    ''' </summary>
    Private Sub psubF1()

        qsubQuickHelp("M01")
        ModForm.qsubMoveCursor(alMoveCursorArray)
    End Sub

    ''' <summary>
    ''' Copies boxes 1 to 3 into samMethod(1..3), trimmed, and sets bmChanged when a value differs
    ''' from its alOldBoxes snapshot. Box 2 (subtotals) and box 3 (sort) also lose all inner spaces,
    ''' so "3, 4" is stored as "3,4".
    ''' </summary>
    Private Sub psubUpdateFields()
        Dim box As New Control
        Dim i As Integer

        With Me
            For i = 1 To alBoxes.Count - 1 Step 1
                Tempbox = CType(alBoxes(i), TextBox)
                Dim sdata As String = Trim(Tempbox.Text)
                If i = 2 Or i = 3 Then
                    sdata = sdata.Replace(" ", "") 'removes all spaces -intended for Sort, Method and FIELD fields only
                End If
                Dim shold As String = alOldBoxes(i)
                If sdata <> shold Then bmChanged = True
                samMethod(i) = sdata
            Next
        End With
        ' The retain flag lives on a label rather than in alBoxes. Switching it to "N" also clears
        ' samMethod(5), the data lblRetainYN_Click warns about through lblRemoveFilters.
        If samMethod(4) <> lblRetainYN.Text Then
            bmChanged = True
            samMethod(4) = lblRetainYN.Text
            If samMethod(4) = "N" Then
                samMethod(5) = ""
            End If
        End If


        ' Showing LabelF4 is what enables F4, because the KeyDown handler runs psubF4 only while
        ' this label is visible.
        If bmChanged Then LabelF4.Visible = True

    End Sub

    Private Sub psubDisplayCopyOption()

    End Sub

    ''' <summary>
    ''' Runs the checks in order: subtotals first, which show their own message and focus the
    ''' subtotal box; then the required title; then sort fields, only when the title passed. Errors
    ''' from the last two are counted in imError and shown together, and focus goes to box iProblem
    ''' (1 for title, 3 for sort). Callers read bAreFieldsOkay or imError.
    ''' </summary>
    Private Sub psubAreFieldsOkay()
        bAreFieldsOkay = pfunCleanUpSubtotals()
        If bAreFieldsOkay = False Then
            DirectCast(alBoxes.Item(2), TextBox).Focus()
            Exit Sub
        End If
        Dim iProblem As Integer = 0
        Dim sMsgtext As String = ""
        imError = 0
        Dim i As Integer = 0
        'Report Name is required
        If UCase(Trim(TboxDescription.Text)) = "" Then
            sMsgtext = sMsgtext + "Report Title is required." & smFeed
            sMsgtext = sMsgtext + smFeed
            imError = imError + 1
            iProblem = 1
        End If

        Dim stestagain As String = ""
        If imError = 0 Then
            iProblem = 3
            stestagain = Trim(TBoxSort.Text)
            ' Each sort entry must be a whole field number with no dot, within 1 to imMaxFields,
            ' and visible under the same rule LV1 uses. Every failing entry adds to imError, so
            ' all problems are listed at once.
            If stestagain <> "" Then
                Dim itestinst As Integer = InStr(stestagain, ",")
                Dim sarray() As String = Split(stestagain, ",", , CompareMethod.Text)
                For i = 0 To UBound(sarray, 1)
                    Try
                        stestagain = sarray(i)
                        ' A blank entry, as between the commas in "1,,2", is reported as an
                        ' unnecessary comma.
                        If Trim(stestagain) <> "" Then
                            Dim idotinst As Integer = InStr(stestagain, ".")
                            If idotinst > 0 Then
                                imError = imError + 1
                                sMsgtext = sMsgtext + "Sort Fields does not support String or Length: " & stestagain
                            End If
                            Try
                                Dim itest As Integer = CInt(stestagain)
                                If itest < 1 Or itest > imMaxFields Then
                                    imError = imError + 1
                                    sMsgtext = sMsgtext + "Sort Fields contains a non-existent field number: " & stestagain & smFeed
                                Else
                                    Dim bIncludeIt As Boolean = True
                                    Select Case UCase(samCompanies(0, 1))
                                        Case "SLQ"
                                            Select Case itest
                                                Case 20, 26 To 29
                                                    bIncludeIt = False
                                            End Select
                                        Case Else
                                            If iaFLen(itest) = 0 Then bIncludeIt = False
                                    End Select
                                    If bIncludeIt = False Then
                                        imError = imError + 1
                                        sMsgtext = sMsgtext + "Sort Fields contains a non-existent field number: " & stestagain & smFeed
                                    End If

                                End If
                            Catch
                                imError = imError + 1
                                sMsgtext = sMsgtext + "Sort Fields contains an invalid number: " & stestagain & smFeed
                            End Try
                        Else
                            imError = imError + 1
                            sMsgtext = sMsgtext + "Sort Fields has unnecessary comma" & smFeed
                        End If

                    Catch

                    End Try

                Next
            End If
        End If
        If imError > 0 Then
            bAreFieldsOkay = False

            Dim sHead As String = "Problem "
            ' With several errors, the header changes and the count is appended. For example,
            ' "1,,99" with 40 fields gives the comma error and the non-existent field error, so
            ' the message ends with "2  errors."
            If imError > 1 Then
                sHead = "Multiple problems "
                sMsgtext = sMsgtext & smFeed
                sMsgtext = sMsgtext & imError & "  errors." & smFeed
            End If
            qfunMsgBox(sMsgtext & qfunPadForBiggerMsgBox(400), sHead, "K", "K", "1")
            DirectCast(alBoxes.Item(iProblem), TextBox).Focus()

        End If
    End Sub

    ''' <summary>
    ''' Points qBox at the box last entered and runs QsubEditAdd on it. Focus is then returned with
    ''' bStayOut set, so tboxName_Enter returns at once instead of resetting borders and selection.
    ''' Ignored while the help box has focus.
    ''' </summary>
    Private Sub psubF2()
        If bIAmInTboxHelp = True Then
            Exit Sub
        End If
        qBox = tboxcurrent
        QsubEditAdd()
        bStayOut = True
        tboxcurrent.Focus()
        bStayOut = False
    End Sub

    ''' <summary>
    ''' Save path: validates, writes the boxes into samMethod, renames cost centers when the Method
    ''' name changed, then sets bOkayToEnd before psubClose so the Closing handler does not ask the
    ''' escape question. On a validation failure the form stays open with focus on the failing box.
    ''' </summary>
    Private Sub psubF4()
        PanelDesc.Focus() ' dont let combo key out of whatever box they were in and delete their data
        psubAreFieldsOkay()
        If bAreFieldsOkay Then
            psubUpdateFields()

            'now change Cost Center method name if a new one

            Dim sOriginalMethodName As String = smOriginalMethodName
            Dim sNewMethodName As String = UCase(smProposedMethodName)
            If sNewMethodName <> sOriginalMethodName Then
                lblUpdatingCenters.Visible = True

                ' Each stored cost center is unpacked into samCostCenter, and its field 1 is
                ' compared trimmed and upper-cased with the original name. For a match, field 1 is
                ' replaced and the result of modAllocatePackCostCenter, called after that
                ' assignment, replaces the entry at the same index.
                If almCostCenters.Count > 0 Then
                    Dim i As Integer = 0
                    For i = 0 To almCostCenters.Count - 1 Step 1
                        modAllocateUnpackCostCenter(almCostCenters.Item(i))
                        If UCase(Trim(samCostCenter(1))) = sOriginalMethodName Then
                            samCostCenter(1) = sNewMethodName
                            almCostCenters.Item(i) = modAllocatePackCostCenter()
                        End If
                    Next

                End If

            End If
            bOkayToEnd = True
            psubClose()
        End If

    End Sub

    Private Sub psubF5()
    End Sub

    ''' <summary>
    ''' Picks a Method to copy from: the upper-cased first space-separated word of the selected
    ''' lboxCopy line, so "abc Quarterly" gives "ABC". Validation must leave imError at 0, and
    ''' psubF5 runs only when a name was found.
    ''' </summary>
    Private Sub psubF6()
        smCopyFromMethod = ""
        psubAreFieldsOkay()
        If imError > 0 Then Exit Sub
        Dim itest As Integer = lboxCopy.SelectedIndex
        If itest >= 0 Then
            Try
                Dim s1 As String = lboxCopy.Items(itest)
                Try
                    smCopyFromMethod = UCase(Split(s1, " ", , CompareMethod.Text)(0))
                Catch
                    smCopyFromMethod = ""
                End Try
            Catch
                smCopyFromMethod = ""
            End Try
        End If
        If smCopyFromMethod <> "" Then
            psubF5()
        End If

    End Sub

    ''' <summary>
    ''' Escape path: psubUpdateFields runs first so that bmChanged reflects the current box
    ''' contents. A new report (imWhat 1) or any change triggers a Yes/No question with default No.
    ''' Only "Y" sets bOkayToEnd and clears bmChanged, and then the form closes.
    ''' </summary>
    Private Sub psubEscape()
        PanelDesc.Focus() ' dont let combo key out of whatever box they were in and delete their data
        psubUpdateFields()
        Dim sMsgText As String
        If bmChanged Or imWhat = 1 Then
            bOkayToEnd = False
        Else
            bOkayToEnd = True
        End If
        If bOkayToEnd = False Then
            'Do you really want to exit ...
            sMsgText = " "
            If imWhat = 1 Then
                sMsgText = "The new Report will not be created if you escape." & smFeed
            ElseIf imWhat = 2 Then
                sMsgText = "Information about this Report has changed but will not be saved if you escape." & smFeed
            End If
            sMsgText = sMsgText & smFeed
            sMsgText = sMsgText & "Are you sure you want to escape?    " & smFeed
            Dim svalue As String = qfunMsgBox(sMsgText & qfunPadForBiggerMsgBox(400), "Escape question", "YN", "N", "1")
            If svalue = "Y" Then
                bOkayToEnd = True
                bmChanged = False
            End If
        End If

        If bOkayToEnd Then

            psubClose()
        End If
    End Sub

    ''' <summary>
    ''' Disposes the help box and closes. Close raises the Closing event, which lets the form go
    ''' without a question only when bOkayToEnd or bqMustEnd is set.
    ''' </summary>
    Private Sub psubClose()
        tboxHelp.Dispose()
        Me.Close()
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub


    Private ilocalMaxSTFields As Integer = 5 'allows the number of ST's for APPU PPL to be 5, for PPQ 7, DEQ 9, FXQ 7, need to read in PS file for this
    Dim alMoveCursorArray As ArrayList 'needed to set tabstop to false
    ''' <summary>
    ''' Set only at the end of Load, so TextChanged events raised while the boxes are being filled
    ''' do not set bmChanged.
    ''' </summary>
    Dim bamIloaded As Boolean = False
    ''' <summary>
    ''' Gate for FieldsPMethods_Closing; set by psubF4, or by psubEscape when nothing changed or the
    ''' user confirmed.
    ''' </summary>
    Dim bOkayToEnd As Boolean = False
    Private alBoxes As ArrayList 'an array to manage all the boxes
    ''' <summary>
    ''' Trimmed box texts taken in psubInitialize, indexed like alBoxes; psubUpdateFields compares
    ''' against these.
    ''' </summary>
    Private alOldBoxes As ArrayList 'an array to manage all the boxes
    Dim Tempbox As Control 'used for every box when something has to be done to all boxes the same way
    ''' <summary>
    ''' The box last entered, recorded by tboxName_Enter and used by psubF2.
    ''' </summary>
    Private tboxcurrent As TextBox
    Dim bAreFieldsOkay As Boolean = True
    ''' <summary>
    ''' True while tboxHelp has focus; psubNextbox and psubF2 do nothing then.
    ''' </summary>
    Dim bIAmInTboxHelp As Boolean = False
    ''' <summary>
    ''' Re-entry guard: tboxName_Enter calls Focus itself, and psubF2 refocuses a box, so both set
    ''' this flag to keep the Enter logic from running again.
    ''' </summary>
    Dim bStayOut As Boolean = False
    ''' <summary>
    ''' Order matters here: sizing and colors, bottom labels, tooltips, bmChanged reset, help panel,
    ''' context menu, then psubInitialize, maximizing, cursor labels, and bamIloaded last so that
    ''' initial text loading is not counted as an edit.
    ''' </summary>
    Private Sub FieldsMyReports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        qsubSetFormSizes(Me)


        With PanelScreens 'SACT
            .Top = 0 'sets the position of the panel on the form
            .Left = 0

        End With
        psubModColorBlueFade(Me, PanelScreens)
        salPage = New ArrayList

        With salPage 'SACT 'set up array for setting and resetting themes and colors
            .Add(PanelDesc)
            .AddRange(PanelDesc.Controls)
        End With
        qsubSetControls(salPage)
        salPage = New ArrayList 'setting and resetting themes and colors

        ' LV1 is stretched from its top edge to the form height.
        LV1.Height = iMyFormHeight - LV1.Top
        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelEsc)
            .Add(LabelF4)
        End With 'ALMOVECURSORARRAY only has the c&l boxes at the bottom
        'initialize labels for moving Finished right when the other label fields are entered
        Dim i As Integer
        Dim templabel As Label
        For i = 0 To alMoveCursorArray.Count - 1 Step 1
            templabel = alMoveCursorArray.Item(i)
            modLabelInit(templabel, 0, True, Trim(templabel.Text), "", True)
        Next

        ' The caption gets column 4 of the current company's row in samCompanies appended.
        Me.Text = Me.Text & " for " & samCompanies(imCompanyNumber, 4)

        With Me.ToolTip1
            .SetToolTip(LabelEsc, " Exits as if you had never been here. Whatever you were doing will be ignored.")
            .SetToolTip(LabelF4, " Saves changes and returns to MyReports listing.")
            .SetToolTip(lblRetainYN, " Click to change from Y to N or N to Y ")
            .SetToolTip(LabelF1, " Opens the larger Help page for MyReports. ")
            Dim hold As String = " More information can be found in the Help panel to the right. "
            .SetToolTip(lblMethodDescription, hold)
            .SetToolTip(lblName, hold)
            .SetToolTip(LblDesc, hold)
            .SetToolTip(lblRetain, hold)
        End With

        bmChanged = False
        ' The help panel takes the width left over from 800 after PanelDesc and runs to the bottom
        ' of the form.
        qsubRTBHelp(tboxHelp.Left, tboxHelp.Top, 800 - PanelDesc.Width, iMyFormHeight + 1 - tboxHelp.Top, "M01", "FALSE")

        qRTBTemp.ContextMenu = ContextMenu1
        PanelDesc.BringToFront()
        psubInitialize()

        Dim bmshortfileworking As Boolean = bShortFile
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try
        ModForm.qsubMoveCursor(alMoveCursorArray) 'now move cursor in the LabelItem array if going to the bottom, used with CostCenter set up
        bamIloaded = True


    End Sub

    ''' <summary>
    ''' KeyCode is compared as text against standard key values: 27 Esc, 112 F1, 115 F4; 13 Enter,
    ''' 38 Up, 40 Down and 116 F5 are matched but do nothing. F4 acts only while LabelF4 is visible,
    ''' which means only after a change.
    ''' </summary>
    Private Sub FieldsImport_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        smKeyDown = e.KeyCode

        Select Case smKeyDown
            Case "13", "38", "40"
            Case "27" 'if esc

                psubEscape() 'call up escape function

            Case "112" 'if f1
                psubF1()
            Case "115" 'if f4
                If LabelF4.Visible Then
                    psubF4()
                End If
            Case "116"


        End Select
    End Sub

    Private Sub btnEscape_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    ''' <summary>
    ''' Rebuilds the menu on every popup: a help item, box-editing items when the source control
    ''' counts as a box, then Esc and F4 items enabled to match their labels. A missing source
    ''' control, or a click on qRTBTemp, is treated as qRTBTemp. The key names "F1" and "F4" are
    ''' stripped from the label texts.
    ''' </summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        Dim c As Control = ContextMenu1.SourceControl
        If c Is Nothing Then
            c = qRTBTemp
            'we know something was clicked so enter the menu unless something is ITEST then it is not a box
        ElseIf qfunWasIClicked(qRTBTemp) Then
            c = qRTBTemp
        End If
        Me.ContextMenu1.MenuItems.Clear()
        Dim tempcontext As New ContextMenu
        Dim ibox As Boolean = ModForm.qfunAmIABox(c)

        With tempcontext.MenuItems
            .Add("      - Help menu -")
            .Add(Trim(LabelF1.Text).Replace("F1", ""), AddressOf lblClick1_Click)

            If ibox Then
                Try
                    .Add("-")
                    QsubBoxMenuAddTo(tempcontext) ' Uses neither control nor arrays
                Catch
                End Try
            End If

            .Add("-")

            .Add(Trim(LabelEsc.Text), AddressOf btnEscape_Click).Enabled = LabelEsc.Visible
            .Add(Trim(LabelF4.Text).Replace("F4", ""), AddressOf btnF4_Click).Enabled = LabelF4.Visible

        End With
        ' The cleared ContextMenu1 and the freshly built tempcontext are both passed to
        ' qsubAreMenusIdentical.
        qsubAreMenusIdentical(Me.ContextMenu1, tempcontext)
    End Sub

    Private Sub btnF4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF4()
    End Sub

    ''' <summary>
    ''' A set bqMustEnd lets the form close without any question and is reset for the next time.
    ''' Otherwise, unless bOkayToEnd is already set, the escape question runs, and the close is
    ''' cancelled when the user does not confirm.
    ''' </summary>
    Private Sub FieldsPMethods_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bqMustEnd = False Then
            If bOkayToEnd = False Then
                psubEscape()
                If bOkayToEnd = False Then
                    e.Cancel = True
                End If
            End If
        Else
            bqMustEnd = False
        End If
    End Sub

    Private Sub lblClick1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    ''' <summary>
    ''' Shared Enter handler for the three boxes. It clears any copy selection and hides the copy
    ''' button, resets every border to FixedSingle, and marks the entered box Fixed3D, which
    ''' psubNextbox uses to find the current box. It also puts the caret at the start and records
    ''' tboxcurrent.
    ''' </summary>
    Private Sub tboxName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxName.Enter, TboxDescription.Enter, TBoxSort.Enter
        If bStayOut = True Then Exit Sub
        bStayOut = True
        If PnlCopy.Visible Then
            lboxCopy.SelectedIndex = -1
            btnF6.Visible = False

        End If
        qBox = sender
        Dim Tempbox As New TextBox
        Dim i As Integer
        With Me
            For i = 0 To alBoxes.Count - 1 Step 1

                DirectCast(alBoxes.Item(i), TextBox).BorderStyle = BorderStyle.FixedSingle

            Next
            Try
                qBox.SelectionStart = 0
                qBox.SelectionLength = 0
                qBox.BorderStyle = BorderStyle.Fixed3D
                Dim inumb As Integer = alBoxes.IndexOf(qBox)
            Catch
            End Try
            qBox.Focus()
            tboxcurrent = qBox
            bStayOut = False
        End With
    End Sub

    ''' <summary>
    ''' Puts the caret back at the start of the title so that a long title shows from its beginning
    ''' after focus leaves.
    ''' </summary>
    Private Sub TboxDescription_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxDescription.Leave
        qBox = sender
        qBox.SelectionStart = 0
        qBox.SelectionLength = 0
        qBox.Refresh()
    End Sub

    ''' <summary>
    ''' Entering help cancels any copy selection and raises bIAmInTboxHelp until tboxHelp_Leave
    ''' clears it.
    ''' </summary>
    Private Sub tboxHelp_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tboxHelp.Enter
        If PnlCopy.Visible Then
            lboxCopy.SelectedIndex = -1
            btnF6.Visible = False

        End If

        bIAmInTboxHelp = True
        tboxHelp.SelectionStart = 0
        tboxHelp.SelectionLength = 0
    End Sub

    Private Sub tboxHelp_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tboxHelp.Leave
        bIAmInTboxHelp = False
    End Sub

    Private Sub btnF5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        smCopyFromMethod = ""
        psubF5()
    End Sub

    Private Sub btnF6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        PanelDesc.Focus()
        psubF6()
    End Sub

    ''' <summary>
    ''' The copy (F6) button is shown only while an lboxCopy line is selected.
    ''' </summary>
    Private Sub lboxCopy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lboxCopy.SelectedIndexChanged
        If lboxCopy.SelectedIndex >= 0 Then
            btnF6.Visible = True
        Else
            btnF6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' A left click appends the clicked field's number to the subtotal box, but only when the
    ''' existing text passes pfunCleanUpSubtotals. An empty box gets just the number; otherwise a
    ''' comma is inserted unless the text already ends with one. For example, clicking field 7 turns
    ''' "3" into "3,7" and "3," into "3,7".
    ''' </summary>
    Private Sub LV1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LV1.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        Dim bOkay As Boolean = pfunCleanUpSubtotals()
        If bOkay Then
            qsubGetListViewIndex(LV1)
            Dim iIndex As Integer = qIndex
            If iIndex < 0 Or iIndex > LV1.Items.Count - 1 Then
            Else
                'check for adding it to Name entry or just to Sort

                Dim stext As String
                Try
                    stext = LV1.Items(iIndex).SubItems(0).Text
                Catch
                    Exit Sub
                End Try
                Try
                    ' Round-trips the number through CInt and CStr so that, for example, " 07" is
                    ' appended as "7"; text that will not convert is appended as it stands.
                    Dim itest As Integer = CInt(stext)
                    stext = CStr(itest)
                Catch
                End Try

                iIndex = Len(TboxName.Text)
                ' Appends only while the current length is below MaxLength - 1. For example, with
                ' MaxLength 20, a box holding 19 characters gets nothing.
                If iIndex < TboxName.MaxLength - 1 Then 'Box is not filled to its max storage length then put data into the Name text field
                    If Trim(TboxName.Text) = "" Then
                        TboxName.Text = stext
                    Else
                        Try
                            Dim hold As String = TboxName.Text
                            Dim hold2 As String = hold.Substring(Len(TboxName.Text) - 1, 1)
                            If hold2 <> "," Then
                                TboxName.Text = TboxName.Text + "," + stext
                            Else
                                TboxName.Text = TboxName.Text + stext
                            End If

                        Catch

                        End Try

                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Toggles the retain flag between Y and N. Switching to N shows lblRemoveFilters when
    ''' samMethod(5) holds data, because psubUpdateFields clears that data when the flag is saved as
    ''' N. The label text change also marks the Method changed.
    ''' </summary>
    Private Sub lblRetainYN_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRetainYN.Click
        If lblRetainYN.Text = "Y" Then
            lblRetainYN.Text = "N"
            If Trim(samMethod(5)) <> "" Then lblRemoveFilters.Visible = True
        Else
            lblRetainYN.Text = "Y"
            lblRemoveFilters.Visible = False

        End If

    End Sub

    Private Sub LabelF1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        psubF1()
    End Sub

    Private Sub LabelF4_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        psubF4()
    End Sub

    Private Sub Labelesc_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LabelEsc.MouseUp
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        psubEscape()
    End Sub

    ''' <summary>
    ''' After Load has finished, any edit to the three boxes or to the retain label marks the Method
    ''' changed and reveals LabelF4.
    ''' </summary>
    Private Sub TboxDescription_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TboxDescription.TextChanged, TboxName.TextChanged, TBoxSort.TextChanged, lblRetainYN.TextChanged
        If bamIloaded = True Then
            bmChanged = True
            Me.LabelF4.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Widens PanelScreens to 800 plus the extra width reported by modColorfunHowWideAmI and keeps
    ''' its companion control, named PanelScreens + "PB", the same width. On Windows 7, Esc and F4
    ''' become 200 wide and right-aligned 10 apart: with an extra 224, the panel is 1024 wide,
    ''' F4.Left is 814 and Esc.Left is 604. Any layout error is swallowed.
    ''' </summary>
    Private Sub FieldsMyReports_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        'initialize
        Dim isize As Integer = ModColor.modColorfunHowWideAmI(Me)
        Try

            PanelScreens.Width = 800 + isize

            Dim c As Control
            For Each c In Me.Controls
                If UCase(c.Name) = UCase(PanelScreens.Name) + "PB" Then
                    c.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            If qfunWin7() Then
                LabelF4.Width = 200
                LabelF4.Left = PanelScreens.Width - (LabelF4.Width + 10)
                LabelEsc.Width = LabelF4.Width
                LabelEsc.Left = LabelF4.Left - (LabelEsc.Width + 10)
                LabelF4.BringToFront()

            End If
            qRTBTemp.Width = PanelScreens.Width - qRTBTemp.Left 'LV-this is a global variable so it will work.  Don't set the height yet, qRTBTemp will do that at the end
            qRTBTemp.Refresh()
            qlblRTB.Width = qRTBTemp.Width
            ' The height leaves room for the caption, the menu bar and a 10-pixel margin below the
            ' top of qRTBTemp.
            qRTBTemp.Height = Me.Height - (qRTBTemp.Top + SystemInformation.CaptionHeight + SystemInformation.MenuHeight + 10)


            psubListViewAddHorizontalBar(LV1, LBar2)

        Catch

        End Try
    End Sub

End Class
