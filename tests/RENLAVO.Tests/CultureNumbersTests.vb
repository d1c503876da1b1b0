' Number reading and formatting by culture (ModCultureNumbers), which every screen's amounts pass through.
Public Class CultureNumbersTests
    <Fact>
    Public Sub PointCultureReadsAndFormatsAmounts()
        RENLAVO.ModCultureNumbers.ModCultSetFlag()
        Assert.True(RENLAVO.ModCultureNumbers.modCultureIsOurCulture)
        Assert.Equal(1234.5D, RENLAVO.ModCultureNumbers.ModCultReadDecimal("1234.50"))
        Assert.Equal(1234.5, RENLAVO.ModCultureNumbers.ModCultReadDouble("1234.5"))
        Assert.Equal("1,234.50", RENLAVO.ModCultureNumbers.ModCultSamDouble(1234.5, "#,##0.00"))
    End Sub
End Class
