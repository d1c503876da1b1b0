Module ModCultureNumbers
    ''' <summary>
    ''' Stays True until ModCultSetFlag runs, so every function below takes the point path until
    ''' then.
    ''' </summary>
    Friend modCultureIsOurCulture As Boolean = True 'Global ref
    Friend Sub ModCultSetFlag()
        modCultureIsOurCulture = True
        ' Only the currency decimal separator is tested; any culture whose separator is not a
        ' comma keeps the flag True.
        If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator.ToString = "," Then
            modCultureIsOurCulture = False
        End If
    End Sub
    Friend Function ModCultSamDouble(ByVal damt As Double, ByVal simage As String) As String
        'SQL Float/money can only handle decimal point, not comma culture differences
        ModCultSamDouble = Format(damt, simage)
        If modCultureIsOurCulture = False Then
            ModCultSamDouble = ModCultSamDouble.Replace(",", "?").Replace(".", ",").Replace("?", ".")
        End If
    End Function
    Friend Function ModCultReadDecimal(ByVal sDecimal As String) As Decimal
        'SQL Float/money can only handle decimal point, not comma culture differences
        ModCultReadDecimal = 0
        If modCultureIsOurCulture = False Then
            ModCultReadDecimal = CDec(sDecimal.Replace(",", "?").Replace(".", ",").Replace("?", "."))
        Else
            ' CDec parses with the current culture's separators.
            ModCultReadDecimal = CDec(sDecimal)
        End If
    End Function
    Friend Function ModCultReadDouble(ByVal sDouble As String) As Double
        'SQL Float/money can only handle decimal point, not comma culture differences
        ModCultReadDouble = 0
        If modCultureIsOurCulture = False Then
            ModCultReadDouble = CDbl(sDouble.Replace(",", "?").Replace(".", ",").Replace("?", "."))
        Else
            ' The parsed Decimal is widened to Double on return.
            ModCultReadDouble = CDec(sDouble) 'ie double
        End If
    End Function
End Module
