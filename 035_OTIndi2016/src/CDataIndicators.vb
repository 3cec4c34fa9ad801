Option Explicit On
Option Strict On

Imports DrasaDex

' Time segmented analysis of the closes, scaled automatically over the last Automatic Bars bars.
Public Class CDynamicTrend
    Inherits CLibIndicator
    ''' <summary>
    ''' Defaults are Segment Period 0, Periods In Segment 5, Method recent, Segments Lookback 0 and
    ''' Automatic Bars 100, with one line and a level at 50. The order of these names fixes the P(n)
    ''' indices used in Compute.
    ''' </summary>
    Public Sub New()
        Define("Dynamic Trend", "TSA", False, New String() {"Segment Period", "Periods In Segment", "Method", "Segments Lookback", "Automatic Bars"}, New Single() {0, 5, CIndicatorLibBase.enuDynamicTrendMethod.dtrRecent, 0, 100}, New String() {"Dynamic Trend"}, New Single() {50})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' P(4) (Automatic Bars) is passed before P(3) (Segments Lookback), matching indTSA's
        ' parameter order rather than the definition order. Autoscale is True, so indTSA replaces
        ' the 0 and 100 scale limits with the data's own range over the last Automatic Bars bars.
        Compute = x.indTSA(o, o.ArrClose, P(0), P(1), P(2), True, P(4), 0, 100, P(3), a0)
        ' The single plotted line is whatever indTSA wrote into a0.
        aLines = {a0}
    End Function
End Class

' Market breadth series (advances, declines, new highs and lows, put/call ratios...) of an exchange,
' through CIndicatorLib.indMarketBreadth; an average over Periods smooths those that have one.
Public MustInherit Class CMarketBreadth
    Inherits CLibIndicator
    ''' <summary>
    ''' Which breadth series this instance plots; set once by DefineBreadth.
    ''' </summary>
    Private mnIndicator As CIndicatorLibBase.enuMarketBreadthIndicator
    ''' <summary>
    ''' When True, Compute smooths the raw series with a simple average over the last parameter.
    ''' </summary>
    Private mbSmoothed As Boolean
    ''' <summary>
    ''' Each derived constructor must call this. It adds Exchange first when bExchange is set and
    ''' Periods last when bSmoothed is set, and Compute finds them by exactly these positions.
    ''' </summary>
    Protected Sub DefineBreadth(sName As String, sShortName As String, nIndicator As CIndicatorLibBase.enuMarketBreadthIndicator, bExchange As Boolean, bSmoothed As Boolean)
        Define(sName, sShortName, False, New String() {}, New Single() {}, New String() {sName})
        MenuCategory = "Market Breadth" : mnIndicator = nIndicator : mbSmoothed = bSmoothed
        If bExchange Then AddParameter("Exchange", enuParamType.enuParamTypeEnum, CIndicatorLibBase.enuMarketBreadthExchange.enuNYSE)
        If bSmoothed Then AddParameter("Periods", enuParamType.enuParamTypeInteger, 10)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afData(), afOut() As Single, nStart, nCount As Integer
        ' Exchange is read from P(0) only when the first parameter carries that name. Series
        ' defined without one, such as the put/call ratios and the VIX, fall back to NYSE.
        Dim nExchange = If(NumParameters > 0 AndAlso ParameterName(0) = "Exchange", CType(P(0), CIndicatorLibBase.enuMarketBreadthExchange), CIndicatorLibBase.enuMarketBreadthExchange.enuNYSE)
        ' In CIndicatorLib, nStart comes back as 0 and nCount as the series' bar count, so the
        ' smoothing below covers every bar.
        If Not x.indMarketBreadth(mnIndicator, nExchange, o, afData, nStart, nCount) Then Return False
        ' Periods is always the last parameter. For the Traders Index (Exchange, Periods) that is
        ' P(1); for a put/call ratio (Periods only) it is P(0).
        If mbSmoothed AndAlso Not x.indSimpleMovAvg(nStart, nCount, afData, P(NumParameters - 1), afOut) Then Return False
        ' Unsmoothed series are plotted as the breadth data came back.
        aLines = {If(mbSmoothed, afOut, afData)}
        Return True
    End Function
End Class

Public Class CMarketBreadthAD
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Advance Decline Line", "MB_AD", CIndicatorLibBase.enuMarketBreadthIndicator.enuLineAdvDeclVol, True, False)
    End Sub
End Class
Public Class CMarketBreadth50
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Percent Above 50 Day Average", "MB_50MA", CIndicatorLibBase.enuMarketBreadthIndicator.enuOB50, True, False)
    End Sub
End Class
Public Class CMarketBreadth150
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Percent Above 150 Day Average", "MB_150MA", CIndicatorLibBase.enuMarketBreadthIndicator.enuOB150, True, False)
    End Sub
End Class
Public Class CMarketBreadth200
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Percent Above 200 Day Average", "MB_200MA", CIndicatorLibBase.enuMarketBreadthIndicator.enuOB200, True, False)
    End Sub
End Class
Public Class CMarketBreadth2W
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("High Low Ratio 2 Week", "MB_HL2WK", CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL2WKRatio, True, False)
    End Sub
End Class
Public Class CMarketBreadth4W
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("High Low Ratio 4 Week", "MB_HL4WK", CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL4WKRatio, True, False)
    End Sub
End Class
Public Class CMarketBreadthARMS
    Inherits CMarketBreadth
    Public Sub New()
        ' This is the only series here with both an Exchange and a Periods parameter, so it is
        ' smoothed per exchange.
        DefineBreadth("Traders Index", "MB_TRIN", CIndicatorLibBase.enuMarketBreadthIndicator.enuARMS, True, True)
    End Sub
End Class
Public Class CMarketBreadthBPI
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Bullish Percent Index", "MB_BPI", CIndicatorLibBase.enuMarketBreadthIndicator.enuBPI, True, False)
    End Sub
End Class
Public Class CMarketBreadthMCO
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("McClellan Oscillator", "MB_MCO", CIndicatorLibBase.enuMarketBreadthIndicator.enuMCO, True, False)
    End Sub
End Class
Public Class CMarketBreadthMSI
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("McClellan Summation Index", "MB_MSI", CIndicatorLibBase.enuMarketBreadthIndicator.enuMSI, True, False)
    End Sub
End Class
Public Class CMarketBreadthPCRE
    Inherits CMarketBreadth
    Public Sub New()
        ' No Exchange parameter, smoothed over Periods. CIndicatorLib.indMarketBreadth returns
        ' False for every indicator from enuPCRE on, so with that library Compute returns False
        ' before any smoothing.
        DefineBreadth("Put Call Ratio Equities", "MB_PCRE", CIndicatorLibBase.enuMarketBreadthIndicator.enuPCRE, False, True)
    End Sub
End Class
Public Class CMarketBreadthPCRI
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Put Call Ratio Indexes", "MB_PCRI", CIndicatorLibBase.enuMarketBreadthIndicator.enuPCRI, False, True)
    End Sub
End Class
Public Class CMarketBreadthPCRT
    Inherits CMarketBreadth
    Public Sub New()
        DefineBreadth("Put Call Ratio Total", "MB_PCRT", CIndicatorLibBase.enuMarketBreadthIndicator.enuPCRT, False, True)
    End Sub
End Class
Public Class CMarketBreadthVIX
    Inherits CMarketBreadth
    Public Sub New()
        ' No Exchange and no smoothing, so this series has no parameters at all. Compute uses NYSE
        ' and plots the raw series.
        DefineBreadth("Volatility Index", "MB_VIX", CIndicatorLibBase.enuMarketBreadthIndicator.enuVIX, False, False)
    End Sub
End Class
