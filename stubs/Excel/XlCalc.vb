' Stand-in for Microsoft Excel's automation library (Microsoft.Office.Interop.Excel), which these machines
' lack and no registry serves. This file: what the stand-in works out itself, since ClosedXML does not:
' Excel's reading of typed input (numbers, percents, currency, dates) and the worksheet functions RATE,
' NPV, IRR and EFFECT, which ClosedXML 0.105.1 answers with #NAME?.
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel

Namespace Global.Microsoft.Office.Interop.Excel

    Friend NotInheritable Class XlCalc

        Private Sub New()
        End Sub

        '================ typed input ================

        ''' <summary>
        ''' A number as Excel reads it from typed text in the current culture: digits with optional
        ''' grouping, decimals and exponent, a sign or parentheses, a currency symbol or a trailing %.
        ''' sFormat is the number format Excel then gives a General cell, or Nothing.
        ''' </summary>
        Friend Shared Function TypedNumber(ByVal s As String, ByRef d As Double, ByRef sFormat As String) As Boolean
            sFormat = Nothing
            Dim nfi As NumberFormatInfo = CultureInfo.CurrentCulture.NumberFormat
            Dim t As String = s.Trim()
            Dim bNeg As Boolean = False, bParen As Boolean = False, bCurrency As Boolean = False, bPercent As Boolean = False
            If t.Length > 2 AndAlso t.StartsWith("(") AndAlso t.EndsWith(")") Then
                bParen = True
                t = t.Substring(1, t.Length - 2).Trim()
            End If
            If t.StartsWith("-") OrElse t.StartsWith("+") Then
                bNeg = t.StartsWith("-")
                t = t.Substring(1).TrimStart()
            End If
            If nfi.CurrencySymbol <> "" AndAlso t.StartsWith(nfi.CurrencySymbol) Then
                bCurrency = True
                t = t.Substring(nfi.CurrencySymbol.Length).TrimStart()
            End If
            If t.EndsWith("%") Then
                bPercent = True
                t = t.Substring(0, t.Length - 1).TrimEnd()
            End If
            If (bParen AndAlso bNeg) OrElse (bCurrency AndAlso bPercent) Then Return False
            Dim g As String = Regex.Escape(nfi.NumberGroupSeparator)
            Dim p As String = Regex.Escape(nfi.NumberDecimalSeparator)
            Dim m As Match = Regex.Match(t, "^(?<int>\d{1,3}(?:" & g & "\d{3})+|\d*)(?:" & p & "(?<frac>\d*))?(?:[eE](?<exp>[+-]?\d+))?$")
            If Not m.Success Then Return False
            If m.Groups("int").Value = "" AndAlso m.Groups("frac").Value = "" Then Return False
            Dim bGrouped As Boolean = m.Groups("int").Value.Contains(nfi.NumberGroupSeparator)
            If Not Double.TryParse(t.Replace(nfi.NumberGroupSeparator, ""), NumberStyles.Float, nfi, d) Then Return False
            If bNeg OrElse bParen Then d = -d
            Dim sDecimals As String = If(m.Groups("frac").Value.Length > 0, ".00", "")
            If m.Groups("exp").Success Then
                sFormat = "0.00E+00"
            ElseIf bPercent Then
                d = d / 100
                sFormat = "0" & sDecimals & "%"
            ElseIf bCurrency Then
                Dim sSym As String = """" & nfi.CurrencySymbol & """"
                sFormat = sSym & "#,##0" & sDecimals & "_);(" & sSym & "#,##0" & sDecimals & ")"
            ElseIf bGrouped AndAlso bParen Then
                sFormat = "#,##0" & sDecimals & "_);(#,##0" & sDecimals & ")"
            ElseIf bGrouped Then
                sFormat = "#,##0" & sDecimals
            End If
            Return True
        End Function

        ''' <summary>
        ''' A date as Excel reads it from typed text: month/day/year (in the culture's order), year-month-day,
        ''' month/year, day-month name-year or month name-year. sFormat is the format Excel gives it.
        ''' </summary>
        Friend Shared Function TypedDate(ByVal s As String, ByRef dt As Date, ByRef sFormat As String) As Boolean
            Dim t As String = s.Trim()
            Dim ci As CultureInfo = CultureInfo.CurrentCulture
            sFormat = Nothing
            If Regex.IsMatch(t, "^\d{1,2}[/-]\d{1,2}[/-]\d{2,4}$") OrElse Regex.IsMatch(t, "^\d{4}-\d{1,2}-\d{1,2}$") Then
                sFormat = "m/d/yyyy"
                If Not Date.TryParse(t.Replace("-", ci.DateTimeFormat.DateSeparator).Replace("/", ci.DateTimeFormat.DateSeparator), ci, DateTimeStyles.None, dt) Then Return False
            ElseIf Regex.IsMatch(t, "^\d{1,2}[/-]\d{4}$") Then
                sFormat = "mmm-yy"
                If Not Date.TryParseExact(t.Replace("-", "/"), "M/yyyy", ci, DateTimeStyles.None, dt) Then Return False
            ElseIf Regex.IsMatch(t, "^\d{1,2}[- ][A-Za-z]{3,9}[- ]\d{2,4}$") Then
                sFormat = "d-mmm-yy"
                If Not Date.TryParseExact(t.Replace(" ", "-"), {"d-MMM-yy", "d-MMM-yyyy", "d-MMMM-yy", "d-MMMM-yyyy"}, ci, DateTimeStyles.None, dt) Then Return False
            ElseIf Regex.IsMatch(t, "^[A-Za-z]{3,9}[- ]\d{2,4}$") Then
                sFormat = "mmm-yy"
                If Not Date.TryParseExact(t.Replace(" ", "-"), {"MMM-yy", "MMM-yyyy", "MMMM-yy", "MMMM-yyyy"}, ci, DateTimeStyles.None, dt) Then Return False
            Else
                Return False
            End If
            Return dt.Year >= 1900
        End Function

        '================ errors ================

        ''' <summary>The Int32 code Excel's Value gives for an error value (as CVErr through COM).</summary>
        Friend Shared Function ErrorCode(ByVal e As XLError) As Integer
            Dim iCode As Integer
            Select Case e
                Case XLError.NullValue : iCode = 2000
                Case XLError.DivisionByZero : iCode = 2007
                Case XLError.IncompatibleValue : iCode = 2015
                Case XLError.CellReference : iCode = 2023
                Case XLError.NameNotRecognized : iCode = 2029
                Case XLError.NumberInvalid : iCode = 2036
                Case Else : iCode = 2042
            End Select
            Return -2146828288 + iCode ' &H800A0000 + code
        End Function

        '================ formulas ================

        Friend Class OwnCall
            Friend Name As String
            Friend Start As Integer
            Friend Finish As Integer
            Friend Arguments As New List(Of String)
        End Class

        Private Shared ReadOnly rxOwn As New Regex("(?<![A-Z0-9_.])(RATE|NPV|IRR|EFFECT)\s*\(")
        Private Shared ReadOnly rxIsReference As New Regex("^\s*\$?[A-Z]{1,3}\$?[0-9]{1,7}(:\$?[A-Z]{1,3}\$?[0-9]{1,7})?\s*$")

        ''' <summary>The formula with the inside of its string literals blanked, so only its own text is searched.</summary>
        Friend Shared Function BlankStrings(ByVal sFormula As String) As String
            Dim ch() As Char = sFormula.ToCharArray()
            Dim bInString As Boolean = False
            For i As Integer = 0 To ch.Length - 1
                If ch(i) = """"c Then
                    bInString = Not bInString
                ElseIf bInString Then
                    ch(i) = " "c
                End If
            Next
            Return New String(ch)
        End Function

        ''' <summary>
        ''' The last call of RATE, NPV or IRR in an (upper-case) formula, with its arguments. Being the
        ''' last, its arguments hold no further such call. Nothing when there is none.
        ''' </summary>
        Friend Shared Function FindLastOwnCall(ByVal sFormula As String) As OwnCall
            Dim sPlain As String = BlankStrings(sFormula)
            Dim ms As MatchCollection = rxOwn.Matches(sPlain)
            If ms.Count = 0 Then Return Nothing
            Dim m As Match = ms(ms.Count - 1)
            Dim oCall As New OwnCall With {.Name = m.Groups(1).Value, .Start = m.Index}
            Dim iDepth As Integer = 0
            Dim iArgStart As Integer = m.Index + m.Length
            For i As Integer = iArgStart To sPlain.Length - 1
                Select Case sPlain(i)
                    Case "("c
                        iDepth += 1
                    Case ")"c
                        If iDepth = 0 Then
                            oCall.Arguments.Add(sFormula.Substring(iArgStart, i - iArgStart))
                            oCall.Finish = i
                            Return oCall
                        End If
                        iDepth -= 1
                    Case ","c
                        If iDepth = 0 Then
                            oCall.Arguments.Add(sFormula.Substring(iArgStart, i - iArgStart))
                            iArgStart = i + 1
                        End If
                End Select
            Next
            Return Nothing ' no closing parenthesis: left to the engine, which reports the error
        End Function

        Friend Shared Function IsReference(ByVal sArg As String) As Boolean
            Return rxIsReference.IsMatch(sArg)
        End Function

        ''' <summary>A value written back into a formula in place of the call that gave it.</summary>
        Friend Shared Function Literal(ByVal v As XLCellValue) As String
            Select Case v.Type
                Case XLDataType.Number, XLDataType.DateTime, XLDataType.TimeSpan
                    Return "(" & v.GetUnifiedNumber().ToString("R", CultureInfo.InvariantCulture) & ")"
                Case XLDataType.Boolean
                    Return If(v.GetBoolean(), "TRUE", "FALSE")
                Case XLDataType.Text
                    Return """" & v.GetText().Replace("""", """""") & """"
                Case XLDataType.Blank
                    Return "0"
                Case Else
                    Return v.ToString(CultureInfo.InvariantCulture)
            End Select
        End Function

        '================ the functions ================

        ''' <summary>NPV: the values discounted at rate, the first one period from now.</summary>
        Friend Shared Function Npv(ByVal dRate As Double, ByVal values As List(Of Double)) As XLCellValue
            If dRate = -1 Then Return XLError.DivisionByZero
            Dim dSum As Double = 0
            For i As Integer = 0 To values.Count - 1
                dSum += values(i) / Math.Pow(1 + dRate, i + 1)
            Next
            Return dSum
        End Function

        ' Newton's method stops when two results differ by less than this (Excel: 0.00001 percent).
        Private Const Tolerance As Double = 0.0000001
        Private Const MaxSteps As Integer = 1000

        ''' <summary>
        ''' IRR: the rate at which the values (the first now, then one a period) have a net present value
        ''' of 0, by Newton's method from the guess; #NUM! without both a positive and a negative value or
        ''' when it does not converge.
        ''' </summary>
        Friend Shared Function Irr(ByVal values As List(Of Double), ByVal dGuess As Double) As XLCellValue
            If Not (values.Any(Function(v) v > 0) AndAlso values.Any(Function(v) v < 0)) Then Return XLError.NumberInvalid
            Dim r As Double = dGuess
            For iStep As Integer = 1 To MaxSteps
                If r <= -1 Then Return XLError.NumberInvalid
                Dim f As Double = 0, df As Double = 0
                For i As Integer = 0 To values.Count - 1
                    f += values(i) / Math.Pow(1 + r, i)
                    df -= i * values(i) / Math.Pow(1 + r, i + 1)
                Next
                If df = 0 OrElse Double.IsNaN(f) OrElse Double.IsInfinity(f) Then Return XLError.NumberInvalid
                Dim rNext As Double = r - f / df
                If Math.Abs(rNext - r) < Tolerance Then Return rNext
                r = rNext
            Next
            Return XLError.NumberInvalid
        End Function

        ''' <summary>
        ''' RATE: the rate per period at which nper payments pmt (at the end of each period, or the start
        ''' when type is not 0) pay off present value pv down to future value fv, by Newton's method from
        ''' the guess; #NUM! when it does not converge.
        ''' </summary>
        Friend Shared Function Rate(ByVal nper As Double, ByVal pmt As Double, ByVal pv As Double, ByVal fv As Double,
                                    ByVal type As Double, ByVal dGuess As Double) As XLCellValue
            If nper <= 0 Then Return XLError.NumberInvalid
            Dim t As Double = If(type <> 0, 1, 0)
            Dim r As Double = dGuess
            For iStep As Integer = 1 To MaxSteps
                If r <= -1 Then Return XLError.NumberInvalid
                Dim f As Double, df As Double
                If Math.Abs(r) < 0.0000000001 Then
                    ' The limit as the rate goes to 0.
                    f = pv + pmt * nper + fv
                    df = pv * nper + pmt * (nper * (nper - 1) / 2 + t * nper)
                Else
                    Dim q As Double = Math.Pow(1 + r, nper)
                    Dim dq As Double = nper * Math.Pow(1 + r, nper - 1)
                    f = pv * q + pmt * (1 + r * t) * (q - 1) / r + fv
                    df = pv * dq + pmt * (t * (q - 1) / r + (1 + r * t) * (dq * r - (q - 1)) / (r * r))
                End If
                If df = 0 OrElse Double.IsNaN(f) OrElse Double.IsInfinity(f) Then Return XLError.NumberInvalid
                Dim rNext As Double = r - f / df
                If Math.Abs(rNext - r) < Tolerance Then Return rNext
                r = rNext
            Next
            Return XLError.NumberInvalid
        End Function

    End Class

End Namespace
