''' <summary>
''' ListView and progress-bar calls made from the worker threads (oThread, pThread, Nthread).
''' Each routine runs its work on the thread that owns the control: when InvokeRequired, the same
''' routine is Invoked on the control, otherwise it works directly.
''' </summary>
Module ModInvokeDelegates

    Private Delegate Sub ModInvokeListViewDelegate(ByVal lv As ListView)
    Private Delegate Sub ModInvokeListViewAddItemDelegate(ByVal lv As ListView, ByVal lvi As ListViewItem)
    Private Delegate Sub ModInvokeListViewAddColumnDelegate(ByVal lv As ListView, ByVal sText As String, ByVal iWidth As Integer, ByVal hAlign As HorizontalAlignment)
    Private Delegate Sub ModInvokeListViewSubItemTextDelegate(ByVal lv As ListView, ByVal iItem As Integer, ByVal iSubItem As Integer, ByVal sText As String)
    Private Delegate Sub ModInvokeChangeProgressBarTextDelegate(ByVal fForm As Form, ByVal cControl As Control, ByVal sText As String)
    Private Delegate Sub ModInvokeProgressBarDelegate(ByVal pBar As ProgressBar, ByVal iMinimum As Integer, ByVal iMaximum As Integer, ByVal iValue As Integer)
    Private Delegate Sub ModInvokeCreateRichTextBoxDelegate(ByVal modRTB As RichTextBox, ByVal bNew As Boolean, ByVal sDoc As String)

    Friend Sub ModInvokeListViewAddItem(ByVal lv As ListView, ByVal lvi As ListViewItem)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewAddItemDelegate(AddressOf ModInvokeListViewAddItem), New Object() {lv, lvi})
        Else
            lv.Items.Add(lvi)
        End If
    End Sub

    Friend Sub ModInvokeListViewAddColumn(ByVal lv As ListView, ByVal sText As String, ByVal iWidth As Integer, ByVal hAlign As HorizontalAlignment)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewAddColumnDelegate(AddressOf ModInvokeListViewAddColumn), New Object() {lv, sText, iWidth, hAlign})
        Else
            lv.Columns.Add(sText, iWidth, hAlign)
        End If
    End Sub

    Friend Sub ModInvokeListViewSubItemText(ByVal lv As ListView, ByVal iItem As Integer, ByVal iSubItem As Integer, ByVal sText As String)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewSubItemTextDelegate(AddressOf ModInvokeListViewSubItemText), New Object() {lv, iItem, iSubItem, sText})
        Else
            lv.Items(iItem).SubItems(iSubItem).Text = sText
        End If
    End Sub

    Friend Sub ModInvokeListViewItemsClear(ByVal lv As ListView)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewDelegate(AddressOf ModInvokeListViewItemsClear), New Object() {lv})
        Else
            lv.Items.Clear()
        End If
    End Sub

    Friend Sub ModInvokeListViewColumnsClear(ByVal lv As ListView)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewDelegate(AddressOf ModInvokeListViewColumnsClear), New Object() {lv})
        Else
            lv.Columns.Clear()
        End If
    End Sub

    Friend Sub ModInvokeListViewBeginUpdate(ByVal lv As ListView)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewDelegate(AddressOf ModInvokeListViewBeginUpdate), New Object() {lv})
        Else
            lv.BeginUpdate()
        End If
    End Sub

    Friend Sub ModInvokeListViewEndUpdate(ByVal lv As ListView)
        If lv.InvokeRequired Then
            lv.Invoke(New ModInvokeListViewDelegate(AddressOf ModInvokeListViewEndUpdate), New Object() {lv})
        Else
            lv.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Sets the text of a control: a progress form's GboxProgression caption or label, or a text box
    ''' of a screen that its calculation thread fills.
    ''' </summary>
    Friend Sub ModInvokeChangeProgressBarText(ByVal fForm As Form, ByVal cControl As Control, ByVal sText As String)
        If cControl.InvokeRequired Then
            cControl.Invoke(New ModInvokeChangeProgressBarTextDelegate(AddressOf ModInvokeChangeProgressBarText), New Object() {fForm, cControl, sText})
        Else
            cControl.Text = sText
            cControl.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Fills a screen's results box (ModDocumentation.psubModDocCreateRichTextBox) when a worker
    ''' thread has finished its import.
    ''' </summary>
    Friend Sub ModInvokeCreateRichTextBox(ByVal modRTB As RichTextBox, ByVal bNew As Boolean, ByVal sDoc As String)
        If modRTB.InvokeRequired Then
            modRTB.Invoke(New ModInvokeCreateRichTextBoxDelegate(AddressOf ModInvokeCreateRichTextBox), New Object() {modRTB, bNew, sDoc})
        Else
            psubModDocCreateRichTextBox(modRTB, bNew, sDoc)
        End If
    End Sub

    ''' <summary>
    ''' Runs a step that sets a screen's own controls (column headings, labels shown, menus
    ''' enabled, the cursor) on the thread that owns the screen.
    ''' </summary>
    Friend Sub ModInvokeFormStep(ByVal fForm As Form, ByVal aStep As MethodInvoker)
        If fForm.InvokeRequired Then
            fForm.Invoke(aStep)
        Else
            aStep()
        End If
    End Sub

    ''' <summary>
    ''' Sets a progress bar's range and value; a value above the maximum shows as the maximum.
    ''' A maximum below 0 keeps the bar's range and only moves the value.
    ''' </summary>
    Friend Sub ModInvokeProgressBar(ByVal pBar As ProgressBar, ByVal iMinimum As Integer, ByVal iMaximum As Integer, ByVal iValue As Integer)
        If pBar.InvokeRequired Then
            pBar.Invoke(New ModInvokeProgressBarDelegate(AddressOf ModInvokeProgressBar), New Object() {pBar, iMinimum, iMaximum, iValue})
        Else
            If iMaximum >= 0 Then
                pBar.Minimum = iMinimum
                pBar.Value = iMinimum
                pBar.Maximum = iMaximum
                imModInvokePbarMaxActual = iMaximum
            End If
            If iValue > pBar.Maximum Then iValue = pBar.Maximum
            If iValue < pBar.Minimum Then iValue = pBar.Minimum
            pBar.Value = iValue
            pBar.Refresh()
        End If
    End Sub

End Module
