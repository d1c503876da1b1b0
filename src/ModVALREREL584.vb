Module ModVALREREL584
    ' Merchant cash advances (584): state kept between the import, the stream and the reports.
    ' True while a deal's recognition is frozen at its freeze date (field 66).
    Friend bmusc584FreezeDate As Boolean = False
    ' Total of the negative current face values the import set to zero.
    Friend dmMerchantNegativeCurrentFaceValueAmount As Double = 0
    ' Deals imported with a percent owned of zero.
    Friend iDealsWithPercentOwnedZero As Integer = 0
    ' Deferral of the IDs of the prior month's history that are missing from this month's file.
    Friend dmMissingIdTotalDeferral As Double = 0
    ' Face values of the conversion file: 0 the total, 1 to 3 each fee.
    Friend dmusc584ConversionFaceValues(3) As Double

    ''' <summary>
    ''' Name of the deferral selected by imVALREREL584FeeToImport (1 the first): the heading its
    ''' fee columns had in the imported file, "Fee n" when they had none; "" when none is selected.
    ''' </summary>
    Friend Function modfunVALREREL584GetFeeDescription() As String
        If imVALREREL584FeeToImport < 1 Then Return ""
        Dim sDescription As String = ""
        If smVALREREL10ColumnHeadersPTX IsNot Nothing AndAlso imVALREREL584FeeToImport <= UBound(smVALREREL10ColumnHeadersPTX) Then
            sDescription = Trim(smVALREREL10ColumnHeadersPTX(imVALREREL584FeeToImport))
        End If
        If sDescription = "" Then sDescription = "Fee " & CStr(imVALREREL584FeeToImport)
        Return sDescription
    End Function
End Module
