' Gets pasted clipboard text into a paste file, builds the help and status text shown in the two
' rich-text areas, and checks one record's raw cell text before storing it in the shared samRecord
' array. pfuntesttextboxes reads the five s...Box strings, so they must hold the raw cell text
' before it is called. It sets the parsed double fields, writes formatted values into samRecord
' slots, and returns one error string. An empty result means the record passed, and
' psubdisplayerror shows a non-empty one. The bPassOne flag picks the column letters reported in
' errors and changes how the purchase price and deferral are derived.
Imports System.IO

Partial Public Class FormVALREREL40Omnibus
    Inherits MasterForm

    ''' <summary>
    ''' The trimmed text of these labels is used as section headings in the F1 help text, so the
    ''' help always matches the current toolbar captions.
    ''' </summary>
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label

    ''' <summary>
    ''' When True, pfunPasteData returns True without reading the clipboard.
    ''' </summary>
    Dim bTheFileWasImported As Boolean

    ''' <summary>
    ''' Raw cell text for principal, note rate, purchase date, maturity date and purchase price, in
    ''' that order; pfuntesttextboxes parses them.
    ''' </summary>
    Dim sPrincipalBox As String
    Dim sNoteRateBox As String
    Dim sPurchaseDateBox As String
    Dim sMatDateBox As String
    Dim sPurchasePricebox As String


    ''' <summary>
    ''' Parsed and derived values from the last pfuntesttextboxes call; -1.0 in dprincipal,
    ''' dnoterate or dpayment marks text that could not be parsed.
    ''' </summary>
    Dim dprincipal As Double
    Dim dnoterate As Double
    Dim dpayment As Double
    Dim dadjustedprincipal As Double
    Dim dincome As Double
    Dim dexpense As Double
    Dim ddeferral As Double
    Dim dEIRoverride As Double

    ''' <summary>
    ''' Returns True at once when nothing was pasted or a file was already imported. Otherwise it
    ''' resets the shared paste lists and the second-pass flag, then loads the clipboard text into
    ''' alPastedArray through the paste file.
    ''' </summary>
    Private Function pfunPasteData() As Boolean
        If Not bTheyPasted Then
            Return True
        End If
        If bTheFileWasImported Then
            Return True
        End If

        alExcelFileNamesAndSheets = New ArrayList()
        bThisIsSecondPass = False
        alPastedArray = New ArrayList()
        Dim bOkay As Boolean = True
        ' The body runs a single time, and a successful save returns from inside it.
        For iImportFile As Integer = 1 To 1
            Dim str As String = ""

            Try
                ' Any exception raised while reading the clipboard becomes a message in str
                ' instead of propagating; non-text content is refused the same way.
                If Not Clipboard.GetDataObject().GetDataPresent(DataFormats.Text) Then
                    str = "Clipboard contains other than text data." & smFeed
                    str = str + "(one Clipboard serves ALL copy functions)" & smFeed
                    bOkay = False
                End If
            Catch ex As Exception
                str = ex.Message & smFeed
                bOkay = False
            End Try
            If bOkay Then
                ' The clipboard is saved to smUSCcopyfile and then read back, so alPastedArray
                ' always comes from the file rather than straight from the clipboard.
                bOkay = modDatafunGetClipboardAndSaveToPasteFile(smUSCcopyfile)

                If bOkay Then
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Importing data")
                    Call qsubDoing(False, "")
                    Return bOkay
                End If

            End If
            If bOkay Then
                Dim iData As IDataObject = Clipboard.GetDataObject()
                Try

                    Dim SW As System.IO.StreamWriter = File.CreateText(modDataFunGetUserFolder(smUSCcopyfile, False))
                    SW.Write(CStr(iData.GetData(DataFormats.StringFormat)))
                    SW.Flush()
                    SW.Close()
                    alPastedArray = modDataFunReadAnyFile(smUSCcopyfile, "Pasted date")
                Catch ex As Exception
                    bOkay = False
                    Dim sDetail As String = Err.Description & smFeed & ex.ToString & smFeed
                    Dim sMessage As String = "Problem importing clipboard data to disk." & smFeed & smFeed
                    sMessage = sMessage & "File: " & smUSCcopyfile & smFeed & smFeed & sDetail & smFeed
                    ModForm.qsubFileError(sMessage)

                End Try

                Call qsubDoing(False, "")
            Else
                ' On failure the pasted list is left empty, and the reason plus a request to
                ' repeat the import is appended to sRTB2.
                alPastedArray = New ArrayList()
                str = str & smFeed & "Please repeat the import process." & smFeed
                sRTB2 += str
                Call qsubDoing(False, "")
                Me.Refresh()

            End If
        Next iImportFile
        ' Hides the busy panel if any path above left it showing.
        If ModForm.qPanelDoing.Visible Then Call qsubDoing(False, "")

        Return bOkay
    End Function
    ''' <summary>
    ''' samRecord slots 2 and 3 are also the slots pfuntesttextboxes fills with principal and
    ''' purchase date, so the order of calls decides which values modPack packs into the single
    ''' entry written to the presets file.
    ''' </summary>
    Private Sub psubSaveInputData()
        samRecord(2) = TboxCopyRow.Text
        samRecord(3) = CStr(iSkipRows)
        Dim al As New ArrayList
        al.Add(modPack())
        modDatasubSaveAnyFileNew(smVALRERELPresets, "Input Data", al, True)

    End Sub
    ''' <summary>
    ''' Builds the F1 help text as markup codes (cmBold, cmGreen, cmFont08, cmSplit) joined by
    ''' smFeed breaks. Which sections appear depends on bShortFile, bmOkayToOpenAndImportAFile,
    ''' bmAllocate, bmMarketing and smUSCchoice.
    ''' </summary>
    Private Function pfunRTB1Text() As String
        Dim s As String = cmBold & cmGreen & modfunUSCname(smUSCchoice) & smFeed
        s = s & cmItalic & cmFont08 & "(F1 to enlarge this area)" & smFeed
        s = s & smFeed
        ' The demo section appears only for a short file and quotes ibShortCount as the import
        ' limit.
        If bShortFile Then
            s = s & cmBold & cmGreen & "Running the demo ...." & smFeed
            s = s & "Press " & Chr(34) & "F7" & Chr(34) & " or click the " & Chr(34) & "Open Excel F7" & Chr(34) & " icon along top row." & smFeed
            If bmOkayToOpenAndImportAFile Then
                s = s & "You can Import a file or Open a file." & smFeed
                s = s & "     Open:  If you Open the file, you can view the worksheet, highlight all records, copy records and paste to this software screen." & smFeed
            Else
                s = s & "     1) Open worksheet file." & smFeed
                s = s & "     2) Copy the entire worksheet." & smFeed
                s = s & "     3) On this screen, press " & Chr(34) & "F6" & Chr(34) & " or click the " & Chr(34) & "Paste F6" & Chr(34) & " icon." & smFeed
            End If
            s = s & "The demo is a live version of the software restricted to an import maximum of " & ibShortCount & " records." & smFeed
            If bmAllocate Then
                s = s & "     To Allocate, place an Allocation Method anywhere in a general ledger account number Column." & smFeed
            End If
            s = s & smFeed
        End If

        s = s & cmBold & "Calendar Date" & smFeed
        s = s & "Set to the month for which premium and discount recognition, accumulated and balances should be calculated." & smFeed
        s = s & "     The dd portion of the selected month is ignored." & smFeed
        s = s & "     After importing, the date can be changed and records will be recalculated for the newly selected month." & smFeed
        ' The calendar-date note is added only for choice "40" and only outside marketing mode.
        If Not bmMarketing Then
            Select Case smUSCchoice
                Case "40"
                    s = s & cmBold & "     NOTE" & smFeed
                    s = s & "     The calendar month can be advanced in order to view anticipated deferral recognition." & smFeed
                    s = s & "     It can also be set to an earlier month, back to and including the Start month." & smFeed
                    s = s & "          If set earlier than the Start month, the system will reset the calendar date to the Start month and provide a message for having done so." & smFeed
                    s = s & "     Prior to initializing a New Year, the calendar month should ALWAYS be set to the final month of your accounting period, normally the ending month in your fiscal or accounting year." & smFeed
                    s = s & "          When the calendar month exceeds a 12 month period from the Start date (a one year period), New Year initialization can not be performed." & smFeed
            End Select
        End If
        s = s & smFeed

        s = s & cmBold & Trim(LabelF7.Text) & smFeed
        s = s & "Click to browse for a file and open Excel." & smFeed
        s = s & "You can:" & smFeed
        s = s & "     Automatically import all records in a worksheet" & smFeed
        s = s & "     or open the file, then copy the worksheet and paste to this screen" & smFeed
        s = s & smFeed
        s = s & smFeed

        s = s & cmBold & Trim(LabelF6.Text) & smFeed
        s = s & "After opening Excel" & smFeed
        s = s & "     Highlight all columns and rows." & smFeed
        s = s & "     Copy all columns and rows, as if copying from one worksheet to another." & smFeed
        s = s + "     On this screen, click " & Chr(34) & Trim(LabelF6.Text) & smFeed
        s = s + "     Dollar amount and date value cell formats need to match Regional Settings for Number and Short Date, respectively." & smFeed
        s = s + "     The system will provide a data row number for any cell value errors (row numbers will be adjusted for the absence of a header row).  A blank row or one with insufficient column data will be excluded." & smFeed
        s = s + "     Totals for successfully imported count and par will be provided." & smFeed
        s = s & smFeed

        s = s & "After importing, results can be:" & smFeed
        s = s & "     Viewed" & smFeed
        s = s & "     Sent to a printer" & smFeed
        s = s & "     Copied to Excel" & smFeed
        s = s + "     Recalculated by changing calendar date" & smFeed
        s = s & "     Recapped for a record by" & smFeed
        s = s & "         double clicking its row" & smFeed
        s = s & "     Displayed on various reports." & smFeed
        s = s & smFeed
        ' Choices "2" and "10" get an extra Tips section whose body comes from modfunUSCdocLIP.
        Select Case smUSCchoice
            Case "2", "10"
                s = s & cmBold & "Tips" & smFeed
                s = s & modfunUSCdocLIP()
        End Select
        s = s & cmBold & Trim(LabelF8.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        s = s & "Click to view available reports." & smFeed
        s = s & "For monthly processing, select Trial Balance which also produces a Journal Voucher and creates a general ledger upload posting file." & smFeed
        s = s & smFeed
        s = s & cmBold & Trim(LabelF5.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
        s = s & "Click to automatically populate an Excel worksheet with calculation results." & smFeed
        s = s & "Data is formatted for Excel.  Colors are maintained." & smFeed
        s = s & "Send, email calculation results as an attachment." & smFeed
        s = s & smFeed
        s = s & cmBold & "View" & smFeed
        s = s & cmItalic & cmFont08 & "(at top of screen)" & smFeed
        s = s + "Click " & Chr(34) & "View" & Chr(34) & " to set:" & smFeed
        s = s & "     Font size" & smFeed
        s = s & "     Font selection" & smFeed
        s = s & smFeed

        ' The graph section is added for choices "13" and "40" outside marketing mode.
        If Not bmMarketing Then
            Select Case smUSCchoice
                Case "13", "40"
                    s = s & cmBold & Trim(LabelF11.Text) & " " & cmSplit & cmItalic & cmFont08 & "(appears after importing)" & smFeed
                    s = s & "Click to view data in various Graph formats." & smFeed
                    s = s & smFeed
            End Select
        End If

        s = s & smFeed
        s = s & cmBold & "EIR Effective Interest Rate" & smFeed
        s = s & PfunModVALRERELDocF("F02")
        ' The allocation example shows the revenue-center part "100" of 3000-100 being replaced by
        ' the method code, giving 3000-SQ.
        If bmAllocate Then
            s = s & cmBold & Trim(LabelF9.Text) & smFeed
            s = s & "Click to add, edit and delete Allocation Methods." & smFeed
            s = s & "To allocate:" & smFeed
            s = s & "     Replace the cost or revenue center portion of the general ledger account number in either Excel column with an Allocation Method for each row/record." & smFeed
            s = s & "     Example:" & smFeed
            s = s & "     Income account = 3000-100" & smFeed
            s = s & "          Revenue center = " & Chr(34) & "100" & Chr(34) & smFeed
            s = s & "     To allocate using Method " & Chr(34) & "SQ" & Chr(34) & "," & smFeed
            s = s & "        Income account = 3000-SQ" & smFeed
            s = s & smFeed
            s = s & smFeed
        End If
        Return s
    End Function
    ''' <summary>
    ''' Clears RTB2 as a side effect and returns only the heading for a new set of import results.
    ''' </summary>
    Private Function pfunRTB2Text() As String
        RTB2.Clear()
        Return "Import results ...." & smFeed
    End Function
    ''' <summary>
    ''' Startup text for the results area. The column tip names fields saFName(21) and saFName(27)
    ''' to show how a closed column shifts values into the wrong position.
    ''' </summary>
    Private Function pfunRTB2TextOnOpening() As String
        Dim s As String = ""
        s = "Import results will be displayed here." & smFeed
        s = s + qfunUSCRTB2StartUpText() + smFeed
        If bShortFile = False Then
            s = s & cmGreen & cmBold & cmFont08 & "Tips:" & smFeed
            s = s & cmFont08 & "Set the calendar date to the processing month prior to importing records (the dd day portion of the calendar is ignored - just set the month and year)." & smFeed
            s = s & smFeed
            s = s & cmFont08 & "Do not ""close"" any worksheet columns because Excel doesn't copy a closed column.  The system would then report errors during the import process due to testing values in erroneous columns.  Example: Column G, " & saFName(21) & ", is the 7th column.  Closing a prior column would copy those values within the 6th column where the system would be testing for a valid " & saFName(27) & "." & smFeed
            s = s & smFeed
        End If
        ' The get-started prompt is added only when qfunTrialDemo reports a trial.
        If qfunTrialDemo() Then
            s = s & smFeed
            s = s & "Please click the ""Open Excel"" icon, above, to get started" & smFeed
        End If
        Return s
    End Function
    ''' <summary>
    ''' Each check appends to serror instead of stopping early, so one call reports every problem in
    ''' the record. Pass one reports columns B, C, D and F; the other pass reports J, K and M.
    ''' </summary>
    Private Function pfuntesttextboxes(ByVal bPassOne As Boolean, ByVal bPurchasePercentOK As Boolean) As String
        Dim serror As String = ""
        dEIRoverride = 0.0

        Try
            ' CDbl follows the current culture, so "1,250" becomes 1250 and is stored as
            ' "1,250.00". Parse failure maps to -1.0, so it and a negative amount give the same
            ' error.
            dprincipal = CDbl(sPrincipalBox)
            samRecord(2) = Format(dprincipal, "#,##0.00")
        Catch
            dprincipal = -1.0
        End Try
        If dprincipal < 0.0 Then
            If bPassOne Then
                serror = serror & "Invalid column B " & saFName(2) & ": " & sPrincipalBox & smFeed
            Else
                serror = serror & "Invalid column J " & saFName(2) & ": " & sPrincipalBox & smFeed
            End If
        End If

        Try
            dnoterate = CDbl(sNoteRateBox)
            samRecord(1) = Format(dnoterate, "#0.00000")
        Catch
            dnoterate = -1.0
        End Try
        If dnoterate < 0.0 Then
            serror = serror & "Invalid " & saFName(1) & ": " & sNoteRateBox & smFeed
        End If

        Dim serror2 As String = ""
        Dim ierror As Integer = 0
        ' modDataTestImportDate signals failure through imError, which is cleared right away so a
        ' later date check does not see a stale error. The other pass copies the date text
        ' unchecked.
        If bPassOne Then
            samRecord(3) = modDataTestImportDate(sPurchaseDateBox)
            ierror = imError
            serror2 = saFName(3) & " in column B"
            If imError Then
                imError = 0
                serror = serror & "Invalid Column C " & serror2 & ": " & sPurchaseDateBox & smFeed & "   " & modErrorMessage(ierror) & smFeed
            Else
                samRecord(3) = ChangeToMDY(samRecord(3))
            End If
        Else
            samRecord(3) = sPurchaseDateBox
        End If

        ' The maturity date is checked on both passes; only the field name and column in the
        ' message change.
        samRecord(22) = modDataTestImportDate(sMatDateBox)
        ierror = imError
        If imError Then
            serror2 = saFName(22) & " in column D"
            If bPassOne = False Then serror2 = saFName(32) & " in column K"
            imError = 0
            serror = serror & "Invalid " & serror2 & ": " & sMatDateBox & modErrorMessage(ierror) & smFeed
        Else
            samRecord(22) = ChangeToMDY(samRecord(22))
        End If

        ' Runs only if no error so far, and compares years only: a 2021 purchase with a 2020
        ' maturity is rejected, while two dates in the same year pass.
        If serror = "" Then
            If modDateYYYY(samRecord(3)) > modDateYYYY(samRecord(22)) Then
                serror2 = saFName(22) & " in column D"
                If bPassOne = False Then serror2 = saFName(32) & " in column K"
                imError = 0
                serror = serror & serror2
                serror = serror & " must be greater than " & saFName(3) & "." & smFeed
                serror = serror & "   " & sPurchaseDateBox & " TO " & sMatDateBox & smFeed
            End If
        End If

        Try
            dpayment = CDbl(sPurchasePricebox)
            If dpayment > 0 Then
                If serror = "" Then
                    If bPassOne Then
                        ' On pass one, a price under 200 is a percent of par when
                        ' bPurchasePercentOK is set. Principal 100,000 at 98.5 stores "98.50000"
                        ' and gives dpayment 98,500. Exactly 100 takes the principal itself.
                        If dpayment < 200.0 And bPurchasePercentOK Then
                            samRecord(28) = Format(dpayment, "#0.00000")
                            If dpayment = 100.0 Then
                                dpayment = dprincipal
                            Else
                                dpayment = dprincipal * (dpayment / 100.0)
                            End If
                        Else
                            Try
                                ' Double division by zero yields Infinity rather than throwing, so
                                ' a zero principal is thrown explicitly to reach the error branch.
                                ' A price of 99,000 on 100,000 stores "99.00000".
                                If dprincipal = 0.0 Then Throw New System.DivideByZeroException()
                                samRecord(28) = Format((dpayment / dprincipal) * 100.0, "#0.00000")
                            Catch
                                serror2 = saFName(28) & " in column F"
                                If bPassOne = False Then serror2 = saFName(34) & " in column M"
                                serror = serror & "Invalid " & serror2 & " " & sPurchasePricebox & smFeed
                                serror = serror & "   Can not determine a %" & smFeed
                            End Try
                        End If
                        ' Principal above payment records a discount in slot 4 with flag "D".
                        ' Payment above principal records a premium in slot 5 with "P". Equal
                        ' amounts leave both at "0.00" and slot 6 unchanged. For example, 100,000
                        ' and 98,500 give a discount of 1,500.00.
                        samRecord(27) = Format(dpayment, "#,##0.00")
                        samRecord(4) = "0.00"
                        samRecord(5) = "0.00"
                        If dprincipal > dpayment Then
                            samRecord(4) = Format(dprincipal - dpayment, "#,##0.00")
                            samRecord(6) = "D"
                        End If
                        If dpayment > dprincipal Then
                            samRecord(5) = Format(dpayment - dprincipal, "#,##0.00")
                            samRecord(6) = "P"
                        End If
                    Else
                        ' On the other pass a positive price against a zero principal is an error,
                        ' worded with the sOutRow1 values for columns J and M.
                        If dprincipal = 0.0 Then
                            serror = serror & "Column J " & sOutRow1(9) & " is zero but column M " & sOutRow1(12) & " is: " & sPurchasePricebox & smFeed
                        End If
                    End If
                End If

            Else
                'dpayment could be zero (no purchase payment) or less (bank fees, etc)
                If bPassOne = False Then
                    ' A zero payment on the other pass takes the principal, which makes the
                    ' deferral computed below zero.
                    If dpayment = 0.0 Then dpayment = dprincipal
                End If
            End If

        Catch
            dpayment = -1.0
        End Try
        If dpayment < 0.0 Then
            If bPassOne Then
                serror = serror & "Invalid column F " & saFName(27) & ": " & sPurchasePricebox & smFeed
            Else
                ' The column M message is skipped when the principal itself failed to parse.
                If dprincipal >= 0.0 Then
                    serror = serror & "Invalid column M " & saFName(34) & ": " & sPurchasePricebox & smFeed
                End If

            End If
        End If
        ' Derived slots are filled only when the record passed every check.
        If serror = "" Then
            If bPassOne Then
                samRecord(19) = samRecord(6)
                samRecord(14) = "1"
                samRecord(24) = "0.00"
                ' Adjusted principal is principal minus discount plus premium, and deferral is
                ' their absolute difference. For example, 100,000 with a 1,500 discount gives an
                ' adjusted principal of 98,500.00 and stores 1,500.00 in slots 8 and 26, with slot
                ' 25 at 0.00.
                dincome = CDbl(samRecord(4))
                dexpense = CDbl(samRecord(5))
                dadjustedprincipal = dprincipal - dincome + dexpense
                ddeferral = dincome - dexpense
                If ddeferral < 0.0 Then ddeferral *= -1.0
                samRecord(29) = Format(dadjustedprincipal, "#,##0.00")
                samRecord(25) = "0.00"
                samRecord(8) = Format(ddeferral, "#,##0.00")
                samRecord(26) = samRecord(8)
            Else
                ' Slot 8 must already hold a number here. With slot 8 at 1,500.00, principal
                ' 100,000 and payment 99,000, the deferral is 1,000.00 and slot 25 becomes 500.00.
                samRecord(29) = Format(dpayment, "#,##0.00")
                ddeferral = CDbl(samRecord(2)) - CDbl(samRecord(29))
                If ddeferral < 0.0 Then ddeferral *= -1.0
                samRecord(26) = Format(ddeferral, "#,##0.00")
                Dim dValue As Double = 0.0
                dValue = CDbl(samRecord(8)) - ddeferral
                samRecord(25) = Format(dValue, "#,##0.00")
            End If

        End If
        Return serror
    End Function
    Private Sub psubdisplayerror(ByVal serror As String)
        ' An empty message is replaced by a generic one, so the box never appears blank.
        If serror = "" Then serror = "A result could not be obtained based on the Input data."
        qfunMsgBox(serror, "Error", "O", "O", "")
    End Sub
    Private Sub psubEscape()
        psubclose()
    End Sub
    Private Sub psubclose()
        Me.Close()
    End Sub
    Private Sub psubF1()
        ' The wait cursor covers building the help text and showing it, and is restored
        ' afterwards.
        Cursor = Cursors.WaitCursor
        ModForm.qsubQuickHelp(pfunRTB1Text)
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Cursor = Cursors.Default
    End Sub

End Class
