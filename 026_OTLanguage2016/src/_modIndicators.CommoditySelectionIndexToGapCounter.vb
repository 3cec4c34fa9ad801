' Wraps native indicator routines so scripts can run them on the current symbol or on any arrays
' they pass in. Each indicator comes as a pair of overloads. The overload that takes only settings
' reads its series from the shared SymbolData and forwards them to the overload that takes
' explicit arrays. That overload calls the matching moIndicators routine from index 0 and runs its
' output through CIndicatorLib.CleanData; if either step fails, it raises the shared VBA failure
' flag, and a failed computation returns a zero array of input length. Exceptions accepted by
' FilterNativeException are logged with native details, and the function then returns Nothing.
Imports DrasaDex
Imports OTIndi2016
Imports Editor
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

#Region " Indicators "

    <CProperty("CSI", "OTIndi2016.CCommoditySelectionIndex", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Longs)> <COTLanguageFunctions()> _
    Public Function CommoditySelectionIndex(afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fCommission As Single) As Single()
        ' strNative receives native exception details from the filter in the Catch clause. symbol
        ' is declared outside the Try so the Catch can dispose it, and it stays Nothing if the
        ' failure happens before the symbol is fetched.
        Dim strNative As String = String.Empty, afCSI() As Single, nLen As Integer, nBegIdx As Integer, symbol As INSSymbol

        Try

            ' Computation covers the whole series from bar 0, and the length is taken from afHigh
            ' alone; afLow and afClose are handed over as given.
            nBegIdx = 0 : nLen = afHigh.Length

            ' The symbol object supplies the margin and price factor passed to the native routine.
            ' It is obtained through the IOTDP interface of SymbolData and is disposed below, both
            ' on the normal path and in the Catch.
            symbol = CType(SymbolData, IOTDP).GetSymbolObject
            ' AndAlso short-circuits, so for any symbol that is not a future the native routine is
            ' never called and control goes straight to the failure branch. Example: a non-future
            ' symbol with 300 bars yields the failure flag and 300 zeros.
            If SymbolData.SymbolType = enuSymbolType.enuSymbolTypeFuture AndAlso moIndicators.indCommoditySelectionIndex(nBegIdx, nLen, afHigh, afLow, _
                        afClose, symbol.Margin, symbol.PriceFactor, nPeriods, fCommission, afCSI) Then

                ' A successful computation can still raise the failure flag when CleanData returns
                ' False; afCSI is returned either way.
                If Not CIndicatorLib.CleanData(afCSI) Then _SetVBAFailure(True)
            Else
                ' ReDim allocates a fresh zero-filled Single array with afHigh.Length elements
                ' (upper bound Length - 1), so callers still receive one value per bar instead of
                ' Nothing.
                _SetVBAFailure(True) : ReDim afCSI(afHigh.Length - 1)
            End If
            ' Disposal sits after both branches, so the symbol object is released whether or not
            ' the indicator ran.
            symbol.Dispose()

            Return afCSI

            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            ' The filter runs before the stack unwinds. That is why Marshal.GetExceptionPointers
            ' still sees the exception in flight and strNative can be filled for the log.
            ' Exceptions the filter rejects propagate to the caller. After logging, no Return
            ' runs, so the function yields Nothing rather than an array.
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
            ' symbol can still be Nothing here when the exception came from reading the array
            ' length or from fetching the symbol itself.
            If symbol IsNot Nothing Then symbol.Dispose()
        End Try

    End Function

    <CProperty("DPO", "OTIndi2016.CDetrendedPriceOscillator", "Indicator", "", "", "C")> <COTLanguageFunctions()> _
    Public Function DetrendedPriceOscillator(nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Uses the current symbol's closing prices. Exceptions accepted by the array
            ' overload's own filter are handled there, so this handler mainly sees failures from
            ' reading SymbolData.
            Return DetrendedPriceOscillator(SymbolData.ArrClose(), nPeriods)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DPO", "OTIndi2016.CDetrendedPriceOscillator", "Indicator", "", "", "C")> <COTLanguageFunctions()> _
    Public Function DetrendedPriceOscillator(afData() As Single, nPeriods As Integer) As Single()
        ' afDPO is filled by indDetrendedPriceOscillator; it is allocated here only on the failure
        ' path.
        Dim strNative As String = String.Empty, afDPO() As Single, nLen As Integer, nBegIdx As Integer
        Try

            ' The native routine receives the full array length, for example 250 for 250 closes.
            nBegIdx = 0 : nLen = afData.Length
            If moIndicators.indDetrendedPriceOscillator(nBegIdx, nLen, afData, nPeriods, afDPO) Then
                If Not CIndicatorLib.CleanData(afDPO) Then _SetVBAFailure(True)
            Else
                ' Example: with 250 closes and a failing call, the result is 250 zeros and the
                ' failure flag is set, so the series still lines up bar for bar with the input.
                _SetVBAFailure(True) : ReDim afDPO(afData.Length - 1)
            End If
            Return afDPO
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DI_MINUS", "OTIndi2016.CDirectionalIndexMinus", "Indicator", "", "", "H,L,C")> <COTLanguageFunctions()> _
    Public Function DirectionalIndexMinus(nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Reads high, low and close from the current symbol; nPeriods is forwarded unchanged.
            Return DirectionalIndexMinus(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DI_MINUS", "OTIndi2016.CDirectionalIndexMinus", "Indicator", "", "", "H,L,C")> <COTLanguageFunctions()> _
    Public Function DirectionalIndexMinus(afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty, afDIM() As Single, nLen As Integer, nBegIdx As Integer
        Try

            ' The length passed here is one less than the array length (99 for 100 bars), while
            ' the DPO and CSI wrappers pass the full length; the fallback array below still uses
            ' the full length.
            nBegIdx = 0 : nLen = afHigh.Length - 1
            ' In this routine's argument list nPeriods comes before the arrays, whereas
            ' indDetrendedPriceOscillator takes the period after its data array.
            If moIndicators.indDirectionalIndexMinus(nBegIdx, nLen, nPeriods, afHigh, afLow, _
                    afClose, afDIM) Then
                If Not CIndicatorLib.CleanData(afDIM) Then _SetVBAFailure(True)
            Else
                ' The fallback length is taken from afHigh, the same array that supplied nLen plus
                ' one.
                _SetVBAFailure(True) : ReDim afDIM(afHigh.Length - 1)
            End If
            Return afDIM
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DI_PLUS", "OTIndi2016.CDirectionalIndexPlus", "Indicator", "", "", "H,L,C")> <COTLanguageFunctions()> _
    Public Function DirectionalIndexPlus(nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Mirrors DirectionalIndexMinus: the same three series from the current symbol, with
            ' the period forwarded as given.
            Return DirectionalIndexPlus(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DI_PLUS", "OTIndi2016.CDirectionalIndexPlus", "Indicator", "", "", "H,L,C")> <COTLanguageFunctions()> _
    Public Function DirectionalIndexPlus(afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty, afDIP() As Single, nLen As Integer, nBegIdx As Integer
        Try

            ' Uses the same Length - 1 convention and argument order as DirectionalIndexMinus.
            nBegIdx = 0 : nLen = afHigh.Length - 1
            If moIndicators.indDirectionalIndexPlus(nBegIdx, nLen, nPeriods, afHigh, _
                    afLow, afClose, afDIP) Then
                If Not CIndicatorLib.CleanData(afDIP) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True) : ReDim afDIP(afHigh.Length - 1)
            End If
            Return afDIP
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DC_UPPER", "OTIndi2016.CDonchianChannels", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.NotSet)> <COTLanguageFunctions()> _
    Public Function DonchianChannelUpper(nPeriods As Integer, nOffset As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Both channel bands are computed from high and low, so both series are read even
            ' though only the upper band is returned.
            Return DonchianChannelUpper(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods, nOffset)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DC_UPPER", "OTIndi2016.CDonchianChannels", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.NotSet)> <COTLanguageFunctions()> _
    Public Function DonchianChannelUpper(afHigh() As Single, afLow() As Single, nPeriods As Integer, nOffset As Integer) As Single()
        ' afDCL is declared only to receive the lower band that indDonchianChannels also produces;
        ' this overload discards it.
        Dim strNative As String = String.Empty, afDCU() As Single, nLen As Integer, nBegIdx As Integer, afDCL() As Single
        Try

            nBegIdx = 0 : nLen = afHigh.Length
            ' nPeriods and nOffset are passed through untouched; the two output arrays come last,
            ' upper band first.
            If moIndicators.indDonchianChannels(nBegIdx, nLen, afHigh, afLow, nPeriods, nOffset, afDCU, afDCL) Then
                ' Only the returned band is checked by CleanData; the discarded lower band is not.
                If Not CIndicatorLib.CleanData(afDCU) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True) : ReDim afDCU(afHigh.Length - 1)
            End If
            Return afDCU
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DC_LOWER", "OTIndi2016.CDonchianChannels", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Shorts)> <COTLanguageFunctions()> _
    Public Function DonchianChannelLower(nPeriods As Integer, nOffset As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' The same inputs as the upper band; a script that wants both bands triggers two full
            ' native computations.
            Return DonchianChannelLower(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods, nOffset)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("DC_LOWER", "OTIndi2016.CDonchianChannels", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Shorts)> <COTLanguageFunctions()> _
    Public Function DonchianChannelLower(afHigh() As Single, afLow() As Single, nPeriods As Integer, nOffset As Integer) As Single()
        Dim strNative As String = String.Empty, afDCL() As Single, nLen As Integer, nBegIdx As Integer, afDCU() As Single
        Try

            nBegIdx = 0 : nLen = afHigh.Length
            ' This is the same routine and argument order as in DonchianChannelUpper; here afDCU
            ' is the by-product and afDCL is kept.
            If moIndicators.indDonchianChannels(nBegIdx, nLen, afHigh, afLow, nPeriods, nOffset, afDCU, afDCL) Then
                If Not CIndicatorLib.CleanData(afDCL) Then _SetVBAFailure(True)
            Else
                ' The fallback allocates afDCL, the array this overload returns, sized from
                ' afHigh.
                _SetVBAFailure(True) : ReDim afDCL(afHigh.Length - 1)
            End If
            Return afDCL
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("EOM", "OTIndi2016.CEaseofMovement", "Indicator", "", "", "H,L,V")> <COTLanguageFunctions()> _
    Public Function EaseOfMovement(nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Volume is the third series; the period count goes last.
            Return EaseOfMovement(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrVolume(), nPeriods)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("EOM", "OTIndi2016.CEaseofMovement", "Indicator", "", "", "H,L,V")> <COTLanguageFunctions()> _
    Public Function EaseOfMovement(afHigh() As Single, afLow() As Single, afVolume() As Single, nPeriods As Integer) As Single()
        Dim strNative As String = String.Empty, afEOM() As Single, nLen As Integer, nBegIdx As Integer
        Try

            ' The length comes from afHigh; afLow and afVolume are handed over as given.
            nBegIdx = 0 : nLen = afHigh.Length
            If moIndicators.indEaseOfMovement(nBegIdx, nLen, afHigh, afLow, afVolume, nPeriods, afEOM) Then
                If Not CIndicatorLib.CleanData(afEOM) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True) : ReDim afEOM(afHigh.Length - 1)
            End If
            Return afEOM
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("FORCE", "OTIndi2016.CForceIndex", "Indicator", "", "", "C,V")> <COTLanguageFunctions()> _
    Public Function ForceIndex() As Single()
        Dim strNative As String = String.Empty
        Try

            ' Takes no settings: the indicator is computed from close and volume alone.
            Return ForceIndex(SymbolData.ArrClose(), SymbolData.ArrVolume())
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("FORCE", "OTIndi2016.CForceIndex", "Indicator", "", "", "C,V")> <COTLanguageFunctions()> _
    Public Function ForceIndex(afClose() As Single, afVolume() As Single) As Single()
        Dim strNative As String = String.Empty, afFI() As Single, nLen As Integer, nBegIdx As Integer
        Try

            ' The length is taken from the close array, and the fallback below sizes its zeros
            ' from the same array.
            nBegIdx = 0 : nLen = afClose.Length
            If moIndicators.indForceIndex(nBegIdx, nLen, afClose, afVolume, afFI) Then
                If Not CIndicatorLib.CleanData(afFI) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True) : ReDim afFI(afClose.Length - 1)
            End If
            Return afFI
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("FOSC", "OTIndi2016.CForecastOscillator", "Indicator", "", "", "C")> <COTLanguageFunctions()> _
    Public Function ForecastOscillator(nPeriods1 As Integer, nPeriods2 As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' nPeriods1 and nPeriods2 are forwarded in the same order to the array overload and
            ' then to indForecastOscillator.
            Return ForecastOscillator(SymbolData.ArrClose(), nPeriods1, nPeriods2)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("FOSC", "OTIndi2016.CForecastOscillator", "Indicator", "", "", "C")> <COTLanguageFunctions()> _
    Public Function ForecastOscillator(afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer) As Single()
        ' afTrigger receives the second output of indForecastOscillator and is discarded here;
        ' ForecastOscillatorTrigger returns it instead.
        Dim strNative As String = String.Empty, afFOSC() As Single, nLen As Integer, nBegIdx As Integer, _
                afTrigger() As Single
        Try

            ' The length passed is again Length - 1, as in the directional index wrappers, while
            ' the fallback uses the full length.
            nBegIdx = 0 : nLen = afData.Length - 1
            If moIndicators.indForecastOscillator(nBegIdx, nLen, nPeriods1, nPeriods2, afData, afFOSC, afTrigger) Then
                If Not CIndicatorLib.CleanData(afFOSC) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True) : ReDim afFOSC(afData.Length - 1)
            End If
            Return afFOSC
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("FOSC_TRIGGER", "OTIndi2016.CForecastOscillator", "Indicator", "", "", "C", CProperty.enuLongsShorts.Crosses)> <COTLanguageFunctions()> _
    Public Function ForecastOscillatorTrigger(nPeriods1 As Integer, nPeriods2 As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Same inputs as ForecastOscillator; the two wrappers differ only in which output they
            ' return.
            Return ForecastOscillatorTrigger(SymbolData.ArrClose(), nPeriods1, nPeriods2)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("FOSC_TRIGGER", "OTIndi2016.CForecastOscillator", "Indicator", "", "", "C", CProperty.enuLongsShorts.Crosses)> <COTLanguageFunctions()> _
    Public Function ForecastOscillatorTrigger(afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer) As Single()
        Dim strNative As String = String.Empty, afFOSC() As Single, nLen As Integer, nBegIdx As Integer, _
                afTrigger() As Single
        Try

            nBegIdx = 0 : nLen = afData.Length - 1
            ' The full oscillator is recomputed here just to read afTrigger, and afFOSC is
            ' discarded, so requesting both series costs two native calls.
            If moIndicators.indForecastOscillator(nBegIdx, nLen, nPeriods1, nPeriods2, afData, afFOSC, afTrigger) Then
                If Not CIndicatorLib.CleanData(afTrigger) Then _SetVBAFailure(True)
            Else
                ' The fallback allocates afTrigger, the returned array, so the zero series has
                ' afData.Length elements.
                _SetVBAFailure(True) : ReDim afTrigger(afData.Length - 1)
            End If
            Return afTrigger
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("GAP", "", "Indicator", "50,2,3,14", "", "O,H,L,C")> <COTLanguageFunctions()> _
    Public Function GapCounter(nPeriods As Integer, fValue As Single, enuUnits As enuPriceUnit, nATRPeriods As Integer) As Single()
        Dim strNative As String = String.Empty
        Try

            ' Open, high, low and close all come from the current symbol; fValue, enuUnits and
            ' nATRPeriods are forwarded unchanged.
            Return GapCounter(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), _
                            nPeriods, fValue, enuUnits, nATRPeriods)
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

    <CProperty("GAP", "", "Indicator", "50,2,3,14", "", "O,H,L,C")> <COTLanguageFunctions()> _
    Public Function GapCounter(afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, _
            fValue As Single, enuUnits As enuPriceUnit, nATRPeriods As Integer) As Single()
        Dim strNative As String = String.Empty, afGapCount() As Single, nLen As Integer, nBegIdx As Integer, _
                bUseCloseAsAverage As Boolean, bMergeUpDownGaps As Boolean
        Try

            ' Both option flags are hard-set to True before the call, so no caller of either
            ' overload can change them. The length comes from afOpen rather than from the close
            ' series.
            nBegIdx = 0 : nLen = afOpen.Length : bMergeUpDownGaps = True : bUseCloseAsAverage = True
            ' The flags go after nATRPeriods and before the output array, with bUseCloseAsAverage
            ' first, although they are assigned in the other order above.
            If moIndicators.indGapCounter(nBegIdx, nLen, afOpen, afHigh, afLow, afClose, nPeriods, fValue, enuUnits, nATRPeriods, bUseCloseAsAverage, bMergeUpDownGaps, _
                    afGapCount) Then
                If Not CIndicatorLib.CleanData(afGapCount) Then _SetVBAFailure(True)
            Else
                ' The zero fallback is sized from afOpen, the same array that supplied nLen.
                _SetVBAFailure(True) : ReDim afGapCount(afOpen.Length - 1)
            End If
            Return afGapCount
            '--- Error Handling ------------------------------------------------------------------
        Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strNative)
            ' After logging, this overload returns Nothing, unlike the failure branch, which
            ' returns zeros, so callers can receive either result.
            LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNative, False)
        End Try

    End Function

#End Region

End Module
