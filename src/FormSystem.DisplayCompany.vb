' Rebuilds FormSystem's main screen for the loaded company. The application code in smAPPU and the
' first company row of samCompanies drive every branch. The method first resets the master-file
' and report-list flags and lets an application-specific routine load field names into saFName. It
' then clears PanelSystem and PanelScreens and adds shortcut labels back through psubAddLabel,
' with licence flags such as bmImport, bmAllocate, bmAdditionalReporting and smSSWhatTheyHave
' deciding which labels are added and which are disabled. Next it shows or hides classic MainMenu
' items by fixed index pairs and stacks the system labels downward from a running bottom position.
' It ends by rebuilding alMoveCursorArray, the reports box and the fonts.
Imports System.IO

Partial Public Class FormSystem
    Inherits MasterForm

    ''' <summary>
    ''' Every branch reads smAPPU, samCompanies, the licence flags and saFName, so these must be
    ''' loaded before the call. Each call clears both panels and removes PictureBoxes before
    ''' rebuilding, so the screen is rebuilt from scratch each time.
    ''' </summary>
    Private Sub psubDisplayCompany()
        Dim i As Integer
        Dim iBottom As Integer
        Dim j As Integer
        Dim k As Integer
        Dim b As Boolean
        ' Holds the bHasMasterFile value left by the previous call, so the RTB1 resize further
        ' down runs only when the master-file state actually flips.
        Dim bHadMasterFile As Boolean
        ' Local copy of the report-list decision. It drives menu item visibility near the end and
        ' is cleared only for the U-prefixed codes, VALREREL and ALQ.
        Dim bTempDisplayReportList As Boolean
        Dim bOrderOK As Boolean

        smApplicationName = ""

        ' ReDim without Preserve discards earlier contents and leaves two elements, indices 0 and
        ' 1.
        ReDim imSetupEditExtraFields(1)
        imSetupEditExtraFields(0) = 0

        i = 0
        j = 0

        RTB4.Text = " System Information"

        ' Must be captured before the next line overwrites bHasMasterFile, or the comparison in
        ' the RTB1 sizing step could never see a change.
        bHadMasterFile = bHasMasterFile

        ' Every application starts with a master file and a report list. Only the code checks
        ' below switch them off.
        bHasMasterFile = True

        bDisplayReportList = True

        bTempDisplayReportList = True

        psubmodCustomerInitialize()

        ' smAPPU must be non-empty here, because Substring(0, 1) throws on an empty string. The Or
        ' operator evaluates both sides, so the VALREREL test does not protect against that.
        If smAPPU.Substring(0, 1) = "U" Or smAPPU = "VALREREL" Then
            ' psubUstuff runs only for a single-company setup. With several companies,
            ' psubFillRTB1 further down handles the listing instead.
            If imCompanyCount = 1 Then psubUstuff()

            bHasMasterFile = False

            bDisplayReportList = False

            bTempDisplayReportList = False
        End If

        If smAPPU = "ALQ" Then
            bHasMasterFile = False

            bDisplayReportList = False

            bTempDisplayReportList = False
        End If

        If Not ShowInTaskbar Then
            ShowInTaskbar = True
        End If

        ' Even indices 4 through 14 of the first menu hold the licensed feature commands. Their
        ' Enabled state matters later, because the menu loops below hide any pair whose first item
        ' is disabled.
        If bmUse2019MenuStrip = False Then
            MainMenu1.MenuItems(0).MenuItems(4).Enabled = bmExport
            MainMenu1.MenuItems(0).MenuItems(6).Enabled = bmImport
            MainMenu1.MenuItems(0).MenuItems(8).Enabled = bmEditUsing
            MainMenu1.MenuItems(0).MenuItems(10).Enabled = bmAllocate
            MainMenu1.MenuItems(0).MenuItems(12).Enabled = bmFutureProjections
            MainMenu1.MenuItems(0).MenuItems(14).Enabled = bmAdditionalReporting

            ' The loop hides items 4 to 15, which is all six feature pairs including their partner
            ' items.
            If bmCheapo Then
                For i = 4 To 15
                    MainMenu1.MenuItems(0).MenuItems(i).Visible = False
                Next
            End If
        End If

        If bmIsYearTwelveMonths Then

        End If

        ' InStr returns 0 when the hyphen is absent or the cell is empty, so only a value
        ' containing "-" turns negatives on.
        If InStr(samCompanies(0, 9), "-") > 0 Then
            bmNegativeOkay = True
        Else
            bmNegativeOkay = False
        End If

        ' ABQ and PDQ always resize RTB1. Other codes resize it only if the master-file state
        ' changed since the last call, or if the report list is off. For example, a GLQ call
        ' followed by a U01 call goes from True to False and triggers the resize.
        Select Case smAPPU
            Case "ABQ", "PDQ"
                psubsetRTB1Size()

            Case Else
                If (bHadMasterFile <> bHasMasterFile) Or bDisplayReportList = False Then
                    psubsetRTB1Size()
                End If
        End Select

        RTB3.Text = " Reports"

        Dim sTempCompanyName As String
        ' The licensee name passes through qfunampersand once, and the result is reused for both
        ' the listing caption and the "To:" caption.
        sTempCompanyName = qfunampersand(smLicensee)

        lblCompanies.Text = "Company/File listing for " & sTempCompanyName
        lblLicensedTo.Text = qfunampersand(smLicenseDescription)
        lblCompanyName.Text = "To: " & sTempCompanyName

        ' The demonstration case takes precedence over the licence description. A description
        ' containing MULTI in any letter case is shown as stored. Anything else gets the fixed
        ' single-installation text.
        If bShortFile Then
            lblLicensedTo.Text = "Demonstration software and files"
            lblCompanyName.Text = sTempCompanyName

        ElseIf InStr(UCase(smLicenseDescription), "MULTI", CompareMethod.Text) > 0 Then
            lblLicensedTo.Text = smLicenseDescription

        Else
            lblLicensedTo.Text = "Licensed as a single installation system"
        End If

        ' The upper-cased company type in samCompanies(0, 1) picks the routine that fills saFName
        ' and iaFLen. This must run before the label captions and smXAPPFileNames below, which
        ' read those arrays.
        Select Case UCase$(samCompanies(0, 1))
            Case "FDS"
                smApplicationName = "BELTERA"

                psubModBELTERAGetFieldNames()

            Case "LSQ"
                smApplicationName = "LSBO"

                psubModLSBOGetFieldNames()

                ' The three name labels take their captions from field slots 13, 14 and 15, each
                ' prefixed with sp and followed by " Names".
                LabelTypeNames.Text = modLabel.modLabelSetText(LabelTypeNames, sp + saFName(13) + " Names")
                LabelLinkNames.Text = modLabel.modLabelSetText(LabelLinkNames, sp + saFName(14) + " Names")
                LabelVendorNames.Text = modLabel.modLabelSetText(LabelVendorNames, sp + saFName(15) + " Names")

            Case "GLQ"
                smApplicationName = "G-L"

                psubModGLGetFieldNames()

                LabelTypeNames.Text = modLabel.modLabelSetText(LabelTypeNames, sp + saFName(13) + " Names")
                LabelLinkNames.Text = modLabel.modLabelSetText(LabelLinkNames, sp + saFName(14) + " Names")
                LabelVendorNames.Text = modLabel.modLabelSetText(LabelVendorNames, sp + saFName(15) + " Names")

            Case "ABQ"
                psubABQ()

            Case "RTQ"
                psubRTQ()

            Case "SLQ"
                psubSLQ()

            Case "PDQ"
                psubModCustomerPPQ()

            ' Any type not listed, PPQ included, loads field names through psubModCustomerPPQ and
            ' relabels the same three name labels.
            Case Else
                psubModCustomerPPQ()

                LabelVendorNames.Text = modLabel.modLabelSetText(LabelVendorNames, sp + saFName(15) + " Names")
                LabelTypeNames.Text = modLabel.modLabelSetText(LabelTypeNames, sp + saFName(13) + " Names")
                LabelLinkNames.Text = modLabel.modLabelSetText(LabelLinkNames, sp + saFName(14) + " Names")
        End Select

        ' Each entry packs a caption, its field length from iaFLen and a fixed code, separated by
        ' cmChar. Entries 1 to 5 map to field slots 9, 13, 14, 15 and 17. For example, with
        ' saFName(13) = "Type" and iaFLen(13) = 10, entry 2 becomes "Type", cmChar, "10", cmChar,
        ' "S81".
        smXAPPFileNames(1) = "General Ledger Number" & cmChar & iaFLen(9) & cmChar & "S80"
        smXAPPFileNames(2) = saFName(13) & cmChar & iaFLen(13) & cmChar & "S81"
        smXAPPFileNames(3) = saFName(14) & cmChar & iaFLen(14) & cmChar & "S82"
        smXAPPFileNames(4) = saFName(15) & cmChar & iaFLen(15) & cmChar & "S83"
        smXAPPFileNames(5) = saFName(17) & cmChar & iaFLen(17) & cmChar & "S84"

        ' The RTB1 company listing is filled only when more than one company exists.
        If imCompanyCount > 1 Then psubFillRTB1()

        ' The loop runs backwards because Controls.Remove shifts the later indices down, and a
        ' forward loop would skip the control after each removal. The exact type test leaves out
        ' classes derived from PictureBox.
        For j = Controls.Count - 1 To 0 Step -1
            Dim Ctrl As Control

            Ctrl = Controls(j)

            If Ctrl.GetType Is GetType(PictureBox) Then
                Controls.Remove(Ctrl)
            End If

        Next

        ' bDescriptionLabel is raised only while a description group is added further down, and is
        ' lowered again once the reporting labels are in place.
        bDescriptionLabel = False

        ' PanelSystem always gets the same five labels in this order. Their Top positions are set
        ' near the end of the method.
        PanelSystem.Controls.Clear()

        With PanelSystem.Controls
            .Add(LabelTips)
            .Add(LabelPrintPrefs)
            .Add(LabelOrder)
            .Add(LabelOptions)
            .Add(LabelAbout)
        End With

        psubModColorBlueFade(Me, PanelSystem)

        'Add labels to the screens panel as appropriate for each application
        For j = PanelScreens.Controls.Count - 1 To 0 Step -1
            ' Labels and the ListView created at runtime below have no Name, so this disposes
            ' those left from an earlier call. Named designer labels survive and are re-added
            ' selectively. Disposing a child also removes it from the collection, which is why the
            ' loop counts down.
            If PanelScreens.Controls(j).Name = "" Then PanelScreens.Controls(j).Dispose()
        Next

        ' Clear only detaches the remaining named labels. The order of the psubAddLabel calls
        ' below sets the panel order, and the RTQ ListView placement relies on the last control
        ' added.
        PanelScreens.Controls.Clear()

        If bHasMasterFile Then

            ' Names of up to 20 characters are placed in the caption. A name of 21 characters or
            ' more switches to generic wording, so the caption width stays bounded.
            If Len(samCompanies(0, 2)) < 21 Then
                Select Case smAPPU
                    Case "LSQ"
                        modLabelInit(LabelRecords, 16, 1, "  " & samCompanies(0, 2) & " record", "  listing: Add, edit, remit", 1)

                    Case "GLQ"
                        modLabelInit(LabelRecords, 16, 1, "  " & samCompanies(0, 2) & " record", "  listing: Add, edit, post", 1)

                    Case Else
                        If bmMarketing Then
                            modLabelInit(LabelRecords, 16, 1, "  Enter new and existing", "  records to the software", 1)
                        Else
                            modLabelInit(LabelRecords, 16, 1, "  " & samCompanies(0, 2) & " record", "  listing: Add, edit, delete", 1)
                        End If
                End Select

            Else
                Select Case smAPPU
                    Case "LSQ"
                        modLabelInit(LabelRecords, 16, 1, "  LSBO Record Listing for", "  add, edit, remittances", 1)

                    Case "GLQ"
                        modLabelInit(LabelRecords, 16, 1, "  GL Record Listing for", "  add, edit, post", 1)

                    Case Else
                        If bmMarketing Then
                            modLabelInit(LabelRecords, 16, 1, "  Enter new and existing", "  records to the software", 1)
                        Else
                            modLabelInit(LabelRecords, 16, 1, "  Record Listing", "  Add, edit, delete records", 1)
                        End If
                End Select
            End If


            psubAddLabel(LabelRecords)

            ' Marketing and demonstration builds list import, export and edit-using right after
            ' Records. Other builds add the same labels after the U shortcut. The two conditions
            ' are exact opposites, so each label is added at most once.
            If bmMarketing Or bShortFile Then
                If bmImport Then
                    psubAddLabel(LabelSSImport)
                Else
                    modLabelEnable(LabelSSImport, False)
                End If

                If bmExport Then
                    psubAddLabel(LabelSSExport)
                Else
                    modLabelEnable(LabelSSExport, False)
                End If

                If bmEditUsing Then
                    psubAddLabel(LabelSSEditUsing)
                Else
                    modLabelEnable(LabelSSEditUsing, False)
                End If
            End If

            If bmMarketing = False And bShortFile = False Then

                Select Case smAPPU
                    ' The runtime label copies its size, font and alignment from LabelRecords and
                    ' borrows LabelView's image. Because it has no Name, the next call disposes
                    ' it.
                    Case "PPQ", "FXQ", "DEQ", "ACR"
                        Dim L As New Label
                        L.Width = LabelRecords.Width
                        L.Height = LabelRecords.Height
                        L.Font = LabelRecords.Font

                        L.Text = "  View a record"
                        L.Image = LabelView.Image
                        L.ImageAlign = LabelRecords.ImageAlign

                        modLabelInit(L, 16, 1, L.Text, "", 1)

                        psubAddLabel(L)

                        ' The handler is attached to this fresh instance only, so earlier
                        ' instances and their handlers go away with their disposal.
                        AddHandler L.MouseUp, AddressOf LabelSRQ2_MouseUp

                        ToolTip1.SetToolTip(L, " View record information and " & modAmoType & " calculations. ")
                End Select

            End If

            Select Case smAPPU
                Case "axolotyl"
                    Dim L As New Label
                    L.Width = LabelRecords.Width
                    L.Height = LabelRecords.Height
                    L.Font = LabelRecords.Font

                    L.Text = "  View a record"
                    L.Image = LabPaste.Image
                    L.Image = qPboxMonitor.Image
                    L.ImageAlign = LabelRecords.ImageAlign

                    modLabelInit(L, 16, 1, L.Text, "", 1)

                    psubAddLabel(L)

                    AddHandler L.MouseUp, AddressOf LabelRTQView_MouseUp

                    ToolTip1.SetToolTip(L, "")
            End Select

            ' QuickTotals is added for every type except FDS. ALFA is enabled and shown only for
            ' LSQ and explicitly hidden in the default branch. GLQ and FDS leave its state
            ' unchanged.
            Select Case smAPPU
                Case "FDS"

                Case "LSQ"
                    psubAddLabel(LabelQuickTotals)

                    modLabelEnable(LabelALFA, True)
                    LabelALFA.Visible = True

                    psubAddLabel(LabelALFA)

                Case "GLQ"
                    psubAddLabel(LabelQuickTotals)

                Case Else
                    psubAddLabel(LabelQuickTotals)

                    modLabelEnable(LabelALFA, False)
                    LabelALFA.Visible = False

            End Select

            ' The graph shortcut goes to every code except GLQ, LSQ and FDS, and only when
            ' additional reporting is licensed.
            If bmAdditionalReporting = True Then
                Select Case smAPPU
                    Case "GLQ"

                    Case "LSQ"

                    Case "FDS"

                    Case Else
                        psubAddLabel(LabelGraph)
                End Select
            End If

        End If

        ' U-prefixed applications and VALREREL get one extra shortcut. The default caption depends on
        ' bmU02isEOM, and the codes listed below replace it. U05 appends to the base tooltip,
        ' while U06, U07 and VALREREL replace it outright.
        If smAPPU.Substring(0, 1) = "U" Or smAPPU = "VALREREL" Then
            ' The new label takes its size, font, image and alignment from LabelSSImport, so it
            ' lines up with the import shortcut.
            Dim L As New Label

            With L
                .Width = LabelSSImport.Width
                .Height = LabelSSImport.Height
                .Font = LabelSSImport.Font

                If bmU02isEOM Then
                    .Text = "  Monthly Processing"
                Else
                    .Text = "  Future Projections"
                End If

                .Image = LabelSSImport.Image
                .ImageAlign = LabelSSImport.ImageAlign
            End With

            Dim sToolTip As String = " Copy/paste records to this software "

            ' Codes not listed keep the default caption and the base tooltip. For U05 the tooltip
            ' becomes " Copy/paste records to this software to create general ledger postings. ".
            Select Case smAPPU
                Case "U01"
                    L.Text = " Allocate spreadsheet data"

                Case "U04"
                    L.Text = " Date to Date Processing"

                Case "U05"
                    L.Text = " General Ledger Postings"
                    sToolTip &= "to create general ledger postings. "

                Case "U06"
                    L.Text = "Calculate Effective Rate"
                    L.Image = LabelQuickTotals.Image

                    sToolTip = "Enter loan and payment terms for a schedule."

                Case "U07"
                    L.Text = "Calculate Sum of Years Digits"
                    L.Image = LabelQuickTotals.Image

                    sToolTip = "Enter amount and term for a schedule."

                Case "VALREREL"
                    L.Text = " Amortization Schedules"
                    L.Image = LabelQuickTotals.Image

                    sToolTip = "Create various amortization schedules."
            End Select

            ' modLabelInit is called with the caption already set, so the value chosen in the
            ' Select above is the one applied.
            modLabelInit(L, 16, 1, L.Text, "", 1)

            psubAddLabel(L)

            ' All U codes and VALREREL share LabelU_MouseUp. The action on click is decided there,
            ' not by the caption set here.
            AddHandler L.MouseUp, AddressOf LabelU_MouseUp

            ToolTip1.SetToolTip(L, sToolTip)
        End If

        ' This block adds the import, export and edit-using labels for builds that are neither
        ' marketing nor demonstration, each only when its licence flag is set.
        If bmMarketing = False And bShortFile = False Then
            If bmImport Then
                psubAddLabel(LabelSSImport)

                Dim s As String = ToolTip1.GetToolTip(LabelSSImport) & "FFF"
            Else
                modLabelEnable(LabelSSImport, False)
            End If

            If bmExport Then
                psubAddLabel(LabelSSExport)
            Else
                modLabelEnable(LabelSSExport, False)
            End If

            If bmEditUsing Then
                psubAddLabel(LabelSSEditUsing)
            Else
                modLabelEnable(LabelSSEditUsing, False)
            End If
        End If

        ' smSSWhatTheyHave is read for the letters A and U. With only "A", the Allocate label is
        ' added. With only "U", the Upload label is added. With "AU", neither single label is
        ' added, and LabelSSBoth is added below while both singles are disabled. With neither
        ' letter, all three end up disabled.
        If InStr(smSSWhatTheyHave, "A") <= 0 Then
            modLabelEnable(LabelSSAllocate, False)
        ElseIf InStr(smSSWhatTheyHave, "U") <= 0 Then
            psubAddLabel(LabelSSAllocate)
        End If

        If InStr(smSSWhatTheyHave, "U") <= 0 Then
            modLabelEnable(LabelSSUpload, False)
        ElseIf InStr(smSSWhatTheyHave, "A") <= 0 Then
            psubAddLabel(LabelSSUpload)
        End If

        If InStr(smSSWhatTheyHave, "A") > 0 And InStr(smSSWhatTheyHave, "U") > 0 Then
            psubAddLabel(LabelSSBoth)

            modLabelEnable(LabelSSAllocate, False)
            modLabelEnable(LabelSSUpload, False)
        Else
            modLabelEnable(LabelSSBoth, False)
        End If

        If bmAllocate Then
            psubAddLabel(LabelAllocations)
        Else
            modLabelEnable(LabelAllocations, False)
        End If

        If bmFutureProjections Then
            psubAddLabel(LabelFuture)
        Else
            modLabelEnable(LabelFuture, False)
        End If

        ' The journal shortcut appears for PPQ, FXQ, DEQ and ACR when upload is licensed, unless
        ' the custom upload creator is "QUANTA". It is resized to match LabelGraph before being
        ' added.
        If bmUpload Then
            Select Case smSSJournalCustomUploadCreate
                Case "QUANTA"
                    'skip

                Case Else
                    Select Case smAPPU
                        Case "PPQ", "FXQ", "DEQ", "ACR"
                            With LabelJournal
                                .Width = LabelGraph.Width
                                .Height = LabelGraph.Height
                                .Font = LabelGraph.Font
                            End With

                            psubAddLabel(LabelJournal)
                    End Select
            End Select
        End If

        If bmAdditionalReporting = True Then
            ' This switch uses the upper-cased company type rather than smAPPU. SLQ, RTQ, ABQ and
            ' PDQ get only My Reports, with every name label disabled.
            Select Case UCase$(samCompanies(0, 1))
                Case "SLQ", "RTQ", "ABQ", "PDQ"
                    psubAddLabel(LabelMyReports)

                    modLabelEnable(LabelGlNames, False)
                    modLabelEnable(LabelTypeNames, False)
                    modLabelEnable(LabelLinkNames, False)
                    modLabelEnable(LabelVendorNames, False)
                    modLabelEnable(LabelLocationNames, False)

                Case "GLQ"
                    psubAddLabel(LabelMyReports)

                    ' Only GLQ, LSQ and the default branch raise bDescriptionLabel, and only
                    ' around the description group.
                    bDescriptionLabel = True

                    psubAddLabel(LBar1)
                    psubAddLabel(LabelDescriptions)
                    psubAddLabel(LabelGlNames)

                Case "FDS"

                Case "LSQ"
                    psubAddLabel(LabelMyReports)

                    bDescriptionLabel = True

                    psubAddLabel(LBar1)
                    psubAddLabel(LabelDescriptions)
                    psubAddLabel(LabelGlNames)
                    psubAddLabel(LabelTypeNames)
                    psubAddLabel(LabelLinkNames)
                    psubAddLabel(LabelVendorNames)
                    ' LSQ's location label takes its caption from the trimmed field slot 17 and is
                    ' re-enabled before being added.
                    modLabelInit(LabelLocationNames, 14, 1, sp & Trim(saFName(17)) & " Names", "", 1)
                    LabelLocationNames.Enabled = True
                    psubAddLabel(LabelLocationNames)

                Case Else
                    psubAddLabel(LabelMyReports)

                    bDescriptionLabel = True

                    psubAddLabel(LBar1)
                    psubAddLabel(LabelDescriptions)
                    psubAddLabel(LabelGlNames)
                    psubAddLabel(LabelTypeNames)
                    psubAddLabel(LabelLinkNames)
                    psubAddLabel(LabelVendorNames)

                    ' This comparison uses the raw company type, not the upper-cased one, against
                    ' lower-case codes. Only those values get the location label; every other type
                    ' has it disabled.
                    Select Case samCompanies(0, 1)
                        Case "ppq", "fxq", "deq"
                            modLabelInit(LabelLocationNames, 14, 1, sp & Trim(saFName(17)) & " Names", "", 1)
                            LabelLocationNames.Enabled = True
                            psubAddLabel(LabelLocationNames)

                        Case Else
                            modLabelEnable(LabelLocationNames, False)
                    End Select

                    psubAddLabel(LBar2)
            End Select

        Else
            ' Without additional reporting, every reporting and name label stays disabled and none
            ' is added to the panel.
            modLabelEnable(LabelMyReports, False)
            modLabelEnable(LabelGlNames, False)
            modLabelEnable(LabelTypeNames, False)
            modLabelEnable(LabelLinkNames, False)
            modLabelEnable(LabelVendorNames, False)
            modLabelEnable(LabelLocationNames, False)
        End If

        bDescriptionLabel = False

        ' RTQ adds a paste label and a GL accounts label, and then a ListView of accounts filling
        ' the rest of PanelScreens.
        Select Case smAPPU
            Case "RTQ"
                Dim L As New Label
                L.Width = LabelRecords.Width
                L.Height = LabelRecords.Height
                L.Font = LabelRecords.Font

                L.Text = "  Paste Transactions"
                L.Image = LabPaste.Image
                L.ImageAlign = LabelRecords.ImageAlign

                modLabelInit(L, 16, 1, L.Text, "", 1)

                psubAddLabel(L)

                AddHandler L.MouseUp, AddressOf LabelRTQ2_MouseUp

                ToolTip1.SetToolTip(L, " Import/paste Posting Transactions from a spreadsheet. ")

                Dim L3 As New Label
                L3.Width = LabelRecords.Width
                L3.Height = LabelRecords.Height
                L3.Font = LabelRecords.Font

                L3.Text = "  General Ledger Accounts"
                L3.Image = LabelRecords.Image
                L3.ImageAlign = LabelRecords.ImageAlign

                modLabelInit(L3, 16, 1, L3.Text, "  Add, Edit", 1)

                psubAddLabel(L3)

                AddHandler L3.MouseUp, AddressOf LabelRTQ1_MouseUp

                ToolTip1.SetToolTip(L3, " Add new and edit existing General Ledger accounts. ")

                ' The ListView uses single selection, full-row selection and clickable headers.
                ' Unsorted order keeps modsubRTQFillGLListView's order until a column click
                ' handler changes it.
                Dim LV As New ListView
                LV.Width = PanelScreens.Width - 2
                LV.Height = 50
                LV.Scrollable = True
                LV.MultiSelect = False
                LV.View = View.Details
                LV.GridLines = True
                LV.HideSelection = False
                LV.FullRowSelect = True
                LV.HeaderStyle = ColumnHeaderStyle.Clickable
                LV.Sorting = SortOrder.None

                With LV
                    psubModColorSetControlColors(LV)

                    modsubRTQFillGLListView(LV)

                    ' The tooltip is set only when the list holds more than one account.
                    If LV.Items.Count > 1 Then ToolTip1.SetToolTip(LV, " Click the General Ledger account number to use. " & smFeed & " Click a column heading to sort by values. ")
                End With

                PanelScreens.Controls.Add(LV)

                ' After the Add, the ListView is the last control. With nothing before it, the top
                ' is 4. Otherwise the top is 6 below the previous control's bottom. For example, a
                ' previous label at Top 100 with Height 40 gives i = 146.
                If PanelScreens.Controls.Count - 1 = 0 Then
                    i = 4 'inset shadow
                Else
                    i = PanelScreens.Controls.Item(PanelScreens.Controls.Count - 2).Top + PanelScreens.Controls.Item(PanelScreens.Controls.Count - 2).Height

                    i = i + 6
                End If

                PanelScreens.Controls.Item(PanelScreens.Controls.Count - 1).Top = i
                PanelScreens.Controls.Item(PanelScreens.Controls.Count - 1).Left = 0

                ' The height fills what remains with a 4-pixel bottom margin. With i = 146, the
                ' ListView height is the panel height minus 150.
                LV.Height = PanelScreens.Height - (i + 4)

                LV.BringToFront()

                AddHandler LV.MouseUp, AddressOf LVNew_MouseUp
                AddHandler LV.ColumnClick, AddressOf LVNew_ColumnClick
        End Select

        ' From here j is a 15-pixel vertical gap for stacking the PanelSystem labels, and iBottom
        ' holds the next free top. For example, Tips at Top 15 with Height 30 puts PrintPrefs at
        ' 60, and iBottom becomes 105 if PrintPrefs is also 30 high.
        j = 15

        If bHasMasterFile Then
            LabelTips.Text = "      System Menu Tips"
        Else
            LabelTips.Text = "      Overview"
        End If

        modLabelEnable(LabelTips, True)

        LabelTips.Top = j

        modLabelEnable(LabelPrintPrefs, True)

        LabelPrintPrefs.Top = LabelTips.Top + LabelTips.Height + j

        iBottom = LabelPrintPrefs.Top + LabelPrintPrefs.Height + j

        'whats new
        b = False

        If bHasMasterFile And bShortFile And Not bmCheapo Then

            Select Case smAPPU
                Case "PPQ", "FXQ", "DEQ", "ACR"
                    b = True
                Case "ALQ", "ABQ", "RTQ", "SLQ", "PDQ"

                Case Else
                    b = False
            End Select

        End If

        ' LabelOptions starts hidden, disabled and out of the menu. It is reused as the What's New
        ' link for PPQ, DEQ, FXQ and ACR when bmWhatsNew is set, and then takes the next stacked
        ' slot.
        LabelOptions.Visible = False

        modLabelEnable(LabelOptions, False)

        mmenuLabelOptions.Enabled = False

        If b And bTempDisplayReportList Then
            If Not File.Exists("THRIFTYX.exe") Then
                If bmAllocate Then
                End If
            End If
        End If

        If bmWhatsNew Then
            Select Case smAPPU
                Case "PPQ", "DEQ", "FXQ", "ACR"

                    LabelOptions.Text = "        What's New"

                    LabelOptions.Image = FColors.LabelWhatsNew.Image

                    LabelOptions.Visible = True

                    modLabelEnable(LabelOptions, True)

                    mmenuLabelOptions.Enabled = True

                    LabelOptions.Top = iBottom

                    iBottom = LabelOptions.Top + LabelOptions.Height + j

                    ToolTip1.SetToolTip(LabelOptions, " Click to view recent enhancements to the software. ")
            End Select
        End If

        RTBHeader.Height = 22

        RTBHeader.Text = "Screens"

        ' The 2019 colour scheme combined with the 2019 menu strip indents the header, makes it
        ' one pixel taller and moves PanelScreens to sit 1 pixel below it.
        If bmUse2019ColorScheme And bmUse2019MenuStrip Then
            RTBHeader.Text = "    Screens"
            RTBHeader.Height = 23

            PanelScreens.Top = RTBHeader.Top + RTBHeader.Height + 1
        End If

        ' The menu index layout below applies only to the classic MainMenu. ABQ and PDQ also name
        ' their import file and fill the header here, whichever menu is in use.
        If bmUse2019MenuStrip = False Or smAPPU = "ABQ" Or smAPPU = "PDQ" Then
            Select Case smAPPU
                Case "ALQ", "ABQ", "SLQ", "RTQ", "PDQ"
                    Select Case smAPPU
                        ' ALQ hides items 0 to 3; the loop runs at k = 0 and k = 2 and stops at 4.
                        ' Each feature pair from 4 to 14 is then shown or hidden together,
                        ' following whether its first item was enabled at the start of the method.
                        Case "ALQ"
                            k = 0

                            Do
                                MainMenu1.MenuItems(0).MenuItems(k).Visible = False
                                MainMenu1.MenuItems(0).MenuItems(k + 1).Visible = False

                                k += 2
                            Loop Until k > 2

                            k = 4

                            Do
                                If MainMenu1.MenuItems(0).MenuItems(k).Enabled = False Then
                                    MainMenu1.MenuItems(0).MenuItems(k).Visible = False
                                    MainMenu1.MenuItems(0).MenuItems(k + 1).Visible = False
                                Else
                                    MainMenu1.MenuItems(0).MenuItems(k).Visible = True
                                    MainMenu1.MenuItems(0).MenuItems(k + 1).Visible = True
                                End If

                                k += 2
                            Loop Until k > 14

                        Case "ABQ", "PDQ"
                            ' bFASBisforLoans is true only for PDQ. The import file name ends with
                            ' the company number, so ABQ with company 3 gives "FASBabq3.txt".
                            bFASBisforLoans = (smAPPU = "PDQ")
                            If smAPPU = "ABQ" Then
                                sFASBImportFileName = "FASBabq" & imCompanyNumber & ".txt"
                            Else
                                sFASBImportFileName = "Unitpdq" & imCompanyNumber & ".txt"
                            End If

                            With RTBHeader
                                ' The header grows by 300 pixels to hold the three captions and
                                ' their table and file names.
                                .Height += 300

                                .Text = "Client import table determining column layout and data conversion:" & smFeed & smFeed
                                .Text = .Text & sFASBImportTableName & smFeed & smFeed & smFeed

                                .Text = .Text & "File name containing general ledger account numbers and names:" & smFeed & smFeed
                                .Text = .Text & sFASBGLTableName & smFeed & smFeed & smFeed

                                .Text = .Text & "File name containing general ledger upload posting transactions:" & smFeed & smFeed
                                .Text = .Text & samCompanies(0, 17) & smFeed
                            End With

                            'hide others
                            For i = 0 To 14 Step 2
                                ' The guard keeps ABQ and PDQ away from MainMenu1 indices when the
                                ' 2019 strip is in use. They are the only codes that reach this
                                ' Select in that mode.
                                If bmUse2019MenuStrip = False Then
                                    MainMenu1.MenuItems(0).MenuItems(i).Visible = False
                                    MainMenu1.MenuItems(0).MenuItems(i + 1).Visible = False
                                End If
                            Next

                            ' The header grows by another 30 pixels, and the import table label is
                            ' placed 10 pixels above its new bottom edge, with its own click
                            ' handler.
                            If bFASBisforKen Then
                                RTBHeader.Controls.Clear()

                                With RTBHeader
                                    .Height += 30
                                End With

                                Dim Disk As New Label

                                With Disk
                                    .Width = LabelSSImport.Width
                                    .Height = LabelSSImport.Height
                                    .Top = (RTBHeader.Top + RTBHeader.Height) - (.Height + 10)
                                    .Left = 2
                                    .Font = LabelSSImport.Font

                                    .Text = "       " & sFASBImportTableName

                                    .Image = LabelSSImport.Image
                                    .ImageAlign = LabelSSImport.ImageAlign
                                    .TextAlign = LabelSSImport.TextAlign
                                    .BackColor = Color.White
                                    .ForeColor = Color.Black


                                    AddHandler Disk.MouseUp, AddressOf MyLabel_MouseUp
                                    ToolTip1.SetToolTip(Disk, " Hi, Sam.  Click to change Import Table. ")
                                End With

                                RTBHeader.Controls.Add(Disk)
                            End If

                            ' ABQ and PDQ discard every shortcut added to PanelScreens above and
                            ' show only the faded panel behind the header.
                            PanelScreens.Controls.Clear()

                            psubModColorBlueFade(Me, PanelScreens)

                            RTBHeader.BringToFront()

                        Case Else
                            Select Case smAPPU
                                Case "SLQ", "RTQ"
                                    ' SLQ and RTQ show items 0 to 3. The feature pairs then follow
                                    ' the same enabled-means-visible rule as ALQ.
                                    MainMenu1.MenuItems(0).MenuItems(0).Visible = True 'import table
                                    MainMenu1.MenuItems(0).MenuItems(1).Visible = True 'general ledger account numbers
                                    MainMenu1.MenuItems(0).MenuItems(2).Visible = True 'date to date upload
                                    MainMenu1.MenuItems(0).MenuItems(3).Visible = True 'gl num composition
                            End Select

                            k = 4

                            Do
                                If MainMenu1.MenuItems(0).MenuItems(k).Enabled = False Then
                                    MainMenu1.MenuItems(0).MenuItems(k).Visible = False
                                    MainMenu1.MenuItems(0).MenuItems(k + 1).Visible = False
                                Else
                                    MainMenu1.MenuItems(0).MenuItems(k).Visible = True
                                    MainMenu1.MenuItems(0).MenuItems(k + 1).Visible = True
                                End If

                                k += 2
                            Loop Until k > 14
                    End Select

                    'general image
                    If bmUse2019MenuStrip = False Then
                        ' The whole ALQ, ABQ, SLQ, RTQ and PDQ group hides items 2 to 10 of the
                        ' fourth menu under the classic menu.
                        For i = 2 To 10
                            MainMenu1.MenuItems(3).MenuItems(i).Visible = False
                        Next
                    End If

                Case "LSQ", "GLQ", "FDS"
                    ' These branches use MainMenu1 without a guard. That holds because only ABQ
                    ' and PDQ reach this Select when the 2019 strip is in use.
                    MainMenu1.MenuItems(0).MenuItems(0).Visible = bTempDisplayReportList
                    MainMenu1.MenuItems(0).MenuItems(1).Visible = bTempDisplayReportList

                    For i = 4 To 14 Step 2
                        MainMenu1.MenuItems(0).MenuItems(i).Visible = bTempDisplayReportList
                        MainMenu1.MenuItems(0).MenuItems(i + 1).Visible = bTempDisplayReportList
                    Next

                    ' Item 14 stays disabled for LSQ, GLQ and FDS, whatever the
                    ' additional-reporting licence set earlier.
                    MainMenu1.MenuItems(0).MenuItems(14).Enabled = False

                    For i = 2 To 10
                        MainMenu1.MenuItems(3).MenuItems(i).Visible = bTempDisplayReportList
                    Next

                    For i = 2 To 10
                        MainMenu1.MenuItems(3).MenuItems(i).Visible = False
                    Next

                Case Else
                    MainMenu1.MenuItems(0).MenuItems(0).Visible = bTempDisplayReportList
                    MainMenu1.MenuItems(0).MenuItems(1).Visible = bTempDisplayReportList

                    For i = 4 To 14 Step 2
                        MainMenu1.MenuItems(0).MenuItems(i).Visible = bTempDisplayReportList
                        MainMenu1.MenuItems(0).MenuItems(i + 1).Visible = bTempDisplayReportList
                    Next

                    For i = 2 To 10
                        MainMenu1.MenuItems(3).MenuItems(i).Visible = bTempDisplayReportList
                    Next

                    ' U01 also shows items 2 and 3, following the same report-list flag.
                    If smAPPU = "U01" Then
                        MainMenu1.MenuItems(0).MenuItems(2).Visible = bTempDisplayReportList
                        MainMenu1.MenuItems(0).MenuItems(3).Visible = bTempDisplayReportList
                    End If
            End Select
        End If

        'order
        b = False

        If Not bShortFile Then
            Select Case UCase$(samCompanies(0, 1))
                Case "PPQ", "FXQ", "DEQ", "ACR", "ALQ"
                    b = True

            End Select
        End If

        ' LabelOrder starts hidden and disabled. It is shown and stacked at iBottom only if
        ' bOrderOK ends up True.
        LabelOrder.Visible = False

        modLabelEnable(LabelOrder, False)

        bOrderOK = False

        If (bShortFile Or b) And Not bmCheapo And Not bTempDisplayReportList Then
            bOrderOK = False

            If bShortFile Then

                Select Case UCase$(samCompanies(0, 1))
                    Case "PPQ", "FXQ", "DEQ", "ACR", "ALQ", "ABQ", "SLQ", "RTQ"
                        bOrderOK = False

                End Select

            End If

            If bOrderOK Then
                LabelOrder.Visible = True

                modLabelEnable(LabelOrder, True)

                LabelOrder.Top = iBottom

                iBottom = LabelOrder.Top + LabelOrder.Height + j
            End If

        End If

        ' About always takes the last slot at iBottom, after whichever optional labels were
        ' stacked above it.
        modLabelEnable(LabelAbout, True)

        LabelAbout.Top = iBottom

        'add menu bar groups
        alMoveCursorArray = New ArrayList

        alMoveCursorArray.Add(ListView2)

        For i = 0 To PanelScreens.Controls.Count - 1

            If PanelScreens.Controls(i).GetType Is GetType(Label) Then
                alMoveCursorArray.Add(PanelScreens.Controls(i))
            End If

        Next

        ' ABQ and PDQ were already faded in their own branch. Other codes fade PanelScreens here
        ' only under the classic colour scheme.
        Select Case smAPPU
            Case "ABQ", "PDQ"
                'skip psubModColorBlueFade... already dark 

            Case Else
                If Not bmUse2019ColorScheme Then psubModColorBlueFade(Me, PanelScreens)
        End Select

        ' The reports box, fonts and focus are handled last, after every flag and label above has
        ' its final state.
        psubFillReportsBox()

        psubSetFonts()

        Focus()
    End Sub

End Class
