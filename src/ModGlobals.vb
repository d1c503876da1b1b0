Module ModGlobals
    ' Globals that screens and modules of several parts share and that no file of the first commit
    ' declares. Each has the type its uses show.

    ' Printing and report view (FormPrintPrefs, THRIFTYPParams.txt lines 1 to 3 and 6).
    Friend imSTPixels As Integer = 0 'extra pixels between subtotal lines
    Friend imPixels As Integer = 0 'extra pixels between lines
    Friend modFontSize As Single = 12 'printer font size, kept 3 above the size the list shows (9 to 13)
    Friend bmUseReportView As Boolean = True
    Friend imodPrinterError As Integer = 0
    Friend smReportTitle As String = ""
    Friend smFormReportViewSalPageStuff As String = ""
    Friend RDReformat As Boolean = False

    ' Journal vouchers and upload files.
    Friend bmJournalIsRecords As Boolean = False
    Friend bmJournalBoth As Boolean = False
    Friend bmReverseJournal As Boolean = False
    Friend bmWasAnUploadFileCreated As Boolean = False
    Friend smJVGLNumber As String = ""
    Friend smJVGLName As String = ""
    Friend smJournalMisc As String = ""
    Friend smJVLineDebits As String = ""

    ' Spreadsheet import and master-file IDs.
    Friend almColumnLetters As New ArrayList
    Friend bmReplaceMasterFileWithImportedRecords As Boolean = False
    Friend LmHighestIDNumber As Long = 0

    ' FASB loan and bond calculators.
    Friend alFASBPaymentChangeNumbers As New ArrayList
    Friend alFASBPaymentChangeAmounts As New ArrayList
    Friend imMaxFASBimporterrors As Integer = 99 'the import stops past this many errors, as the other imports do
    Friend dFASBloansQuarterlyInterimInterest As Double = 0
    Friend dMonthlyBalloonMonthsRemaining As Double = 0
    Friend dMonthsPassedForQuarterly As Double = 0
    Friend dNewAdjustedPandI As Double = 0
    Friend dVALREREL310CurrentBalance As Double = 0
    Friend dVALREREL310CurrentBalanceDate As String = ""
    Friend dVALREREL310CurrentRate As Double = 0
    Friend dVALREREL310CurrentRateDate As String = ""
    Friend smBookValueOrCostBasis As String = ""
    Friend bmusc584AddRetroToBalances As Boolean = False
    Friend bmusc584CashBasisRecognitionOccurred As Boolean = False

    ' Indexed and merchant loans (VALREREL 80 to 84).
    Friend alVALREREL80InvestorGraph As New ArrayList
    Friend alVALREREL80MerchantRenewalKeys As New ArrayList
    Friend alVALREREL80MerchantRenewalData As New ArrayList
    Friend alVALREREL80MerchantMaturityDateKeys As New ArrayList
    Friend alVALREREL80MerchantMaturityDateData As New ArrayList
    Friend bmAllowFormListViewToRebuildSalPage As Boolean = False
    Friend dTrackOriginalAndNewDeferralFees As Double = 0
    Friend dTrackOriginalAndNewDeferralBalance As Double = 0
    Friend smVALREREL80FaceValue As String = ""
    Friend smVALREREL80BookValue As String = ""
End Module
