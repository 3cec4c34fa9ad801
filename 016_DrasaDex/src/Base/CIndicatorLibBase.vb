' The indicator library the plottables compute through: each ind* function fills its output arrays
' (one value per bar of the input) and returns True, or False when it cannot compute. This base
' computes nothing; OTIndi2016.CIndicatorLib overrides every function.
Public Class CIndicatorLibBase

    ''' <summary>
    ''' The dtr names and the longer aliases share the values 0 to 3. A stored 2 therefore equals
    ''' both dtrAverage and AverageValue, and ToString on such a value may return either name,
    ''' because .NET does not fix which duplicate name it picks.
    ''' </summary>
    Public Enum enuDynamicTrendMethod
        dtrRecent = 0
        dtrChange = 1
        dtrAverage = 2
        dtrMedian = 3
        ''' <summary>
        ''' Each alias is defined from a dtr name, so renumbering a dtr value moves its alias along
        ''' with it.
        ''' </summary>
        RecentValue = dtrRecent
        Momentum = dtrChange
        AverageValue = dtrAverage
        MedianValue = dtrMedian
    End Enum

    ''' <summary>
    ''' The values are explicit, so reordering the names does not change the number each exchange
    ''' stands for.
    ''' </summary>
    Public Enum enuMarketBreadthExchange
        enuNYSE = 0
        enuNasdaq = 1
        enuOTC = 2
    End Enum

    ''' <summary>
    ''' Numbered 0 to 13 with no gaps. indMarketBreadth receives these numbers, not the order of the
    ''' lines.
    ''' </summary>
    Public Enum enuMarketBreadthIndicator
        enuLineAdvDeclVol = 0
        enuOB50 = 1
        enuOB150 = 2
        enuOB200 = 3
        enuNHNL2WKRatio = 4
        enuNHNL4WKRatio = 5
        enuARMS = 6
        enuBPI = 7
        enuMCO = 8
        enuMSI = 9
        enuPCRE = 10
        enuPCRI = 11
        enuPCRT = 12
        enuVIX = 13
    End Enum

    ''' <summary>
    ''' The unary functions from here to indTanH share one shape. afData is read, and afOut, being
    ''' ByRef, can be replaced by a new array that the caller then sees. In this base the call
    ''' returns False and afOut keeps whatever reference the caller passed.
    ''' </summary>
    Public Overridable Function indACoSine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indASine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indATan(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indAbsoluteValue(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indCoSine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indCoSineH(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indCumulativeSum(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indExponential(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indFracPortion(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indLog(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indLog10(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indRoundTheArray(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indSine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indSineH(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indSquareRoot(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTan(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTanH(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Same shape as the unary functions above, but the output is an Integer array, so a caller
    ''' working with Single arrays needs a separate buffer for it.
    ''' </summary>
    Public Overridable Function indInteger(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef anOut() As Integer) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Both inputs have the same type, so swapping afData1 and afData2 still compiles and the
    ''' caller must keep the order.
    ''' </summary>
    Public Overridable Function indATan2(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' One call fills four outputs. In this base none of afADX, afADXR, afDIPlus or afDIMinus is
    ''' touched, so all four keep the caller's references after the False return.
    ''' </summary>
    Public Overridable Function indADX(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afADX() As Single, ByRef afADXR() As Single, ByRef afDIPlus() As Single, ByRef afDIMinus() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indAccumDist(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The price arrays come in open, high, low, close order. indBalanceOfPower, indGapCounter,
    ''' indVolAccumulation and indVolatilityBreakout take them in the same order.
    ''' </summary>
    Public Overridable Function indAccumulationSwingIndex(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fLimitMove As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indAroonOscillator(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afUp() As Single, ByRef afDown() As Single, ByRef afOsc() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indBalanceOfPower(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indBearPower and indBullPower differ only in their first price array, low here and high
    ''' there, so passing the wrong series still compiles.
    ''' </summary>
    Public Overridable Function indBearPower(lStart As Integer, lNumRec As Integer, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indBullPower(lStart As Integer, lNumRec As Integer, afHigh() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Here nPeriods comes before the arrays, unlike in indBollingerBands. indChaikinMoneyFlow,
    ''' indChandeMomentumOscillator, both directional index functions, indKlingerOscillator,
    ''' indLinearRegressionSlope, indMidPoint, indMode, indSummation, indTimeSeriesForecast and the
    ''' moving maximum and minimum use the same order.
    ''' </summary>
    Public Overridable Function indBeta(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, afRef() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The outputs come as upper, width, middle, lower, while indStandardErrorBands returns lower,
    ''' middle, upper. The same position therefore holds different bands in the two calls.
    ''' </summary>
    Public Overridable Function indBollingerBands(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, fDeviations As Single, ByRef afUpper() As Single, ByRef afWidth() As Single, ByRef afMiddle() As Single, ByRef afLower() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indCCI(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indChaikinMoneyFlow(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indChaikinOsc(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indChaikinVolatility(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indChandeMomentumOscillator(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indChoppiness(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Two inputs of the same type plus a period. As with indATan2, swapping the two series
    ''' compiles, and the same holds for indCorrelation and indCorrelationNormalized.
    ''' </summary>
    Public Overridable Function indCoVariance(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indCorrelation(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indCorrelationNormalized(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' dMargin and dPriceFactor are Double while fCommission is Single. A Double passed for the
    ''' commission narrows to Single, and the compiler does this implicitly only when Option Strict
    ''' is off.
    ''' </summary>
    Public Overridable Function indCommoditySelectionIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, dMargin As Double, dPriceFactor As Double, nPeriods As Integer, fCommission As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indDetrendedPriceOscillator(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indDirectionalIndexMinus(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indDirectionalIndexPlus(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' nPeriods and nOffset are adjacent Integers, so swapping them compiles.
    ''' indMovingAverageEnvelope has the same pair.
    ''' </summary>
    Public Overridable Function indDonchianChannels(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, nOffset As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indEaseOfMovement(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afVolume() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indExpMovAvg, indSimpleMovAvg, indWeightedMovAvg, indTriangularMovingAverage and
    ''' indZeroLagExponentialMovingAverage share this exact signature, so one delegate type can hold
    ''' any of them when an average is chosen by method.
    ''' </summary>
    Public Overridable Function indExpMovAvg(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indForceIndex(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Two periods come before the data, followed by two outputs, oscillator and trigger.
    ''' indKlingerOscillator returns the same pair.
    ''' </summary>
    Public Overridable Function indForecastOscillator(lStart As Integer, lNumRec As Integer, nPeriods1 As Integer, nPeriods2 As Integer, afData() As Single, ByRef afOsc() As Single, ByRef afTrigger() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' This is the longest parameter list here. nUnits takes an enuPriceUnit, and the two Boolean
    ''' flags sit side by side, so naming them in the call (bUseCloseAsAverage:=,
    ''' bMergeUpDownGaps:=) keeps them from being swapped.
    ''' </summary>
    Public Overridable Function indGapCounter(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fValue As Single, nUnits As enuPriceUnit, nATRPeriods As Integer, bUseCloseAsAverage As Boolean, bMergeUpDownGaps As Boolean, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indHighestHigh and indLowestLow share one signature, so calling one in place of the other
    ''' gives no compile error.
    ''' </summary>
    Public Overridable Function indHighestHigh(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indLowestLow(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' nStdDevs is an Integer here, while indBollingerBands takes its deviations as a Single.
    ''' </summary>
    Public Overridable Function indInertia(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nRVIPeriods As Integer, nStdDevs As Integer, nMovAvgPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indKeltnerChannel(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indKlingerOscillator(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOsc() As Single, ByRef afTrigger() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indLinearRegressionCurve(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indLinearRegressionLine(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Slope and intercept come back in two separate ByRef arrays, and this base fills neither.
    ''' </summary>
    Public Overridable Function indLinearRegressionSlope(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afSlope() As Single, ByRef afIntercept() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indLinearRegressionSlopeHistogram(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, nMAPeriods1 As Integer, nMAPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indMACD takes two Integer periods and indMACDHistogram adds a third, all passed by position.
    ''' </summary>
    Public Overridable Function indMACD(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMACDHistogram(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, nPeriods3 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMACrossOverCount(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, nLookBack As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Unlike the others, this function reads from oDP instead of arrays and returns lStart and
    ''' lNumRec ByRef, so the range is an output here. This base leaves both values and afOut as the
    ''' caller passed them.
    ''' </summary>
    Public Overridable Function indMarketBreadth(nIndicator As enuMarketBreadthIndicator, nExchange As enuMarketBreadthExchange, oDP As CNSDPBase, ByRef afOut() As Single, ByRef lStart As Integer, ByRef lNumRec As Integer) As Boolean
        Return False
    End Function
    Public Overridable Function indMarketFacilitationIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMassIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Returns the value itself rather than a success flag. This base gives 0 for any input,
    ''' including an empty range, and indMin does the same.
    ''' </summary>
    Public Overridable Function indMax(lStart As Integer, lNumRec As Integer, afData() As Single) As Single
        Return 0
    End Function
    Public Overridable Function indMin(lStart As Integer, lNumRec As Integer, afData() As Single) As Single
        Return 0
    End Function
    ''' <summary>
    ''' Returns the result array instead of filling a ByRef one. This base returns Nothing, so a
    ''' caller that indexes the result must check for Nothing first, and indMinArray works the same
    ''' way.
    ''' </summary>
    Public Overridable Function indMaxArray(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single) As Single()
        Return Nothing
    End Function
    Public Overridable Function indMinArray(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single) As Single()
        Return Nothing
    End Function
    Public Overridable Function indMedianPrice(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMidPoint(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' nType is a plain Integer, not an enum, so the compiler does not limit its values. nMethod in
    ''' indVolAccumulation and indTSA is the same.
    ''' </summary>
    Public Overridable Function indMode(lStart As Integer, lNumRec As Integer, nPeriods As Integer, nType As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMomentum(lStart As Integer, lNumRec As Integer, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMoneyFlowIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indMovingAverageAdaptive(lStart As Integer, lNumRec As Integer, afData() As Single, nFastPeriods As Integer, nSlowPeriods As Integer, nEffPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Takes separate percentages above and below, while indPriceEnvelopes takes a single fPercent.
    ''' </summary>
    Public Overridable Function indMovingAverageEnvelope(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, nOffset As Integer, fPctAbove As Single, fPctBelow As Single, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Also returns its array directly with nPeriods before the data, and gives Nothing in this
    ''' base. indMovingMinimum matches it.
    ''' </summary>
    Public Overridable Function indMovingMaximum(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single) As Single()
        Return Nothing
    End Function
    Public Overridable Function indMovingMinimum(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single) As Single()
        Return Nothing
    End Function
    ''' <summary>
    ''' indNegVolumeIndex, indOnBalanceVol and indPosVolumeIndex share this close-and-volume
    ''' signature, so a call can switch between them without other changes.
    ''' </summary>
    Public Overridable Function indNegVolumeIndex(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indOnBalanceVol(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' fStep and fMax are adjacent Singles, so swapping them compiles.
    ''' </summary>
    Public Overridable Function indParabolicSAR(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, fStep As Single, fMax As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indPercentageVolumeOscillator and indVolOsc take the same volume array and two Integer
    ''' periods in the same order.
    ''' </summary>
    Public Overridable Function indPercentageVolumeOscillator(lStart As Integer, lNumRec As Integer, afVolume() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indPosVolumeIndex(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indPriceEnvelopes(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, fPercent As Single, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indPriceOscillator(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indPriceRateOfChange(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Takes the series object instead of a start, a count and arrays, as indTSA also does. Nothing
    ''' in this base reads oDP.
    ''' </summary>
    Public Overridable Function indR2VRatio(oDP As CNSDPBase, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The exponent is a Double and comes before the data array.
    ''' </summary>
    Public Overridable Function indRaiseToPower(lStart As Integer, lNumRec As Integer, dExponent As Double, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Fills three outputs: afHighOut, afLowOut and afCum. nLBMin and nLBMax are adjacent Integers,
    ''' so swapping them compiles.
    ''' </summary>
    Public Overridable Function indRandomWalk(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nLBMin As Integer, nLBMax As Integer, ByRef afHighOut() As Single, ByRef afLowOut() As Single, ByRef afCum() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indRelStrengthIndex(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' nUnit takes an enuUnitType, and afRef follows afData as in indBeta.
    ''' </summary>
    Public Overridable Function indRelativeStrength(lStart As Integer, lNumRec As Integer, nPeriods As Integer, nUnit As enuUnitType, afData() As Single, afRef() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indRelativeVolatilityIndex(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, nStdDevPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indRunningAveragePrice(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indSimpleMovAvg(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The outputs come in lower, middle, upper order, and three adjacent Integer settings come
    ''' before them.
    ''' </summary>
    Public Overridable Function indStandardErrorBands(lStart As Integer, lNumRec As Integer, afData() As Single, nLRPeriods As Integer, nSmoothingPeriods As Integer, nOffset As Integer, ByRef afLower() As Single, ByRef afMiddle() As Single, ByRef afUpper() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indStdDev(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' The three Integer periods come in K, slow K, D order, and the outputs are afK then afD.
    ''' </summary>
    Public Overridable Function indStochastic(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriodK As Integer, nPeriodKSlow As Integer, nPeriodD As Integer, ByRef afK() As Single, ByRef afD() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indSummation(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Reads oDP and afData without a start and count. Its settings alternate between Integer,
    ''' Boolean and Single, and the adjacent fMinScale and fMaxScale can be swapped without a
    ''' compile error.
    ''' </summary>
    Public Overridable Function indTSA(oDP As CNSDPBase, afData() As Single, nSegmentPeriod As Integer, nPeriodsInSegment As Integer, nMethod As Integer, bAutoScale As Boolean, nAutomaticBars As Integer, fMinScale As Single, fMaxScale As Single, nSegmentsLookback As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTimeSeriesForecast(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTradingChannelIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indTradingRange reads high and low only, and indTradingRangeToClose adds the close array.
    ''' </summary>
    Public Overridable Function indTradingRange(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTradingRangeToClose(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTrendIntensityIndex(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTriangularMovingAverage(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTrix(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indTrixMomentum(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' indTypicalPrice and indWeightedClose share the high, low, close signature, so either one
    ''' fits the same call site.
    ''' </summary>
    Public Overridable Function indTypicalPrice(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' Three Integer periods in a row, all passed by position.
    ''' </summary>
    Public Overridable Function indUltimateOscillator(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, nPeriods3 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVerticalHorizontalFilter(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVolAccumulation(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, nPeriods As Integer, nMethod As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVolOsc(lStart As Integer, lNumRec As Integer, afVolume() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVolatilityBreakout(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' fRange is its only Single setting. The outputs come as upper, lower, then range.
    ''' </summary>
    Public Overridable Function indVolatilityBreakoutRange(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fRange As Single, ByRef afUpper() As Single, ByRef afLower() As Single, ByRef afRange() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVolatilityPriceRatio(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVolatilityRatio(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indVolumePriceTrend(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indWeightedClose(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indWeightedMovAvg(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indWildersVolatility(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    Public Overridable Function indWillR(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function
    ''' <summary>
    ''' A subclass that overrides only some functions leaves the rest returning False, 0 or Nothing
    ''' as in this base.
    ''' </summary>
    Public Overridable Function indZeroLagExponentialMovingAverage(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Return False
    End Function

End Class
