Option Explicit On
Option Strict On

Imports DrasaDex

' The library's indicators that compute straight through one ind* function of the indicator library.
Public Class CSimpleMovAvg
    Inherits CLibIndicator
    ''' <summary>
    ''' The arguments run: name, short name, price-pane flag, parameter names, defaults, line names,
    ''' levels. True puts the average over the price bars, and Nothing leaves the level list empty.
    ''' </summary>
    Public Sub New()
        Define("Simple Moving Average", "SMA", True, New String() {"Periods"}, New Single() {20}, New String() {"SMA"}, Nothing)
    End Sub
    ''' <summary>
    ''' Every Compute in this file follows one pattern. It gives the library start index 0, the bar
    ''' count and the price arrays it needs, returns the library's success flag, and wraps the
    ''' output arrays as lines in the order the constructor named them.
    ''' </summary>
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Assigning to the function name sets the return value, and execution still goes on to
        ' build aLines. When the flag is False, Plot and GetEntryFilterData drop those lines
        ' unread.
        Compute = x.indSimpleMovAvg(0, o.NumRec, o.ArrClose, P(0), a0)
        ' A single line means entry filters receive this same array as both the long and the short
        ' indicator.
        aLines = {a0}
    End Function
End Class

Public Class CExpMovAvg
    Inherits CLibIndicator
    Public Sub New()
        ' Same shape as the simple average: one integer Periods parameter, defaulting to 20, that
        ' must be at least 1.
        Define("Exponential Moving Average", "EMA", True, New String() {"Periods"}, New Single() {20}, New String() {"EMA"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indExpMovAvg(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CWeightedMovAvg
    Inherits CLibIndicator
    Public Sub New()
        Define("Weighted Moving Average", "WMA", True, New String() {"Periods"}, New Single() {20}, New String() {"WMA"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' P(0) rounds the stored float, so the library always receives a whole number of bars.
        Compute = x.indWeightedMovAvg(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CTriangularMovingAverage
    Inherits CLibIndicator
    Public Sub New()
        Define("Triangular Moving Average", "TMA", True, New String() {"Periods"}, New Single() {20}, New String() {"TMA"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Only closing prices feed this average; highs, lows and volume are not read.
        Compute = x.indTriangularMovingAverage(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CBollingerBands
    Inherits CLibIndicator
    Public Sub New()
        ' "Periods" becomes an integer and is validated. "Deviations" does not begin with
        ' "Periods", so it is a float that is never checked, and F(1) passes it unrounded: 2.5
        ' deviations stays 2.5.
        Define("Bollinger Bands", "BOL", True, New String() {"Periods", "Deviations"}, New Single() {20, 2}, New String() {"Upper", "Lower", "Middle"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        ' The library fills four arrays; a1 is never read.
        Dim a0(), a1(), a2(), a3() As Single
        Compute = x.indBollingerBands(0, o.NumRec, o.ArrClose, P(0), F(1), a0, a1, a2, a3)
        ' The order must match the line names given to Define: a0 is Upper, a3 is Lower and a2 is
        ' Middle. For entry filters this makes the upper band the long array and the lower band
        ' the short one.
        aLines = {a0, a3, a2}
    End Function
End Class

Public Class CKeltnerChannel
    Inherits CLibIndicator
    Public Sub New()
        ' One integer period drives both bands, and no reference levels are set.
        Define("Keltner Channel", "KLT", True, New String() {"Periods"}, New Single() {20}, New String() {"Upper", "Lower"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' Highs, lows and closes all go to the library.
        Compute = x.indKeltnerChannel(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0, a1)
        aLines = {a0, a1}
    End Function
End Class

Public Class CDonchianChannels
    Inherits CLibIndicator
    Public Sub New()
        ' "Offset" is a float parameter that ValidParameters never checks. Compute still reads it
        ' through P(1), so it is rounded to whole bars: 0.5 becomes 0 and 1.5 becomes 2.
        Define("Donchian Channels", "DC", True, New String() {"Periods", "Offset"}, New Single() {20, 0}, New String() {"Upper", "Lower"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' Only highs and lows are read. Upper becomes the long array and Lower the short one.
        Compute = x.indDonchianChannels(0, o.NumRec, o.ArrHigh, o.ArrLow, P(0), P(1), a0, a1)
        aLines = {a0, a1}
    End Function
End Class

Public Class CPriceEnvelopes
    Inherits CLibIndicator
    Public Sub New()
        ' "Percent" is an unchecked float, defaulting to 5.
        Define("Price Envelopes", "TB", True, New String() {"Periods", "Percent"}, New Single() {20, 5}, New String() {"Upper", "Lower"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' The bands are built from highs and lows, not closes. F(1) keeps a fractional percent
        ' such as 2.5 intact.
        Compute = x.indPriceEnvelopes(0, o.NumRec, o.ArrHigh, o.ArrLow, P(0), F(1), a0, a1)
        aLines = {a0, a1}
    End Function
End Class

Public Class CVolatilityBreakoutBands
    Inherits CLibIndicator
    Public Sub New()
        ' "Range" is an unchecked float, defaulting to 1, and is read with F so fractions survive.
        Define("Volatility Breakout Bands", "VTYB", True, New String() {"Periods", "Range"}, New Single() {10, 1}, New String() {"Upper", "Lower"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1(), a2() As Single
        ' The third output, a2, is dropped; a0 and a1 become Upper and Lower.
        Compute = x.indVolatilityBreakoutRange(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), F(1), a0, a1, a2)
        aLines = {a0, a1}
    End Function
End Class

Public Class CParabolicSAR
    Inherits CLibIndicator
    Public Sub New()
        ' Neither "Step" nor "Maximum" begins with "Periods", so both are floats that
        ' ValidParameters never checks. Their defaults of 0.02 and 0.2 survive only because
        ' Compute reads them with F; P would round both to 0.
        Define("Parabolic SAR", "SAR", True, New String() {"Step", "Maximum"}, New Single() {0.02F, 0.2F}, New String() {"SAR"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indParabolicSAR(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, F(0), F(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CHighestHigh
    Inherits CLibIndicator
    Public Sub New()
        ' Only the high prices are read.
        Define("Highest High", "HHV", True, New String() {"Periods"}, New Single() {20}, New String() {"Highest High"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indHighestHigh(0, o.NumRec, o.ArrHigh, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CLowestLow
    Inherits CLibIndicator
    Public Sub New()
        ' Only the low prices are read.
        Define("Lowest Low", "LLV", True, New String() {"Periods"}, New Single() {20}, New String() {"Lowest Low"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indLowestLow(0, o.NumRec, o.ArrLow, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CLinearRegressionCurve
    Inherits CLibIndicator
    Public Sub New()
        ' One integer period over closing prices, drawn over the price bars.
        Define("Linear Regression Curve", "LNREG", True, New String() {"Periods"}, New Single() {20}, New String() {"Curve"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indLinearRegressionCurve(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CLinearRegressionLine
    Inherits CLibIndicator
    Public Sub New()
        ' Same parameters as the regression curve, but computed by the library's line function.
        Define("Linear Regression Line", "LNREG_LINE", True, New String() {"Periods"}, New Single() {20}, New String() {"Line"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indLinearRegressionLine(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CTimeSeriesForecast
    Inherits CLibIndicator
    Public Sub New()
        Define("Time Series Forecast", "TSF", True, New String() {"Periods"}, New Single() {20}, New String() {"TSF"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Here the period comes before the price array. Argument order follows each library
        ' function, not a common layout.
        Compute = x.indTimeSeriesForecast(0, o.NumRec, P(0), o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CMedianPrice
    Inherits CLibIndicator
    Public Sub New()
        ' With no parameters, Define's parameter loop runs zero times and ValidParameters always
        ' returns True.
        Define("Median Price", "MP", True, New String() {}, New Single() {}, New String() {"Median Price"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMedianPrice(0, o.NumRec, o.ArrHigh, o.ArrLow, a0)
        aLines = {a0}
    End Function
End Class

Public Class CTypicalPrice
    Inherits CLibIndicator
    Public Sub New()
        ' No parameters; reads highs, lows and closes.
        Define("Typical Price", "TYPICAL", True, New String() {}, New Single() {}, New String() {"Typical Price"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indTypicalPrice(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CWeightedClose
    Inherits CLibIndicator
    Public Sub New()
        Define("Weighted Close", "WCLOSE", True, New String() {}, New Single() {}, New String() {"Weighted Close"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Same inputs as the typical price, passed to a different library function.
        Compute = x.indWeightedClose(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CRunningAveragePrice
    Inherits CLibIndicator
    Public Sub New()
        Define("Running Average Price", "RAP", True, New String() {}, New Single() {}, New String() {"Running Average"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Computed from closes alone, with no parameters.
        Compute = x.indRunningAveragePrice(0, o.NumRec, o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CRelStrengthIndex
    Inherits CLibIndicator
    Public Sub New()
        ' False moves RSI into a pane of its own. There the levels 30 and 70 are drawn as a
        ' labelled scale against the per-bar range of the line.
        Define("Relative Strength Index", "RSI", False, New String() {"Periods"}, New Single() {14}, New String() {"RSI"}, New Single() {30F, 70F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indRelStrengthIndex(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CMACD
    Inherits CLibIndicator
    Public Sub New()
        ' Both periods are integers that must be at least 1. Nothing here requires Periods1 to be
        ' shorter than Periods2.
        Define("MACD", "MACD", False, New String() {"Periods1", "Periods2"}, New Single() {12, 26}, New String() {"MACD"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMACD(0, o.NumRec, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CMACDHistogram
    Inherits CLibIndicator
    Public Sub New()
        ' Three integer periods. The single histogram line serves as both the long and the short
        ' array, with 0 as its reference level.
        Define("MACD Histogram", "MACD_HIST", False, New String() {"Periods1", "Periods2", "Periods3"}, New Single() {12, 26, 9}, New String() {"Histogram"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMACDHistogram(0, o.NumRec, o.ArrClose, P(0), P(1), P(2), a0)
        aLines = {a0}
    End Function
End Class

Public Class CStochastics
    Inherits CLibIndicator
    Public Sub New()
        ' All three names begin with "Periods", so all are integers and all are validated.
        Define("Stochastics", "STO", False, New String() {"Periods K", "Periods K Slowing", "Periods D"}, New Single() {14, 3, 3}, New String() {"%K", "%D"}, New Single() {20F, 80F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        Compute = x.indStochastic(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), P(1), P(2), a0, a1)
        ' %K becomes the long array and %D the short one.
        aLines = {a0, a1}
    End Function
End Class

Public Class CCCI
    Inherits CLibIndicator
    Public Sub New()
        ' The labels come from ToString, so they read "-100" and "100".
        Define("Commodity Channel Index", "CCI", False, New String() {"Periods"}, New Single() {20}, New String() {"CCI"}, New Single() {-100F, 100F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indCCI(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CADX
    Inherits CLibIndicator
    Public Sub New()
        ' ADX becomes the long array and ADXR the short one; no levels are drawn.
        Define("Average Directional Movement Index", "ADX", False, New String() {"Periods"}, New Single() {14}, New String() {"ADX", "ADXR"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1(), a2(), a3() As Single
        ' The library fills four arrays, but only the first two are kept; a2 and a3 are discarded.
        Compute = x.indADX(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0, a1, a2, a3)
        aLines = {a0, a1}
    End Function
End Class

Public Class CDirectionalIndexPlus
    Inherits CLibIndicator
    Public Sub New()
        Define("Directional Index Plus", "DI_PLUS", False, New String() {"Periods"}, New Single() {14}, New String() {"+DI"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' As with several other library functions, the period precedes the price arrays.
        Compute = x.indDirectionalIndexPlus(0, o.NumRec, P(0), o.ArrHigh, o.ArrLow, o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CDirectionalIndexMinus
    Inherits CLibIndicator
    Public Sub New()
        Define("Directional Index Minus", "DI_MINUS", False, New String() {"Periods"}, New Single() {14}, New String() {"-DI"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Same inputs and layout as the plus index, passed to the minus function.
        Compute = x.indDirectionalIndexMinus(0, o.NumRec, P(0), o.ArrHigh, o.ArrLow, o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CWildersVolatility
    Inherits CLibIndicator
    Public Sub New()
        ' One integer period over highs, lows and closes, with no reference levels.
        Define("Average True Range", "ATR", False, New String() {"Periods"}, New Single() {14}, New String() {"ATR"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indWildersVolatility(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CMomentum
    Inherits CLibIndicator
    Public Sub New()
        ' One line around a zero level, from closes and one integer period.
        Define("Momentum", "MOM", False, New String() {"Periods"}, New Single() {10}, New String() {"Momentum"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMomentum(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CPriceRateChange
    Inherits CLibIndicator
    Public Sub New()
        Define("Price Rate of Change", "ROC", False, New String() {"Periods"}, New Single() {10}, New String() {"ROC"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Same layout as momentum: closes, one period and a zero level.
        Compute = x.indPriceRateOfChange(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CStandardDev
    Inherits CLibIndicator
    Public Sub New()
        Define("Standard Deviation", "STD", False, New String() {"Periods"}, New Single() {20}, New String() {"Standard Deviation"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' No reference levels, so the pane shows only the line itself.
        Compute = x.indStdDev(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CAroon
    Inherits CLibIndicator
    Public Sub New()
        ' Two lines and no levels. Aroon Up is the long array and Aroon Down the short one.
        Define("Aroon", "AR", False, New String() {"Periods"}, New Single() {14}, New String() {"Aroon Up", "Aroon Down"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1(), a2() As Single
        ' This calls the same library function as CAroonOscillator. Here the first two outputs are
        ' kept and a2 is ignored.
        Compute = x.indAroonOscillator(0, o.NumRec, o.ArrClose, P(0), a0, a1, a2)
        aLines = {a0, a1}
    End Function
End Class

Public Class CAroonOscillator
    Inherits CLibIndicator
    Public Sub New()
        Define("Aroon Oscillator", "AROSC", False, New String() {"Periods"}, New Single() {14}, New String() {"Oscillator"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1(), a2() As Single
        ' Same call as CAroon, but only the third output, a2, is kept, as the single oscillator
        ' line.
        Compute = x.indAroonOscillator(0, o.NumRec, o.ArrClose, P(0), a0, a1, a2)
        aLines = {a2}
    End Function
End Class

Public Class CBalanceOfPower
    Inherits CLibIndicator
    Public Sub New()
        Define("Balance of Power", "BOP", False, New String() {"Periods"}, New Single() {14}, New String() {"BOP"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Opening prices are read here as well as highs, lows and closes.
        Compute = x.indBalanceOfPower(0, o.NumRec, o.ArrOpen, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CBearPower
    Inherits CLibIndicator
    Public Sub New()
        Define("Bear Power", "BEAR", False, New String() {"Periods"}, New Single() {13}, New String() {"Bear Power"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Reads lows and closes only.
        Compute = x.indBearPower(0, o.NumRec, o.ArrLow, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CBullPower
    Inherits CLibIndicator
    Public Sub New()
        Define("Bull Power", "BULL", False, New String() {"Periods"}, New Single() {13}, New String() {"Bull Power"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Mirrors Bear Power, but reads highs instead of lows.
        Compute = x.indBullPower(0, o.NumRec, o.ArrHigh, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CChaikinMoneyFlow
    Inherits CLibIndicator
    Public Sub New()
        Define("Chaikin Money Flow", "CHMF", False, New String() {"Periods"}, New Single() {21}, New String() {"CMF"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' The period comes first, and volume is required along with highs, lows and closes.
        Compute = x.indChaikinMoneyFlow(0, o.NumRec, P(0), o.ArrHigh, o.ArrLow, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CChaikinOsc
    Inherits CLibIndicator
    Public Sub New()
        ' No parameters are defined, so only price and volume arrays reach the library.
        Define("Chaikin Oscillator", "CHOSC", False, New String() {}, New Single() {}, New String() {"Chaikin Oscillator"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indChaikinOsc(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CChaikinVolatility
    Inherits CLibIndicator
    Public Sub New()
        Define("Chaikin Volatility", "CHVTY", False, New String() {"Periods"}, New Single() {10}, New String() {"Chaikin Volatility"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Highs and lows only, with one integer period.
        Compute = x.indChaikinVolatility(0, o.NumRec, o.ArrHigh, o.ArrLow, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CChandeMomentum
    Inherits CLibIndicator
    Public Sub New()
        ' The labels read "-50" and "50" in the oscillator's pane.
        Define("Chande Momentum Oscillator", "CMO", False, New String() {"Periods"}, New Single() {14}, New String() {"CMO"}, New Single() {-50F, 50F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indChandeMomentumOscillator(0, o.NumRec, P(0), o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CChoppiness
    Inherits CLibIndicator
    Public Sub New()
        ' Fractional levels keep their decimals in the labels, such as "38.2" and "61.8".
        Define("Choppiness", "CHP", False, New String() {"Periods"}, New Single() {14}, New String() {"Choppiness"}, New Single() {38.2F, 61.8F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indChoppiness(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CDetrendedPriceOscillator
    Inherits CLibIndicator
    Public Sub New()
        Define("Detrended Price Oscillator", "DPO", False, New String() {"Periods"}, New Single() {20}, New String() {"DPO"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Closes and one integer period, with a zero level.
        Compute = x.indDetrendedPriceOscillator(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CEaseofMovement
    Inherits CLibIndicator
    Public Sub New()
        Define("Ease of Movement", "EOM", False, New String() {"Periods"}, New Single() {14}, New String() {"EOM"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Reads highs, lows and volume; closing prices are not used.
        Compute = x.indEaseOfMovement(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrVolume, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CForceIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("Force Index", "FORCE", False, New String() {}, New Single() {}, New String() {"Force Index"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Takes no parameters and combines closes with volume.
        Compute = x.indForceIndex(0, o.NumRec, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CForecastOscillator
    Inherits CLibIndicator
    Public Sub New()
        ' Oscillator becomes the long array and Trigger the short one. Both periods are integers
        ' and validated.
        Define("Forecast Oscillator", "FOSC", False, New String() {"Periods1", "Periods2"}, New Single() {14, 3}, New String() {"Oscillator", "Trigger"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' P(0) and P(1) are placed before the close array.
        Compute = x.indForecastOscillator(0, o.NumRec, P(0), P(1), o.ArrClose, a0, a1)
        aLines = {a0, a1}
    End Function
End Class

Public Class CInertia
    Inherits CLibIndicator
    Public Sub New()
        ' All three names begin with "Periods", so all are validated integers. The reference level
        ' is 50.
        Define("Inertia", "INERTIA", False, New String() {"Periods RVI", "Periods StdDev", "Periods Average"}, New Single() {14, 10, 20}, New String() {"Inertia"}, New Single() {50F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indInertia(0, o.NumRec, o.ArrHigh, o.ArrLow, P(0), P(1), P(2), a0)
        aLines = {a0}
    End Function
End Class

Public Class CKlingerOscillator
    Inherits CLibIndicator
    Public Sub New()
        Define("Klinger Oscillator", "KVO", False, New String() {"Periods"}, New Single() {13}, New String() {"KVO", "Trigger"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' One period produces two lines: KVO is the long array and Trigger the short one.
        Compute = x.indKlingerOscillator(0, o.NumRec, P(0), o.ArrHigh, o.ArrLow, o.ArrClose, o.ArrVolume, a0, a1)
        aLines = {a0, a1}
    End Function
End Class

Public Class CLinearRegressionSlope
    Inherits CLibIndicator
    Public Sub New()
        Define("Linear Regression Slope", "LNREG_SLOPE", False, New String() {"Periods"}, New Single() {20}, New String() {"Slope"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' The second output, a1, is dropped; only the slope is plotted.
        Compute = x.indLinearRegressionSlope(0, o.NumRec, P(0), o.ArrClose, a0, a1)
        aLines = {a0}
    End Function
End Class

Public Class CLinearRegressionSlopeHist
    Inherits CLibIndicator
    Public Sub New()
        ' "Periods Average1" and "Periods Average2" begin with "Periods", so they are validated
        ' integers like the first period.
        Define("Linear Regression Slope Histogram", "LNREG_HIST", False, New String() {"Periods", "Periods Average1", "Periods Average2"}, New Single() {20, 12, 26}, New String() {"Histogram"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indLinearRegressionSlopeHistogram(0, o.NumRec, o.ArrClose, P(0), P(1), P(2), a0)
        aLines = {a0}
    End Function
End Class

Public Class CMarketFacilitationIndex
    Inherits CLibIndicator
    Public Sub New()
        ' No parameters and no levels; reads highs, lows and volume.
        Define("Market Facilitation Index", "MAFI", False, New String() {}, New Single() {}, New String() {"MFI"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMarketFacilitationIndex(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CMassIndex
    Inherits CLibIndicator
    Public Sub New()
        ' A single reference level is drawn at 27.
        Define("Mass Index", "MASSI", False, New String() {"Periods1", "Periods2"}, New Single() {9, 25}, New String() {"Mass Index"}, New Single() {27F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMassIndex(0, o.NumRec, o.ArrHigh, o.ArrLow, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CMoneyFlowIndex
    Inherits CLibIndicator
    Public Sub New()
        ' Levels 20 and 80; the line is built from prices and volume over one integer period.
        Define("Money Flow Index", "MFI", False, New String() {"Periods"}, New Single() {14}, New String() {"MFI"}, New Single() {20F, 80F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indMoneyFlowIndex(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, o.ArrVolume, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CNegVolIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("Negative Volume Index", "NVI", False, New String() {}, New Single() {}, New String() {"NVI"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Closes and volume only, with no parameters and no levels.
        Compute = x.indNegVolumeIndex(0, o.NumRec, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CPosVolIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("Positive Volume Index", "PVI", False, New String() {}, New Single() {}, New String() {"PVI"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Same inputs as the negative volume index, passed to the positive function.
        Compute = x.indPosVolumeIndex(0, o.NumRec, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class COnBalanceVolume
    Inherits CLibIndicator
    Public Sub New()
        Define("On Balance Volume", "OBV", False, New String() {}, New Single() {}, New String() {"OBV"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' No parameters; the line comes from closes and volume.
        Compute = x.indOnBalanceVol(0, o.NumRec, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CPercVolOscillator
    Inherits CLibIndicator
    Public Sub New()
        Define("Percentage Volume Oscillator", "PCTVOL", False, New String() {"Periods1", "Periods2"}, New Single() {12, 26}, New String() {"PVO"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Reads volume only; the two periods default to 12 and 26.
        Compute = x.indPercentageVolumeOscillator(0, o.NumRec, o.ArrVolume, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CPriceOscillator
    Inherits CLibIndicator
    Public Sub New()
        Define("Price Oscillator", "PRO", False, New String() {"Periods1", "Periods2"}, New Single() {10, 20}, New String() {"Price Oscillator"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Reads closes; the two periods default to 10 and 20.
        Compute = x.indPriceOscillator(0, o.NumRec, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CRandomWalk
    Inherits CLibIndicator
    Public Sub New()
        ' "Periods Min" and "Periods Max" are validated integers; the default minimum of 2 sits
        ' above the floor of 1. The reference level is 1.
        Define("Random Walk Index", "RWI", False, New String() {"Periods Min", "Periods Max"}, New Single() {2, 20}, New String() {"RWI High", "RWI Low"}, New Single() {1F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1(), a2() As Single
        ' a2 is dropped. RWI High becomes the long array and RWI Low the short one.
        Compute = x.indRandomWalk(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), P(1), a0, a1, a2)
        aLines = {a0, a1}
    End Function
End Class

Public Class CRelativeVolatilityIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("Relative Volatility Index", "RVI", False, New String() {"Periods", "Periods StdDev"}, New Single() {14, 10}, New String() {"RVI"}, New Single() {50F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Two integer periods over closes, with a level of 50.
        Compute = x.indRelativeVolatilityIndex(0, o.NumRec, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CTradingChannelIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("Trading Channel Index", "TRCI", False, New String() {"Periods1", "Periods2"}, New Single() {20, 5}, New String() {"TCI"}, New Single() {20F, 80F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Levels 20 and 80; highs, lows and closes with two integer periods.
        Compute = x.indTradingChannelIndex(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CTradingRange
    Inherits CLibIndicator
    Public Sub New()
        Define("Trading Range", "TRA", False, New String() {}, New Single() {}, New String() {"Trading Range"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Highs and lows only, with no parameters.
        Compute = x.indTradingRange(0, o.NumRec, o.ArrHigh, o.ArrLow, a0)
        aLines = {a0}
    End Function
End Class

Public Class CTradingRangeToClose
    Inherits CLibIndicator
    Public Sub New()
        Define("Trading Range to Close", "TRC", False, New String() {}, New Single() {}, New String() {"Range to Close"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Adds closing prices to the range inputs.
        Compute = x.indTradingRangeToClose(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, a0)
        aLines = {a0}
    End Function
End Class

Public Class CTrendIntensityIndex
    Inherits CLibIndicator
    Public Sub New()
        ' The default Periods1 of 60 is longer than Periods2 of 30; the code imposes no order
        ' between them.
        Define("Trend Intensity Index", "TRII", False, New String() {"Periods1", "Periods2"}, New Single() {60, 30}, New String() {"TII"}, New Single() {20F, 80F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indTrendIntensityIndex(0, o.NumRec, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CTrix
    Inherits CLibIndicator
    Public Sub New()
        Define("TRIX", "TRIX", False, New String() {"Periods"}, New Single() {15}, New String() {"TRIX"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' One period over closes, with a zero level.
        Compute = x.indTrix(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CTrixMomentum
    Inherits CLibIndicator
    Public Sub New()
        Define("TRIX Momentum", "TRIX_MOM", False, New String() {"Periods"}, New Single() {15}, New String() {"TRIX Momentum"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Same inputs as TRIX, passed to the momentum function.
        Compute = x.indTrixMomentum(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CUltimateOscillator
    Inherits CLibIndicator
    Public Sub New()
        ' Three validated integer periods (7, 14, 28) with levels 30 and 70.
        Define("Ultimate Oscillator", "ULT", False, New String() {"Periods1", "Periods2", "Periods3"}, New Single() {7, 14, 28}, New String() {"Ultimate Oscillator"}, New Single() {30F, 70F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indUltimateOscillator(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), P(1), P(2), a0)
        aLines = {a0}
    End Function
End Class

Public Class CVerticalHorizontalFilter
    Inherits CLibIndicator
    Public Sub New()
        Define("Vertical Horizontal Filter", "VHF", False, New String() {"Periods"}, New Single() {28}, New String() {"VHF"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Closes only; the period defaults to 28, and no levels are drawn.
        Compute = x.indVerticalHorizontalFilter(0, o.NumRec, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CVolAccumulation
    Inherits CLibIndicator
    ''' <summary>
    ''' These values go to the library as the averaging-method argument of indVolAccumulation.
    ''' </summary>
    Public Enum enuEMAMethods
        enuEMAStandard = 0
        enuWilder = 1
    End Enum
    Public Sub New()
        Define("Volume Accumulation", "VACC", False, New String() {"Periods"}, New Single() {14}, New String() {"Volume Accumulation"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' The method is fixed at enuEMAStandard (0); no parameter changes it. All five price and
        ' volume arrays are passed.
        Compute = x.indVolAccumulation(0, o.NumRec, o.ArrOpen, o.ArrHigh, o.ArrLow, o.ArrClose, o.ArrVolume, P(0), enuEMAMethods.enuEMAStandard, a0)
        aLines = {a0}
    End Function
End Class

Public Class CVolOsc
    Inherits CLibIndicator
    Public Sub New()
        Define("Volume Oscillator", "VOSC", False, New String() {"Periods1", "Periods2"}, New Single() {14, 28}, New String() {"Volume Oscillator"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Reads volume only, with two integer periods of 14 and 28.
        Compute = x.indVolOsc(0, o.NumRec, o.ArrVolume, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CVolPriceTrend
    Inherits CLibIndicator
    Public Sub New()
        ' The period defaults to 1, the smallest value ValidParameters accepts.
        Define("Volume Price Trend", "VPTR", False, New String() {"Periods"}, New Single() {1}, New String() {"VPT"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indVolumePriceTrend(0, o.NumRec, o.ArrClose, o.ArrVolume, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CVolatilityBreakout
    Inherits CLibIndicator
    Public Sub New()
        ' Both names begin with "Periods", so the default Periods2 of 1 is a validated integer at
        ' the minimum.
        Define("Volatility Breakout", "VTY_BREAK", False, New String() {"Periods1", "Periods2"}, New Single() {10, 1}, New String() {"Breakout"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indVolatilityBreakout(0, o.NumRec, o.ArrOpen, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CVolatilityPriceRatio
    Inherits CLibIndicator
    Public Sub New()
        Define("Volatility Price Ratio", "VTY_PRICE", False, New String() {"Periods1", "Periods2"}, New Single() {14, 14}, New String() {"Ratio"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Two integer periods, both defaulting to 14, with no levels.
        Compute = x.indVolatilityPriceRatio(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), P(1), a0)
        aLines = {a0}
    End Function
End Class

Public Class CVolatilityRatio
    Inherits CLibIndicator
    Public Sub New()
        Define("Volatility Ratio", "VTY_RATIO", False, New String() {"Periods"}, New Single() {14}, New String() {"Ratio"}, New Single() {1F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' One integer period over highs, lows and closes, with a reference level of 1.
        Compute = x.indVolatilityRatio(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), a0)
        aLines = {a0}
    End Function
End Class

Public Class CAccumDist
    Inherits CLibIndicator
    Public Sub New()
        Define("Accumulation/Distribution", "AD", False, New String() {}, New Single() {}, New String() {"A/D"}, Nothing)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' No parameters and no levels; reads highs, lows, closes and volume.
        Compute = x.indAccumDist(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, o.ArrVolume, a0)
        aLines = {a0}
    End Function
End Class

Public Class CAccumulationSwingIndex
    Inherits CLibIndicator
    Public Sub New()
        ' "Limit Move" is an unchecked float that F(1) passes unrounded, so a limit such as 0.5 is
        ' kept. "Periods" defaults to the minimum of 1.
        Define("Accumulation Swing Index", "ASWING", False, New String() {"Periods", "Limit Move"}, New Single() {1, 3}, New String() {"ASI"}, New Single() {0F})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Reads opens as well as highs, lows and closes. Periods is rounded by P(0) and Limit Move
        ' is passed as is.
        Compute = x.indAccumulationSwingIndex(0, o.NumRec, o.ArrOpen, o.ArrHigh, o.ArrLow, o.ArrClose, P(0), F(1), a0)
        aLines = {a0}
    End Function
End Class
