Partial Module ModFASBUSCLoans501
    ' The retrospective schedule of one record: a row a month (or a day for 584), columns 0 to
    ' iRetroColumns. Shared by the 501, 502, 584 and 141 streams and the Excel workbooks.
    Friend dRetroArray(,) As Double
    ' Second dimension of dRetroArray; column 18 is always written, 22 when monthly income is kept.
    Friend iRetroColumns As Integer = 18
    ' Row of the schedule shown (0 = none, 9999 = all) and the last row that shows paydowns.
    Friend iRetroViewWhichSchedule As Integer = 0
    Friend iRetroViewScheduleShowMaxPaydownsRow As Integer = 9999
    ' Heading of column 13 of the imported file and the month the file was imported for.
    Friend smVALREREL502ColumnHeader13 As String = ""
    Friend smVALREREL502FileImportDate As String = ""
    Friend bRetroTotalAdditionalFees As Boolean = False
    ' IDs already imported, to find paydown/balance/rate rows without a record.
    Friend alVALREREL501IDs As New ArrayList
    ' Paydowns, balances and rate changes of the record, one a month of its term.
    Friend dRetroParPaydowns() As Double
    Friend dRetroParBalances() As Double
    Friend sRetroRateChanges() As String
    Friend iPureSamCount As Integer = 0
    Friend iRateChangeMonth As Integer = 0
    ' 1 when the schedule starts with an accrued-interest month before the first payment.
    Friend iRetroAccruedInterestMonths As Integer = 0
    Friend sRetroOriginalSamBeginDate As String = ""
End Module
