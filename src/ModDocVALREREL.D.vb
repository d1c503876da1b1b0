Partial Module ModDocVALREREL

    ''' <summary>
    ''' Help of the "D" topics: D10 and D11 the long-term deferral screen's parameter codes (read
    ''' from the company's column 13 by FormVALREREL17) and its original parameter settings; D60
    ''' the Par changes of omnibus (grouped) records, shown instead of A13/A14 there. The texts
    ''' tell only what the code that shows them does.
    ''' </summary>
    Friend Function PfunModVALRERELDocD(ByVal sNumber As String) As String
        ' The counter rises once per call, including the calls that A13 and A14 make here for D60,
        ' so it counts every topic built during one help request.
        imDocLoop += 1
        ' An unknown code leaves this empty, and that is what selects the "not found" line below.
        Dim OutStr As String = ""
        Select Case sNumber
            Case "D10"
                ' Each topic starts with a cmBold heading line and ends with a blank line, the
                ' same layout as the A-series topics it is mixed with.
                OutStr = OutStr & cmBold & "Parameters" & smFeed
                OutStr = OutStr & "Parameter codes are kept with the company, separated by a backslash (\).  Each code is two characters, a space, then its value; accounts are written as number/name." & smFeed
                OutStr = OutStr & "     LD  Long Term deferred account" & smFeed
                OutStr = OutStr & "     TC  Long Term tax credit account" & smFeed
                OutStr = OutStr & "     TD  Long Term tax debit account" & smFeed
                OutStr = OutStr & "     XM  Long Term definition in months (default 12)" & smFeed
                OutStr = OutStr & "     XF  Fiscal year ending month (default 12)" & smFeed
                OutStr = OutStr & "     XE  Do not take the odd amount at the end" & smFeed
                OutStr = OutStr & "     XI  Do not show 0.00 amounts during prior dates" & smFeed
                OutStr = OutStr & "     XC  This month roll recognition does not equal the amortized amount" & smFeed
                OutStr = OutStr & "     XX  CatchUp amortization spanning a prior fiscal year keeps a Taxable Income period of 24 months" & smFeed
                OutStr = OutStr & "     %F  Percent file (workbook\sheet) from which recognition percents are created" & smFeed
                OutStr = OutStr & "     %C  Cancellations file (workbook) read before calculating" & smFeed
                OutStr = OutStr & "     %W  Write off account for part of a purchase" & smFeed
                OutStr = OutStr & smFeed
            Case "D11"
                OutStr = OutStr & cmBold & "Original Parameter settings" & smFeed
                ' The doubled quotes inside the string literal print as single quote marks around
                ' the heading name.
                OutStr = OutStr & "When a parameter code changes a default (XM, XF, XE, XI, XC or XX), the change is listed under ""Original Parameter settings"" with the calculation results, so the results can be read with the settings they were calculated with." & smFeed
                OutStr = OutStr & smFeed
            ' A13 and A14 return this text in place of their own whenever bmVALREREL72IsOmnibus is
            ' True, so it must read on its own without their surrounding sections.
            Case "D60"
                OutStr = OutStr & cmBold & "Changes to Par for grouped (omnibus) records" & smFeed
                OutStr = OutStr & "Log changes to Par/Principal balances in the worksheet: each month's new Par, Fees and Paydown (or Increase) with its paydown day." & smFeed
                OutStr = OutStr & "     The system accelerates deferral recognition in proportion to each reduction in balance, and recalculates the effective interest rate when Par is increased." & smFeed
                OutStr = OutStr & smFeed
        End Select
        ' Every matched code adds at least its heading, so only unmatched codes reach the fallback
        ' and callers never receive an empty string.
        If OutStr <> "" Then
            ' Assigning to the function name sets the return value, and control then falls through
            ' to End Function.
            PfunModVALRERELDocD = OutStr
        Else
            PfunModVALRERELDocD = "Documentation " & sNumber & " for VALRERELDocD not found"
        End If
    End Function

End Module
