''' <summary>
''' Supplies help and tooltip text for the U07 program in the same way as the U06 module, but with
''' text that describes the sum-of-the-years-digits amortization screen. pfunModDocU07 takes the
''' first letter of the key and sends "S" keys to PfunModU07DocS; any other letter gives a
''' category-not-found message. PfunModU07DocS adds the HS() header only while the global imDocLoop
''' equals 1, raises that counter on every call, builds text for its own keys and passes shared keys
''' to PfunModDocS.
''' </summary>
Module ModDocU07
    Friend Function pfunModDocU07(sName As String) As String
        'this function provides ToolTip support
        'see other Functions named pfunModDoc for other programs
        ' ** part of the ToolTip system sMouseHover
        '*****************************************************************

        ' ------- ToolTip Help Text for States -----------
        ' P - positive answer
        ' N - negative answer
        ' H - help button
        ' V - View PDF documentation
        ' Cu - cursor on object/label
        ' Cl - cursor leaves object/label
        ' Bl - before validate event
        ' Af - after validate event
        ' F - focus (after selection made)
        ' Mt - mouse on click tool

        Dim smAns As String

        Dim sCategory As String
        ' An empty or Nothing sName makes Substring throw, so the key must have at least one
        ' character.
        sCategory = sName.Substring(0, 1)


        ' For example "S02" selects category "S", while "A01" returns "Documentation Category A
        ' for U07 not found".
        Select Case sCategory

            Case Is = "S" : smAns = PfunModU07DocS(sName) 'system

            Case Else : smAns = "Documentation Category " & sCategory & " for U07 not found"
        End Select

        pfunModDocU07 = smAns

    End Function

    Friend Function PfunModU07DocS(sNumber As String) As String
        ' 0-- system-wide
        ' 2-- system-wide
        ' 3-- system-wide
        'accummulate Help file diplay text
        'imDocloop is a global variable set to 1 from click on Help button and 0 thereafter

        '*****************************************************************

        Dim smAns As String = ""
        ' The header goes in front only on a call made while the counter is 1.
        If imDocLoop = 1 Then
            smAns = HS()
            smAns += smFeed
        End If

        ' The counter is raised before matching, so the nested S02 lookup inside S00 runs with a
        ' value of 2 or more and skips the header.
        imDocLoop += 1

        With sNumber
            Select Case sNumber

                Case Is = "S00"
                    ' S00 reuses the S02 overview through recursion, then adds the instruction for
                    ' the left-panel label.
                    smAns = PfunModU07DocS("S02")
                    smAns = smAns & "Click the label in the left panel to " &
                                        "amortize using sum of the years digits." & smFeed
                    smAns += smFeed

                ' S01 adds nothing. The result is the header alone when imDocLoop was 1; otherwise
                ' it is empty and becomes the not-found message.
                Case Is = "S01"

                Case Is = "S02"
                    ' This assignment replaces smAns, so any header added above is not part of the
                    ' S02 text.
                    smAns = cmBold & cmfont14 & cmGreen & "Overview" & smFeed
                    smAns += smFeed
                    smAns = smAns & "This software allows you to enter:" & smFeed
                    smAns = smAns & "     A dollar Amount" & smFeed
                    ' The 1 to 999 month range is only stated in the text here; this function does
                    ' not check it.
                    smAns = smAns & "     Amortization term of 1 thru 999 months" & smFeed
                    smAns = smAns & "Once entered, the software will display " &
                                    "an amortization schedule consisting of:" & smFeed
                    smAns = smAns & "     Month/remaining months" & smFeed
                    smAns = smAns & "     Amortized recognition for that month" & smFeed
                    smAns = smAns & "     Accumulated recognition" & smFeed
                    smAns = smAns & "     Balance" & smFeed
                    smAns += smFeed
                    smAns = smAns & "     The schedule can be:" & smFeed
                    smAns = smAns & "          Sent to a printer" & smFeed
                    smAns = smAns & "          Copied for pasting elsewhere, such as Excel" & smFeed
                    smAns += smFeed

                Case Is = "S04"
                    smAns = cmBold & cmfont14 & cmGreen & "Help System" & smFeed
                    smAns += smFeed
                    smAns = smAns & cmBold & cmFont12 & "Help " & cmSplit & "is available on a " &
                            "systemwide basis." & smFeed
                    smAns += smFeed
                    smAns = smAns & cmBold & "Every screen:" & smFeed
                    smAns = smAns & "     Hovering the cursor over a selection produces a brief " &
                            "explanation of its function." & smFeed
                    smAns += smFeed
                    smAns = smAns & cmBold & "Menu screens:" & smFeed
                    smAns = smAns & "     " & smMouseRightClick & " the mouse for Help." & smFeed
                    smAns = smAns & "     To open the complete Help system:" & smFeed
                    smAns = smAns & "        On the screen's top row," & smFeed
                    smAns = smAns & "        click Help, Help Topics." & smFeed
                    smAns = smAns & "          (not available here because Help is already open)" & smFeed
                    smAns += smFeed

                ' These keys return PfunModDocS's result unchanged and never reach the empty-text
                ' check below.
                Case Is = "S05" : Return PfunModDocS("S05")
                Case Is = "S22" : Return PfunModDocS("S22")
                Case Is = "S30" : Return PfunModDocS("S30")

                Case Is = "S60"

                Case Is = "S61" : Return PfunModDocS("S61")

                Case Is = "S99" : Return PfunModDocS("S99")

            End Select
        End With

        ' For example "S60" with the counter above 1 leaves smAns empty and gives "Documentation
        ' S60 for U07DocS not found".
        If smAns <> "" Then
            PfunModU07DocS = smAns
        Else
            PfunModU07DocS = "Documentation " & sNumber & " for U07DocS not found"
        End If

    End Function
End Module
