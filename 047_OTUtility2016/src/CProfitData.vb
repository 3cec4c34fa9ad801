Option Strict Off
Option Explicit On

Imports DrasaDex

' A bar series' profit figures (015 CRTData sets one on each DP, CDSSManager reads them): price
' factor, margin and the exchange rate of the symbol's currency.
<ComClass(CProfitDataClassId, CProfitDataInterfaceId)>
Public Class CProfitData
    Implements IProfitData

    ''' <summary>
    ''' 0 until Calculate or SetMargin sets it; Margin then falls back to DefaultMargin.
    ''' </summary>
    Private mdMargin As Double
    Private mdExchangeRate As Double = 1
    ''' <summary>
    ''' 1 (no scaling) until CalculateAdjustments finds a price quoted in hundredths.
    ''' </summary>
    Private mfPriceAdjustment As Single = 1

    Public Property CurrencyIndicator() As enuGlobalCurrencyIndicator Implements IProfitData.CurrencyIndicator
    Public Property DefaultMargin() As Double Implements IProfitData.DefaultMargin
    Public Property DefaultExchangeRate() As Double = 1 Implements IProfitData.DefaultExchangeRate
    Public Property PriceFactor() As Double = 1 Implements IProfitData.PriceFactor
    Public Property LotSize() As Double = 1 Implements IProfitData.LotSize
    Public Property Leverage() As Double = 1 Implements IProfitData.Leverage
    Public Property Pip() As Double Implements IProfitData.Pip
    Public Property Spread() As Double Implements IProfitData.Spread
    Public Property SymbolType() As enuSymbolType Implements IProfitData.SymbolType

    Public ReadOnly Property PriceAdjustment() As Single Implements IProfitData.PriceAdjustment
        Get
            Return mfPriceAdjustment
        End Get
    End Property

    ' The calculated margin, else the default one.
    Public ReadOnly Property Margin() As Double Implements IProfitData.Margin
        Get
            ' A calculated margin of 0 or below is treated as none.
            Return If(mdMargin > 0, mdMargin, DefaultMargin)
        End Get
    End Property

    Public ReadOnly Property ExchangeRate() As Double Implements IProfitData.ExchangeRate
        Get
            Return If(mdExchangeRate > 0, mdExchangeRate, DefaultExchangeRate)
        End Get
    End Property

    Public ReadOnly Property ExchangeRateUSDBase() As Boolean Implements IProfitData.ExchangeRateUSDBase
        Get
            Return CurrencyIndicator = enuGlobalCurrencyIndicator.enuGlobalCurrencyBase
        End Get
    End Property

    Public Function IsValid() As Boolean Implements IProfitData.IsValid
        ' Goes through the ExchangeRate property, so a non-positive calculated rate still passes
        ' while DefaultExchangeRate is above 0.
        Return PriceFactor > 0 AndAlso ExchangeRate > 0
    End Function

    Public ReadOnly Property IsMarginValid() As Boolean Implements IProfitData.IsMarginValid
        Get
            Return Margin > 0
        End Get
    End Property

    Public Function UseMargin() As Boolean Implements IProfitData.UseMargin
        Return IsMarginValid
    End Function

    Public Sub SetCalculatedFields(ByVal dMargin As Double, ByVal dExchangeRate As Double) Implements IProfitData.SetCalculatedFields
        mdMargin = dMargin
        mdExchangeRate = dExchangeRate
    End Sub

    ' Margin and exchange rate as of the given records/prices (the rate divides when the dollar is the base currency).
    Public Sub Calculate(ByVal nMarginRecord As Integer, ByVal dMarginPrice As Double, ByVal nExchangeRateRecord As Integer, ByVal dExchangeRatePrice As Double) Implements IProfitData.Calculate
        ' The rate is set first because both SetMargin and the formula below multiply by
        ' mdExchangeRate.
        SetExchangeRate(nExchangeRateRecord, dExchangeRatePrice)
        SetMargin(nMarginRecord, mdExchangeRate)
        ' Only without a default margin: price 50, PriceFactor 1, LotSize 100, Leverage 10 and
        ' rate 0.8 give 50 × 1 × 100 / 10 × 0.8 = 400; otherwise the default margin scaled by the
        ' rate stays.
        If dMarginPrice > 0 AndAlso DefaultMargin = 0 AndAlso Leverage > 0 Then mdMargin = dMarginPrice * PriceFactor * LotSize / Leverage * mdExchangeRate
    End Sub

    Public Function SetMargin(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean Implements IProfitData.SetMargin
        ' nRecord is not used; a default of 1000 at rate 1.25 gives 1250, and a rate of 0 or below
        ' counts as 1.
        mdMargin = DefaultMargin * If(dExchangeRate > 0, dExchangeRate, 1)
        Return mdMargin > 0
    End Function

    Public Function SetMargin(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean Implements IProfitData.SetMargin
        ' The date is not used; this gives the same result as the record form.
        Return SetMargin(0, dExchangeRate)
    End Function

    Public Function SetExchangeRate(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean Implements IProfitData.SetExchangeRate
        If dExchangeRate <= 0 Then
            mdExchangeRate = DefaultExchangeRate
        Else
            ' With the dollar as base the quote is inverted: 1.25 becomes 0.8.
            mdExchangeRate = If(ExchangeRateUSDBase, 1 / dExchangeRate, dExchangeRate)
        End If
        Return mdExchangeRate > 0
    End Function

    Public Function SetExchangeRate(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean Implements IProfitData.SetExchangeRate
        Return SetExchangeRate(0, dExchangeRate)
    End Function

    ' Prices of symbols quoted in hundredths (pence, cents) are scaled by the pip.
    Public Sub CalculateAdjustments(ByVal fClose As Single) Implements IProfitData.CalculateAdjustments
        ' With Pip 0.01, a close of 250 gives 2.5 (at least 1), so prices scale by 0.01; a close
        ' of 50 gives 0.5 and keeps 1.
        mfPriceAdjustment = If(Pip > 0 AndAlso Pip < 1 AndAlso fClose * Pip >= 1, CSng(Pip), 1)
    End Sub

    ' A symbol's profit figures from its record; with oDP the margin as of its last close.
    Public Shared Function GetProfitData(ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase) As CProfitData
        Dim oProfit As New CProfitData With {.SymbolType = oSymbol.SymbolType, .CurrencyIndicator = oSymbol.GlobalCurrencyIndicator, .DefaultMargin = oSymbol.Margin, .Pip = oSymbol.Pip, .Spread = oSymbol.Spread}
        ' Only positive values replace the defaults of 1, so a symbol with 0 here never zeroes the
        ' margin formula.
        If oSymbol.PriceFactor > 0 Then oProfit.PriceFactor = oSymbol.PriceFactor
        If oSymbol.LotSize > 0 Then oProfit.LotSize = oSymbol.LotSize
        If oSymbol.Leverage > 0 Then oProfit.Leverage = oSymbol.Leverage
        ' The exchange rate price is 0, so the rate falls back to DefaultExchangeRate; the margin
        ' uses the last bar's close.
        If oDP IsNot Nothing AndAlso oDP.NumRec > 0 Then oProfit.Calculate(oDP.NumRec - 1, oDP.Close(oDP.NumRec - 1), oDP.NumRec - 1, 0)
        Return oProfit
    End Function

End Class
