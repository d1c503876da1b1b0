' Builds the message texts shown during a paste or import of worksheet rows, works out the preset,
' copy and upload file paths for a code and company, and normalizes numeric fields of an incoming
' record. Message texts are joined from lines ending in moddata.smFeed, with moddata markers such
' as cmBold placed inline. modsetVALRERELWorkingFileNames reads smVALRERELFilePath,
' imCompanyNumber and samCompanies(0, 17), so these must be set before it runs. It writes
' samCompanies(0, 15) and may rewrite column 17. The field helpers share samRecord and saFType,
' indexed by the same field number.
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

Partial Module ModDocVALREREL


    ''' <summary>
    ''' Returns only the line feed, so callers get a single blank line.
    ''' </summary>
    Friend Function modfunVALRERELCopyFromRowText() As String
        Dim smext As String = ""
        smext = moddata.smFeed
        modfunVALRERELCopyFromRowText = smext

    End Function

    Friend Function modfunVALRERELFirstPastedRow() As String
        Dim smtext As String
        smtext = "Note:  Copy from row = ""1""." & moddata.smFeed
        smtext += "This typically indicates a worksheet or column copy is being performed which would normally include Header descriptions on row 1."
        smtext += moddata.smFeed
        smtext += "     As such, the first pasted row has been excluded and is not on the list." & moddata.smFeed & moddata.smFeed
        smtext += "However, the first row appears to contain a valid record." & moddata.smFeed & moddata.smFeed
        smtext += "This is not an error message but merely to inform you a record might be missing." & moddata.smFeed

        modfunVALRERELFirstPastedRow = smtext
    End Function

    Friend Function modfunVALRERELDemoHiOrder() As String
        Dim smtext As String

        smtext = moddata.cmBold & "Demo note:" & moddata.smFeed
        smtext += "Excel demo files are about to be listed." & moddata.smFeed
        smtext += "Files contain:" & moddata.smFeed
        smtext += "     Different types of accounting records." & moddata.smFeed
        smtext += "     Different column D values (date or term in months) based on the calculation method." & moddata.smFeed
        smtext += moddata.smFeed

        smtext += "All file names are supported by the software." & moddata.smFeed
        smtext += "For this demo to operate properly, the selected calculation method requires an" & moddata.smFeed
        smtext += "Excel file name beginning with the number:" & moddata.smFeed
        ' smVALRERELFileDemoHiOrder must be set before this text is built, or the file-number line is
        ' empty.
        smtext += moddata.cmBold & "              " & smVALRERELFileDemoHiOrder & moddata.smFeed

        smtext += moddata.smFeed
        smtext += "Select a file and open Excel:" & moddata.smFeed
        smtext += "     In Excel, copy columns A thru D" & moddata.smFeed
        smtext += "     In this software, click ""Paste""" & moddata.smFeed
        smtext += "     " & moddata.cmSplit & moddata.cmItalic & moddata.cmFont08 & "(to return to this software from Excel, click the BELTERA icon in the taskbar at the bottom of the screen)" & moddata.smFeed
        smtext += moddata.smFeed

        smtext += "List the files?" & moddata.smFeed
        smtext += moddata.smFeed

        modfunVALRERELDemoHiOrder = smtext
    End Function

    Friend Function modfunUSCdocLIP() As String
        Dim smtext As String
        smtext = "Interest only loans" & moddata.smFeed
        smtext &= "     Set Payment = 0.00 to have the system calculate the interest payment (or enter a Payment)." & moddata.smFeed
        smtext &= "     Set Term = 0 and Balloon Term = to the number of interest only payments." & moddata.smFeed
        smtext &= moddata.smFeed

        smtext &= "Construction LIP" & moddata.smFeed
        smtext &= "     Set Payment = 0.00 to have the system calculate the interest payment (or enter a Payment)." & moddata.smFeed
        smtext &= "     Set Term = 0 and Balloon Term = to estimated or contracted construction period." & moddata.smFeed
        smtext &= "     Principal should be HALF the loan/note amount under the theory that on the first day of the loan, disbursed funds will equal zero and by the final period, full disbursement will have occurred." & moddata.smFeed
        smtext &= moddata.smFeed

        modfunUSCdocLIP = smtext
    End Function

    Friend Sub modsetVALRERELWorkingFileNames(ByVal swho As String)
        Try
            Select Case swho
                ' Listed codes drop to a short code by removing hundreds. For example "211" passes
                ' the >200 test and becomes 111, then Format(111 - 100, "#0") gives "11". "109"
                ' gives "9" with no leading zero, which is why "310" is mapped on its own to "09".
                ' Any code not listed passes through unchanged.
                Case "109", "110", "111", "209", "210", "211", "114", "115", "116", "216", "120", "172", "179", "141"
                    Dim idb As Double = CDbl(swho)

                    If idb > 300 Then
                        idb = idb - 100
                    End If

                    If idb > 200 Then
                        idb = idb - 100
                    End If

                    swho = Format(idb - 100, "#0")

                Case "310"
                    swho = "09"
            End Select
        Catch ex As Exception
            ex.ToString()
        End Try
        ' With bmVALREREL574 set, code 72 uses the "574" preset file instead.
        If bmVALREREL574 AndAlso (swho = "72" Or swho = "172") Then
            swho = "574"
        End If
        ' For example, code "72" with company 3 gives smVALRERELFilePath & "VALREREL-72-3Presets.txt".
        smVALRERELPresets = smVALRERELFilePath & "VALREREL-" & swho & "-" & imCompanyNumber & "Presets.txt"
        ' Unlike the presets file, the copy file name carries no company number.
        smUSCcopyfile = smVALRERELFilePath & "VALREREL-CopyFile.txt"
        ' A value without a backslash is a bare file name under smVALRERELFilePath. Any other value is
        ' used as a full path.
        If InStr(samCompanies(0, 17), "\") = 0 Then
            smUSCuploadfile = smVALRERELFilePath & samCompanies(0, 17)
        Else
            smUSCuploadfile = samCompanies(0, 17)
        End If

        ' The upload path is computed above from the old column 17. So when the check below swaps
        ' the default "Upload<n>.txt" for the copy file, this call's smUSCuploadfile still points
        ' at the Upload file.
        samCompanies(0, 15) = smUSCcopyfile
        If samCompanies(0, 17) = "Upload" & imCompanyNumber & ".txt" Then
            samCompanies(0, 17) = smUSCcopyfile
        End If

    End Sub


    ''' <summary>
    ''' Always writes samRecord(ifield), even on failure. A blank value is stored as zero formatted
    ''' with sformat. A negative value is stored as its absolute value, e.g. "-12.5" with "0.00"
    ''' gives "12.50" and returns True. False is returned only when a non-blank value cannot be
    ''' converted by CDbl, and the field is then stored as formatted zero.
    ''' </summary>
    Friend Function modfunVALRERELTestField(ByVal svalue As String, ByVal ifield As Integer, ByVal sformat As String) As Boolean
        'Testing integrity of numeric fields on an incoming input file.
        Dim btestfield As Boolean = True
        Dim dblamount As Double = 0
        If Trim(svalue) <> "" Then
            Try
                dblamount = CDbl(svalue)
                If dblamount < 0 Then dblamount *= -1
            Catch
                dblamount = 0
                btestfield = False
            End Try
        End If
        samRecord(ifield) = Format(dblamount, sformat)
        Return btestfield
    End Function

    ''' <summary>
    ''' Returns an empty string when the trimmed value converts to zero, e.g. " 0.00 ". Nonzero
    ''' numbers and non-numeric text come back unchanged and untrimmed.
    ''' </summary>
    Friend Function modfunUSCmakeBlank(ByVal stest As String) As String

        Try
            If CDbl(Trim(stest)) = 0 Then
                stest = ""
            End If
        Catch
            'wasn't a number at all
        End Try

        Return stest

    End Function

    ''' <summary>
    ''' Fills a blank value with a zero shaped by the field's type in saFType: "M" gets two
    ''' decimals, "R" gets five, and any other type gets "0". A non-blank value is returned as
    ''' given, so this reverses modfunUSCmakeBlank only for blanks.
    ''' </summary>
    Friend Function modfunUSCmakeZero(ByVal stest As String, ByVal ifield As Integer) As String

        If Trim(stest) = "" Then
            Select Case saFType(ifield)
                Case "M"
                    stest = "0.00"
                Case "R"
                    stest = "0.00000"
                Case Else
                    stest = "0"
            End Select
        End If

        Return stest

    End Function

End Module
