Imports System.IO

''' <summary>
''' The customer's company table and settings, read from System.txt (smSystemParam) at the
''' start, this copy's licence values, and the field layout of the PPQ, FXQ, DEQ and ACR master files.
''' </summary>
Module ModCustomer

    ''' <summary>
    ''' Columns of samCompanies named by the code. Column 1 is the application acronym (lower
    ''' case), CoCalendar and CoHCMCodes the RTQ calendar and HCM codes file names.
    ''' </summary>
    Friend Enum ENUMCUSTOMERINDEX
        CoAcronym = 1
        CoCalendar = 18
        CoHCMCodes = 19
    End Enum

    ''' <summary>
    ''' Highest column of a company row: 1 acronym, 2 record caption, 3 master file, 4 company name,
    ''' 5 ordered by, 6 Amortization Schedules codes (VALREREL), 7/8 screen starts and lengths,
    ''' 9 GL names file, 10-13 description files of fields 13, 14, 15 and 17, 14 reports file,
    ''' 15 export file, 16 export fields, 17 GL upload file, 18 calendar file, 19 HCM codes file.
    ''' </summary>
    Friend Const imCompanyColumns As Integer = 19

    ''' <summary>
    ''' Row 0 is the current company, rows 1 to imCompanyCount the companies of System.txt.
    ''' </summary>
    Friend samCompanies(0, imCompanyColumns) As String
    Friend imCompanyCount As Integer = 0
    Friend imCompanyNumber As Integer = 0
    Friend sqFileMaster As String = ""

    ' Licence and demo values of this build, a demonstration copy: no licensee, a demo file with
    ' its record cap (ibShortCount, set at the start over moddata's unlimited default) and import
    ' cap, the permanent expiration date, no renewal code and no rental client code (moddata's
    ' smRentalClientCode stays ""). They belong to the copy that is built, not to System.txt.
    Friend smLicensee As String = ""
    Friend smLicenseDescription As String = ""
    Friend smExpirationDate As String = "12/31/2199"
    Friend smRenewalCode As String = ""
    Friend smRenewalPricePage As String = ""
    Friend bmThisIsAnAnnualLicense As Boolean = False
    Friend smRenewableLicenseExpirationDate As String = ""
    Friend smAnnualLicenseRenewalPricePage As String = ""
    Friend bShortFile As Boolean = True
    Friend Const imDemoShortCount As Integer = 26
    Friend imMaxImport As Integer = 25
    Friend bmMarketing As Boolean = False
    Friend bmWeb As Boolean = False
    Friend smWebPage As String = ""
    Friend smWebLocation As String = ""
    Friend bmCheapo As Boolean = False
    Friend bmFortyNineBucks As Boolean = False
    Friend bmNetworkVersion As Boolean = False
    Friend bmUseUserFiles As Boolean = False
    Friend bmDemoFuture As Boolean = False
    Friend bmDemoImport As Boolean = False
    Friend smSoftwareUpdate As String = ""
    Friend bmWhatsNew As Boolean = False
    Friend bmMaintainALogOnNotes As Boolean = False

    ' Calendar of the company
    Friend bmIsYearTwelveMonths As Boolean = True
    Friend LmDaysInPeriod As Long = 30

    ' Reports
    ''' <summary>
    ''' The lines of the report being built, one print line each.
    ''' </summary>
    Friend salPage As New ArrayList
    ''' <summary>
    ''' The reports of the current company: column 1 the title with its options, column 2 the
    ''' report tasks (Reports file, samCompanies(0, 14)). Row 0 is the chosen report.
    ''' </summary>
    Friend samReports(0, 2) As String
    Friend imReportNumber As Integer = 0
    Friend bmReportPrinter As Boolean = False
    Friend bmReportDetail As Boolean = False
    Friend bEOM As Boolean = False
    Friend bmLandscape As Boolean = False
    Friend bmMyReportsIsActive As Boolean = False
    Friend smMyReportOptions(5) As String
    Friend smMyReportFilters As String = ""
    Friend imMyReportSubtotals(5) As Integer
    Friend bmConsolidateJournal As Boolean = False
    Friend smSSJournalCustomUploadCreate As String = ""

    ' Master file and spreadsheet
    Friend saShortFName() As String
    Friend bHasMasterFile As Boolean = True
    Friend modAmoType As String = "Amortization"
    Friend imDescriptionFile As Integer = 0
    Friend smSSWhich As String = ""
    ''' <summary>
    ''' The spreadsheet options of the company: "A" allocate, "U" upload.
    ''' </summary>
    Friend smSSWhatTheyHave As String = ""
    Friend bmodSS As Boolean = False
    Friend bmSSAddNew As Boolean = False
    Friend bmExportFieldNames As Boolean = False

    ''' <summary>
    ''' Reads System.txt (smSystemParam): TAB-separated lines. A "Company" line holds columns 1
    ''' to imCompanyColumns of one company; the companies are numbered 1, 2, ... in file order.
    ''' Every other line is a setting name and its value (T/F for a switch). The licence values
    ''' are this build's own: the copy starts as the demo with its record cap.
    ''' </summary>
    Friend Sub psubModCustomerReadSystem()
        Dim alSystem As ArrayList = modDataFunReadAnyFile(smSystemParam, "System parameters")
        Dim alCompanies As New ArrayList
        For Each sLine As String In alSystem
            If Trim(sLine) = "" Then Continue For
            Dim saLine() As String = Split(sLine, vbTab)
            Dim sValue As String = ""
            If UBound(saLine) >= 1 Then sValue = Trim(saLine(1))
            Select Case UCase(Trim(saLine(0)))
                Case "COMPANY"
                    alCompanies.Add(saLine)
                Case "MARKETING"
                    bmMarketing = (sValue = "T")
                Case "WEB"
                    bmWeb = (sValue = "T")
                Case "WEBPAGE"
                    smWebPage = sValue
                Case "WEBLOCATION"
                    smWebLocation = sValue
                Case "PRICEPAGELINK"
                    smPricePageLink = sValue
                Case "CHEAPO"
                    bmCheapo = (sValue = "T")
                Case "FORTYNINEBUCKS"
                    bmFortyNineBucks = (sValue = "T")
                Case "NETWORKVERSION"
                    bmNetworkVersion = (sValue = "T")
                Case "DEMOFUTURE"
                    bmDemoFuture = (sValue = "T")
                Case "DEMOIMPORT"
                    bmDemoImport = (sValue = "T")
                Case "SOFTWAREUPDATE"
                    smSoftwareUpdate = sValue
                Case "YEARTWELVEMONTHS"
                    bmIsYearTwelveMonths = (sValue = "T")
                Case "DAYSINPERIOD"
                    LmDaysInPeriod = CLng(sValue)
                Case "EXPORT"
                    bmExport = (sValue = "T")
                Case "IMPORT"
                    bmImport = (sValue = "T")
                Case "EDITUSING"
                    bmEditUsing = (sValue = "T")
                Case "ALLOCATE"
                    bmAllocate = (sValue = "T")
                Case "FUTUREPROJECTIONS"
                    bmFutureProjections = (sValue = "T")
                Case "ADDITIONALREPORTING"
                    bmAdditionalReporting = (sValue = "T")
                Case "CREATEHISTORY"
                    bmCreateHistory = (sValue = "T")
                Case "UPLOAD"
                    bmUpload = (sValue = "T")
                Case "CONSOLIDATEJOURNAL"
                    bmConsolidateJournal = (sValue = "T")
                Case "JOURNALCUSTOMUPLOAD"
                    smSSJournalCustomUploadCreate = sValue
                Case "PASTEFILE"
                    msPasteFile = sValue
                Case "TEMPFILE"
                    msTempFile = sValue
                Case "WHATSNEW"
                    bmWhatsNew = (sValue = "T")
                Case "MAINTAINALOGONNOTES"
                    bmMaintainALogOnNotes = (sValue = "T")
                Case "SSWHATTHEYHAVE"
                    smSSWhatTheyHave = sValue
            End Select
        Next
        If smLicensee = "" Then bShortFile = True
        ibShortCount = imDemoShortCount

        imCompanyCount = alCompanies.Count
        ReDim samCompanies(imCompanyCount, imCompanyColumns)
        Dim i As Integer
        Dim j As Integer
        For i = 0 To imCompanyCount
            For j = 0 To imCompanyColumns
                samCompanies(i, j) = ""
            Next j
        Next i
        For i = 1 To imCompanyCount
            Dim saLine() As String = CType(alCompanies(i - 1), String())
            For j = 1 To Math.Min(UBound(saLine), imCompanyColumns)
                samCompanies(i, j) = saLine(j)
            Next j
        Next i
        ' The demo state of each company, rows 0 to imCompanyCount (psubDemoOptions compares it).
        almPermissions = New ArrayList
        For i = 0 To imCompanyCount
            If bShortFile Then almPermissions.Add("T") Else almPermissions.Add("F")
        Next i
        imCompanyNumber = 0
        If imCompanyCount > 0 Then
            imCompanyNumber = 1
            psubmodCustomerInitialize()
        End If
    End Sub

    ''' <summary>
    ''' Makes company imCompanyNumber the current one: its row is copied into row 0, and the
    ''' application code, master file, notes file, the word for its calculation (modAmoType) and
    ''' the Amortization Schedules codes follow it.
    ''' </summary>
    Friend Sub psubmodCustomerInitialize()
        If imCompanyNumber < 1 Or imCompanyNumber > imCompanyCount Then imCompanyNumber = 1
        Dim j As Integer
        For j = 0 To imCompanyColumns
            samCompanies(0, j) = samCompanies(imCompanyNumber, j)
        Next j
        smAPPU = UCase(samCompanies(0, ENUMCUSTOMERINDEX.CoAcronym))
        smAPPSubU = smAPPU
        sqFileMaster = samCompanies(0, 3)
        smmodIDNotesFileName = "NotesMaster" & imCompanyNumber & ".txt"
        If smAPPU = "VALREREL" Then smVALRERELGroups = samCompanies(0, 6)
        Select Case smAPPU
            Case "FXQ"
                modAmoType = "Depreciation"
            Case "ACR"
                modAmoType = "Accrual"
            Case Else
                modAmoType = "Amortization"
        End Select
    End Sub

    ''' <summary>
    ''' Field names, short names, types (A alpha, D date, M money, N number) and lengths of the
    ''' 30-field PPQ, FXQ, DEQ and ACR master record; field 30 is the ID. The name arrays reach
    ''' field 75 so that the bond screens can add theirs (modsubInitializeExtraBondFields) after it.
    ''' </summary>
    Friend Sub psubModCustomerPPQ()
        imMaxFields = 30
        ReDim samRecord(0 To imMaxFields)
        ReDim saShortFName(0 To 75)
        ReDim saFName(0 To 75)
        ReDim saFType(0 To 75)
        ReDim iaFLen(0 To 75)
        saFType(0) = "A"
        samRecord(0) = " "
        ModsFieldType = "9112335521112444442352323335555"

        Dim sAmount As String = "Prepaid Amount"
        Dim sBegin As String = "Begin Date"
        Dim sPeriod As String = "Amortization"
        Dim sBalance As String = "Balance"
        Dim sShortBalance As String = "Balance"
        Select Case smAPPU
            Case "FXQ"
                sAmount = "Cost"
                sBegin = "Acquired Date"
                sPeriod = "Depreciation"
                sBalance = "Book Value"
                sShortBalance = "BookValue"
            Case "DEQ"
                sAmount = "Deferred Amount"
            Case "ACR"
                sAmount = "Accrual Amount"
                sPeriod = "Accrual"
        End Select

        psubModCustomerField(1, "Description", "Desc", "A", 40)
        psubModCustomerField(2, "Additional Description", "AddDesc", "A", 40)
        psubModCustomerField(3, sBegin, "Begin", "D", 10)
        psubModCustomerField(4, sAmount, "Amount", "M", 16)
        psubModCustomerField(5, "Salvage Value", "Salvage", "M", 16)
        psubModCustomerField(6, "Method", "Method", "N", 10)
        psubModCustomerField(7, "Term in Months", "Term", "N", 4)
        psubModCustomerField(8, "Take Prior Thru Date", "TakePrior", "D", 10)
        psubModCustomerField(9, "General Ledger to Debit", "GLDebit", "A", 20)
        psubModCustomerField(10, "General Ledger to Credit", "GLCredit", "A", 20)
        psubModCustomerField(11, "General Ledger Group Key", "GLGroup", "A", 20)
        psubModCustomerField(12, "Review/Maturity Date", "Review", "D", 10)
        psubModCustomerField(13, "Type Code", "Type", "A", 20)
        psubModCustomerField(14, "Record Link Key", "Link", "A", 20)
        psubModCustomerField(15, "Vendor", "Vendor", "A", 40)
        psubModCustomerField(16, "Tag Number", "Tag", "A", 20)
        psubModCustomerField(17, "Location Area", "Location", "A", 20)
        psubModCustomerField(18, "Alternate Begin Date", "AltBegin", "D", 10)
        psubModCustomerField(19, "Alternate Amount", "AltAmount", "M", 16)
        psubModCustomerField(20, "Alternate Term", "AltTerm", "N", 4)
        psubModCustomerField(21, "Disposal Date", "Disposed", "D", 10)
        psubModCustomerField(22, "Disposal Gain/-Loss", "GainLoss", "M", 16)
        psubModCustomerField(23, "Calculated Through", "CalcThru", "D", 10)
        psubModCustomerField(24, sPeriod, "ThisPeriod", "M", 16)
        psubModCustomerField(25, "Accumulated " & sPeriod, "Accumulated", "M", 16)
        psubModCustomerField(26, sBalance, sShortBalance, "M", 16)
        psubModCustomerField(27, "Months Taken", "MonthsTaken", "N", 4)
        psubModCustomerField(28, "Months To Go", "MonthsToGo", "N", 4)
        psubModCustomerField(29, "Months Past", "MonthsPast", "N", 4)
        psubModCustomerField(30, "ID", "ID", "A", 12)
    End Sub

    Private Sub psubModCustomerField(ByVal i As Integer, ByVal sName As String, ByVal sShortName As String, ByVal sType As String, ByVal iLength As Integer)
        saFName(i) = sName
        saShortFName(i) = sShortName
        saFType(i) = sType
        iaFLen(i) = iLength
    End Sub

    ''' <summary>
    ''' Settings of this user: UserPrefs.txt ("T" = kept in the user's own folder Users\name,
    ''' "F" = System level; a demo stays at System level), then from that place the print
    ''' preferences (smPrintPrefFile, the 10 lines FormPrintPrefs.psubSave writes) and the printer
    ''' and list font files.
    ''' </summary>
    Friend Sub modCustomerGetUserPrefs()
        bmUseUserFiles = True
        Dim alPrefs As ArrayList = modDataFunReadAnyFileNew("UserPrefs.txt", "User Preferences")
        bmUseUserFiles = False
        If Not bShortFile AndAlso alPrefs.Count > 0 AndAlso Trim(CStr(alPrefs(0))) = "T" Then bmUseUserFiles = True

        Dim alPrint As ArrayList = modDataFunReadAnyFileNew(smPrintPrefFile, "Print Preferences")
        Try
            If alPrint.Count >= 3 Then
                imSTPixels = CInt(alPrint(0))
                imPixels = CInt(alPrint(1))
                modFontSize = CSng(alPrint(2))
            End If
            If alPrint.Count >= 6 Then
                bmLandscape = (CStr(alPrint(3)) = "T")
                bmAlwaysUseDefaultPrinter = (CStr(alPrint(4)) = "T")
                bmUseReportView = (CStr(alPrint(5)) = "T")
            End If
            If alPrint.Count >= 7 Then
                Dim saColors() As String = Split(CStr(alPrint(6)), "/")
                bModUseColors = (saColors(0) = "T")
                If UBound(saColors) >= 1 Then sModReportViewFontSize = saColors(1)
            End If
            If alPrint.Count >= 8 Then bModUseXPThemes = (CStr(alPrint(7)) = "T")
            If alPrint.Count >= 9 Then bmBondTakeFinalBalanceIfSold = (CStr(alPrint(8)) = "T")
            If alPrint.Count >= 10 Then bmACalledCallableBondRequiresASaleDate = (CStr(alPrint(9)) = "T")
        Catch ex As Exception
            ModForm.qsubFileError("Problem with Print Preferences   " & smFeed & smFeed & smPrintPrefFile & smFeed & smFeed & ex.Message & smFeed)
        End Try

        smPrinterFontFileName = modDataFunGetUserFolder("THRIFTYPFontPrint.bin", False)
        smPrinterFontFileLV = modDataFunGetUserFolder("THRIFTYPFontLV.bin", False)
        modColorSubGetPrinterFont()
        modColorSubGetLVFont()
    End Sub

    ''' <summary>
    ''' True once the system date (smDate) has reached the expiration date: the software
    ''' expires (will not operate) on that date. A date that cannot be read counts as expired.
    ''' </summary>
    Friend Function pfunLicenseHasExpired() As Boolean
        Return modCalcTime(modGetDate(smDate, True), modGetDate(smExpirationDate, True), 3) <= 0
    End Function

    ''' <summary>
    ''' The renewal text of an annual licence: when it runs out and where to renew it.
    ''' </summary>
    Friend Function pfunAnnualLicenseRenewalMessage() As String
        Dim sText As String = "This is an annual license."
        If smRenewableLicenseExpirationDate <> "" Then
            sText &= "  Renew by " & modGetDate(smRenewableLicenseExpirationDate, True).ToLongDateString & " to keep the software operating."
        End If
        If smAnnualLicenseRenewalPricePage <> "" Then
            sText &= smFeed & "     Annual license renewal page: " & smAnnualLicenseRenewalPricePage
        End If
        Return sText & smFeed
    End Function

End Module
