' Exposes indicator functions to the scripting language, mostly as overload pairs. In each pair,
' one overload reads its series from SymbolData and forwards them to the other, which takes
' explicit arrays and runs their full range through a matching moIndicators routine. Every array
' overload follows the same pattern. It calls the routine from index 0 over the whole input. If
' the routine reports failure, it returns a zero-filled array of input length. Otherwise it passes
' the result through CIndicatorLib.CleanData. Either failure raises _SetVBAFailure. The MACD
' trigger chains two routines, and both crossover-count names end in MAXoverCount.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTIndi2016

Partial Public Module _modIndicators

    ''' <summary>
    ''' Returns one value per input element. indLinearRegressionSlope fills two arrays by reference,
    ''' and only afOut goes back to the caller. On routine failure the result is all zeros, so a
    ''' 50-element series still yields indices 0 to 49, each 0.
    ''' </summary>
    <Editor.CProperty("LNREG_SLOPE", "OTIndi2016.CLinearRegressionSlope", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function LinearRegressionSlope(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        ' Starts empty and is handed to FilterNativeException while the exception filter runs;
        ' whatever it holds afterwards is appended to the logged stack trace under the native-info
        ' heading.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut2() As Single, afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            ' Starting at 0 with the full array length makes the routine process every element of
            ' afData, not a window of it.
            nStartIndex = 0
            nNumElements = afData.Length
            ' The routine reports success through its Boolean result, and it writes its outputs
            ' into afOut and afOut2. Both are Nothing until this call assigns them.
            If Not moIndicators.indLinearRegressionSlope(nStartIndex, nNumElements, nPeriods, afData, afOut, afOut2) Then
                _SetVBAFailure(True)
                ' ReDim to Length - 1 gives exactly Length elements, each defaulting to 0 for
                ' Single, so callers still receive an array aligned with the input; an empty input
                ' gives ReDim afOut(-1), which is an empty array.
                ReDim afOut(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                ' CleanData returned False: the flag is raised, but the array it processed is
                ' still returned below, unlike the zero-filled fallback branch.
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            ' A When filter runs before the stack unwinds, which is why
            ' Marshal.GetExceptionPointers can still see the faulting context. Exceptions the
            ' filter rejects are not caught and propagate. After logging, the function reaches End
            ' Function with no Return, so the caller receives Nothing instead of an array.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Close-series overload. It carries the same CProperty arguments as its array overload, as
    ''' each pair in this module does. Because it has its own Try, an exception rejected by the
    ''' inner overload's filter is filtered again here.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("LNREG_HIST", "OTIndi2016.CLinearRegressionSlopeHist", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Function LinearRegressionSlopeHistogram(ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' If the inner overload caught and logged an exception, it returns Nothing, and that
            ' Nothing passes straight through this Return.
            Return LinearRegressionSlopeHistogram(SymbolData.ArrClose, nPeriods, nMAPeriods1, nMAPeriods2)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Follows the same pattern as LinearRegressionSlope. Here the routine takes the data array
    ''' before the three period counts and produces a single output array, so there is no second
    ''' output to drop.
    ''' </summary>
    <Editor.CProperty("LNREG_HIST", "OTIndi2016.CLinearRegressionSlopeHist", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function LinearRegressionSlopeHistogram(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nMAPeriods1 As Integer, ByVal nMAPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afData.Length
            ' The argument order differs from the slope routine, with data first and then
            ' nPeriods, nMAPeriods1 and nMAPeriods2. Keep each routine's order as written when
            ' editing.
            If Not moIndicators.indLinearRegressionSlopeHistogram(nStartIndex, nNumElements, afData, nPeriods, nMAPeriods1, nMAPeriods2, afOut) Then
                _SetVBAFailure(True)
                ' Same fallback as above: one zero per input element, so a failed histogram still
                ' lines up with afData index by index.
                ReDim afOut(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the close-based overloads, this one defaults to the low series.
    ''' </summary>
    <Editor.CProperty("LLV", "OTIndi2016.CLowestLow", "Indicator", "", "", "L", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function LowestLow(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return LowestLow(SymbolData.ArrLow, nPeriods)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' indLowestLow takes a single period count after the data. Start index and element count are
    ''' fixed at 0 and the full length, as in the other array overloads.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("LLV", "OTIndi2016.CLowestLow", "Indicator", "", "", "L", Editor.CProperty.enuLongsShorts.Both)> _
    Function LowestLow(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afData.Length
            ' A False result means afOut was not usable, and the branch below replaces it outright
            ' instead of cleaning it.
            If Not moIndicators.indLowestLow(nStartIndex, nNumElements, afData, nPeriods, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Close-series overload; both period counts pass through unchanged and in the same order.
    ''' </summary>
    <Editor.CProperty("MACD", "OTIndi2016.CMACD", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MovingAverageConvergenceDivergence(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MovingAverageConvergenceDivergence(SymbolData.ArrClose, nPeriods1, nPeriods2)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Single-stage MACD over the whole array. The trigger function below reuses the same indMACD
    ''' call as its first stage.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MACD", "OTIndi2016.CMACD", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Function MovingAverageConvergenceDivergence(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afData.Length
            ' On success afOut holds the routine's output. Only then does CleanData see it; on
            ' failure it is rebuilt as zeros.
            If Not moIndicators.indMACD(nStartIndex, nNumElements, afData, nPeriods1, nPeriods2, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Close-series overload of the three-period trigger.
    ''' </summary>
    <Editor.CProperty("MACD_Trigger", "", "Indicator", "12,26,9", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MovingAverageConvergenceDivergenceTrigger(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MovingAverageConvergenceDivergenceTrigger(SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Computes the MACD line into afOut1, then an exponential moving average of that line over
    ''' nPeriods3 into afOut. Both stages must succeed; otherwise a zero-filled array of afData's
    ''' length is returned.
    ''' </summary>
    <Editor.CProperty("MACD_Trigger", "", "Indicator", "12,26,9", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MovingAverageConvergenceDivergenceTrigger(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut1() As Single, afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afData.Length
            ' AndAlso short-circuits, so indExpMovAvg and the afOut1.Length read run only after
            ' indMACD succeeds, and an unassigned afOut1 is never touched. The second stage starts
            ' at 0 and spans afOut1's own length, so its output follows the length the first stage
            ' produced.
            If moIndicators.indMACD(nStartIndex, nNumElements, afData, nPeriods1, nPeriods2, afOut1) AndAlso _
                moIndicators.indExpMovAvg(0, afOut1.Length, afOut1, nPeriods3, afOut) Then

                ' Only the final smoothed array is cleaned, and afOut1 feeds the moving average as
                ' the first stage left it. A False result still returns afOut.
                If Not CIndicatorLib.CleanData(afOut) Then
                    _SetVBAFailure(True)
                End If

                Return afOut

            Else
                ' A failure in either stage lands here. The fallback is sized from afData, not
                ' afOut1, so its length always matches the input series.
                _SetVBAFailure(True)
                ReDim afOut(afData.Length - 1)
                Return afOut
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Routes straight to MAXoverCount on the close series instead of to its own array overload, so
    ''' both names give the same result for the same arguments.
    ''' </summary>
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MACrossOverCount(ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MAXoverCount(SymbolData.ArrClose, nPeriods, nLookBack)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Also delegates to MAXoverCount, so all four MA_XOCOUNT entry points end in the one
    ''' indMACrossOverCount call below.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Function MACrossOverCount(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' The callee has its own Catch, so a failure it logged returns Nothing here; this
            ' outer filter sees only exceptions the inner one rejected.
            Return MAXoverCount(afData, nPeriods, nLookBack)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Close-series overload under the MAXoverCount name, identical in effect to the parameter-only
    ''' MACrossOverCount overload.
    ''' </summary>
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MAXoverCount(ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MAXoverCount(SymbolData.ArrClose, nPeriods, nLookBack)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The only overload among the four that computes the crossover count itself; the others reach
    ''' it by delegation.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MA_XOCOUNT", "", "Indicator", "14,100", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Function MAXoverCount(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nLookBack As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afData.Length
            ' nPeriods and nLookBack are forwarded in that order after the data; swapping them
            ' changes the result without any compile error, since both are Integer.
            If Not moIndicators.indMACrossOverCount(nStartIndex, nNumElements, afData, nPeriods, nLookBack, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Close-series overload of the three-period histogram.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MACD_HIST", "OTIndi2016.CMACDHistogram", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Function MovingAverageConvergenceDivergenceHistogram(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MovingAverageConvergenceDivergenceHistogram(SymbolData.ArrClose, nPeriods1, nPeriods2, nPeriods3)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Unlike the trigger, this gets its three-period result from one routine call, so there is a
    ''' single success check before CleanData.
    ''' </summary>
    <Editor.CProperty("MACD_HIST", "OTIndi2016.CMACDHistogram", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MovingAverageConvergenceDivergenceHistogram(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afData.Length
            ' On failure, afOut is replaced by zeros of afData's length, whatever the routine may
            ' have left in it.
            If Not moIndicators.indMACDHistogram(nStartIndex, nNumElements, afData, nPeriods1, nPeriods2, nPeriods3, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afData.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters; it reads the high, low and volume series from SymbolData and passes
    ''' them in that order.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MAFI", "OTIndi2016.CMarketFacilitationIndex", "Indicator", "", "", "H,L,V", Editor.CProperty.enuLongsShorts.Both)> _
    Function MarketFacilitationIndex() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MarketFacilitationIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrVolume)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Needs three parallel input arrays and no period count.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MAFI", "OTIndi2016.CMarketFacilitationIndex", "Indicator", "", "", "H,L,V", Editor.CProperty.enuLongsShorts.Both)> _
    Function MarketFacilitationIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afVolume() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            ' Only afHigh's length sets nNumElements and the fallback size, so afLow and afVolume
            ' are treated as parallel arrays counted by afHigh. For 200 highs the routine is told
            ' 200 elements, and a failure returns 200 zeros.
            nNumElements = afHigh.Length
            If Not moIndicators.indMarketFacilitationIndex(nStartIndex, nNumElements, afHigh, afLow, afVolume, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afHigh.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Reads the high and low series from SymbolData and forwards both period counts unchanged.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MASSI", "OTIndi2016.CMassIndex", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)> _
    Function MassIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MassIndex(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods1, nPeriods2)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Two input series and two period counts; the series come before the counts in both this
    ''' signature and the routine call.
    ''' </summary>
    <Editor.CProperty("MASSI", "OTIndi2016.CMassIndex", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function MassIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            ' As in MarketFacilitationIndex, the element count and the fallback length come from
            ' afHigh alone.
            nNumElements = afHigh.Length
            If Not moIndicators.indMassIndex(nStartIndex, nNumElements, afHigh, afLow, nPeriods1, nPeriods2, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afHigh.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Reads high and low from SymbolData; there is no period argument.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MP", "OTIndi2016.CMedianPrice", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)> _
    Function MedianPrice() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return MedianPrice(SymbolData.ArrHigh, SymbolData.ArrLow)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Two parallel arrays in, one output per element out.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MP", "OTIndi2016.CMedianPrice", "Indicator", "", "", "H,L", Editor.CProperty.enuLongsShorts.Both)> _
    Function MedianPrice(ByVal afHigh() As Single, ByVal afLow() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            ' afHigh's length again drives the count, so afLow is read over the same number of
            ' elements.
            nNumElements = afHigh.Length
            If Not moIndicators.indMedianPrice(nStartIndex, nNumElements, afHigh, afLow, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afHigh.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Close-series overload of the single-period indicator.
    ''' </summary>
    <Editor.CProperty("MOM", "OTIndi2016.CMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Function Momentum(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return Momentum(SymbolData.ArrClose, nPeriods)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The input here is named afClose, but any single series can be passed; its length drives both
    ''' the routine call and the zero-filled fallback.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("MOM", "OTIndi2016.CMomentum", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.Both)> _
    Function Momentum(ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afOut() As Single, nStartIndex As Integer, nNumElements As Integer

            nStartIndex = 0
            nNumElements = afClose.Length
            ' Same contract as the other array overloads: True means afOut holds one value per
            ' element and goes on to CleanData.
            If Not moIndicators.indMomentum(nStartIndex, nNumElements, afClose, nPeriods, afOut) Then
                _SetVBAFailure(True)
                ReDim afOut(afClose.Length - 1)
            ElseIf Not CIndicatorLib.CleanData(afOut) Then
                _SetVBAFailure(True)
            End If

            Return afOut

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

End Module
