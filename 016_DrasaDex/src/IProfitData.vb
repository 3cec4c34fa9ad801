' Declares the per-instrument factors for profit calculation: currency, margin, exchange rate,
' price factor, lot size, leverage, pip and spread. Margin and ExchangeRate are read-only and are
' set through SetCalculatedFields, Calculate, SetMargin or SetExchangeRate. Those setters locate
' the value by record number or by date, and return a Boolean.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("3B68DC5E-ABE8-4058-B763-9BA4B3D1A184")> _
Public Interface IProfitData

    Property CurrencyIndicator() As enuGlobalCurrencyIndicator
    Property DefaultMargin() As Double
    Property DefaultExchangeRate() As Double
    Property PriceFactor() As Double
    Property LotSize() As Double
    ''' <summary>
    ''' Read-only; CalculateAdjustments takes a close price and is the setter that sits nearest to
    ''' this value.
    ''' </summary>
    ReadOnly Property PriceAdjustment() As Single
    Property Leverage() As Double
    Property Pip() As Double
    Property Spread() As Double
    Property SymbolType() As enuSymbolType
    ReadOnly Property Margin() As Double
    ReadOnly Property ExchangeRate() As Double
    ''' <summary>
    ''' Read-only flag; its name ties it to whether the exchange rate uses USD as its base.
    ''' </summary>
    ReadOnly Property ExchangeRateUSDBase() As Boolean

    Function IsValid() As Boolean
    ReadOnly Property IsMarginValid() As Boolean

    'Interface used by Report Module
    Sub SetCalculatedFields(ByVal dMargin As Double, ByVal dExchangeRate As Double)

    'Interface used by Analysis Engine
    Sub Calculate(ByVal nMarginRecord As Integer, ByVal dMarginPrice As Double, ByVal nExchangeRateRecord As Integer, ByVal dExchangeRatePrice As Double)
    ''' <summary>
    ''' Overloaded on the first argument, so a record number or a date picks which form runs;
    ''' SetExchangeRate below has the same pair.
    ''' </summary>
    Function SetMargin(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean
    Function SetMargin(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean
    Function SetExchangeRate(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean
    Function SetExchangeRate(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean
    Sub CalculateAdjustments(ByVal fClose As Single)

    'Support function
    Function UseMargin() As Boolean

End Interface
