''' <summary>
''' Builds help and tooltip text for the U06 program from a short key whose first letter picks a
''' category; only "S" keys are handled, by PfunModU06DocS. That function joins its text from the cm
''' marker values and smFeed line breaks, or hands shared keys to PfunModDocS. The global counter
''' imDocLoop decides whether the HS() header goes in front, and each call raises it, so only a call
''' made while it equals 1 adds the header. Keys with no match give a readable "not found" message
''' instead of an error.
''' </summary>
Module ModDocU06
    Friend Function pfunModDocU06(sName As String) As String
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
        ' Substring(0, 1) raises an exception when sName is empty or Nothing, so callers must pass
        ' a key of at least one character.
        sCategory = sName.Substring(0, 1)

        ' For example "S04" gives category "S" and goes on to PfunModU06DocS("S04"), while "X12"
        ' returns "Documentation Category X for U06 not found".
        Select Case sCategory
            Case Is = "S" : smAns = PfunModU06DocS(sName) 'system

            Case Else : smAns = "Documentation Category " & sCategory & " for U06 not found"
        End Select

        pfunModDocU06 = smAns

    End Function
    Friend Function PfunModU06DocS(sNumber As String) As String
        ' 0-- system-wide
        ' 2-- system-wide
        ' 3-- system-wide
        'accummulate Help file diplay text
        'imDocloop is a global variable set to 1 from click on Help button and 0 thereafter

        '*****************************************************************

        Dim smAns As String = ""
        ' The header is added only when the counter is exactly 1, which marks the first lookup
        ' after the Help button.
        If imDocLoop = 1 Then
            smAns = HS()
            smAns += smFeed
        End If

        ' The counter goes up before the key is matched, so the recursive call made for S00 sees a
        ' value above 1 and adds no header of its own.
        imDocLoop += 1

        With sNumber
            Select Case sNumber

                ' S00 takes the full S02 overview as its start and then adds one instruction line
                ' for this screen.
                Case Is = "S00"
                    smAns = PfunModU06DocS("S02")
                    smAns = smAns & "Click the label in the left panel to " &
                                    "calculate effective interest rates." & smFeed
                    smAns += smFeed

                ' S01 keeps whatever smAns already holds. That is only the header when imDocLoop
                ' was 1; otherwise it is empty and falls through to the not-found message.
                Case Is = "S01"

                Case Is = "S02"
                    ' Plain "=" starts the text afresh here, so a header built above is not kept
                    ' for S02.
                    smAns = cmBold & cmfont14 & cmGreen & "Overview" & smFeed
                    smAns += smFeed
                    smAns = smAns & "This software allows you to enter:" & smFeed
                    smAns = smAns & "     Principal Amount" & smFeed
                    smAns = smAns & "     Payment" & smFeed
                    smAns = smAns & "     Note rate" & smFeed
                    smAns = smAns & "     Amortization term" & smFeed
                    smAns = smAns & "     If any item is unknown, " &
                                   "it can be solved for using the other three." & smFeed
                    smAns += smFeed
                    smAns = smAns & "You can also enter:" & smFeed
                    smAns = smAns & "     Fee income" & smFeed
                    smAns = smAns & "     Cost and expense" & smFeed
                    smAns = smAns & "     Both (the software will derive a net)" & smFeed
                    smAns += smFeed
                    smAns = smAns & "With the above data, the software can:" & smFeed
                    smAns = smAns & "     Calculate an effective interest rate" & smFeed
                    smAns = smAns & "     Display an amortization schedule consisting of:" & smFeed
                    smAns = smAns & "          Paydown activity" & smFeed
                    smAns = smAns & "          Deferral recognition" & smFeed
                    smAns += smFeed
                    smAns = smAns & "     The schedule can be:" & smFeed
                    smAns = smAns & "          Viewed" & smFeed
                    smAns = smAns & "          Sent to a printer" & smFeed
                    smAns = smAns & "          Copied for pasting elsewhere, such as Excel" & smFeed
                    smAns += smFeed

                Case Is = "S04"
                    smAns = cmBold & cmfont14 & cmGreen & "Help System" & smFeed
                    smAns += smFeed
                    ' cmSplit sits inside the line, between "Help " and the rest of the sentence.
                    smAns = smAns & cmBold & cmFont12 & "Help " & cmSplit & "is available on a " &
                            "systemwide basis." & smFeed
                    smAns += smFeed
                    smAns = smAns & cmBold & "Every screen:" & smFeed
                    smAns = smAns & "     Hovering the cursor over a selection produces a brief " &
                            "explanation of its function." & smFeed
                    smAns += smFeed
                    smAns = smAns & cmBold & "Menu screens:" & smFeed
                    ' The wording for the right-click action comes from smMouseRightClick rather
                    ' than being written out here.
                    smAns = smAns & "     " & smMouseRightClick & " the mouse for Help." & smFeed
                    smAns = smAns & "     To open the complete Help system:" & smFeed
                    smAns = smAns & "        On the screen's top row," & smFeed
                    smAns = smAns & "        click Help, Help Topics." & smFeed
                    smAns = smAns & "          (not available here because Help is already open)" & smFeed
                    smAns += smFeed

                ' Shared keys return PfunModDocS's text directly. This skips the header and the
                ' not-found check below, but imDocLoop has already been raised.
                Case Is = "S05" : Return PfunModDocS("S05")
                Case Is = "S22" : Return PfunModDocS("S22")
                Case Is = "S30" : Return PfunModDocS("S30")

                Case Is = "S60"

                Case Is = "S61" : Return PfunModDocS("S61")

                Case Is = "S99" : Return PfunModDocS("S99")

            End Select
        End With

        ' For example "S60" with imDocLoop at 2 leaves smAns empty and returns "Documentation S60
        ' for U06DocS not found".
        If smAns <> "" Then
            PfunModU06DocS = smAns
        Else
            PfunModU06DocS = "Documentation " & sNumber & " for U06DocS not found"
        End If

    End Function
End Module
