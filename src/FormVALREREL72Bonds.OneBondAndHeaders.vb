' Partial form code that runs a one-bond calculation by temporarily swapping the shared VALREREL
' choice and working file names, then restoring them along with the graph list and ibShortCount.
' Menu items are enabled or disabled to follow Label1's visibility, and LabelF5 follows LabelF3's
' visibility. Other handlers tell the user how a setting will affect later imports, and store the
' row-number append flag through psubSaveInputData. psubCreateHeaders loads a purchaser or issuer
' header file, copies it to the Clipboard and explains how to build and paste a spreadsheet from
' it.
Partial Public Class FormVALREREL72Bonds
    Inherits MasterForm
    ''' <summary>
    ''' These menu items are enabled or disabled together in Label1_VisibleChanged, whenever Label1
    ''' is shown or hidden.
    ''' </summary>
    Dim menuFileReports As ToolStripMenuItem
    Dim menuFileCopy As ToolStripMenuItem
    Dim menuReportsThisScreen As ToolStripMenuItem
    ''' <summary>
    ''' Set only by the two append handlers, each of which then calls psubSaveInputData to store it.
    ''' </summary>
    Dim bAppendRowNumber As Boolean
    Dim mmenuF11 As MenuItem
    Dim mMemuCouponAccrual As MenuItem

    ''' <summary>
    ''' Runs the calculation under a temporary VALREREL choice and restores the caller's choice, working
    ''' file names and graph list afterwards.
    ''' </summary>
    Private Sub CalculateOneBond_Click(sender As Object, e As EventArgs)
        ' The caller's choice is kept here and put back once the opened form returns, so the
        ' temporary choice does not outlive this click.
        Dim smTemp As String = ModDocVALREREL.smUSCchoice
        If bmUseCostBasis = True Then
            ModDocVALREREL.smUSCchoice = "471"
        Else
            ModDocVALREREL.smUSCchoice = "54"
        End If
        ' Working file names depend on the choice, so they must be set before the form is opened
        ' and set again after the choice is restored.
        ModDocVALREREL.modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        bmUSCcrossapp = False
        ' Any existing graph entries are moved aside so the opened form starts with an empty
        ' shared graph list.
        Dim alTempGraph As New ArrayList
        If ModListView.alGraph.Count > 0 Then
            alTempGraph.AddRange(ModListView.alGraph)
            ModListView.alGraph = New ArrayList
        End If
        ' ibShortCount is saved before the call and put back after it, so the opened form cannot
        ' leave it changed.
        Dim SaveContent As Integer = ibShortCount
        qfunOpenAForm(Me, "VALREREL")
        ibShortCount = SaveContent
        ' Both branches start a fresh list, so any graph entries added while the form was open are
        ' dropped, and only the saved entries come back.
        If alTempGraph.Count > 0 Then
            ModListView.alGraph = New ArrayList
            ModListView.alGraph.AddRange(alTempGraph)
        Else
            ModListView.alGraph = New ArrayList
        End If
        ModDocVALREREL.smUSCchoice = smTemp
        modsetVALRERELWorkingFileNames(smUSCchoice)
        ModListView.imRVWidthReportNumber = 1

        ' The font-change list is reset to hold only ListView1 before font sizes are applied.
        ModColor.alModColorChangeFontsForTheseForms = New ArrayList
        ModColor.alModColorChangeFontsForTheseForms.Add(ListView1)

        psubModColorSetFontSizes()

        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = Cursors.Default
        bmUSCcrossapp = False
    End Sub
    Private Sub Label1_VisibleChanged(sender As Object, e As EventArgs) Handles Label1.VisibleChanged
        mMenuF2.Enabled = Label1.Visible
        mmenuF11.Enabled = Label1.Visible
        mMenuNETReport.Enabled = Label1.Visible
        mMenuNETReport2.Enabled = Label1.Visible
        mMenuF3.Enabled = Label1.Visible
        mMenuFP.Enabled = Label1.Visible
        ' The two report menus follow Label1 only when bmNoBondReports is set; otherwise their
        ' state is left unchanged.
        If bmNoBondReports Then
            menuReportsThisScreen.Enabled = Label1.Visible
            menuFileReports.Enabled = Label1.Visible
        End If

        mMemuCouponAccrual.Enabled = Label1.Visible
        menuFileCopy.Enabled = Label1.Visible
    End Sub

    Private Sub RBPremiumIsPlus_CheckedChanged(sender As Object, e As EventArgs) Handles RBPremiumIsPlus.CheckedChanged
        ' Returns early until the form has loaded, so setting the initial radio state shows no
        ' message.
        If bIAmLoaded = False Then Exit Sub
        Dim smTemp As String = smFeed
        smTemp = smTemp & "The next time a file is imported, Premium recognition will be displayed as " & smFeed
        ' Only the message changes here; as the message says, the sign takes effect at the next
        ' import.
        If RBPremiumIsPlus.Checked Then
            smTemp = smTemp & "a positive value." & smFeed
        Else
            smTemp = smTemp & "a negative value." & smFeed
        End If
        smTemp = smTemp & smFeed
        smTemp = smTemp & "Note:  Recap and total rows always show Recognition column amount as Discount minus Premium." & smFeed
        qsubOK(smTemp & qfunPadForBiggerMsgBox(300), "Premium recognition as positive or negative amount")
    End Sub


    Private Sub LabelF3_VisibleChanged(sender As Object, e As EventArgs) Handles LabelF3.VisibleChanged
        ' Without Excel, LabelF5 stays hidden whatever LabelF3 shows.
        If bmTheyHaveExcel = False Then
            LabelF5.Visible = False
        Else
            LabelF5.Visible = LabelF3.Visible
        End If
    End Sub

    Private Sub psubCreatePurchaserHeaders_click(sender As Object, e As EventArgs)
        psubCreateHeaders(True)
    End Sub
    Private Sub psubCreateIssuerHeaders_click(sender As Object, e As EventArgs)
        psubCreateHeaders(False)
    End Sub
    Private Sub psubAppendRowNumberTrue_click(sender As Object, e As EventArgs)
        bAppendRowNumber = True
        psubSaveInputData()
        qsubOK(smFeed & "The spreadsheet row number will be appended to each column A description during import.", "Row numbers will be appended")
    End Sub
    Private Sub psubAppendRowNumberFalse_click(sender As Object, e As EventArgs)
        bAppendRowNumber = False
        psubSaveInputData()
        qsubOK(smFeed & "The spreadsheet row number will not be appended to each column A description during import.", "Row numbers will not be appended")
    End Sub
    Private Sub psubCreateHeaders(bPurchaser As Boolean)
        Dim alHdr As New ArrayList
        Dim smFile As String = ""
        If bPurchaser Then
            smFile = ModDataFunGetOurFolderPathAndFileName("Header-Purchase.txt")
        Else
            smFile = ModDataFunGetOurFolderPathAndFileName("Header-Issue.txt")
        End If
        alHdr = modDataFunReadAnyFileNew(smFile, "Header row")
        ' A file with fewer than two lines is treated as missing, since it needs the header row
        ' and at least one sample bond.
        If alHdr.Count < 2 Then
            qsubOK(smFeed & "Unable to find/read header file: " & smFeed & smFile, "Header row problem")
            Exit Sub
        End If
        ' The whole file, header row and samples, is placed on the Clipboard for pasting into cell
        ' A1.
        ModForm.qfunCopyAnArrayToClipboard(alHdr)
        Dim smMessage As String = smFeed
        smMessage = smMessage & "The system has copied spreadsheet Row 1 and a few sample bonds to the Clipboard." & smFeed
        smMessage = smMessage & smFeed
        smMessage = smMessage & "You can now open a clean spreadsheet, click cell A1 and then click Paste." & smFeed
        smMessage = smMessage & "After pasting the above, you can:" & smFeed
        smMessage = smMessage & "     Format columns.  Please refer to ""Help, Help Topics, Column values"" for assistance." & smFeed
        smMessage = smMessage & "     Delete bonds (but always retain row 1, the Header row)" & smFeed
        smMessage = smMessage & "     Add bonds" & smFeed
        smMessage = smMessage & "     Edit bonds" & smFeed
        smMessage = smMessage & "     Save the spreadsheet using your file name" & smFeed
        smMessage = smMessage & "     Copy spreadsheet bonds and paste to this software import screen:" & smFeed
        smMessage = smMessage & "          Highlight entire sheet, then copy or" & smFeed
        smMessage = smMessage & "          Select all rows and columns, then copy" & smFeed
        smMessage = smMessage & "     After copying spreadsheet bonds, click ""Paste  F6"" on this screen." & smFeed & smFeed
        qfunMsgBox(smMessage & qfunPadForBiggerMsgBox(300), "Copied for pasting elsewhere", "O", "O", "")
    End Sub
End Class
