''' <summary>
''' Builds help text for a documentation key and returns it as one string: lines are joined with
''' smFeed, and formatting markers such as cmBold and cmBlue are placed in front of them.
''' pfunModDocU01 picks the category function from the key's first character. That function then
''' either passes the key on to PfunModDocA or PfunModDocS, or writes the text itself. Both category
''' functions share the counter imDocLoop. On entry they check whether it equals 1, and they always
''' increment it, so whether the HS() prefix can appear depends on the order of calls.
''' </summary>
Module ModDocU01
    Friend Function pfunModDocU01(sName As String) As String
        ' The whole key is passed on, not just its first character. For example, "S02" gives "S"
        ' and then PfunModU01DocS("S02"). An empty key makes Substring(0, 1) throw, and Nothing
        ' throws a null reference exception.
        Select Case sName.Substring(0, 1)
            Case "A" : Return PfunModU01DocA(sName)
            Case "S" : Return PfunModU01DocS(sName)
            Case Else : Return "Documentation Category " & sName.Substring(0, 1) & " for U01 not found"
        End Select
    End Function

    Friend Function PfunModU01DocA(sNumber As String) As String
        Dim sTemp As String = ""
        ' Only a call that finds imDocLoop at exactly 1 starts sTemp with HS() and a feed. Every
        ' call raises the counter, so a later call sees a value above 1 unless something else
        ' resets it.
        If imDocLoop = 1 Then
            sTemp = HS()
            sTemp &= smFeed
        End If
        imDocLoop += 1
        Select Case sNumber
            ' The delegated result is returned directly, so any HS() prefix built above is
            ' discarded, although the counter has already advanced.
            Case "A35" : Return PfunModDocA("A35")
        End Select
        ' With imDocLoop at 1 and an unmatched key, the prefix is returned in place of the
        ' not-found message, provided it is non-empty.
        If sTemp <> "" Then Return sTemp
        Return "Documentation " & sNumber & " for U01DocA not found"
    End Function

    Friend Function PfunModU01DocS(sNumber As String) As String
        Dim sTemp As String = ""
        If imDocLoop = 1 Then
            sTemp = HS()
            sTemp &= smFeed
        End If
        imDocLoop += 1
        ' Keys S00, S01 and S04 assign sTemp and so replace any HS() prefix. S02 appends with &=
        ' and keeps the prefix in front of its text.
        Select Case sNumber
            Case "S00" : sTemp = smFeed
                sTemp &= "Click the label in the left panel to paste spreadsheet amounts and allocation recipients." & smFeed
                sTemp &= smFeed
            Case "S01" : sTemp = cmBold & "Prices and how to order this software" & smFeed
                sTemp &= smFeed
                ' The flags are checked in order and each one overwrites sLink. If both bmCheapo
                ' and bmFortyNineBucks are True, the bmFortyNineBucks link is shown.
                Dim sLink As String = "www.softwarevendor.example/prices/pricesu01.html"
                If bmCheapo = True Then sLink = "www.softwarevendor.example/prices/pricesu01c.html"
                If bmFortyNineBucks = True Then sLink = "www.softwarevendor.example/allocfields.html"
                sTemp &= "For prices or to order the software, click:" & smFeed
                sTemp &= "     " & sLink & smFeed
                sTemp &= smFeed
            Case "S02" : sTemp &= cmBold & cmBlue & "What to Allocate" & smFeed
                sTemp &= "The software allocates one or more Amounts to multiple recipients." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & "Column Amount" & smFeed
                sTemp &= "     Typically dollars but can be any type of numeric value." & smFeed
                sTemp &= cmBold & "Column Description" & smFeed
                sTemp &= "     Optional use.  If included, a Description makes it easier to follow the allocation process." & smFeed
                sTemp &= smFeed
                sTemp &= "Copy Column A and B Amount values and descriptions from a spreadsheet and then paste them to the import screen." & smFeed
                sTemp &= smFeed
                sTemp &= "Allocation results can also be allocated." & smFeed
                sTemp &= smFeed
                sTemp &= "Spreadsheet Amounts can be saved for next time." & smFeed
                sTemp &= smFeed
                sTemp &= smFeed
                sTemp &= cmBold & cmBlue & "How to Allocate" & smFeed
                sTemp &= "Amounts are allocated to Recipients." & smFeed
                sTemp &= "Recipients can be anything: Departments, projects, people ...." & smFeed
                sTemp &= "     1) Amounts (What) are allocated to each Recipient." & smFeed
                sTemp &= "     2) The percentage allocated to each Recipient is its number of Units divided by total Units." & smFeed
                sTemp &= cmBold & "Allocation Units" & smFeed
                sTemp &= "     Units determine allocation percentage.  Example:" & smFeed
                ' The displayed figures follow units divided by total units: 5/100 gives 5%, and
                ' 5/27 gives about 18.52%.
                sTemp &= "          If a Recipient has 5 Units and total Units = 100, then 5% of each Amount will be allocated to that Recipient.  If Units totaled 27, 5 Units would instead allocate 18.52%." & smFeed
                sTemp &= "     Units can be any type of numeric value:" & smFeed
                sTemp &= "          Employee count, square feet, monthly income, your % ...." & smFeed
                sTemp &= "     The software calculates Total Units and Recipient percent." & smFeed
                sTemp &= "          Any rounding that occurs will impact the last Recipient's percentage." & smFeed
                sTemp &= smFeed
                sTemp &= "Copy Column A and B Recipient name and Unit values from a spreadsheet and paste them to the import screen." & smFeed
                sTemp &= smFeed
                sTemp &= "Spreadsheet Recipients can be saved for next time in a file." & smFeed
                sTemp &= smFeed
            Case "S04" : sTemp = cmBold & cmfont14 & cmGreen & "Help System" & smFeed
                sTemp &= smFeed
                ' cmSplit sits inside the line rather than at its start, so the formatting changes
                ' partway through the text.
                sTemp &= cmBold & cmFont12 & "Help " & cmSplit & "is available on a systemwide basis." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & "Every screen:" & smFeed
                sTemp &= "     Hovering the cursor over a selection produces a brief explanation of its function." & smFeed
                sTemp &= smFeed
                sTemp &= cmBold & "Menu screens:" & smFeed
                sTemp &= "     " & smMouseRightClick & " the mouse for Help." & smFeed
                sTemp &= "     To open the complete Help system:" & smFeed
                sTemp &= "        On the screen's top row," & smFeed
                sTemp &= "        click Help, Help Topics." & smFeed
                sTemp &= "          (not available here because Help is already open)" & smFeed
                sTemp &= smFeed
            ' These five keys are passed to PfunModDocS unchanged and its result is returned as
            ' is. A key not listed falls through to the checks below.
            Case "S05" : Return PfunModDocS("S05")
            Case "S22" : Return PfunModDocS("S22")
            Case "S60" : Return PfunModDocS("S60")
            Case "S61" : Return PfunModDocS("S61")
            Case "S99" : Return PfunModDocS("S99")
        End Select
        ' This check runs only for the keys handled locally or for unmatched keys, because
        ' delegated keys have already returned.
        If sTemp <> "" Then Return sTemp
        Return "Documentation " & sNumber & " for U01DocS not found"
    End Function

End Module
