' Opens the application's modal modules and sub-screens from the system menu, lays out its panels,
' rich text boxes and list views, and initializes the form when it loads. Most openers follow one
' pattern: call qsubLock with a module letter, continue only if imError is still 0, show the form,
' send any exception to qsubInternalError, then dispose the form and call qsubUnLock in a Finally
' block. The Load handler sizes the form, applies psubSet2014FormLayout, sets iKeepMyFormHeight
' and calls psubsetRTB1Size, then places PanelCompanies, RTB5, PanelScreens and RTB2 from RTB1's
' final top and height, so that order must be kept. State shared between handlers includes
' imError, imCompanyNumber, iAmReport and bMouseLeft.
Imports System.Drawing.Color
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Win32

Partial Public Class FormSystem
    Inherits MasterForm

#Region "User Interface Functions - in addition to MasterMainMenu"

    ''' <summary>
    ''' Shows FormU05Upload under the "M" lock. If imError is non-zero after qsubLock, no form is
    ''' created and nothing else runs.
    ''' </summary>
    Private Sub psubU05Upload()
        qsubLock("M")
        If imError = 0 Then
            Dim myform As Form = New FormU05Upload
            Try
                myform.ShowDialog(Me)
            Catch ex As Exception
                ' Joins the legacy Err.Description with the full exception text, separated by
                ' smFeed breaks, to build the detail passed to qsubInternalError.
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    myform.Name & smFeed
                qsubInternalError(srError, ErrDescription)
            Finally
                ' Runs whether ShowDialog returned or threw. A form shown with ShowDialog is not
                ' disposed when it closes, so it must be disposed here.
                myform.Dispose()
                Try
                    ' Has its own Try with an empty Catch, so a failure in Refresh or qsubUnLock
                    ' is dropped instead of escaping the Finally. If Refresh throws, the unlock on
                    ' the same line is skipped.
                    Refresh() : qsubUnLock("M")
                Catch
                End Try
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Uses the same lock, show, report and unlock sequence as psubU05Upload, applied to
    ''' FormU06EffectiveRate under the "M" lock.
    ''' </summary>
    Private Sub psubU06EffectiveRate()
        qsubLock("M")
        If imError = 0 Then
            Dim myform As Form = New FormU06EffectiveRate
            Try
                myform.ShowDialog(Me)
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    myform.Name & smFeed
                qsubInternalError(srError, ErrDescription)
            Finally
                myform.Dispose()
                Try
                    Refresh() : qsubUnLock("M")
                Catch
                End Try
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Uses the same lock, show, report and unlock sequence, applied to FormU07SYD under the "M"
    ''' lock.
    ''' </summary>
    Private Sub psubU07SYD()
        qsubLock("M")
        If imError = 0 Then
            Dim myform As Form = New FormU07SYD
            Try
                myform.ShowDialog(Me)
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    myform.Name & smFeed
                qsubInternalError(srError, ErrDescription)
            Finally
                myform.Dispose()
                Try
                    Refresh() : qsubUnLock("M")
                Catch
                End Try
            End Try
        End If

    End Sub

    Private Sub psubVALREREL()
        ' imError is reset first, so the form is always attempted; any exception it raises is
        ' reported through qsubInternalError.
        imError = 0
        If imError = 0 Then
            Try
                ' Opens the screen by its key through qfunOpenAForm. Unlike the neighbouring
                ' openers, it takes no qsubLock and has no matching unlock.
                qfunOpenAForm(Me, "USCVIEW")
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    "USCVIEW" & smFeed
                qsubInternalError(srError, ErrDescription)

            Finally

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reads the whole master file into almRecords and opens LSBOIMPORTDETAIL, all under the "M"
    ''' lock.
    ''' </summary>
    Private Sub psub27()
        qsubLock("M")
        If imError = 0 Then
            almRecords = New ArrayList
            ' The progress indicator is switched on only around the file read and cleared before
            ' any message box appears.
            qsubDoing(True, "Reading Master file")
            almRecords = modDataFunReadAnyFile(ModCustomer.sqFileMaster, "Master File")
            qsubDoing(False, "")
            ' A count of 0 or 1 both produce the "no records" message. Only 2 or more entries open
            ' the import detail screen.
            If almRecords.Count < 2 Then
                ModForm.qfunMsgBox("The Master File has no records.",
                    "No records", "O", "O", "1")

            Else
                qfunOpenAForm(Me, "LSBOIMPORTDETAIL")
            End If

            ' Replaces the list after the screen returns, so the master records are not kept in
            ' memory.
            almRecords = New ArrayList
            qsubUnLock("M")
        End If
        ' Clears imError even when qsubLock set it, so a failed lock does not carry over to the
        ' next caller.
        imError = 0
    End Sub
#End Region

#Region "Subs added on 061101"
    ''' <summary>
    ''' Holds the "T" lock while the wait cursor is shown. The cursor is restored, the form
    ''' refreshed and the lock released in Finally.
    ''' </summary>
    Private Sub psubEditRTQGLAccounts()
        qsubLock("T")
        If imError = 0 Then
            Try
                Cursor = Cursors.WaitCursor

            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
            Finally
                Cursor = Cursors.Default

                Refresh()
                Try
                    qsubUnLock("T")
                Catch
                End Try
            End Try
        End If
        ' Runs after End If, so the company display refreshes even when the lock could not be
        ' taken.
        psubDisplayCompany()

    End Sub


    ''' <summary>
    ''' Takes no lock and checks only the current imError.
    ''' </summary>
    Friend Sub psubviewRTQRecords()

        If imError = 0 Then
            Try
                Cursor = Cursors.WaitCursor

            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
            Finally
                Cursor = Cursors.Default
            End Try
        End If
        ' Focus and shrink run on every call. The ArrayList reset on the next line then empties
        ' aGLArrayList for later use.
        psubFocus() : qsubShrink()
        aGLArrayList = New ArrayList

    End Sub
    ''' <summary>
    ''' Follows the same wait-cursor, refresh and unlock sequence as psubEditRTQGLAccounts, but
    ''' under the "M" lock.
    ''' </summary>
    Private Sub psubImportRTQTransactions()
        qsubLock("M")
        If imError = 0 Then
            Try
                Cursor = Cursors.WaitCursor
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
            Finally
                Cursor = Cursors.Default

                Refresh()
                Try
                    qsubUnLock("M")
                Catch
                End Try
            End Try
        End If
    End Sub
#End Region

#Region "Share with clients development"
    Private Sub psubDemoOptions()
        ' Captures the current company's permission entry. almPermissions is indexed directly by
        ' imCompanyNumber, which ListView1 sets as the selected row index plus 1.
        Dim smDemoModeLast As String = almPermissions(imCompanyNumber)
        Try
            ' Because Or is used rather than OrElse, both operands are always evaluated. The
            ' company is redisplayed when the entry differs from the captured value or when
            ' bmShowDemoOptionsInTaskbar is True.
            If CStr(almPermissions(imCompanyNumber)) <> smDemoModeLast _
                Or bmShowDemoOptionsInTaskbar Then
                psubDisplayCompany()

            End If

        Catch ex As Exception
            ' An exception here, such as an out-of-range company index, is caught so that
            ' psubFocus below still runs.
            Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
        Finally

        End Try
        psubFocus()

    End Sub
#End Region

#Region "Allocations"
    ''' <summary>
    ''' Shows SetupEditPMethods under the "T" lock. Shrink and focus follow on every path, including
    ''' a failed lock.
    ''' </summary>
    Private Sub psubAllocate(bFromEOM As Boolean)

        qsubLock("T")
        If imError = 0 Then
            Dim myform As Form = New SetupEditPMethods
            Try
                myform.ShowDialog(Me)
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    myform.Name & smFeed
                qsubInternalError(srError, ErrDescription)
            Finally

                myform.Dispose()
                Try
                    qsubUnLock("T")
                Catch
                End Try
            End Try
        End If
        qsubShrink()
        psubFocus()
    End Sub
    ''' <summary>
    ''' Shows SetupEditMyReports under the "R" lock.
    ''' </summary>
    Friend Sub psubMyReports()

        qsubLock("R")
        If imError = 0 Then
            Dim myform As Form = New SetupEditMyReports
            Try
                myform.ShowDialog(Me)
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    myform.Name & smFeed
                qsubInternalError(srError, ErrDescription)
            Finally

                myform.Dispose()
                Try
                    qsubUnLock("R")
                Catch
                End Try
            End Try
        End If

        ' Clears bmMyReportsIsActive after the dialog closes or the lock fails, whichever
        ' happened.
        bmMyReportsIsActive = False
        qsubShrink()
        psubFocus()


    End Sub


#End Region

#Region "Print Preferences"
    ''' <summary>
    ''' Shows FormPrintPrefs under the "P" lock, then refreshes and unlocks in the Finally block.
    ''' </summary>
    Private Sub psubPrintPrefs()
        qsubLock("P")
        If imError = 0 Then
            Dim myForm As Form = New FormPrintPrefs
            Try
                myForm.ShowDialog(Me)
            Catch ex As Exception
                Dim ErrDescription As String = Err.Description &
                    smFeed &
                    smFeed &
                    ex.ToString &
                    smFeed
                Dim srError As String = "An error occurred trying to " &
                    "open (or while operating within) module: " &
                    myForm.Name & smFeed
                qsubInternalError(srError, ErrDescription)
            Finally

                myForm.Dispose()
                Try
                    Refresh() : qsubUnLock("P")
                Catch
                End Try
            End Try
        End If
        qsubShrink()
        psubFocus()
    End Sub
#End Region

#Region "System App Specific Subs & Fucntions - copied from Version 10 on 010101"

    Private Sub psubDisableReportButtons()
        psubButtonText()
    End Sub
    ''' <summary>
    ''' Forwards to qsubDoing. When on, it passes the given text; when off, it passes an empty
    ''' string. ImageLabel is not read.
    ''' </summary>
    Private Sub psubLabelProgress(bOnOff As Boolean, stext As String, ImageLabel As Label)

        If bOnOff Then
            qsubDoing(True, stext)
        Else
            qsubDoing(False, "")

        End If

    End Sub
    Private Sub psubButtonText()

    End Sub

#End Region
#Region "2014 form layout - first in VC, Total System Management"
    ''' <summary>
    ''' Widens the left-hand labels, PanelScreens, RTBHeader and the LBar controls by
    ''' iFormIncreaser. It shifts PanelReports, RTB1 and PanelCompanies right by the same amount and
    ''' narrows them to match. Because every change uses += or -=, calling this twice would apply
    ''' the shift twice, so Load calls it only once.
    ''' </summary>
    Private Sub psubSet2014FormLayout()

        Dim imCrap As Integer

        ' On Windows 7, the report panel and its list each gain 80 pixels of height before the
        ' width adjustments run.
        If qfunWin7() Then
            'okay to do this regardless, but adjusting regardless makes the form look different without an advantage
            With PanelReports
                .Height += 80
            End With
            With ListView2
                .Height += 80
            End With
        End If

        imCrap = iFormIncreaser
        With LabelRecords
            .Width += imCrap
        End With
        With LabelSSExport
            .Width += imCrap
        End With
        With LabelSSImport
            .Width += imCrap
        End With
        With LabelALFA
            .Width += imCrap
        End With
        With LabelSSEditUsing
            .Width += imCrap
        End With
        With LabelAllocations
            .Width += imCrap
        End With
        With LabelSSAllocate
            .Width += imCrap
        End With
        With LabelFuture
            .Width += imCrap
        End With
        With LabelMyReports
            .Width += imCrap
        End With
        With LabelDescriptions
            .Width += imCrap
        End With
        With LabelGlNames
            .Width += imCrap
        End With
        With LabelTypeNames
            .Width += imCrap
        End With
        With LabelLinkNames
            .Width += imCrap
        End With
        With LabelVendorNames
            .Width += imCrap
        End With
        With LabelLocationNames
            .Width += imCrap
        End With
        With LabelSSBoth
            .Width += imCrap
        End With
        With LabelSSUpload
            .Width += imCrap
        End With
        With LabelQuickTotals
            .Width += imCrap
        End With
        With LabelGraph
            .Width += imCrap
        End With

        With PanelScreens
            .Width += imCrap
        End With
        With RTBHeader
            .Width += imCrap
        End With

        ' Moving Left up and Width down by the same amount keeps the right edge fixed. For
        ' example, with an increment of 40, Left 300 and Width 500 become 340 and 460, and the
        ' right edge stays at 800.
        With PanelReports
            .Left += imCrap
            .Width -= imCrap
        End With
        With ListView2
            ' The first column shrinks by the same increment, keeping it in step with the narrower
            ' PanelReports. ListView1's second column below is treated the same way alongside
            ' PanelCompanies.
            .Columns(0).Width -= imCrap
        End With
        With RTB1
            .Left += imCrap
            .Width -= imCrap
        End With
        With PanelCompanies
            .Left += imCrap
            .Width -= imCrap
        End With

        With ListView1
            .Columns(1).Width -= imCrap
        End With

        With LBar2
            .Width += imCrap
        End With
        With LBar1
            .Width += imCrap
        End With


    End Sub
    ''' <summary>
    ''' Reads iKeepMyFormHeight, so that value must be set before this runs, as Load does.
    ''' </summary>
    Private Sub psubsetRTB1Size()

        ' Starts RTB1 2 pixels above the bottom of PanelReports so the two controls overlap
        ' slightly.
        RTB1.Top = PanelReports.Top + PanelReports.Height - 2

        ' Gives RTB1 the height left above ListView1. For example, with a kept height of 700,
        ' RTB1.Top of 298 and ListView1 height of 150, RTB1 gets 700 - 448 = 252, or 277 once the
        ' menu-strip allowance of 25 is added.
        RTB1.Height = iKeepMyFormHeight - (RTB1.Top + ListView1.Height)
        If bmUse2019MenuStrip Then
            With RTB1
                .Height += 25
            End With
        End If

        ' Lays RTB3 over the top of the report list, aligned to ListView2 inside PanelReports and
        ' 1 pixel wider.
        With RTB3
            .Left = PanelReports.Left + ListView2.Left
            .Top = PanelReports.Top
            .Width = ListView2.Width + 1
            .BringToFront()

        End With

        RTB4.Top = PanelReports.Height - RTB4.Height

        ' With the report list hidden, RTB4 moves to the top. RTB1 moves up beneath RTB4 and grows
        ' by PanelReports.Height - RTB4.Height - 2, taking over the report area.
        If bDisplayReportList = False Then
            RTB3.SendToBack()
            With RTB4
                If Not bmUse2019MenuStrip Then
                    .Top = RTB3.Top
                Else
                    .Top = 0
                End If
                .BringToFront()


            End With

            With RTB1
                .Top = PanelReports.Top + RTB4.Height
                .Height += PanelReports.Height - RTB4.Height - 2
                .BringToFront()
            End With

        Else
            ListView2.BringToFront()
            ListView2.Refresh()
            RTB4.BringToFront()
            RTB4.Refresh()

        End If
    End Sub

    ''' <summary>
    ''' Builds RTB1's content through ModDocumentation using the "S00" key. It then copies smLinks
    ''' into sRTBLinks.
    ''' </summary>
    Private Sub psubFillRTB1()
        'menu form's method
        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, "S00")
        ' ReDim to UBound creates the same number of elements as smLinks, so CopyTo at index 0
        ' fills the new array exactly.
        ReDim sRTBLinks(UBound(smLinks))
        smLinks.CopyTo(sRTBLinks, 0)
    End Sub
    Private Sub psubSetLVFontSizes()
        ' A new list replaces any earlier registrations, so only the two list views get their font
        ' sizes set by psubModColorSetFontSizes.
        alModColorChangeFontsForTheseForms = New ArrayList
        With alModColorChangeFontsForTheseForms
            .Add(ListView1)
            .Add(ListView2)
        End With
        psubModColorSetFontSizes()

    End Sub
#End Region


#Region "Form Load and KeyDown"

    Private Sub FormSystem_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim smErrorNote As String
        Dim bMINI As Boolean
        If UCase(smProgram) = "THRIFTYC.EXE" Then bMINI = True

        psubMyMainMenu()
        ' Substring(0, 8) needs smProgram to be at least 8 characters long; a shorter name throws
        ' ArgumentOutOfRangeException.
        Dim smProg As String = smProgram.Substring(0, 8)
        Text = "BELTERA  " & smProg & "                                                                                   System Menu"

        ' Sets the overall form size before the relative layout below adjusts individual controls.
        qsubSetFormSizes(Me)

        psubSet2014FormLayout()

        almMethods = New ArrayList
        almCostCenters = New ArrayList
        qlblRTB.Height = 16

        If Not bmUse2019MenuStrip Then
            With PanelReports
                .Top = 0
                .BringToFront()
            End With
        End If

        ' Must come before psubsetRTB1Size, which computes RTB1's height from this value.
        iKeepMyFormHeight = iMyFormHeight
        psubsetRTB1Size()

        ' Places PanelCompanies 1 pixel below RTB1, so it depends on RTB1 having been sized first.
        PanelCompanies.Top = RTB1.Top + RTB1.Height + 1

        If bmUse2019MenuStrip Then
            RTBHeader.Top = menustrip1.Height + 1
        Else
            RTBHeader.Top = 0
        End If
        ' Overlays RTB5 on the top of PanelCompanies, 1 pixel wider than ListView1.
        With RTB5
            .Left = PanelCompanies.Left + ListView2.Left
            .Top = PanelCompanies.Top
            .Width = ListView1.Width + 1
            .BringToFront()
        End With

        RTBHeader.BringToFront()
        With PanelScreens
            .Top = RTBHeader.Top + RTBHeader.Height
            ' Makes the screen list span the right-hand column less the header. For example,
            ' heights of 300, 252 and 150 with a header of 30 give 702 - 33 = 669.
            .Height = PanelReports.Height + RTB1.Height + PanelCompanies.Height -
                (RTBHeader.Height + 3)
            .BringToFront()
        End With

        RTB2.Top = RTBHeader.Top + RTBHeader.Height - 2
        RTB2.BringToFront()
        ' Starts RTB2 2 pixels inside the header, and its height covers the same column.
        RTB2.Height = PanelReports.Height + RTB1.Height + PanelCompanies.Height + 1 - RTBHeader.Height


        bmMultipleScreens = False
        If bmCreateHistory Then
            bmMultipleScreens = True
        End If
        ' The unconditional assignment means bmMultipleScreens is True after this block whatever
        ' bmCreateHistory holds.
        bmMultipleScreens = True


        bmPrintBlankLineAfterBoxedTitle = False
        If Not bmUse2019MenuStrip Then WBarEdit.Visible = False


        If bShortFile Then
            lblCompanies.Text = "Demo Company\File"
        End If

        ' Creates amCF with 15 elements, indexed 0 through 14.
        ReDim amCF(14)

        ' Forces month/day/year short dates with a slash separator on MyCulture, whatever the
        ' system settings.
        MyCulture.DateTimeFormat.ShortDatePattern = "MM/dd/yyyy"

        MyCulture.DateTimeFormat.DateSeparator = "/"
        Dim smDatePattern As String = modfunGetDatePattern()

        If UCase(MyCulture.ThreeLetterWindowsLanguageName.ToString) = "ENU" Then
            Select Case UCase(smDatePattern)
                Case "M/D/YYYY", "MM/DD/YYYY"
                Case Else
            End Select
            ' bMyDateFormat ends False in both the English and non-English branches.
            bMyDateFormat = False
        Else
            bMyDateFormat = False
        End If
        ' Takes characters 0-1, 3-4 and 8-9 of smDate. This assumes a text of at least 10
        ' characters laid out as MM?DD?YYYY, which yields MMDDYY.
        smShortDate = smDate.Substring(0, 2) & smDate.Substring(3, 2) & smDate.Substring(8, 2)

        almColumnLetters = New ArrayList

        smErrorNote = ""
        Dim myTookTip As New ToolTip
        ' The New ToolTip is replaced by the form's ToolTip1, so every SetToolTip call below
        ' attaches to ToolTip1.
        myTookTip = Me.ToolTip1
        With myTookTip
            smErrorNote = " Click a report to open the Report Options screen. "
            .SetToolTip(ListView2, smErrorNote)
            .SetToolTip(PanelReports, smErrorNote)
            .SetToolTip(RTB3, smErrorNote)

            ' Runs before the imCompanyCount checks below, which decide the single- or
            ' multi-company layout.
            psubFillCompaniesBox()

            bModUseXPThemes = True
            If Not bModUseXPThemes Then
                psubModColorSetControlColors(Me)
                mColorOn.Enabled = True
                mColorOff.Enabled = False
            End If

            ' Aligns PanelSystem with RTB1 before RTB1 may grow in the single-company case.
            PanelSystem.Height = RTB1.Height
            PanelSystem.Top = RTB1.Top
            ' With a single company, the company list is hidden and RTB1 absorbs its height minus
            ' 2 pixels.
            If imCompanyCount = 1 Then
                psubFillRTB1()
                PanelCompanies.Visible = False
                PanelCompanies.SendToBack()
                With RTB1
                    .Height += (
                        PanelCompanies.Height - 2)
                End With
                RTB5.Visible = False
            End If
            If imCompanyCount > 1 Then
                .SetToolTip(ListView1, " Click a Company/File to work with. ")
                .SetToolTip(RTB5, " Click a Company/File to work with. ")

            Else
                .SetToolTip(ListView1, " Supports multi-company operations and/or additional application files. ")
                .SetToolTip(RTB5, " Supports multi-company operations and/or additional application files. ")
            End If
            .SetToolTip(RTBHeader, " In the below list, click a screen to open. " _
                & smFeed & smMouseRightClick _
                & " for Help about a screen.")

            .SetToolTip(PanelScreens, " " & smMouseRightClick _
                & " for Help about a screen. ")

            ' Relabels btnF3 only when the file is a demo (short) file and there is more than one
            ' company.
            If bShortFile = True Then If imCompanyCount > 1 Then btnF3.Text = "Tailor this Company/File"
        End With
        Cursor = Cursors.Default
        ' also set alModColorChangeFontsForTheseForms
        psubSetLVFontSizes()

        'Select Full Screen
        Try
            ' Any exception from maximizing is ignored, and loading continues at the current size.
            WindowState = FormWindowState.Maximized
        Catch ex As Exception

        End Try

        ' Starts with no report selected. ListView2_Click acts only once iAmReport is greater than
        ' 0.
        iAmReport = -1
        bIsSystemInitialized = True
        qsubCanWeWriteToDisk()
        '----PP Freebie---050802-----------------------------
        Dim smMsg As String
        ' The demo notice applies only to these application codes. It is shown once per session,
        ' and only for a short file whose ibShortCount is below 50000.
        Select Case UCase(smAPPU)
            Case "PPQ", "DEQ", "FXQ", "ACR", "ABQ"
                If smPPQdemoMessageHasBeenDisplayed = False Then
                    If bShortFile Then
                        If ibShortCount < 50000 Then
                            smMsg = smFeed
                            smMsg = smMsg & cmBold & "About this demo:" & smFeed
                            smMsg = smMsg & "The demo is the actual software designed to " _
                                & "show how the system operates but limited to a maximum " _
                                & "of " & Format(ibShortCount - 1, "#0") & " records." & smFeed

                            smMsg = smMsg & smFeed
                            smMsg = smMsg & cmBold & "About a Non-demo system:" & smFeed
                            smMsg = smMsg & "We would be happy to send a file which will " _
                                & "remove the ""Demo"" status at no charge.  Evaluate the " _
                                & "software with all of your records, up to 99,999.  We want " _
                                & "our clients to be satisfied their requirements will be met." _
                                & smFeed

                            smMsg = smMsg & cmBold & cmGreen & "Currently using Excel?" _
                                & smFeed
                            smMsg = smMsg & "Many clients had us convert their existing " _
                                & "Excel records at no charge and provide the Non-demo as a " _
                                & "turnkey, ""Ready to go"" system." _
                                & smFeed

                            smMsg = smMsg & smFeed

                            smMsg = smMsg & cmBold & "How to obtain a Non-demo system:" _
                                & smFeed
                            smMsg = smMsg & "Click ""Help, About this software"".  Call " _
                                & "or send us an email.  Typically takes us about two hours " _
                                & "to provide what you'll need.  If you want us to convert " _
                                & "an Excel file, we can provide an approximate amount of " _
                                & "time, generally a day or so." & smFeed

                            smMsg = smMsg & smFeed

                            smMsg = smMsg & "Afterward, if you elect to order the software, " _
                                & "everything can be ""rolled"" into a permanent system.  " _
                                & "All of your data will be retained." & smFeed

                            smMsg = smMsg & smFeed
                            smMsg = smMsg & "Thank you for trying out software." & smFeed
                            qfunMsgBox(smMsg & qfunPadForBiggerMsgBox(300),
                                "Request a Non-demo system to evaluate", "O", "O", "")

                        End If
                    End If

                End If

                ' Set for every listed code, even when the message was skipped, so the checks are
                ' not repeated later.
                smPPQdemoMessageHasBeenDisplayed = True


        End Select

        ListView2.Focus()

        '-------Marketing  from 1 comp to multiple companies------------------
        ' basically set bmMarketing = True to test marketing modifications for "Supports.." text
        '-------Marketing  from 1 comp to multiple companies------------------
        If bmMarketing Then
            Dim msg1 As String =
                "Alex ..." & smFeed &
                "bmMarketing = True" & smFeed &
                "Width -40 is set in ModColor" & smFeed

            MsgBox(msg1, MsgBoxStyle.OkCancel)
        End If
    End Sub
    Private Sub MasterPPQ_KeyDown(
ByVal sender As Object,
ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' KeyCode is stored as its numeric text, so D arrives as "68" and P as "80". Those two
        ' keys are deliberately left without action here.
        smKeyDown = CStr(e.KeyCode)
        Select Case smKeyDown
            Case "68", "80"
                'Intercept key stokes and carry out the shortcut in AppHandler Sub D or P
            Case Keys.F1
                psubF1()
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' The button handlers pass fixed screen codes to psubGoto. Here btnF3 goes to "14", btnPP to
    ''' "13", btnSS to "5", BtnSSIn to "4" and BtnEditAdd to "2".
    ''' </summary>
    Private Sub btnF1_Click(sender As System.Object, e As EventArgs)
        psubF1()
    End Sub


    Private Sub btnF3_Click(sender As Object, e As EventArgs)
        psubGoto("14")
    End Sub

    Private Sub btnPP_Click(sender As Object, e As EventArgs)

        psubGoto("13")
    End Sub

    Private Sub btnF4_Click(sender As Object, e As EventArgs)
        psubEnd()
    End Sub

    Private Sub btnSS_Click(sender As Object, e As EventArgs)
        psubGoto("5")
    End Sub

    Private Sub BtnSSIn_Click(sender As Object, e As EventArgs)
        psubGoto("4")
    End Sub

    Private Sub BtnEditAdd_Click(sender As Object, e As EventArgs)
        psubGoto("2")
    End Sub

    ''' <summary>
    ''' MouseDown fires before Click, so bMouseLeft tells the Click handler whether the left button
    ''' caused the click. A right click leaves it False.
    ''' </summary>
    Private Sub ListView2_MouseDown(sender As Object, e As MouseEventArgs) Handles ListView2.MouseDown
        'fix two issues - editing with right click and wrong cursor placement
        bMouseLeft = False
        If e.Button = Windows.Forms.MouseButtons.Left Then
            bMouseLeft = True
        End If

    End Sub
    ''' <summary>
    ''' Opens the Report Options screen through psubF6(7) only for a left click with a report
    ''' selected. The cursor is then moved to the positions in alMoveCursorArray.
    ''' </summary>
    Private Sub ListView2_Click(sender As Object, e As EventArgs) Handles ListView2.Click
        If bMouseLeft Then
            If iAmReport > 0 Then
                psubF6(7)
                qsubMoveCursor(alMoveCursorArray)
            End If
        End If
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _
    ListView1.SelectedIndexChanged
        ' qsubGetListViewIndex sets qIndex. A negative value means no row is selected, which
        ' leaves bCompanyOkay False.
        qsubGetListViewIndex(ListView1)
        If qIndex >= 0 Then
            bCompanyOkay = True

            ' Company numbers are 1-based, so row 0 is company 1. Choosing the row that is already
            ' active skips the redisplay but still refocuses.
            If imCompanyNumber <> qIndex + 1 Then
                'so it won;t set up things again needlessly
                imCompanyNumber = qIndex + 1
                psubDisplayCompany()
                Refresh()
            End If
            psubFocus()
        Else
            bCompanyOkay = False
        End If
    End Sub

#End Region
End Class
