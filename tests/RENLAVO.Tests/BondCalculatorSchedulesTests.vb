' The one-bond calculators' schedules: the bond calculator with a constant
' rate (code 41, FormVALREREL41) filling its list; the omnibus help for changes to Par (the "D"
' topics); the accrued interest adjustment an "A" CHANGES row gives the debt calculator
' (FormVALREREL71IssueCostsCalculatorVALREREL574).
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports RENLAVO

Public Class BondCalculatorSchedulesTests

    Private Shared ReadOnly Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.IgnoreCase

    Private Shared Function CallPrivate(o As Object, sName As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(sName, Flags).Invoke(o, args)
    End Function

    Private Shared Sub SetField(o As Object, sName As String, v As Object)
        o.GetType().GetField(sName, Flags).SetValue(o, v)
    End Sub

    ' Par 100,000 bought at 98,000 on 01/01/2030, maturing 12/31/2031, 5% coupon, 365-day year.
    Private Shared Sub DiscountBondRecord()
        moddata.imMaxFields = 75
        ReDim moddata.samRecord(moddata.imMaxFields)
        For i As Integer = 0 To moddata.imMaxFields
            moddata.samRecord(i) = ""
        Next
        moddata.samRecord(0) = " "
        If moddata.saFName Is Nothing OrElse UBound(moddata.saFName) < moddata.imMaxFields Then
            ReDim moddata.saFName(moddata.imMaxFields)
        End If
        moddata.samRecord(1) = "5.00000"
        moddata.samRecord(2) = "100,000.00"
        moddata.samRecord(3) = "01/01/2030"
        moddata.samRecord(22) = "12/31/2031"
        moddata.samRecord(29) = "98,000.00"
        moddata.samRecord(21) = "365"
        moddata.samRecord(20) = "12"
        moddata.samRecord(4) = "2,000.00"
        moddata.samRecord(5) = "0.00"
        moddata.samRecord(8) = "2,000.00"
        moddata.samRecord(44) = "100"
    End Sub

    Private Shared Sub SetBondFields(f As Form, dEIR As Double)
        SetField(f, "dprincipal", 100000.0)
        SetField(f, "dadjustedprincipal", 98000.0)
        SetField(f, "ddeferral", 2000.0)
        SetField(f, "dnoterate", 5.0)
        SetField(f, "dEIR", dEIR)
    End Sub

    Private Shared Function RowOf(lv As ListView, sLabel As String) As ListViewItem
        For Each lvi As ListViewItem In lv.Items
            If lvi.Text = sLabel Then Return lvi
        Next
        Return Nothing
    End Function

    ' Code 41: D = E - F at the constant rate (5.5%), C stays par at the coupon (5%), and the
    ' discount is fully accreted by maturity, where H reaches par.
    <Fact>
    Public Sub BondCalculatorAccretesTheDiscountAgainstTheConstantRate()
        DiscountBondRecord()
        Using f As New FormVALREREL41
            CallPrivate(f, "psubMyMainMenu")
            SetBondFields(f, 0)
            SetField(f, "dConstantRate", 5.5)
            SetField(f, "dincome", 2000.0)
            CallPrivate(f, "psubFillListView")
            Dim lv As ListView = f.ListView1
            Dim jan As ListViewItem = RowOf(lv, "Jan'2030")
            Assert.NotNull(jan)
            Assert.Equal("424.66", jan.SubItems(2).Text)
            Assert.Equal("467.12", jan.SubItems(5).Text)
            Assert.Equal(CDec(jan.SubItems(4).Text) - CDec(jan.SubItems(5).Text), CDec(jan.SubItems(3).Text))
            Dim last As ListViewItem = RowOf(lv, "Dec'2031")
            Assert.Equal("0.00", last.SubItems(6).Text)
            Assert.Equal("100,000.00", last.SubItems(7).Text)
            Assert.Equal("2,000.00", RowOf(lv, "Totals").SubItems(3).Text)
        End Using
    End Sub

    ' Code 41: the Issue Cost box may be left blank; the bond is then priced at par (100.00000).
    <Fact>
    Public Sub BondCalculatorTakesABlankIssueCost()
        DiscountBondRecord()
        Using f As New FormVALREREL41
            Dim saBoxes(,) As String = {{"TboxPrincipal", "100,000.00"}, {"TboxRate", "5"}, {"TboxTerm", "01/01/2030"}, {"TboxIncome", "12/31/2031"}, {"TboxPayment", ""}, {"TBoxDesired", ""}, {"TBoxCallDate", ""}, {"TBoxConvertibleDate", ""}, {"TBoxConvertibleRate", ""}}
            For i As Integer = 0 To UBound(saBoxes, 1)
                f.Controls.Find(saBoxes(i, 0), True)(0).Text = saBoxes(i, 1)
            Next
            Assert.Equal("", CStr(CallPrivate(f, "pfuntesttextboxes")))
            Assert.Equal("100.00000", moddata.samRecord(28))
        End Using
    End Sub

    ' For omnibus records the Par increase and reduction topics (A13, A14) give the D60 help.
    <Fact>
    Public Sub OmnibusParChangesShowTheDTopic()
        Dim bWas As Boolean = ModFASB.bmVALREREL72IsOmnibus
        Try
            ModFASB.bmVALREREL72IsOmnibus = True
            Dim sHelp As String = ModDocVALREREL.pfunModdocVALREREL("A14")
            Assert.Contains("Changes to Par for grouped (omnibus) records", sHelp)
            Assert.Contains("not found", ModDocVALREREL.PfunModVALRERELDocD("D99"))
        Finally
            ModFASB.bmVALREREL72IsOmnibus = bWas
        End Try
    End Sub

    ' An "A" row stored with its month's paydown is found for any date in that month; another
    ' month has none.
    <Fact>
    Public Sub AccruedInterestAdjustmentIsFoundInItsPaydownMonth()
        DiscountBondRecord()
        moddata.samRecord(70) = "L100"
        ModFASB.alFASBUSCPar2PaydownNumbers = New ArrayList
        ModFASB.alFASBUSCPar2PaydownAmounts = New ArrayList
        ModFASB.alFASBUSCPar2RateChangeNumbers = New ArrayList
        ModFASB.alFASBUSCPar2RateChangeRates = New ArrayList
        Dim c As String = moddata.cmChar
        Assert.Equal("", ModVALRERELPar2.pfunSetPandRValues("P" & c & "Paydown" & c & "5000" & c & "03/15/2031", "2", ""))
        Assert.Equal("", ModVALRERELPar2.pfunSetPandRValues("A" & c & "Interest" & c & "120.50" & c & "03/15/2031", "3", ""))
        Dim f As Object = FormatterServices.GetUninitializedObject(GetType(FormVALREREL71IssueCostsCalculatorVALREREL574))
        Dim sFound As String = CStr(CallPrivate(f, "modVALRERELPa472GetAccrualAdjustment", "03/31/2031"))
        Assert.Equal("120.50", Split(sFound, moddata.smdot)(2))
        Assert.Equal("", CStr(CallPrivate(f, "modVALRERELPa472GetAccrualAdjustment", "04/30/2031")))
        ModFASB.alFASBUSCPar2PaydownNumbers = New ArrayList
        ModFASB.alFASBUSCPar2PaydownAmounts = New ArrayList
    End Sub

End Class
