' Builds the descriptive title for a product edition from its number string and a set of
' module-level flags and strings that are set elsewhere and only read here. The single function
' first maps the numbers 480 to 484 onto older numbers and forces straight-line wording for them.
' A large Select Case then picks a base sentence for the number. Flag checks inside each case add
' suffixes or replace the text outright, so the order of those checks decides the result. Numbers
' with no matching case produce an empty title.
Imports System.Math
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Win32.Registry
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module ModDocVALREREL

    ''' <summary>
    ''' Returns the title for sNumber, so every flag it reads must already be set before the call.
    ''' Because sNumber is ByVal, remapping 480 to 484 changes only the local copy. A number not
    ''' listed below, such as "082" or " 82", matches no case and returns an empty string.
    ''' </summary>
    Friend Function modfunUSCname(ByVal sNumber As String) As String
        Dim sname As String
        ' Local copy of the straight-line flag, so forcing it True for 480 to 484 leaves the
        ' module-level bmVALREREL72DoingStraightLine unchanged.
        Dim bmVALREREL7_2Straight As Boolean

        bmVALREREL7_2Straight = bmVALREREL72DoingStraightLine
        'must convert the sNumber to old # for the added 52X efecitve interest rate software
        Select Case UCase(sNumber)
            ' Example: "483" becomes "472" with straight-line forced on, so the 472 import text
            ' later has "effective interest" rewritten to "straight line".
            Case Is = "480", "481", "482", "483", "484"
                bmVALREREL7_2Straight = True
                ' Mapping: 480 to 71, 481 to 471, 482 to 72, 483 to 472, 484 to 572. Each target
                ' is handled by the bond calculator or bond import cases further down.
                Select Case UCase(sNumber)
                    Case Is = "480"
                        sNumber = "71"
                    Case Is = "481"
                        sNumber = "471"
                    Case Is = "482"
                        sNumber = "72"
                    Case Is = "483"
                        sNumber = "472"
                    Case Is = "484"
                        sNumber = "572"
                End Select

        End Select
        ' Starting empty is what case 81 relies on when it appends, and it is also what an
        ' unmatched number returns.
        sname = ""

        ' Every case label is digits only, so UCase changes nothing here, and the match is an
        ' exact string comparison.
        Select Case UCase(sNumber)
            Case Is = "574"
                ' sDebt is a module-level string placed at the front of the issuer title.
                sname = sDebt & " issuers.  GAAP effective interest method amortization for costs, premiums and discounts.  Import a file."
            Case Is = "573"
                sname = "Compound Interest Calculations for issued bonds. Import a file."
            Case Is = "500"
                sname = "TESTING with EXCEL Formulas - Prospective and Retrospective deferral recognition software."
            Case Is = "501"
                sname = "Prospective and Retrospective premium, discount, fee amortization software under ASC-310-20.  Import records and balance changes."
                ' When bmVALREREL502Retro is set, the whole 501 text is replaced by the
                ' original-balances wording.
                If bmVALREREL502Retro Then
                    sname = "Prospective and Retrospective deferral recognition software - original balances."
                End If
            Case Is = "502"
                sname = "Prospective and Retrospective premium, discount, fee amortization software under ASC-310-20.  Import records with current balances."
            Case Is = "584"
                ' The 584 title depends on whether payments are imported as a separate file or
                ' face values are current.
                If bmMCAallowPayments Then
                    sname = "Merchant Cash Advances discount amortization software using GAAP.  Import Deals file and Payments file."
                Else
                    sname = "Merchant Cash Advances discount amortization software using GAAP.  Import records with current Face Values."
                End If
            Case Is = "65"
                ' Case 65 only switches between the plain and the allocating general ledger
                ' wording.
                If bmAllocate = False Then
                    sname = "Paste records to the software.  Create a file for importing to your general ledger."
                Else
                    sname = "Paste records to the software.  Allocate and create a file for importing to your general ledger."
                End If
            Case Is = "99"
                sname = "Compare 2 directories, generally RENLAVO and PRILETEC"
            ' The overrides run in order. Example: sNumber "80" with bmVALREREL80isVALREREL82 True
            ' and smUSCchoice "84" ends with the daily interest text.
            Case Is = "80", "84"
                sname = "Merchant Cash Advances, discounted proceeds.  Amortize discounts, fee income and expense using FASB 91 effective interest rate method.  Up to 4 separate fees per record."
                If bmVALREREL80isVALREREL82 Then
                    sname = "Indexed rates:  Interest only loans, notes, bonds tied to variable rate indexes.  Amortize fee income, expense, discounts, premiums using FASB 91 effective interest method.  Up to 4 separate fees per rcord."
                End If
                ' This tests the selected choice, not sNumber. It runs last, so it overrides the
                ' bmVALREREL80isVALREREL82 text.
                If smUSCchoice = "84" Then
                    sname = "Merchant Cash Advances, discounted proceeds.  FASB 91 daily interest effective interest rate and method."
                End If
            Case Is = "82"
                sname = "Indexed rates:  Interest only loans, notes, bonds tied to variable rate indexes.  Amortize fee income, expense, discounts, premiums using FASB 91 effective interest method.  Up to 4 separate fees per rcord."
            Case Is = "81"
                ' Appends to the empty starting value, so the result is the calculator sentence
                ' alone.
                sname = sname & "FASB 91 effective interest method rate calculator and amortization schedule."
            Case Is = "83"
                sname = "FASB 91 daily interest effective interest rate and method calculator."
            ' These four numbers share one title with no flag checks.
            Case Is = "1", "9", "109", "209"
                sname = "Loans, mortgage and other P&I amortizing loans with origination fee income, expense"

            Case Is = "17"
                sname = "Deferred Income amortization with Long Term calculation and monthly transfers to Short Term"
            Case Is = "18"
                sname = "Recognition: Monthly straight line amortization, percentage, units consumed and other user defined methods."
            Case Is = "118"
                sname = "Recognition: Monthly straight line amortization, percentage, units consumed and other user defined methods.  Import multiple worksheets."

            Case Is = "3"
                sname = "FASB 91 for dealer fee loans, indirect lending charges over term or average life. "
            Case Is = "11", "111", "211"
                sname = "Original balances:  FASB 91 for dealer fee loans, indirect lending charges over term or average life."
                ' Number 211 always gets the fee suffix, while 11 and 111 get it only with
                ' bmVALREREL10ImportMultipleFees.
                If UCase(sNumber) = "211" Or bmVALREREL10ImportMultipleFees = True Then
                    sname = sname & "  Up to 4 separate fees per loan."
                End If
            Case Is = "10", "110", "210"
                ' Precedence for 10, 110 and 210: either retro flag wins outright, then the
                ' current-balances text if bmVALREREL310IsActive, else the original-balances text.
                If bmVALREREL501Retro = True Or bmVALREREL502Retro = True Then
                    sname = "Prospective and Retrospective deferral recognition software."
                Else
                    If bmVALREREL310IsActive Then
                        sname = "Loans:  Current balances.  FASB 91 for amortizing, interest only and balloon loans.  Up to 4 separate fees per loan."
                        ' The Excel suffix is reachable only on the current-balances branch.
                        If bmVALREREL310ImportFeesFromExcel = True Then
                            sname = sname & "  Import fees from Excel."
                        End If
                    Else
                        sname = "Loans:  Original balances.  FASB 91 for amortizing, interest only and balloon loans."
                        ' The financed-purchase text replaces the original-balances text before
                        ' the suffix check. Example: "210" with this flag gives the
                        ' financed-purchase sentence followed by "  Up to 4 separate fees per
                        ' loan."
                        If bmFASBLoanFeesAreInsteadPrincipal Then
                            sname = "Deferred income recognition based on amortized principal of a financed purchase."
                        End If

                        If UCase(sNumber) = "210" Or bmVALREREL10ImportMultipleFees = True Then
                            sname = sname & "  Up to 4 separate fees per loan."
                        End If
                    End If
                End If

            Case Is = "141"
                sname = "Purchased Loan Packages, Pools: FASB, GAAP income and expense amortization using CPR, SMM."
            Case Is = "310"
                sname = "Loans:  Current balances.  FASB 91 for amortizing, interest only and balloon loans.  Up to 4 separate fees per loan."
            Case Is = "311"
                sname = "Loans:  Current balances.  FASB 91 for amortizing, interest only and balloon loans.  Up to 4 separate fees per loan.  Import fees from Excel."
            Case Is = "2"
                sname = "Loans: Amortizing, interest only, balloon.  Effective interest rate fee amortization schedules."
            Case Is = "51"
                sname = "Bonds, Fixed Rate.  Straight line amortization, accretion.  NET: Coupon Interest +Discount or -Premium."
            Case Is = "52"
                sname = "Bonds, Fixed Rate.  Effective interest method amortization, accretion.  NET: Coupon Interest +Discount or -Premium."
            ' Numbers 480 and 481 arrive here as 71 and 471 with straight-line forced on.
            Case Is = "54", "71", "471"

                sname = "Bond premium and discount effective interest method calculator."
                If bmVALREREL574 Then
                    sname = "Amortization schedules for " & sDebt & " issuers.  GAAP effective interest method amortization for costs, premiums and discounts."
                End If
                ' This is checked after the bmVALREREL574 text, so 471 (and 481) keeps the coupon
                ' suffix either way.
                If sNumber = "471" Then
                    sname = sname & "  With coupon interest."
                End If
                ' Replace is case-sensitive and rewrites every lowercase "effective interest",
                ' including the bmVALREREL574 text. Example: "481" becomes "Bond premium and
                ' discount straight line method calculator.  With coupon interest."
                If bmVALREREL7_2Straight = True Then
                    sname = sname.Replace("effective interest", "straight line")
                End If
            Case Is = "171"
                sname = "Bond issue costs effective interest method calculator."
            Case Is = "271"
                sname = "Bond acquisition costs effective interest method calculator."
            Case Is = "48", "76"
                sname = "Bond premium and discount straight line calculator."

            Case Is = "176"
                sname = "Bond issue costs straight line calculator."
            Case Is = "276"
                sname = "Bond acquisition costs straight line calculator."
            ' This group covers the straight-line bond import titles. The suffix checks below run
            ' in order, and the last override discards them all.
            Case Is = "47", "49", "77", "78", "79", "179"
                sname = "Bonds, straight line amortization, accretion.  Import a file."
                ' The extra terms repeat numbers already listed, so the suffix goes to exactly 77,
                ' 78, 79 and 179, and bmUseCostBasis does not change the outcome here.
                If UCase(sNumber) = "77" Or UCase(sNumber) = "78" Or UCase(sNumber) = "79" Or UCase(sNumber) = "179" Or (bmUseCostBasis = True AndAlso UCase(sNumber) = "78") Or (UCase(sNumber) = "79") Or (UCase(sNumber) = "179") Then
                    sname = sname & "  Supports Par reductions and Rate changes."
                End If
                ' And binds tighter than Or, so this reads as (no VALREREL53 and 49) or (no VALREREL53 and
                ' 78).
                If bmVALREREL53IsActive = False And UCase(sNumber) = "49" Or bmVALREREL53IsActive = False And UCase(sNumber) = "78" Then
                    sname = sname & "  General Ledger reporting and posting module."
                End If
                ' This override drops both suffixes added above.
                If bmVALREREL53ColumnsAthruGonlyIsActive Then
                    sname = "Bonds, Fixed Rate.  Straight line amortization, accretion import."
                End If
            Case Is = "70"
                sname = "Bond premium and discount effective interest method vs. straight line method calculator."
            Case Is = "170"
                sname = "Bond issue costs effective interest method vs. straight line method calculator."
            Case Is = "270"
                sname = "Bond acquisition costs effective interest method vs. straight line method calculator."
            ' Steps run in this order: base text, par and rate suffix, ledger suffix, 572 or
            ' issue-cost replacement, general ledger suffix, A-G replacement, straight-line
            ' rewrite, then three final replacements.
            Case Is = "44", "45", "73", "74", "72", "172", "472", "572", "473"
                sname = "Bonds, effective interest method amortization, accretion.  Import a file."
                ' bmUseCostBasis lets 44, 45, 73, 572 and 473 into this block. Inside, they can
                ' still gain only the monthly ledger suffix, and only with
                ' bmVALREREL72BusinessVersion. Example: "45" with both flags gives the import text
                ' plus "  Monthly general ledger reporting."
                If UCase(sNumber) = "74" Or UCase(sNumber) = "73" Or UCase(sNumber) = "72" Or UCase(sNumber) = "172" Or UCase(sNumber) = "472" Or bmUseCostBasis Then
                    If UCase(sNumber) = "72" Or UCase(sNumber) = "74" Or UCase(sNumber) = "172" Or UCase(sNumber) = "472" Then
                        sname = sname & "  Supports Par reductions and Rate changes."
                    End If
                    If UCase(sNumber) = "472" Or bmVALREREL72BusinessVersion = True Then
                        sname = sname & "  Monthly general ledger reporting."
                    End If
                End If
                ' This replaces the base text and any suffixes added so far, so the issuer title
                ' never keeps the par or monthly suffixes.
                If UCase(sNumber) = "572" Or bmVALREREL72DoingIssueCosts = True Then
                    sname = "Bond issuers, effective interest method premium, discount, debt issuance cost amortization.  Import a file."
                End If
                ' This runs after the issuer replacement. Example: "74" with
                ' bmVALREREL72DoingIssueCosts and VALREREL53 inactive gives the issuer title plus
                ' the general ledger suffix.
                If bmVALREREL53IsActive = False And UCase(sNumber) = "44" Or bmVALREREL53IsActive = False And UCase(sNumber) = "74" Then
                    sname = sname & "  General Ledger reporting and posting module."
                End If
                ' This discards every earlier piece, including the issuer text and suffixes.
                If bmVALREREL53ColumnsAthruGonlyIsActive Then
                    sname = "Bonds, Fixed Rate, effective interest method amortization, accretion import."
                End If
                ' The rewrite covers only the text built so far, so the three replacements below
                ' keep their wording. Example: "484" becomes 572 and reads "Bond issuers, straight
                ' line method premium, discount, debt issuance cost amortization.  Import a file."
                If bmVALREREL7_2Straight = True Then
                    sname = sname.Replace("effective interest", "straight line")
                End If
                ' The last three overrides each discard all earlier text. Because the last match
                ' wins, bmVALREREL574 outranks compound interest, which outranks 473 or omnibus.
                If UCase(sNumber) = "473" Or bmVALREREL72IsOmnibus = True Then
                    sname = "MBS and other Bonds, effective interest method amortization, accretion.  Import a file."
                End If
                If bmBondsAreCompoundInterest Then
                    sname = "Compound Interest Calculations for issued bonds. Import a file."
                End If
                If bmVALREREL574 Then
                    sname = sDebt & " issuers.  GAAP effective interest method amortization for costs, premiums and discounts.  Import a file."
                End If
            ' Numbers 35 and 36 have fixed titles with no flag checks.
            Case Is = "35"
                sname = "Bonds, Fixed Rate.  Effective interest method amortization, accretion import."
            Case Is = "36"
                sname = "Bonds, Fixed Rate.  Straight line amortization, accretion import."
            Case Is = "58"
                sname = "Loans, fixed rate, adjustable, amortizing, interest only and balloon loan fees using effective interest rate method.  Import worksheet loan record with rate changes and paydowns."
            Case Is = "4"
                sname = "Bonds, Fixed Rate.  Straight line amortization, accretion calculator."
            ' Number 43 always gets the plain import title.
            Case Is = "12", "43"
                sname = "Bonds, Fixed Rate.  Straight line method amortization, accretion import."
                ' The general ledger suffix applies only to 12, and only when VALREREL53 is inactive.
                If UCase(sNumber) = "12" And bmVALREREL53IsActive = False Then
                    sname = sname & "  With General Ledger and Reporting module."
                End If
            Case Is = "5"
                sname = "Bonds, Fixed Rate.  Effective interest method amortization, accretion calculator."
            Case Is = "13", "53"
                sname = "Bonds, Fixed Rate.  Effective interest method amortization, accretion import."
                ' The general ledger suffix applies only to 13, and only when VALREREL53 is inactive.
                If UCase(sNumber) = "13" And bmVALREREL53IsActive = False Then
                    sname = sname & "  With General Ledger and Reporting module."
                End If
            Case Is = "59"
                sname = "Omnibus, MBS/Loan/Bond premium and discount packages: Effective interest method amortization, accretion.  Import worksheet record with par paydowns, rate and other changes."

            Case Is = "55"
                sname = "Bonds, Fixed Rate.  Effective interest method vs. straight line comparison."
            Case Is = "56"
                sname = "Bonds, issuance cost: Effective interest method amortization, accretion."
            Case Is = "42"
                sname = "Bonds, issuance or acquisition cost: Straight line method amortization, accretion for Convertible and Fixed Rate bonds."
            Case Is = "41"
                sname = "Bonds, issuance or acquisition cost: Effective interest method amortization, accretion for Convertible and Fixed Rate bonds."
            Case Is = "57"
                sname = "Bonds, issuance cost: Straight line method amortization, accretion."
            Case Is = "40", "140"
                ' Number 140, or 40 with bmOmnibusPaydownsAreBalances, describes par balances.
                ' Otherwise the text describes par paydowns.
                If sNumber = "140" Or bmOmnibusPaydownsAreBalances = True Then
                    sname = "Omnibus - MBS/Loan/Bond premium and discount packages: Effective interest method amortization, accretion.  Import worksheet file with par balances, rate and other changes."
                Else
                    sname = "Omnibus - MBS/Loan/Bond premium and discount packages: Effective interest method amortization, accretion.  Import worksheet file with par paydowns, rate and other changes."
                End If
            ' The sum-of-the-years-digits titles differ only by the reporting wording (14) and by
            ' multiple-worksheet import (114).
            Case Is = "6"
                sname = "Accounting, sum of the years digits accelerated amortization, Rule of 78's for any term in months."
            Case Is = "14"
                sname = "Accounting, sum of the years digits accelerated amortization and reporting, Rule of 78's for any term in months."
            Case Is = "114"
                sname = "Accounting, sum of the years digits accelerated amortization and reporting, Rule of 78's for any term in months.  Import multiple worksheets."

            ' Number 7 is the calculator wording. Numbers 15 and 115 below add reporting and the
            ' 30-day month rule.
            Case Is = "7"
                sname = "Accounting, straight line amortization, 30 day financial months."
            Case Is = "15", "115"
                sname = "Monthly straight line amortization and reporting.  All months are 30 days.  For a record, first and last month are 30 days."
                ' An exact, case-sensitive match on this journal upload setting replaces the whole
                ' title with a custom depreciation title.
                If smSSJournalCustomUploadCreate = "NORRATRA" Then
                    sname = "Monthly straight line depreciation for Asset Accounting Office, Example Agency, Anytown"
                End If
            Case Is = "8"
                sname = "Accounting, straight line date to date amortization, partial first and last months."
            Case Is = "16", "116", "216"
                ' Number 216, or 16 or 116 with bmVALREREL16isMethod7, gets the 30-day and
                ' half-month text. Otherwise the text describes actual days.
                If sNumber = "216" Or bmVALREREL16isMethod7 = True Then
                    sname = "Monthly straight line date to date amortization and reporting.  All months are 30 days.  For a record, first and last month can be actual days including half month convention."
                Else
                    sname = "Monthly straight line date to date amortization and reporting.  Actual days in each month.  For a record, first and last month can be actual days."
                End If

            ' Numbers 20 and 120 share one title covering periods other than calendar months.
            Case Is = "20", "120"
                sname = "Non-monthly straight line amortization and reporting for 1 day, days, week, bi-weekly, 4-4-5, quarter and other date to date periods."
            ' Numbers 30 and 31 differ in output: managerial recaps for 30, and a journal voucher
            ' and posting file for 31.
            Case Is = "30"
                sname = "Allocate for administrative and managerial purposes, output detailed and recapped results"
            Case Is = "31"
                sname = "Allocate to general ledger account numbers, output Journal Voucher and posting file"
            ' Numbers 60 and 61 mirror 7 and 15 but describe depreciation instead of amortization.
            Case Is = "60"
                sname = "Accounting, straight line depreciation, 30 day financial months."
            Case Is = "61"
                sname = "Accounting, straight line depreciation and reporting, 30 day financial months."
        End Select
        ' The function result is set once, from whatever sname holds after the single matching
        ' case has run.
        modfunUSCname = sname
    End Function


End Module
