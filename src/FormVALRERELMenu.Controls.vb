Partial Class FormVALRERELMenu


    ''' <summary>
    ''' Neither list is created here, so both stay Nothing until assigned.
    ''' </summary>
    Private alVALREREL502RecordDates As ArrayList
    Private alVALREREL502RecordNames As ArrayList

End Class
