Partial Class FormVALREREL40Omnibus
    ' Fields the form's code uses.
    Private aldays As ArrayList
    ''' <summary>
    ''' Both reset flags start as False until some code sets them.
    ''' </summary>
    Private bCalendarMonthWasResetToFinalMonth As Boolean
    Private bCalendarMonthWasResetToStartMonth As Boolean
    ''' <summary>
    ''' This field and the two Integer counts below start at zero until code assigns them.
    ''' </summary>
    Private dEIR As Double
    Private iCalculateForwardMonths As Integer
    Private iMonthsToCheckForNewValues As Integer
    Private sMonthPriorToStart As String
    Private sScheduleBeginDate As String
End Class
