Imports DrasaDex.modGlobals
Imports DrasaDex.COTSymbolData
Imports DrasaDex.modOTError

Partial Public Module _modIndicators

#Region " Private Module Vars "
#End Region

#Region "Indicators"


    '=========================================================================
    ' Vertical Horizontal Filter
    '
    ' Input:  Array price data to base calculations on.
    '         Number of bars to use in calculation.
    ' Return: Array of values containing Vertical Horizontal Filter data.
    '         array contains EMPTY values for the warmup periods.
    '=========================================================================
    <Editor.CProperty("VHF", "OTIndi2016.CVerticalHorizontalFilter", "Indicator", "", "", "C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VerticalHorizontalFilter(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
        ' Passed to FilterNativeException in the Catch filter. It starts empty so the log text
        ' built below always has a string to append.
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            ' Calculation starts at the first bar, so output index i lines up with input index i.
            nBegin = 0
            ' The whole input array is handed to the library. An empty array gives a count of
            ' zero.
            nCount = afData.Length

            ' A False result means the library produced no usable output. The Else branch then
            ' supplies a fallback array of the same length.
            If moIndicators.indVerticalHorizontalFilter(nBegin, nCount, afData, nPeriods, afOutVector) Then
                ' A cleaning failure flags the script as failed but still returns the computed
                ' vector. Callers must check the failure flag rather than rely on a Nothing
                ' result.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                ' The failure flag is raised before the fallback array is built, so a script sees
                ' the failure even though it gets an array back.
                _SetVBAFailure(True)
                ' Zero-filled fallback sized to the input, so callers can keep indexing bar by
                ' bar. For an empty input the upper bound is -1, which gives an empty array.
                ReDim afOutVector(afData.Length - 1)
            End If
            ' Either the cleaned library output or the zero-filled fallback. This path never
            ' returns Nothing.
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' On this path the function ends without a Return, so the caller receives Nothing
            ' rather than an array. Err is populated by the VB runtime on entering the Catch.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volatility Breakout
    '
    ' Input:  Previous periods to use in calculation.
    '         Current periods to use in calculation.
    ' Return: Array of Volatility Breakout values for the latest quote.
    '=========================================================================
    <Editor.CProperty("VTY_BREAK", "OTIndi2016.CVolatilityBreakout", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolatilityBreakout(ByVal nPeriods1 As Integer, _
                                       ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            ' Reads the current symbol's bar arrays at call time and delegates to the array
            ' overload. That overload handles its own library failures. This Try only catches what
            ' escapes it, such as errors while fetching the arrays.
            Return VolatilityBreakout(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods1, nPeriods2)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    '=========================================================================
    ' Volatility Breakout
    '
    ' Input:  Array with open data to calculation.
    '         Array with high data to calculation.
    '         Array with low data to calculation.
    '         Array with close data to calculation.
    '         Previous periods to use in calculation.
    '         Current periods to use in calculation.
    ' Return: Array of Volatility Breakout values for the array.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VTY_BREAK", "OTIndi2016.CVolatilityBreakout", "Indicator", "", "", "O,H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    Public Function VolatilityBreakout(ByVal afOpen() As Single, _
                                       ByVal afHigh() As Single, _
                                       ByVal afLow() As Single, _
                                       ByVal afClose() As Single, _
                                       ByVal nPeriods1 As Integer, _
                                       ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' Only afOpen's length is given as the count. The high, low and close arrays are taken
            ' to cover the same bars.
            nCount = afOpen.Length

            ' Both period arguments go to the library in this order. Swapping them changes which
            ' window each one drives.
            If moIndicators.indVolatilityBreakout(nBegin, nCount, afOpen, afHigh, _
                                                  afLow, afClose, nPeriods1, nPeriods2, _
                                                  afOutVector) Then
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback length follows afOpen, matching the count passed to the library.
                ReDim afOutVector(afOpen.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volatility Breakout Lower
    '
    ' Input:  Periods to use in calculation.
    '         Value to increase and decrease average range.
    ' Return: Array of lower band values for the latest quote.
    '=========================================================================
    <Editor.CProperty("VTYB_LOWER", "OTIndi2016.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.SHORTS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolatilityBreakoutLower(ByVal nPeriods As Integer, _
                                            ByVal fPercent As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's high, low and close. The percent value is passed
            ' straight through as the range argument.
            Return VolatilityBreakoutLower(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fPercent)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    '=========================================================================
    ' Volatility Breakout Lower
    '
    ' Input:  Arrays with data to perform calculation on.
    '         Number of bars to average.
    '         Value to increase and decrease average range.
    ' Return: Array of lower band values for the arrays.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VTYB_LOWER", "OTIndi2016.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.SHORTS)> _
    Public Function VolatilityBreakoutLower(ByVal afHigh() As Single, _
                                            ByVal afLow() As Single, _
                                            ByVal afClose() As Single, _
                                            ByVal nPeriods As Integer, _
                                            ByVal fRange As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            ' Both band arrays must be supplied because the library fills the upper and lower
            ' bands together.
            Dim afOutUpper() As Single
            Dim afOutLower() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' The count is taken from afHigh alone. Low and close are expected to be the same
            ' length.
            nCount = afHigh.Length

            ' Computes both bands in one call; this function keeps only the lower band. The final
            ' argument is passed as Nothing.
            If moIndicators.indVolatilityBreakoutRange(nBegin, nCount, afHigh, _
                                                       afLow, afClose, nPeriods, _
                                                       fRange, afOutUpper, afOutLower, _
                                                       Nothing) Then
                ' Only the band being returned is cleaned and checked. Problems in the upper band
                ' are not reported here.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutLower) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled lower band sized to afHigh. The upper band is never returned from
                ' this function.
                ReDim afOutLower(afHigh.Length - 1)
            End If
            Return afOutLower

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volatility Breakout Upper
    '
    ' Input:  Periods to use in calculation.
    '         Value to increase and decrease average range.
    ' Return: Array of upper band values for the latest quote.
    '=========================================================================
    <Editor.CProperty("VTYB_UPPER", "OTIndi2016.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.BOTH)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolatilityBreakoutUpper(ByVal nPeriods As Integer, _
                                                  ByVal fRange As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Same delegation as the lower-band wrapper. Both read the current symbol's arrays
            ' separately on each call.
            Return VolatilityBreakoutUpper(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fRange)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
    '=========================================================================
    ' Volatility Breakout Upper
    '
    ' Input:  Arrays with data to perform calculation on.
    '         Number of bars to average.
    '         Value to increase and decrease average range.
    ' Return: Array of upper band values for the arrays.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VTYB_UPPER", "OTIndi2016.CVolatilityBreakoutBands", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.BOTH)> _
    Public Function VolatilityBreakoutUpper(ByVal afHigh() As Single, _
                                            ByVal afLow() As Single, _
                                            ByVal afClose() As Single, _
                                            ByVal nPeriods As Integer, _
                                            ByVal fRange As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutUpper() As Single
            Dim afOutLower() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            nCount = afHigh.Length

            ' Same library call as VolatilityBreakoutLower, with identical arguments. Here only
            ' the upper band is kept, so a script using both bands makes the library compute them
            ' twice.
            If moIndicators.indVolatilityBreakoutRange(nBegin, nCount, afHigh, _
                                                       afLow, afClose, nPeriods, _
                                                       fRange, afOutUpper, afOutLower, _
                                                       Nothing) Then
                ' Only the upper band is cleaned. Its result alone decides the failure flag.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutUpper) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled upper band sized to afHigh, so the result has as many elements as
                ' the input bars.
                ReDim afOutUpper(afHigh.Length - 1)
            End If
            Return afOutUpper

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volatility Price Ratio
    '
    ' Input:  Periods to average True Range over.
    '         Periods to use to calculate highest high and lowest low.
    ' Return: Single indicator values for the latest quote.
    '=========================================================================
    <Editor.CProperty("VTY_PRICE", "OTIndi2016.CVolatilityPriceRatio", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolatilityPriceRatio(ByVal nPeriods1 As Integer, _
                                             ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            ' Delegates with the current symbol's high, low and close. The two period counts keep
            ' their order.
            Return VolatilityPriceRatio(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods1, nPeriods2)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
    '=========================================================================
    ' Volatility Price Ratio
    '
    ' Input:  Array with high to perform calculation on.
    '         Array with low to perform calculation on.
    '         Array with close to perform calculation on.
    '         Periods to average True Range over.
    '         Periods to use to calculate highest high and lowest low.
    ' Return: Array of single indicator values for the arrays.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VTY_PRICE", "OTIndi2016.CVolatilityPriceRatio", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    Public Function VolatilityPriceRatio(ByVal afHigh() As Single, _
                                         ByVal afLow() As Single, _
                                         ByVal afClose() As Single, _
                                         ByVal nPeriods1 As Integer, _
                                         ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' The count comes from afHigh. The low and close arrays are used over the same range.
            nCount = afHigh.Length

            ' nPeriods1 is the True Range averaging window and nPeriods2 the
            ' highest-high/lowest-low window, per the header. They must be passed in that order.
            If moIndicators.indVolatilityPriceRatio(nBegin, nCount, afHigh, _
                                                    afLow, afClose, nPeriods1, _
                                                    nPeriods2, afOutVector) Then
                ' Flags a cleaning failure but still returns the library's vector.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback keeps the bar count of afHigh, so downstream indexing does not
                ' shift.
                ReDim afOutVector(afHigh.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
    '=========================================================================
    ' Volatility Ratio
    '
    ' Input:  Periods to average True Range over.
    ' Return: Array of indicator values for the latest quote.
    '=========================================================================
    <Editor.CProperty("VTY_RATIO", "OTIndi2016.CVolatilityRatio", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolatilityRatio(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            ' Single-period form over the current symbol's high, low and close.
            Return VolatilityRatio(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
    '=========================================================================
    ' Volatility Ratio
    '
    ' Input:  Array with high to perform calculation on.
    '         Array with low to perform calculation on.
    '         Array with close to perform calculation on.
    '         Periods to average True Range over.
    ' Return: Array of indicator values for the arrays.
    '=========================================================================
    <Editor.CProperty("VTY_RATIO", "OTIndi2016.CVolatilityRatio", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolatilityRatio(ByVal afHigh() As Single, _
                                    ByVal afLow() As Single, _
                                    ByVal afClose() As Single, _
                                    ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' The count comes from afHigh alone. Low and close should cover the same bars.
            nCount = afHigh.Length

            If moIndicators.indVolatilityRatio(nBegin, nCount, afHigh, _
                                               afLow, afClose, nPeriods, _
                                               afOutVector) Then
                ' A cleaning failure is only flagged; the vector is returned as the library left
                ' it after cleaning.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled result of the input length, returned when the library reports
                ' failure.
                ReDim afOutVector(afHigh.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volume Accumulation
    '
    ' Input:  Periods to use in calculation.
    ' Return: Array of Volume Accumulation values for the latest quote.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VACC", "OTIndi2016.CVolAccumulation", "Indicator", "", "", "O,H,L,C,V", Editor.CProperty.enuLongsShorts.LONGS)> _
    Public Function VolumeAccumulation(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            ' Uses all five series of the current symbol. Volume is fetched with the price arrays
            ' on every call.
            Return VolumeAccumulation(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    '=========================================================================
    ' Volume Accumulation
    '
    ' Input:  Array with open data to perform calculation on.
    '         Array with high data to perform calculation on.
    '         Array with low data to perform calculation on.
    '         Array with close data to perform calculation on.
    '         Array with volume data to perform calculation on.
    '         Periods to use in calculation.
    ' Return: Array of Volume Accumulation values for the array.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VACC", "OTIndi2016.CVolAccumulation", "Indicator", "", "", "O,H,L,C,V", Editor.CProperty.enuLongsShorts.LONGS)> _
    Public Function VolumeAccumulation(ByVal afOpen() As Single, _
                                       ByVal afHigh() As Single, _
                                       ByVal afLow() As Single, _
                                       ByVal afClose() As Single, _
                                       ByVal afVolume() As Single, _
                                       ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            Dim enuEMAMethod As OTIndi2016.CVolAccumulation.enuEMAMethods
            Dim nBeginIdx As Integer

            nBeginIdx = 0
            nBegin = 0
            ' The count comes from afOpen. The high, low, close and volume arrays are expected to
            ' have the same length.
            nCount = afOpen.Length

            ' The volume array and the period count come after the four price arrays, ahead of the
            ' EMA method argument.
            If moIndicators.indVolAccumulation(nBegin, nCount, afOpen, afHigh, _
                                               afLow, afClose, afVolume, nPeriods, _
                                               enuEMAMethod, afOutVector) Then
                ' Flags a cleaning failure without discarding the output.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Fallback sized to afOpen, the same array that set the count passed to the
                ' library.
                ReDim afOutVector(afOpen.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volume Oscillator
    '
    ' Input:  Integer - The number of periods used to calculate the first EMA
    '         that is used in the oscillator.
    '         Integer - The number of periods used to calculate the second EMA
    '         that is used in the oscillator.
    ' Return: Single ARRAY that has the oscillator readings.
    '=========================================================================
    <Editor.CProperty("VOSC", "OTIndi2016.CVolOsc", "Indicator", "", "", "V", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolumeOscillator(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's volume. Both EMA period counts are passed in
            ' order, first then second.
            Return VolumeOscillator(SymbolData.ArrVolume(), nPeriods1, nPeriods2)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    '=========================================================================
    ' Volume Oscillator
    '
    ' Input:  Array of Singles - Volume data to base indicator on.
    '         Integer - The number of periods used to calculate the first EMA
    '         that is used in the oscillator.
    '         Integer - The number of periods used to calculate the second EMA
    '         that is used in the oscillator.
    ' Return: Single ARRAY that has the oscillator readings.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("VOSC", "OTIndi2016.CVolOsc", "Indicator", "", "", "V", Editor.CProperty.enuLongsShorts.LONGS)> _
    Public Function VolumeOscillator(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' Only volume is used, so the output length follows the volume array.
            nCount = afData.Length

            ' The two EMA period counts go in the order given by the caller.
            If moIndicators.indVolOsc(nBegin, nCount, afData, nPeriods1, nPeriods2, _
                                       afOutVector) Then
                ' A cleaning failure raises the script failure flag but still returns the
                ' oscillator values.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled fallback with one element per volume bar.
                ReDim afOutVector(afData.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Volume Price Trend
    '
    ' Input:  Periods to use in calculation.
    ' Return: Array of Volume Price Trend values for the latest quote.
    '=========================================================================
    <Editor.CProperty("VPTR", "OTIndi2016.CVolPriceTrend", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolumePriceTrend(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's close and volume.
            Return VolumePriceTrend(SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    '=========================================================================
    ' Volume Price Trend
    '
    ' Input:  Array with close data to perform calculation on.
    '         Array with volume data to perform calculation on.
    '         Periods to use in calculation.
    ' Return: Array of Volume Price Trend values for the arrays.
    '=========================================================================
    <Editor.CProperty("VPTR", "OTIndi2016.CVolPriceTrend", "Indicator", "", "", "C,V", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function VolumePriceTrend(ByVal afClose() As Single, _
                                     ByVal afVolume() As Single, _
                                     ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' The count comes from afClose. The volume array is used over the same bars.
            nCount = afClose.Length

            ' Close and volume are paired bar by bar in the library call, so the two arrays must
            ' be aligned by index.
            If moIndicators.indVolumePriceTrend(nBegin, nCount, afClose, afVolume, _
                                                nPeriods, afOutVector) Then
                ' Flags a cleaning failure while still returning the computed trend values.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Fallback sized to afClose, which set the count.
                ReDim afOutVector(afClose.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Weighted Close Average
    '
    ' Input:  None.
    ' Return: Array of Weighted Close Average values for the latest quote.
    '=========================================================================
    <Editor.CProperty("WCLOSE", "OTIndi2016.CWeightedClose", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function WeightedClose() As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Takes no parameters. The result depends only on the current symbol's high, low and
            ' close.
            Return WeightedClose(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose())
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
    '=========================================================================
    ' Weighted Close Average
    '
    ' Input:  Array with high data to perform calculation on.
    '         Array with low data to perform calculation on.
    '         Array with close data to perform calculation on.
    ' Return: Array of Weighted Close Average values for the arrays.
    '=========================================================================
    <Editor.CProperty("WCLOSE", "OTIndi2016.CWeightedClose", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function WeightedClose(ByVal afHigh() As Single, _
                                  ByVal afLow() As Single, _
                                  ByVal afClose() As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' The count comes from afHigh. The low and close arrays must cover the same bars.
            nCount = afHigh.Length

            ' No period argument is passed, only the three price arrays and the output.
            If moIndicators.indWeightedClose(nBegin, nCount, afHigh, afLow, _
                                             afClose, afOutVector) Then
                ' Flags a cleaning failure but still returns the weighted values.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled fallback with one element per input bar.
                ReDim afOutVector(afHigh.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function


    '=========================================================================
    ' Wilder's Volatility
    '
    ' Input:  Periods to use in calculation.
    ' Return: Array of Wilder's Volatility values for the latest quote.
    '=========================================================================
    <Editor.CProperty("ATR", "OTIndi2016.CWildersVolatility", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    <Editor.COTLanguageFunctions()> _
    Public Function WildersVolatility(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Delegates with the current symbol's high, low and close. The editor lists this
            ' function under the ATR name.
            Return WildersVolatility(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function

    '=========================================================================
    ' Wilder's Volatility
    '
    ' Input:  Array with high data to perform calculation on.
    '         Array with low data to perform calculation on.
    '         Array with close data to perform calculation on.
    '         Periods to use in calculation.
    ' Return: Array of Wilder's Volatility values for the arrays.
    '=========================================================================
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("ATR", "OTIndi2016.CWildersVolatility", "Indicator", "", "", "H,L,C", Editor.CProperty.enuLongsShorts.LONGS)> _
    Public Function WildersVolatility(ByVal afHigh() As Single, _
                                      ByVal afLow() As Single, _
                                      ByVal afClose() As Single, _
                                      ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            Dim nCount As Integer
            Dim afOutVector() As Single
            Dim nBegin As Integer
            Dim nCountOut As Integer

            nBegin = 0
            ' The count comes from afHigh. Low and close are read over the same range.
            nCount = afHigh.Length

            ' The period count sets the window the library uses.
            If moIndicators.indWildersVolatility(nBegin, nCount, afHigh, afLow, _
                                                 afClose, nPeriods, afOutVector) Then
                ' Flags a cleaning failure but keeps the library's output.
                If Not OTIndi2016.CIndicatorLib.CleanData(afOutVector) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled fallback sized to afHigh, used only when the library call returns
                ' False.
                ReDim afOutVector(afHigh.Length - 1)
            End If
            Return afOutVector

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' As in every function here, a native exception matched by the filter is logged and
            ' the function then returns Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Function
#End Region

End Module
