Partial Module ModFASBUSCLoans584
    Private Function pfunIsaPaymentDue(ByVal ddailydate As Date) As Integer
        Dim nispaymentdue As Integer = 1
        nispaymentdue = 1
        If UCase(ddailydate.DayOfWeek.ToString) = "SATURDAY" OrElse UCase(ddailydate.DayOfWeek.ToString) = "SUNDAY" Then
            nispaymentdue = 0
        End If
        If nispaymentdue > 0 Then
            Select Case moddata.ChangeDateToMDY(ddailydate).Substring(6, 4)
                Case "2018"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/15", "05/28", "07/04", "09/03", "11/12", "11/22", "12/25" ' New Year's Day, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2019"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/21", "05/27", "07/04", "09/02", "11/11", "11/28", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2020"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/20", "05/25", "07/03", "09/07", "11/11", "11/26", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2021"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/18", "05/31", "07/04", "09/06", "11/11", "11/25", "12/24", "12/31" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2022"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/17", "05/30", "07/04", "09/05", "11/11", "11/24", "12/26" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2023"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/02", "01/16", "05/29", "07/04", "09/04", "11/10", "11/23", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2024"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/15", "05/27", "07/04", "09/02", "11/11", "11/28", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2025"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/20", "05/26", "07/04", "09/01", "11/11", "11/27", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2026"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/19", "05/25", "07/03", "09/07", "11/11", "11/26", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2027"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/18", "05/31", "07/05", "09/06", "11/11", "11/25", "12/25", "12/31" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2028"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/17", "05/29", "07/04", "09/04", "11/10", "11/23", "12/25" ' Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2029"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/15", "05/28", "07/04", "09/03", "11/12", "11/22", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case "2030"
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/21", "05/27", "07/04", "09/02", "11/12", "11/28", "12/25" ' New Year's Day, Washington's Birthday, Memorial Day, Independence Day, Labor Day, Veterans' Day, Thanksgiving Day, Christmas Day
                            nispaymentdue = 0
                    End Select

                Case Else
                    Select Case moddata.ChangeDateToMDY(ddailydate).Substring(0, 5)
                        Case "01/01", "01/21", "05/27", "07/04", "09/02", "11/12", "11/28", "12/25"
                            nispaymentdue = 0
                    End Select

            End Select
        End If
        pfunIsaPaymentDue = nispaymentdue
    End Function
End Module
