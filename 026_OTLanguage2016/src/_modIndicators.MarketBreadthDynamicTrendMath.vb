' Exposes script-callable functions that wrap calls on the shared moIndicators object and return
' one Single value per bar; each carries COTLanguageFunctions and a CProperty tag. Each function
' other than the parameterless CumulativeSum follows the same path: call an indicator routine that
' hands back afRet through its argument list, run CIndicatorLib.CleanData over the result on
' success, and on failure call _SetVBAFailure(True) and return a zero-filled array. The market
' breadth group reads its data from the shared SymbolData and sizes output to SymbolData.NumRec.
' The trend and math group sizes output from the caller's input array. Exceptions are logged
' through LogError only when FilterNativeException accepts them in the When clause.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTIndi2016
Imports Editor

Partial Public Module _modIndicators

#Region " Market Breadth Indicators"

    ''' <summary>
    ''' Breadth series come from SymbolData, not from an argument array, so every length check and
    ''' fallback in this group is tied to SymbolData.NumRec.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MB_MCO", "OTIndi2016.CMarketBreadthMCO", "Market Breadth")> _
    Public Function MB_McClellanOscillator(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        ' ** Returns the McClellan Oscillator for the given exchange. Specify a
        ' ** valid exchange using and enuMarketter exchanges NYSE, Nasdaq or OTC.
        Dim sNativeExceptionInfo As String = String.Empty
        ' Left unassigned here; indMarketBreadth supplies the array through this argument. The
        ' code below reads afRet.Length with no Nothing check, so a True result is taken to mean
        ' afRet was filled.
        Dim afRet() As Single
        ' nbRet and nPeriodsBack are passed to the call and not read again in this function,
        ' unlike the put-call functions, which hand them on to the moving average.
        Dim nbRet As Integer
        Dim nPeriodsBack As Integer
        Try
            ' The caller's exchange picks the market and the indicator kind is fixed to enuMCO. No
            ' range check is made on nExchange here, so any invalid value is left to
            ' indMarketBreadth.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuMCO, nExchange, SymbolData, afRet, nPeriodsBack, nbRet) Then
                ' Only the Boolean from indMarketBreadth decides failure in the breadth functions;
                ' CleanData's own return value is not consulted here, unlike the math functions.
                CIndicatorLib.CleanData(afRet)
                ' Pads a short result so the script sees one value per record. Example: 250 values
                ' with NumRec 260 keeps indices 0 to 249 and adds 250 to 259 as 0. A result
                ' already at or above NumRec is returned unchanged.
                If afRet.Length < SymbolData.NumRec Then
                    ReDim Preserve afRet(SymbolData.NumRec - 1)
                End If
            Else
                ' Flags the failure for the script runtime, then builds a zero-filled array so
                ' callers still get NumRec elements; NumRec 0 gives an empty array rather than
                ' Nothing.
                _SetVBAFailure(True)
                ReDim afRet(SymbolData.NumRec - 1)
            End If
            ' Setting the function name is the last step in Try, so whenever the Catch below runs,
            ' the return value was never set and the caller receives Nothing.
            MB_McClellanOscillator = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' This runs only when FilterNativeException accepts the exception.
            ' Marshal.GetExceptionPointers is only meaningful inside the When filter, before the
            ' stack unwinds, which is why the native details are gathered there into sNativeExceptionInfo.
            ' Exceptions the filter rejects pass on to the caller unlogged.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same flow as MB_McClellanOscillator, with the indicator kind switched to enuMSI.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MB_MSI", "OTIndi2016.CMarketBreadthMSI", "Market Breadth")> _
    Public Function MB_McClellanSummationIndex(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()
        ' ** Returns the McClellan Summation Index for the given exchange. Specify a
        ' ** valid exchange using and enuMarketBreadth exchanges NYSE, Nasdaq or OTC.
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afRet() As Single
        Dim nbRet As Integer
        Dim nPeriodsBack As Integer

        Try
            ' nExchange is forwarded unchanged, so the same value selects the market for both
            ' McClellan functions.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuMSI, nExchange, SymbolData, afRet, nPeriodsBack, nbRet) Then
                CIndicatorLib.CleanData(afRet)
                ' Padding adds trailing zeros up to NumRec; earlier values are kept in place.
                If afRet.Length < SymbolData.NumRec Then
                    ReDim Preserve afRet(SymbolData.NumRec - 1)
                End If
            Else
                ' Zero-filled fallback of NumRec elements after the failure flag is set.
                _SetVBAFailure(True)
                ReDim afRet(SymbolData.NumRec - 1)
            End If
            ' Return is set only on this line, so an exception caught below leaves the result as
            ' Nothing.
            MB_McClellanSummationIndex = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' Logs the managed stack trace followed by the native details that the filter wrote
            ' into sNativeExceptionInfo.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The put-call functions chain two calls: the raw ratio series goes into afTemp, then a simple
    ''' moving average of it with nPeriods goes into afRet.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MB_PCRE", "OTIndi2016.CMarketBreadthPCRE", "Market Breadth")> _
    Public Function MB_PutCallRatioEquities(ByVal nPeriods As Integer) As Single()
        ' ** Returns an n-Period Simple Moving Average of the Put-Call Ratio for equities.
        Dim sNativeExceptionInfo As String = String.Empty
        ' afTemp holds the raw ratio and is never returned; afRet holds the averaged series that
        ' the script receives.
        Dim afRet() As Single, afTemp() As Single
        Dim nbRet As Integer
        Dim nPeriodsBack As Integer

        Try
            ' Exchange 0 is passed because these functions take no exchange argument. AndAlso
            ' skips the moving average when the first call fails, and nPeriodsBack and nbRet from
            ' the first call go straight into indSimpleMovAvg as its first two arguments.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuPCRE, 0, SymbolData, afTemp, nPeriodsBack, _
                nbRet) AndAlso moIndicators.indSimpleMovAvg(nPeriodsBack, nbRet, afTemp, _
                nPeriods, afRet) Then
                ' Cleaning and padding apply to the averaged series only, never to afTemp.
                CIndicatorLib.CleanData(afRet)
                If afRet.Length < SymbolData.NumRec Then
                    ReDim Preserve afRet(SymbolData.NumRec - 1)
                End If
            Else
                ' Reached if either call returns False; the fallback is the same zero array
                ' whichever step failed.
                _SetVBAFailure(True)
                ReDim afRet(SymbolData.NumRec - 1)
            End If
            MB_PutCallRatioEquities = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same two-step flow as MB_PutCallRatioEquities, with the indicator kind enuPCRI.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MB_PCRI", "OTIndi2016.CMarketBreadthPCRI", "Market Breadth")> _
    Public Function MB_PutCallRatioIndexes(ByVal nPeriods As Integer) As Single()
        ' ** Returns an n-Period Simple Moving Average of the Put-Call Ratio for indexes.
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afRet() As Single, afTemp() As Single
        Dim nbRet As Integer
        Dim nPeriodsBack As Integer

        Try
            ' nPeriods reaches only the moving-average step; the raw ratio call does not receive
            ' it.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuPCRI, 0, SymbolData, afTemp, nPeriodsBack, _
                nbRet) AndAlso moIndicators.indSimpleMovAvg(nPeriodsBack, nbRet, afTemp, _
                nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
                If afRet.Length < SymbolData.NumRec Then
                    ReDim Preserve afRet(SymbolData.NumRec - 1)
                End If
            Else
                ' Failure from either step sets the flag and returns NumRec zeros.
                _SetVBAFailure(True)
                ReDim afRet(SymbolData.NumRec - 1)
            End If
            MB_PutCallRatioIndexes = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same two-step flow as the other put-call functions, with the indicator kind enuPCRT.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MB_PCRT", "OTIndi2016.CMarketBreadthPCRT", "Market Breadth")> _
    Public Function MB_PutCallRatioTotal(ByVal nPeriods As Integer) As Single()
        ' ** Returns an n-Period Simple Moving Average of the Put-Call Ratio for all put and call options.
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afRet() As Single, afTemp() As Single
        Dim nbRet As Integer
        Dim nPeriodsBack As Integer

        Try
            ' Order matters: afTemp must come out of indMarketBreadth before indSimpleMovAvg can
            ' read it, which AndAlso guarantees.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuPCRT, 0, SymbolData, afTemp, nPeriodsBack, _
                nbRet) AndAlso moIndicators.indSimpleMovAvg(nPeriodsBack, nbRet, afTemp, _
                nPeriods, afRet) Then
                CIndicatorLib.CleanData(afRet)
                If afRet.Length < SymbolData.NumRec Then
                    ReDim Preserve afRet(SymbolData.NumRec - 1)
                End If
            Else
                ' Fallback matches the other put-call functions: flag set, NumRec zeros.
                _SetVBAFailure(True)
                ReDim afRet(SymbolData.NumRec - 1)
            End If
            MB_PutCallRatioTotal = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Takes no arguments: the kind is enuVIX and the exchange slot is 0, so the output depends
    ''' only on SymbolData.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MB_VIX", "OTIndi2016.CMarketBreadthVIX", "Market Breadth")> _
    Public Function MB_VolatilityIndex() As Single()
        ' ** Returns the Chicago Board of Exchange VIX index,
        ' ** aka market volatility index!.
        Dim sNativeExceptionInfo As String = String.Empty
        Dim afRet() As Single
        Dim nbRet As Integer
        Dim nPeriodsBack As Integer
        Try
            ' A single call with no averaging, unlike the put-call functions, so the series is
            ' returned as indMarketBreadth produced it after cleaning.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuVIX, 0, SymbolData, afRet, nPeriodsBack, nbRet) Then
                CIndicatorLib.CleanData(afRet)
                ' Pads with trailing zeros to NumRec when the series is shorter.
                If afRet.Length < SymbolData.NumRec Then
                    ReDim Preserve afRet(SymbolData.NumRec - 1)
                End If
            Else
                ' Failure flag plus a zero array of NumRec elements.
                _SetVBAFailure(True)
                ReDim afRet(SymbolData.NumRec - 1)
            End If
            MB_VolatilityIndex = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

#Region " 5 The Dynamic Trend"

    ''' <summary>
    ''' The three TimeSegmentedAnalysis overloads share the TSA script name and differ in what they
    ''' pass to indTSA's flag, bar-count and scale arguments. This one passes True with the caller's
    ''' nAutomaticBars and a fixed scale of 0 to 100.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("TSA", "OTIndi2016.CDynamicTrend", "Indicator", "", "", "C")> _
    Public Function TimeSegmentedAnalysis(ByVal afData() As Single, ByVal nSegmentPeriod As Integer, ByVal nPeriodsInSegments As Integer, ByVal nMethod As Integer, ByVal nSegmentsLookback As Integer, ByVal nAutomaticBars As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single

        Try
            nStart = 0
            nEnd = afData.Length
            ' Argument order: SymbolData, series, segment period, periods per segment, method,
            ' True, nAutomaticBars, scale bounds 0 and 100, segment lookback, then the output
            ' array.
            If moIndicators.indTSA(SymbolData, afData, nSegmentPeriod, nPeriodsInSegments, _
                nMethod, True, nAutomaticBars, 0, 100, nSegmentsLookback, afRet) Then
                ' Unlike the breadth functions, a False from CleanData also flags failure, but the
                ' cleaned afRet is still returned rather than replaced with zeros.
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Failure output matches the input length, not SymbolData.NumRec; an empty afData
                ' gives an empty array.
                ReDim afRet(afData.Length - 1)
            End If
            TimeSegmentedAnalysis = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The caller sets both scale bounds here; the flag is False and 1000 goes in the slot where
    ''' the first overload passes nAutomaticBars.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("TSA", "OTIndi2016.CDynamicTrend", "Indicator", "", "", "C")> _
    Public Function TimeSegmentedAnalysis(ByVal afData() As Single, ByVal nSegmentPeriod As Integer, ByVal nPeriodsInSegment As Integer, ByVal nMethod As Integer, ByVal nSegmentsLookback As Integer, ByVal fMinimumScale As Single, ByVal fMaximumScale As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single

        Try
            nStart = 0
            nEnd = afData.Length
            ' fMinimumScale and fMaximumScale are forwarded as given with no check that the
            ' minimum is below the maximum.
            If moIndicators.indTSA(SymbolData, afData, _
                nSegmentPeriod, nPeriodsInSegment, nMethod, False, _
                                        1000, fMinimumScale, fMaximumScale, nSegmentsLookback, afRet) Then
                ' A CleanData failure sets the flag but keeps the computed output.
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Zero fallback sized to afData, as in the other overloads.
                ReDim afRet(afData.Length - 1)
            End If
            TimeSegmentedAnalysis = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Shortest form: flag False, 1000 in the bars slot, and both scale bounds 0, so indTSA
    ''' receives a zero-width range instead of the first overload's 0 to 100.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("TSA", "OTIndi2016.CDynamicTrend", "Indicator", "", "", "C")> _
    Public Function TimeSegmentedAnalysis(ByVal afData() As Single, ByVal nSegmentPeriod As Integer, ByVal nPeriodsInSegment As Integer, ByVal nMethod As Integer, ByVal nSegmentsLookback As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single

        Try
            nStart = 0
            nEnd = afData.Length
            If moIndicators.indTSA(SymbolData, afData, _
                nSegmentPeriod, nPeriodsInSegment, _
                nMethod, False, 1000, 0, 0, nSegmentsLookback, afRet) Then
                ' Same CleanData handling as the other TSA overloads.
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            TimeSegmentedAnalysis = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

#Region " 11 Math "

    ''' <summary>
    ''' The math functions pass nStart 0 and nEnd set to the last index, so the indicator routine is
    ''' given the whole array.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ABS", "", "Math")> _
    Public Function Absolute(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            ' Example: a 5-element array gives nStart 0 and nEnd 4. An empty array gives nEnd -1,
            ' an end index below the start.
            nEnd = afData.Length - 1
            If moIndicators.indAbsoluteValue(nStart, nEnd, afData, afRet) Then
                ' A False from CleanData flags failure but keeps the computed array.
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Zero-filled array of the input length, so the script still gets one value per
                ' input element.
                ReDim afRet(afData.Length - 1)
            End If
            Absolute = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Wraps indACoSine with the same range, cleaning and fallback rules as Absolute.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ACOS", "", "Math")> _
    Public Function Acosine(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            If moIndicators.indACoSine(nStart, nEnd, afData, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Acosine = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Wraps indASine with the same range, cleaning and fallback rules as Absolute.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ASIN", "", "Math")> _
    Public Function Asine(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            If moIndicators.indASine(nStart, nEnd, afData, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Asine = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Wraps indATan with the same range, cleaning and fallback rules as Absolute.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ATAN", "", "Math")> _
    Public Function Atangent(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            If moIndicators.indATan(nStart, nEnd, afData, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            Atangent = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Takes two input series; the range and the fallback size both come from afData1 alone, and
    ''' afData2 is passed through with no length comparison.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("ATAN2", "", "Math")> _
    Public Function Atangent2(ByVal afData1() As Single, ByVal afData2() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            ' Example: afData1 of 10 elements and afData2 of 8 still gives nEnd 9.
            nEnd = afData1.Length - 1
            If moIndicators.indATan2(nStart, nEnd, afData1, afData2, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Fallback length follows afData1, whatever the length of afData2.
                ReDim afRet(afData1.Length - 1)
            End If
            Atangent2 = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Wraps indCoSine with the same range, cleaning and fallback rules as Absolute.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("COS", "", "Math")> _
    Public Function CoSine(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            If moIndicators.indCoSine(nStart, nEnd, afData, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            CoSine = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Wraps indCoSineH with the same range, cleaning and fallback rules as Absolute.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("COSH", "", "Math")> _
    Public Function CoSineH(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            If moIndicators.indCoSineH(nStart, nEnd, afData, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            CoSineH = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Parameterless form: fetches the close series through SymbolData.ArrClose() and defers to the
    ''' array overload, which does its own failure flagging and zero fill.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("CUMSUM", "", "Math")> _
    Public Function CumulativeSum() As Single()
        ' ** Cumulative sum of the ClosePrice array.
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The inner call has its own Try and filter, so an exception it accepts is logged
            ' there and this line receives Nothing. This Catch sees only exceptions from ArrClose
            ' or ones the inner filter rejected.
            CumulativeSum = CumulativeSum(SymbolData.ArrClose())

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Array form that the parameterless CumulativeSum forwards to; it can also be called directly
    ''' from a script with any series.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("CUMSUM", "", "Math")> _
    Public Function CumulativeSum(ByVal afData() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            ' indCumulativeSum receives the full index range 0 to the last index, so the total
            ' runs across the whole input.
            If moIndicators.indCumulativeSum(nStart, nEnd, afData, afRet) Then
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Fallback is a zero array of the input length after the failure flag is set.
                ReDim afRet(afData.Length - 1)
            End If
            CumulativeSum = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Wraps indExponential with the same range, cleaning and fallback rules as the other math
    ''' functions.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("EXP", "", "Math")> _
    Public Function Exponential(ByVal afData() As Single) As Single()
        ' ** Returns an the natural anti-log of the data. This is a simple 
        ' ** math function and  is for consistency.
        Dim sNativeExceptionInfo As String = String.Empty
        Dim nStart As Integer, nEnd As Integer
        Dim afRet() As Single
        Try
            nStart = 0
            nEnd = afData.Length - 1
            If moIndicators.indExponential(nStart, nEnd, afData, afRet) Then
                ' A False from CleanData flags failure while the computed values are still
                ' returned.
                If Not CIndicatorLib.CleanData(afRet) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ReDim afRet(afData.Length - 1)
            End If
            ' Return is set only here, so a caught exception leaves the result as Nothing, as in
            ' every other function in this module.
            Exponential = afRet

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

End Module
