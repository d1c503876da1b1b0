''' <summary>
''' Holds shared program settings and a form factory, modTHRIFTYGetForm, that turns a generic screen
''' name into a new form instance. For the "VALREREL" name it picks one of many calculator screens
''' from smUSCchoice. Before that it sets module-level option flags and ibShortCount, and it
''' rewrites alias codes to a base code, so the flags become the only trace of which alias was
''' picked. psubVALREREL72ReportViewClick starts from a clicked report row and loads that bond's
''' record. It then swaps in a temporary choice, moves the graph list aside and asks
''' ModForm.qfunOpenAForm for a "VALREREL" screen. Afterwards it restores the choice, width, short
''' count, graph list and working file names.
''' </summary>
Module ModRENLAVO
    ''' <summary>
    ''' Executable name, system parameter file name and print preference file name, kept as
    ''' module-wide strings.
    ''' </summary>
    Friend smProgram As String = "RENLAVO.exe"
    Friend smSystemParam As String = "System.txt"
    Friend smPrintPrefFile As String = "THRIFTYPParams.txt"
    ''' <summary>
    ''' Created once, when the module is first used, and shared by every caller through this field.
    ''' </summary>
    Friend modsystem As New FormSystem
    ''' <summary>
    ''' Declared with upper bound 5, so it holds six names, at indices 0 through 5.
    ''' </summary>
    Friend smXAPPFileNames(5) As String
    Friend Function modCommonpfunFormToOpen(ByVal sgenericFormName As String) As Form
        Dim oform As New Form
        Return oform
    End Function

    Friend Sub ModCommonFormSortDisplay(ByVal LBox As ListBox)

    End Sub

    Friend Function ModCommonpfunFormSortFields(ByVal iindex As Integer) As String
        Return ""
    End Function

    Friend Sub ModCommonSetUpEditCreateColumns(ByVal Lview As ListView, ByVal ifd As Integer)

    End Sub

    Friend Function ModCommonpfunSetUpEditCreateFillerRow(ByVal sFirstColumn As String, ByVal ifd As Integer) As ListViewItem
        Return New ListViewItem
    End Function

    Friend Function modTHRIFTYGetForm(ByVal sgenericFormName As String) As Form
        Dim oform As New Form
        ' The name is upper-cased, so matching ignores letter case. A name with no matching case,
        ' or a case that assigns nothing, returns the plain Form created above. Every call builds
        ' a new instance.
        Select Case UCase(sgenericFormName)
            Case "GETONEVALUE"
                oform = New FormGetOneValue
            Case "GETDATERANGE"
                oform = New FormGetDateRange
            Case "PASTE"
                oform = New FormPaste
            Case "PICTUREBOX"
                oform = New FormPictureBox
            Case "REPORTS"
                oform = New FormReport
            Case "REPORTSLSBO"
                If InStr(UCase(samReports(0, 1)), "DETAIL LOAN") > 0 Then
                End If
            Case "REPORTSGL"
                oform = New FormReportGL
            Case "FASBKEN1"
                oform = New FormKENforBonds
            Case "REPORTSFASB"
                ' bFASBisforLoans picks the loan FASB report when True and the bond FASB report
                ' otherwise.
                If bFASBisforLoans Then
                    oform = New FormReportFASB
                Else
                    oform = New FormReportFASBbond
                End If
            Case "VIEWFASBBONDS"
                oform = New FormViewABQbonds
            Case "REPORTSRTQ"
            Case "REPORTSSLQ"
            Case "REPORTVIEW"
                oform = New FormReportView
            Case "REPORTVIEWNOPRINT"
                ' This print flag is set to False here and never set back to True in this module,
                ' so it stays False after a no-print view has been requested.
                bmFormReportViewCanPrint = False
                oform = New FormReportViewNoPrint
            Case "REPORTVIEW2014"
            Case "ACCOUNTINGPERIOD"
            Case "REPORTSU04"
                oform = New FormReportU04
            Case "FASBKJ"
            Case "CLIPBOARD"
                oform = New FormViewClipboard
            Case "USCVIEW"
                oform = New FormVALRERELMenu
            Case "LSBOIMPORTDETAIL"
            Case "VALREREL"
                ' A default short count of 10 applies only when bShortFile is on and no count has
                ' been set yet. Most codes below replace it with their own value when bShortFile
                ' is on; for example, code "81" gives 15.
                If bShortFile AndAlso ibShortCount = 0 Then
                    ibShortCount = 10
                End If
                Try
                    imRVWidthReportNumber = 1
                Catch ex As Exception
                End Try

                ' Many branches turn option flags on and never off, so a flag set by one choice
                ' stays set for later calls. Only some branches clear flags explicitly, such as 84
                ' and 80/82 for bmVALREREL53IsActive. Alias codes are rewritten to a base code after
                ' their flags are read, so in each branch the flag selects must run before the
                ' smUSCchoice reassignment.
                Select Case smUSCchoice
                    ' Unlike most aliases, "500" is not rewritten, so it stays the current choice.
                    ' It clears multiple-worksheet import and turns on the 53, rate-change and
                    ' cost-basis flags before the retro loans screen is created.
                    Case "500"
                        bmOkayToImportMultipleWorksheets = False
                        bmVALREREL53IsActive = True
                        bmCostBasisRateChangeOkay = True
                        bmUseCostBasis = True
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        oform = New FormVALREREL500RetroLoans
                    Case "65"
                        oform = New FormVALREREL65
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                    ' "176" and "276" open the same screen as "76" but are not rewritten, so
                    ' smUSCchoice keeps the three-digit code after this call. The same holds for
                    ' "170"/"270" and "171"/"271" below.
                    Case "76", "176", "276"
                        oform = New FormVALREREL76
                        bmUseCostBasis = True
                        If bShortFile Then
                            ibShortCount = 50
                        End If
                    Case "77", "78", "79"
                        Select Case smUSCchoice
                            Case "77", "79"
                                bmVALREREL53IsActive = True
                        End Select
                        Select Case smUSCchoice
                            Case "78", "79"
                                bmCostBasisRateChangeOkay = True
                        End Select
                        If bShortFile Then
                            ibShortCount = 50
                        End If
                        ' All three aliases continue as "49" from here on. For example, 79 sets
                        ' both bmVALREREL53IsActive and bmCostBasisRateChangeOkay and then becomes
                        ' "49".
                        smUSCchoice = "49"
                        bmUseCostBasis = True
                        oform = New FormVALREREL78
                    Case "70", "170", "270"
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        bmUseCostBasis = True
                        oform = New FormVALREREL70
                    Case "71", "171", "271", "471"
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        Select Case smUSCchoice
                            Case "471"
                                ' Code "471" comes from psubVALREREL72ReportViewClick. It always opens
                                ' the bond variant regardless of client code, and it is stored
                                ' back as plain "71".
                                oform = New FormVALREREL71Bonds
                                smUSCchoice = "71"
                            Case Else
                                ' Client-specific screens are chosen first. For other clients,
                                ' bmVALRERELPar2 and then bmVALREREL574 pick the screen.
                                Select Case sFASBClientCode
                                    Case "CYLEVIA"
                                        If bmBondsAreCompoundInterest Then
                                            oform = New FormVALREREL71CyleVia
                                        Else
                                            oform = New FormVALREREL71Bonds
                                        End If
                                    Case "RALRIVEX20220428"
                                        oform = New FormVALREREL71Bonds
                                    Case Else
                                        If bmVALRERELPar2 Then
                                            If bmVALREREL574 Then
                                                oform = New FormVALREREL71IssueCostsCalculatorVALREREL574
                                            Else
                                                oform = New FormVALREREL71Bonds
                                            End If
                                        Else
                                            oform = New FormVALREREL71Bonds
                                        End If
                                End Select
                        End Select
                        ' Every path through the 71 group turns on cost basis, whichever screen
                        ' was picked.
                        bmUseCostBasis = True
                    Case "81"
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        oform = New FormVALREREL81
                        bmUseCostBasis = True
                    Case "83"
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        oform = New FormVALREREL83
                        bmUseCostBasis = True
                        ' Code "83" sets the same 84 flag that code "84" sets, but without the
                        ' other 84 settings such as multiple-fee import.
                        bmVALREREL84IsActive = True
                    Case "84"
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        ' Code "84" forces the 53 flag and cost-basis accounting off, so an
                        ' earlier 72/73 or 45 choice does not leave the 53 flag on for this
                        ' screen.
                        bmVALREREL53IsActive = False
                        bmCostBasisRateChangeOkay = True
                        smUSCchoice = "84"
                        bmVALREREL10ImportMultipleFees = True
                        bmCostBasisAccounting = False
                        bmUseCostBasis = True
                        bmVALREREL84IsActive = True
                        ' The client code is upper-cased here, so one client's dedicated 84 screen
                        ' is picked whatever the letter case. Every other client gets
                        ' FormVALREREL84.
                        Select Case UCase(sFASBClientCode)
                            Case "ELTALIO"
                                oform = New FormVALREREL84ELTALIO
                            Case Else
                                oform = New FormVALREREL84
                        End Select
                    Case "72", "73", "74"
                        Select Case smUSCchoice
                            Case "72", "73"
                                bmVALREREL53IsActive = True
                        End Select
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        Select Case smUSCchoice
                            Case "72", "74"
                                bmCostBasisRateChangeOkay = True
                        End Select
                        ' 72, 73 and 74 all continue as "44". The flags above are the only record
                        ' of which code was picked, e.g. 73 leaves bmVALREREL53IsActive on and
                        ' bmCostBasisRateChangeOkay untouched.
                        smUSCchoice = "44"
                        bmUseCostBasis = True
                        ' When bmVALREREL72isVALREREL72 is False, the 74 screen opens whatever the original
                        ' code was.
                        If bmVALREREL72isVALREREL72 Then
                            ' With issue costs on, one client code's compound-interest setting
                            ' picks its own screen. For other clients, bmVALREREL574 picks between
                            ' the two issue-cost screens.
                            If bmVALREREL72DoingIssueCosts Then
                                Select Case sFASBClientCode
                                    Case "CYLEVIA"
                                        If bmBondsAreCompoundInterest Then
                                            oform = New FormVALREREL72CyleVia
                                        Else
                                            oform = New FormVALREREL72IssueCosts
                                        End If
                                    Case Else
                                        If Not bmVALREREL574 Then
                                            oform = New FormVALREREL72IssueCosts
                                        Else
                                            oform = New FormVALREREL72IssueCostsVALREREL574
                                        End If
                                End Select
                            Else
                                Select Case sFASBClientCode
                                    ' For one client code this only shows a message and assigns no
                                    ' screen, so the plain Form from the start of the function is
                                    ' returned.
                                    Case "QUANTA2"
                                        MsgBox("Harborview2 VALREREL72 is active", MsgBoxStyle.Information)
                                    Case Else
                                        oform = New FormVALREREL72Bonds
                                End Select
                            End If
                        Else
                            oform = New FormVALREREL74
                        End If
                    Case "80", "82"
                        ' The flag is reset on every call, so it is True only when the current
                        ' choice is "82". After the rewrite to "80" it is the only record of that
                        ' choice. For example, "82" sets it True, becomes "80" and opens
                        ' FormVALREREL80.
                        bmVALREREL80isVALREREL82 = False
                        If smUSCchoice = "82" Then
                            bmVALREREL80isVALREREL82 = True
                        End If
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        bmVALREREL53IsActive = False
                        bmCostBasisRateChangeOkay = True
                        smUSCchoice = "80"
                        bmVALREREL10ImportMultipleFees = True
                        bmCostBasisAccounting = False
                        bmUseCostBasis = True
                        ' smUSCchoice is "80" by this point, so both codes reach FormVALREREL80.
                        Select Case smUSCchoice
                            Case "80", "82"
                                oform = New FormVALREREL80
                        End Select
                    Case "99"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALRERELCompareDirectories
                    ' With bShortFile on, codes 1 to 3 use a count of 20, lowered to 10 when bmWeb
                    ' is set.
                    Case "1", "2", "3"
                        If bShortFile Then
                            ibShortCount = 20
                            If bmWeb Then
                                ibShortCount = 10
                            End If
                        End If
                        ' The journal custom upload setting, compared upper-cased, can swap a
                        ' custom screen in for FormVALREREL01.
                        Select Case UCase(smSSJournalCustomUploadCreate)
                            Case "TRINITY"
                                oform = New FormCustomTrinity
                            Case Else
                                oform = New FormVALREREL01
                        End Select
                    Case "17"
                        If bShortFile Then
                            ibShortCount = 20
                        End If
                        oform = New FormVALREREL17
                    ' Only "118" is rewritten (to "18") and turns on multiple-worksheet import.
                    ' Both codes turn on bmMorePPQMethodsAreInUse.
                    Case "18", "118"
                        If bShortFile Then
                            ibShortCount = 25
                        End If
                        Select Case smUSCchoice
                            Case "118"
                                smUSCchoice = "18"
                                bmOkayToImportMultipleWorksheets = True
                        End Select
                        bmMorePPQMethodsAreInUse = True
                        oform = New FormVALREREL18
                    Case "41"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL41
                    Case "42"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL42
                    Case "48"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL48
                    Case "52"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL52
                    Case "54"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL54
                    ' Plain "44" opens the same screen without touching the 53 flags, so it keeps
                    ' whatever an earlier choice left. "35" also sets
                    ' bmVALREREL53ColumnsAthruGonlyIsActive; code "36" does the same below for the
                    ' 49 group.
                    Case "44", "45", "35"
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        If smUSCchoice = "45" Then
                            smUSCchoice = "44"
                            bmVALREREL53IsActive = True
                        End If
                        If smUSCchoice = "35" Then
                            smUSCchoice = "44"
                            bmVALREREL53IsActive = True
                            bmVALREREL53ColumnsAthruGonlyIsActive = True
                        End If
                        oform = New FormVALREREL44
                    Case "47", "49", "36"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        If smUSCchoice = "47" Then
                            smUSCchoice = "49"
                            bmVALREREL53IsActive = True
                        End If
                        If smUSCchoice = "36" Then
                            smUSCchoice = "49"
                            bmVALREREL53IsActive = True
                            bmVALREREL53ColumnsAthruGonlyIsActive = True
                        End If
                        oform = New FormVALREREL49
                    Case "58"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        ' Code "58" is the only choice that turns on bAllowFASBLoanPaydown.
                        bAllowFASBLoanPaydown = True
                        oform = New FormVALREREL58
                    Case "59"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL59
                    Case "6", "7", "8"
                        If bShortFile Then
                            ibShortCount = 25
                        End If
                        ' FormVALREREL08More holds the calculators of all three codes (6 SYD, 7 30-day
                        ' straight line, 8 date to date).
                        oform = New FormVALREREL08More
                    Case "584"
                        bmOkayToImportMultipleWorksheets = False
                        bmVALREREL10ImportMultipleFees = False
                        ' bmImportFileReplaceQuotes is also turned on by "310" below and is not
                        ' cleared anywhere in this function.
                        bmImportFileReplaceQuotes = True
                        ' bmVALREREL501Retro is never cleared in this function, so after a 584 call a
                        ' later 9/10/11 choice takes the 501 retro path.
                        bmVALREREL501Retro = True
                        If bShortFile Then
                            ibShortCount = 10
                            If bmWeb Then
                                ibShortCount = 10
                            End If
                        End If
                        ' "584" also turns on bmVALREREL310IsActive, the same flag that "310" and
                        ' the 502 retro path set.
                        bmVALREREL310IsActive = True
                        oform = New FormVALREREL584RetroMCA
                    ' Worked example: "209" turns on multiple-worksheet and multiple-fee import,
                    ' sets the count to 20 (10 on web) when bShortFile is on, and is rewritten to
                    ' "10". "111" leaves the fees flag as it was and becomes "11". Plain "9", "10"
                    ' and "11" are not rewritten.
                    Case "9", "10", "11", "109", "110", "111", "209", "210", "211", "310", "141"
                        bmOkayToImportMultipleWorksheets = True
                        Select Case smUSCchoice
                            Case "209", "210", "211"
                                bmVALREREL10ImportMultipleFees = True
                                If bShortFile Then
                                    ibShortCount = 20
                                    If bmWeb Then
                                        ibShortCount = 10
                                    End If
                                End If
                            Case "141"
                                bmVALREREL10ImportMultipleFees = True
                                If bShortFile Then
                                    ibShortCount = 10
                                    If bmWeb Then
                                        ibShortCount = 10
                                    End If
                                End If
                            Case "310"
                                bmVALREREL10ImportMultipleFees = True
                                bmVALREREL310IsActive = True
                                bmImportFileReplaceQuotes = True
                                If bShortFile Then
                                    ibShortCount = 50
                                End If
                            Case Else
                                If bShortFile Then
                                    ibShortCount = 20
                                    If bmWeb Then
                                        ibShortCount = 10
                                    End If
                                End If
                        End Select
                        ' "109" maps to "10", like "209", not to "9". "310" and "141" are left
                        ' unchanged here so the price link and screen choice below can still tell
                        ' them apart.
                        Select Case smUSCchoice
                            Case "109", "209"
                                smUSCchoice = "10"
                            Case "110", "210"
                                smUSCchoice = "10"
                            Case "111", "211"
                                smUSCchoice = "11"
                        End Select
                        ' In trial or demo mode a price page link is stored for the chosen code.
                        ' For the plain codes, the 501 retro flag, which an earlier "584" choice
                        ' may have left on, picks the retro page.
                        If ModForm.qfunTrialDemo() Then
                            Select Case smUSCchoice
                                Case "141"
                                    smPricePageLink = "https://www.beltera.com/prices/pricesusc-omni.html"
                                Case "310"
                                    smPricePageLink = "https://www.beltera.com/prices/pricesusc10.html"
                                Case Else
                                    If Not bmVALREREL501Retro Then
                                        smPricePageLink = "https://www.beltera.com/prices/pricesusc10.html"
                                    Else
                                        smPricePageLink = "https://www.beltera.com/prices/pricesusc501.html"
                                    End If
                            End Select
                        End If
                        ' "310" is rewritten to "10" only after its flags and price link have been
                        ' set. "141" stays "141" and turns multiple-fee import back off after the
                        ' earlier select turned it on.
                        Select Case smUSCchoice
                            Case "310"
                                smUSCchoice = "10"
                                oform = New FormVALREREL310
                            Case "141"
                                bmVALREREL10ImportMultipleFees = False
                                bmOkayToImportMultipleWorksheets = True
                                oform = New FormVALREREL141
                            Case Else
                                ' When bmVALREREL502Retro is set it wins over bmVALREREL501Retro. Either
                                ' retro path forces multiple-fee import on and multiple-worksheet
                                ' import off, overriding the setting above.
                                If Not bmVALREREL501Retro And Not bmVALREREL502Retro Then
                                    oform = New FormVALREREL10
                                Else
                                    bmVALREREL10ImportMultipleFees = True
                                    bmOkayToImportMultipleWorksheets = False
                                    If Not bmVALREREL502Retro Then
                                        oform = New FormVALREREL501Retro
                                    Else
                                        bmVALREREL310IsActive = True
                                        oform = New FormVALREREL502Retro
                                    End If
                                End If
                        End Select
                    Case "12", "43"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        If smUSCchoice = "43" Then
                            smUSCchoice = "12"
                            bmVALREREL53IsActive = True
                        End If
                        oform = New FormVALREREL12
                    Case "13", "53"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        If smUSCchoice = "53" Then
                            smUSCchoice = "13"
                            bmVALREREL53IsActive = True
                        End If
                        oform = New FormVALREREL13
                    Case "40", "140"
                        ' Unlike most flags, bmOmnibusPaydownsAreBalances is cleared first, so it
                        ' reflects only whether the current choice is "140".
                        bmOmnibusPaydownsAreBalances = False
                        If smUSCchoice = "140" Then
                            smUSCchoice = "40"
                            bmOmnibusPaydownsAreBalances = True
                        End If
                        If bShortFile Then
                            ibShortCount = 15
                        End If
                        ' Multiple-worksheet import is forced off here, whatever earlier choices
                        ' set.
                        bmOkayToImportMultipleWorksheets = False
                        If ModForm.qfunTrialDemo() Then
                            smPricePageLink = "http://www.beltera.com/prices/pricesusc-omni.html"
                        End If
                        oform = New FormVALREREL40Omnibus
                    ' Plain "14", "15" and "16" set none of these flags, so they inherit whatever
                    ' an earlier choice left. "216" is the only code that sets
                    ' bmVALREREL16isMethod7 and, like "116", it continues as "16".
                    Case "14", "15", "16", "114", "115", "116", "216"
                        Select Case smUSCchoice
                            Case "114"
                                smUSCchoice = "14"
                                bmOkayToImportMultipleWorksheets = True
                            Case "115"
                                smUSCchoice = "15"
                                bmOkayToImportMultipleWorksheets = True
                                bmVALREREL15EarlyWriteOffTerm = True
                            Case "116"
                                smUSCchoice = "16"
                                bmOkayToImportMultipleWorksheets = True
                                bmVALREREL15EarlyWriteOffTerm = True
                            Case "216"
                                bmVALREREL16isMethod7 = True
                                smUSCchoice = "16"
                                bmOkayToImportMultipleWorksheets = True
                                bmVALREREL15EarlyWriteOffTerm = True
                        End Select
                        If bShortFile Then
                            ibShortCount = 25
                        End If
                        ' One custom upload setting swaps in a custom variant. Otherwise codes 14,
                        ' 15 and 16 all share FormVALREREL15.
                        Select Case UCase(smSSJournalCustomUploadCreate)
                            Case "NORRATRA"
                                oform = New FormVALREREL15NorraTra
                            Case Else
                                oform = New FormVALREREL15
                        End Select
                    Case "20", "120"
                        ' "120" becomes "20" with multiple-worksheet import on; plain "20" leaves
                        ' that flag as it was.
                        If smUSCchoice = "120" Then
                            smUSCchoice = "20"
                            bmOkayToImportMultipleWorksheets = True
                        End If
                        If bShortFile Then
                            ibShortCount = 25
                        End If
                        oform = New FormVALREREL20New
                    Case "61"
                        If bShortFile Then
                            ibShortCount = 10
                        End If
                        oform = New FormVALREREL61
                End Select

            ' USCLAYOUTS is matched at the outer level, so it opens the layouts screen without
            ' reading smUSCchoice.
            Case "USCLAYOUTS"
                oform = New FormVALRERELLayouts

        End Select
        ' A "VALREREL" call with an unknown smUSCchoice still applies the short-count default and
        ' width reset above before the plain Form is returned.
        Return oform
    End Function

    ''' <summary>
    ''' Opens a bond's own schedule from a row of the VALREREL72 report view. It only acts while the
    ''' screen runs as code "44" with bmVALREREL53IsActive on, which is the state the 72/73 and 45/35
    ''' aliases leave. It temporarily switches the VALREREL choice and restores it afterward.
    ''' </summary>
    Friend Sub psubVALREREL72ReportViewClick(ByVal sform As Form, ByVal scolumn0 As String)

        ' In any other state the click does nothing. Errors inside the Try are swallowed by the
        ' outer Catch, so they do not reach the caller.
        If smUSCchoice = "44" AndAlso bmVALREREL53IsActive Then
            Try
                ' With no keys stored there is nothing to match, so the sub returns before
                ' touching any state.
                If alVALREREL72ReportViewBondKeys.Count = 0 Then
                    Exit Sub
                End If
                Dim sKey As String = scolumn0
                ' Row text may carry a "*" marker. Only the trimmed text before the first "*" is
                ' used as the key; for example, "B12 *" becomes "B12".
                If InStr(sKey, "*") > 0 Then
                    Try
                        sKey = Trim(Split(sKey, "*", -1, CompareMethod.Text)(0))
                    Catch ex As Exception
                    End Try
                End If
                ' IndexOf compares the whole string exactly, including case. The position found
                ' picks the stored record from alVALREREL72ReportViewBondSamRecords, so the two
                ' lists must stay in step. A miss (-1) leaves all state unchanged.
                Dim iindex As Integer = alVALREREL72ReportViewBondKeys.IndexOf(sKey)
                If iindex >= 0 Then
                    modUnpack(alVALREREL72ReportViewBondSamRecords(iindex))

                    ' The choice and width are saved here because the "VALREREL" branch of
                    ' modTHRIFTYGetForm rewrites smUSCchoice and sets imRVWidthReportNumber to 1.
                    ' The original values are put back after the nested screen call.
                    Dim susc As String = smUSCchoice
                    Dim iwidth As Integer = imRVWidthReportNumber
                    ' After the unpack, fields 34, 40 and 33 are copied into fields 16, 1 and 29
                    ' of samRecord. These copies are not undone after the nested screen closes.
                    samRecord(16) = samRecord(34)
                    samRecord(1) = samRecord(40)
                    samRecord(29) = samRecord(33)
                    ' "471" makes modTHRIFTYGetForm open the 71 bond screen directly. "71" instead
                    ' lets client code and bmVALRERELPar2/bmVALREREL574 pick the screen. The issue-costs
                    ' check runs last, but both overrides give "71".
                    smUSCchoice = "471"
                    If bmVALREREL574 Then
                        smUSCchoice = "71"
                    End If
                    If bmVALREREL72DoingIssueCosts Then
                        smUSCchoice = "71"
                    End If
                    ' Working file names follow the temporary choice here and are switched back to
                    ' the saved choice at the end.
                    modsetVALRERELWorkingFileNames(smUSCchoice)
                    ' bmUSCcrossapp is set here and not cleared in this sub, so it stays True
                    ' after the nested screen returns.
                    bmUSCcrossapp = True
                    ' Current graph entries are copied aside and ModListView.alGraph is replaced
                    ' with an empty list, so the nested screen starts with no graphs.
                    Dim alGraph As New ArrayList
                    If ModListView.alGraph.Count > 0 Then
                        alGraph.AddRange(ModListView.alGraph)
                        ModListView.alGraph = New ArrayList
                    End If
                    ' Saved because the "VALREREL" branch of modTHRIFTYGetForm overwrites ibShortCount
                    ' when bShortFile is set.
                    Dim ibackupShortCount As Integer = ibShortCount
                    ' bdoX stays True unless the user cancels in the schedule prompt below.
                    Dim bdoX As Boolean = True
                    ' The choice between the debt reduction schedule and the premium/discount
                    ' schedule is offered only with bmVALREREL574 on, field 64 equal to "D" and field
                    ' 18 non-empty.
                    If bmVALREREL574 AndAlso samRecord(64) = "D" AndAlso samRecord(18) <> "" Then
                        Try
                            Dim sPrompt As String = ""
                            sPrompt += smFeed
                            sPrompt = sPrompt + samRecord(30) + " has a premium or a discount." + smFeed
                            sPrompt = sPrompt + "You can view a " + sDebt + " reduction schedule for " + samRecord(30) + " or" + smFeed
                            sPrompt = sPrompt + "a ""N"" record premium/discount amortization schedule" + smFeed
                            sPrompt += smFeed
                            sPrompt = sPrompt + "D = " + samRecord(30) + " " + sDebt + " reduction schedule or" + smFeed
                            sPrompt = sPrompt + "N = premium/discount amortization schedule" + smFeed
                            sPrompt += smFeed
                            ' The answer "C" cancels without opening anything. "N" reloads
                            ' samRecord from almRecords at the index held in field 18. Any other
                            ' answer, such as "D", keeps the bond's own record.
                            Dim sval As String = ModForm.qfunMsgBox(sPrompt + ModForm.qfunPadForBiggerMsgBox(300), "Which schedule?", "YNC-D-N", "Y", "")
                            If sval = "C" Then
                                bdoX = False
                            ElseIf sval = "N" Then
                                ' Field 18 is converted from text to Integer implicitly. If that
                                ' fails, the Catch below drops the error, bdoX stays True, and the
                                ' screen still opens with the bond's record.
                                Dim irec As Integer = samRecord(18)
                                modUnpack(almRecords(irec))
                            End If
                        Catch ex As Exception
                            ex.ToString()
                        End Try
                    End If
                    If bdoX Then
                        Try
                            ModForm.qfunOpenAForm(sform, "VALREREL")
                        Catch ex As Exception
                        End Try
                    End If
                    ' An error opening the nested screen is dropped here, as the outer Catch did,
                    ' so the restores below always run.
                    ibShortCount = ibackupShortCount
                    ' The list is always replaced with a new one, so any graphs the nested screen
                    ' added are dropped and only the saved entries come back.
                    If alGraph.Count > 0 Then
                        ModListView.alGraph = New ArrayList
                        ModListView.alGraph.AddRange(alGraph)
                    Else
                        ModListView.alGraph = New ArrayList
                    End If
                    ' Width, choice and working file names return to their values from before the
                    ' click, so the 72 report view carries on as code "44".
                    imRVWidthReportNumber = iwidth
                    smUSCchoice = susc
                    modsetVALRERELWorkingFileNames(smUSCchoice)
                End If
            Catch ex As Exception
            End Try
        End If

    End Sub
End Module
