Public Class FormKENforBonds
    Inherits MasterForm

#Region "Variables"

    Private iKeepMyFormHeight As Integer

    Private alMoveCursorArray As ArrayList
    Private sRTBLinks() As String

    Private bIAmLoaded As Boolean = False

#End Region


#Region "Subs and Functions"

    Private Sub psubInitialize()

        ' This clears every earlier value. Index 27 is written later, so imMaxFields must be at
        ' least 27.
        ReDim samRecord(imMaxFields)
        samRecord(0) = " "

        ModDocumentation.psubModDocCreateRichTextBox(RTB1, True, pfunRTB1Text())

        psubSetLV1ColumnNames()

    End Sub


    Private Sub psubSetLV1ColumnNames()

        ' REV 02/2024 - for FASBZero for Bonds.
        samRecord(14) = "1"
        bFASBZERORATEOKAY = False

        ModInvokeDelegates.ModInvokeListViewItemsClear(ListView1)
        With ListView1
            .Columns.Item(0).Text = "CalcDate"
            .Columns.Item(1).Text = "Deferral"
            .Columns.Item(2).Text = "ThisPeriod"
            .Columns.Item(3).Text = "Accumulated"
            .Columns.Item(4).Text = "Balance"
            .Columns.Item(5).Text = "IntOnPar"
            .Columns.Item(6).Text = "IntOnCarry"
            .Columns.Item(7).Text = "CarryAmount"
            .Columns.Item(8).Text = "Days/Months"

        End With

    End Sub


    Private Function pfunRTB1Text() As String

        Dim RTB2Text As String = ""
        RTB2Text &= cmBold
        RTB2Text &= cmGreen
        RTB2Text &= cmFont12
        RTB2Text &= "Effective Interest Rate Calculator"
        RTB2Text &= smFeed
        RTB2Text &= smFeed

        RTB2Text &= "Hi, Pat!!!!!!"
        RTB2Text &= smFeed

        pfunRTB1Text = RTB2Text

    End Function

    Private Sub psubFillListView()


        Cursor = Cursors.WaitCursor

        ' stop drawing of ListView 
        ModInvokeDelegates.ModInvokeListViewBeginUpdate(ListView1)
        Try

        ' The ListView stays in BeginUpdate until the matching EndUpdate after the loop.
        qsubDoing(True, "Calculating")

        psubSetLV1ColumnNames()
        Dim almReturn As New ArrayList

        Dim sDate As String = ModDataTestImportDate(TextBox1.Text)
        Dim sMaturityDate As String = ModDataTestImportDate(TextBox2.Text)
        Dim sPAR As String = TextBox3.Text
        Dim sCost As String = TextBox4.Text
        Dim sInterestRate As String = TextBox5.Text
        Dim sEIR As String = TextBox6.Text
        Dim sDaysInYear As String = TextBox7.Text
        Dim sCalcThruDate As String = ""
        If Trim(TextBox8.Text) <> "" Then
            ' get this date ready to use
            sCalcThruDate = ModDataTestImportDate(TextBox8.Text)
        End If
        Dim sPaymentsPerYear As String = TextBox9.Text

        ' Premium and discount are both kept as a positive amount. Par 10,000.00 and price
        ' 9,732.00 give 268.00, and par 9,732.00 with price 10,000.00 also gives 268.00.
        Dim dPremiumDiscount As Double = CDbl(sPAR) - CDbl(sCost)
        If dPremiumDiscount < 0 Then
            dPremiumDiscount = dPremiumDiscount * -1
        End If
        ' The thousands separator is kept, and CDbl reads it back when samRecord(8) is reused.
        Dim sPremiumDiscount As String = Format(dPremiumDiscount, "#,##0.00")


        ' Set values in samRecord in case Journal code (and csv import) is run
        samRecord(3) = sDate
        samRecord(22) = sMaturityDate
        samRecord(2) = sPAR
        samRecord(27) = sCost ' this is the Purchased Price of the Bond
        samRecord(1) = sInterestRate
        samRecord(16) = sEIR
        samRecord(21) = sDaysInYear
        samRecord(20) = sPaymentsPerYear
        ' Starting the running total at 0.00 makes the first month's difference equal to its full
        ' returned amount.
        samRecord(25) = "0.00"
        samRecord(8) = sPremiumDiscount ' the Discount (Premium)

        ' REV 02/2024 FASB91 for Bonds.
        Dim sMaturityCarryAmount As String = samRecord(27) ' Maturity amount is the Purchase Price 
        Dim dPriorAmortizedCost As Double = CDbl(samRecord(8))
        Dim nLineCount As Integer = 0
        ' The first of the purchase month: "01/15/2007" becomes "01/01/2007". The substrings
        ' expect an MM/DD/CCYY string at least 10 characters long, and a shorter one throws here.
        Dim sBeginDate As String = sDate.Substring(0, 2) & "/01/" & sDate.Substring(6, 4)
        ' prepare to cycle thru months until zero'd out bonds! 
        For nLineCount = 1 To 99999
            ' REV 02/2024 FASBZERO - this function modified to handle zero rate FASB91 Bonds
            Dim sStartDate As String = sBeginDate
            ' In the purchase month the period starts on the purchase date. Every later month
            ' starts on its 1st, because sBeginDate has moved past the purchase month.
            If modDateYYMM(samRecord(3)) >= modDateYYMM(sBeginDate) Then
                sStartDate = samRecord(3)
            End If
            almReturn = modfunFASBBondAmortize(sStartDate,
                                               samRecord(22), samRecord(2), sMaturityCarryAmount,
                                               samRecord(1), samRecord(16), samRecord(21),
                                               sBeginDate, samRecord(20), False, samRecord(25),
                                               samRecord(8))

            Try
                ' Only the last entry of the returned list is read. Field 7, the carrying amount,
                ' is passed back in as the next month's carry amount, so months must run in order.
                Dim sReturnValuesArray() As String = Split(CStr(almReturn.Item(almReturn.Count - 1)), cmChar, -1, CompareMethod.Text)

                ' get values returned from modfunFasbBondAmortize
                sMaturityCarryAmount = sReturnValuesArray(7)
                Dim dThisPeriod As Double = CDbl(sReturnValuesArray(3))


                ' REV 02/2024 not using all of these accumulated variables
                Dim dAccumulated As Double = CDbl(samRecord(8)) - dThisPeriod
                dAccumulated = CDbl(sReturnValuesArray(4))

                ' samRecord(25) still holds the previous month's running total here and must be
                ' read before the next line replaces it. A prior 1,200.00 and a current 1,450.00
                ' give 250.00 for this month.
                Dim dCurrBal As Double = dThisPeriod - CDbl(samRecord(25))
                samRecord(24) = Format(dCurrBal, "#,##0.00")
                samRecord(25) = Format(dThisPeriod, "#,##0.00")
                samRecord(26) = Format(dAccumulated, "#,##0.00")

                ' Populate ListView
                ' Add item
                Dim oListViewItemNew As New ListViewItem(sReturnValuesArray(0))

                With oListViewItemNew

                    ' add subitems
                    .SubItems.Add(samRecord(8))
                    ' The per-month difference goes under ThisPeriod, and the running total from
                    ' samRecord(25) goes under the next column.
                    .SubItems.Add(samRecord(24))
                    .SubItems.Add(samRecord(25))
                    .SubItems.Add(samRecord(26))

                    .SubItems.Add(sReturnValuesArray(5))
                    .SubItems.Add(sReturnValuesArray(6))
                    .SubItems.Add(sReturnValuesArray(7))
                    .SubItems.Add(sReturnValuesArray(8))

                End With

                ModInvokeDelegates.ModInvokeListViewAddItem(ListView1, oListViewItemNew)

                ' This is an exact Double comparison, so only a returned value that parses to
                ' exactly zero stops the loop.
                If CDbl(sReturnValuesArray(4)) = 0 Then
                    Exit For
                End If

                ' REV 02/2024 FASBZERO the end of this month is the beginning date of the next!
                sBeginDate = ChangeDateToMDY(modAddTime(modGetDate(sBeginDate, True), 1, 1)) ' add one month, get MM/DD/CCYY

            Catch
                ' stop at a blank or unreadable record
                Exit For
            End Try

        Next nLineCount

        Finally
        ' start drawing of ListView
        ModInvokeDelegates.ModInvokeListViewEndUpdate(ListView1)
        ListView1.Refresh()

        qsubDoing(False, "")

        ModForm.qsubMoveCursor(alMoveCursorArray)

        Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub psubEscape()

        psubclose()

    End Sub

    Private Sub psubclose()

        Me.Close()

    End Sub

    Private Sub psubF1()

        Cursor = Cursors.WaitCursor

        ModForm.qsubQuickHelp(pfunRTB1Text())

        ModForm.qsubMoveCursor(alMoveCursorArray)

        Cursor = Cursors.Default

    End Sub

#End Region

#Region "Form and Control Events"


    Private Sub FormU06EffectiveRate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = samCompanies(imCompanyNumber, 4)

        qsubSetFormSizes(Me)

        ' load controls for re-sizing
        salPage = New ArrayList
        ' The form's controls are handed to qsubSetControls, and then salPage is replaced with an
        ' empty list.
        salPage.AddRange(Me.Controls)
        ModForm.qsubSetControls(salPage)
        salPage = New ArrayList

        If imCompanyCount > 1 Then
            Me.ShowInTaskbar = False
        Else
            ' Not sure what this does exactly, but with it, Windows puts a
            ' "window" for the program on the task bar at the bottom of the screen,
            ' Last version was = True 
            ShowInTaskbar = ShowInTaskbar
        End If

        iKeepMyFormHeight = iMyFormHeight

        With PanelScreens
            .Top = 0
            .Left = 0
        End With

        psubModColorBlueFade(Me, PanelScreens)

        ' REV 10/31/06 moved column name use of alMLVdefault (09/08/06).
        ModListView.alMLVColumnNames = New ArrayList()

        ' REV 10/31/06
        With Panel1
            ' Panel1 sits 2 pixels below the Schedule label and fills the rest of the form height.
            .Top = Label1.Top + Label1.Height + 2
            .Height = iMyFormHeight - (Panel1.Top + 4)
        End With

        alMoveCursorArray = New ArrayList
        With alMoveCursorArray
            .Add(LabelF1)
            .Add(LabelF3)
            .Add(LabelF4)
        End With

        Dim lblTemp As Label
        ' The labels are initialized in the same F1, F3, F4 order used for cursor moves.
        For imLoopCounter As Integer = 0 To alMoveCursorArray.Count - 1
            lblTemp = alMoveCursorArray.Item(imLoopCounter)
            '' sets BorderStyle & removes 1st char from Tag & sets Tag
            'REV 12/2006 initialize labels (forecolor)
            modLabelInit(lblTemp, 0, True, Trim(lblTemp.Text), "", True)
        Next imLoopCounter

        With ToolTip1
            .SetToolTip(LabelF1, " Opens the larger Help screen with option to print. ")
            .SetToolTip(LabelF3, " Update/display results in ListView. ")
            .SetToolTip(LabelF4, " Click to close this screen. ")
        End With

        ' initialize rich text controls
        psubInitialize()

        ' If maximizing fails, the error is ignored and loading continues.
        Try
            ' REV 10/2011 when WindowState = Maximized in design time code
            ' I'd get gray boxes instead of border around user controls (3D deal)
            ' also, there may have been some other distortions - NOT SURE.  Made
            ' mods based on feedback from users.
            Me.WindowState = FormWindowState.Maximized
        Catch exError As Exception
            ' I can't quite figure out why occasionally the above line
            ' fails with null error after the program is upgraded.
        End Try

        bIAmLoaded = True

        Cursor = Cursors.Default

        ModForm.qsubMoveCursor(alMoveCursorArray)

    End Sub


    Private Sub FormJournalPaste_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown


        smKeyDown = e.KeyCode

        Select Case smKeyDown

            ' The cases compare against numeric Keys values, so 112 to 115 are F1 to F4.
            Case "27" ' Escape

            Case "112" ' F1
                psubF1()

            Case "113" ' F2

            Case "114" ' F3
                ' F3 and F4 act only while their label is visible, the same as a mouse click on
                ' that label.
                If LabelF3.Visible Then
                    btnf3_Click(sender, New System.EventArgs)
                End If

            Case "115" ' F4
                If LabelF4.Visible Then
                    btnf4_Click(sender, New System.EventArgs)
                End If

        End Select


    End Sub

    Private Sub ContextMenu1_Popup(sender As Object, e As EventArgs) Handles ContextMenu1.Popup

        Dim myControl As Control = CType(ContextMenu1.SourceControl, Control)

        ' A menu opened with no source control is handled as if opened on RTB1.
        If myControl Is Nothing Then
            myControl = RTB1
        Else
            If qfunWasIClicked(RTB1) Then
                myControl = RTB1
            End If
        End If

        ContextMenu1.MenuItems.Clear()

        Dim tempMenu As New ContextMenu
        Dim imIAmABox As Boolean = ModForm.qfunAmIABox(myControl)

        With tempMenu.MenuItems
            ' "F1" is removed from the label text so the menu item keeps only the words.
            .Add(Trim(Me.LabelF1.Text).Replace("F1", ""), New System.EventHandler(AddressOf btnf1_Click))

            If imIAmABox Then
                Try
                    .Add("-")

                    QsubBoxMenuAddTo(tempMenu)

                Catch
                    ' just continue if error
                End Try
            End If
        End With

        qsubAreMenusIdentical(ContextMenu1, tempMenu)

    End Sub

    Private Sub btnf1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubF1()
    End Sub

    Private Sub LabelF1_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF1.MouseUp

        If e.Button = Windows.Forms.MouseButtons.Left Then
            psubF1()
        End If

    End Sub

    Private Sub btnf3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubFillListView()
    End Sub

    Private Sub LabelF3_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF3.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf3_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub LabelF4_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles LabelF4.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            btnf4_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub btnf4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        psubEscape()
    End Sub

    Private Sub FormKENforBonds_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize

        ' Widths and positions below are the 800-pixel design values plus this extra width.
        Dim iIncreaseBy As Integer = modColorfunHowWideAmI(Me)
        Try


            ' resize Forms (IPB, Listview etc
            PanelScreens.Width = 800 + iIncreaseBy

            Dim utlControl As Control
            For Each utlControl In Controls
                ' Only the first control named PanelScreens plus "PB" is matched, ignoring case.
                If UCase(utlControl.Name) = UCase(Me.PanelScreens.Name) & "PB" Then
                    ' added this condition here so that all controls can be moved and
                    ' resized all at once.  We don't need this code changing the
                    ' location and/or size of panel controls.
                    utlControl.Width = PanelScreens.Width
                    Exit For
                End If
            Next

            LabelF4.Left = 660 + iIncreaseBy
            LBar6.Left = 640 + iIncreaseBy
            ' The right edge stays at 800 plus the extra width. An increase of 200 with Left 416
            ' gives a width of 584.
            RTB1.Width = 800 - RTB1.Left + iIncreaseBy
            Panel1.Width = 800 - Panel1.Left + iIncreaseBy

            ListView1.Width = Panel1.Width

            ' added column for iCommentDescription
            ListView1.Columns(8).Width = 90 + iIncreaseBy
            ' Column 9 exists because the designer adds ten headers.
            ListView1.Columns(9).Width = 90 + iIncreaseBy

            ' bottom of form needs to move with form size
            ' to maintain panel height we could calculate height
            ' based on AcctNo top
            ' here we must allow for window borders etc
            ' *** THIS IS TRICKY BUSINESS ****
            Panel1.Height = Me.Height - (Panel1.Top + SystemInformation.CaptionHeight +
                SystemInformation.MenuHeight + SystemInformation.HorizontalScrollBarHeight)
            ' The ListView fills the panel below its own top.
            ListView1.Height = Panel1.Height - ListView1.Top


        Catch
            ' just continue
        End Try
    End Sub

    Private Sub FormKENforBonds_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' This shared flag and the lists below are reset so other screens do not see this screen's
        ' values.
        bFASBisBalloon = False
        psubclose()

        ModListView.alMLVColumnNames = New ArrayList()
        ' REV 04/17/06
        ModAllocate.almMethods = New ArrayList
        ListView1.Dispose()
    End Sub
#End Region

End Class
