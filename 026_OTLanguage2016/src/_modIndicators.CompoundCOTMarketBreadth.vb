' Exposes price, COT and market-breadth indicators to the scripting language as functions that
' return one Single per bar. The one-argument forms take High, Low or Close from the current
' SymbolData and forward to the array forms, which call the moIndicators library. The COT,
' seasonality and breadth functions call shared module objects (moSeasonality, moCOTIndex,
' moNetLongs, moIndicators) with SymbolData instead. Whenever a library call reports failure or
' the symbol type does not fit, the function calls _SetVBAFailure(True) and returns a zero-filled
' array rather than Nothing. Exceptions that FilterNativeException accepts are logged together
' with the native stack information it collected.
Option Strict Off
Option Explicit On

Imports System.Math
Imports OTIndi2016
Imports DrasaDex
Imports Editor
Partial Public Module _modIndicators

#Region "Compound Indicators"

    <COTLanguageFunctions(), CProperty("WILR", "OTIndi2016.CWILLR", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.enuLong)> _
    Public Function WilliamsPercentR(ByVal nPeriods As Integer) As Single()

        Const cAPI As String = "WillR(nPeriods As Integer) As Single()"
        ' Starts empty and is filled during the exception filter, which runs before the stack
        ' unwinds, so the native exception pointers still describe the current fault when they are
        ' read.
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' The one-argument form uses the current symbol's High, Low and Close arrays, so all
            ' three series share SymbolData's bar count.
            WilliamsPercentR = WilliamsPercentR(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            ' A caught exception is logged and not rethrown. If it happens before the result is
            ' assigned, the function returns Nothing rather than a zero-filled array. Exceptions
            ' the filter rejects pass on to the caller without being logged here.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("WILR", "OTIndi2016.CWILLR", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.enuLong)> _
    Public Function WilliamsPercentR(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()

        Const cAPI As String = "WillR(afHigh As Single(), afLow As Single(), afClose As Single(),nPeriods As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' nPos and nNp give the range handed to the library: it starts at index 0 and covers
            ' the whole input.
            Dim nPos As Integer, nNp As Integer
            Dim afOut() As Single

            nPos = 0
            ' The length of afHigh sets the range for all three inputs, so afLow and afClose are
            ' expected to be at least that long.
            nNp = afHigh.Length
            ' indWillR reports success through its Boolean result and fills afOut by reference. On
            ' False, afOut cannot be relied on, so it is replaced below.
            If moIndicators.indWillR(nPos, nNp, afHigh, afLow, afClose, nPeriods, afOut) Then
                ' Even on success, a False result from CleanData raises the failure flag, but the
                ' cleaned array is still returned.
                If Not CIndicatorLib.CleanData(afOut) Then _SetVBAFailure(True)
            Else
                _SetVBAFailure(True)
                ' Fallback of zeros with the same length as the input. For example, 250 bars give
                ' indices 0 to 249, so callers that index by bar still line up. An empty input
                ' gives an empty array.
                ReDim afOut(afHigh.Length - 1)
            End If

            WilliamsPercentR = afOut

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MAX", "", "Indicator", "250", "", "H", CProperty.enuLongsShorts.enuLong)> _
    Public Function Maximum(ByVal nDaysBack As Integer) _
            As Single()

        Const cAPI As String = "Max(nDaysBack As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' The one-argument form runs on ArrHigh of the current symbol.
            Maximum = Maximum(SymbolData.ArrHigh, nDaysBack)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MAX", "", "Indicator", "250", "", "H", CProperty.enuLongsShorts.enuLong)> _
    Public Function Maximum(ByVal afData() As Single, ByVal nDaysBack As Integer) As Single()

        Const cAPI As String = "Max(afData() As Single,nDaysBack As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single
            Dim nPos As Integer, nNp As Integer

            ' The whole array is scanned from index 0. nDaysBack sets the moving window inside
            ' indMovingMaximum.
            nPos = 0
            nNp = afData.Length
            ' Unlike indWillR, this library call signals failure by returning Nothing instead of a
            ' Boolean, so the check below tests the reference.
            afOut = moIndicators.indMovingMaximum(nPos, nNp, nDaysBack, afData)
            If IsNothing(afOut) Then
                ' Replaces the Nothing result with zeros sized to afData, so the caller still
                ' receives one value per input bar.
                ReDim afOut(afData.Length - 1)
                _SetVBAFailure(True)
            Else
                ' A cleaning failure raises the flag, but the library output is kept.
                If Not CIndicatorLib.CleanData(afOut) Then _SetVBAFailure(True)
            End If

            Maximum = afOut

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MIN", "", "Indicator", "250", "", "L", CProperty.enuLongsShorts.enuLong)> _
    Public Function Minimum(ByVal nDaysBack As Integer) As Single()

        Const cAPI As String = "Min(nDaysBack As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' The one-argument form runs on ArrLow of the current symbol.
            Minimum = Minimum(SymbolData.ArrLow, nDaysBack)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MIN", "", "Indicator", "250", "", "L", CProperty.enuLongsShorts.enuLong)> _
    Public Function Minimum(ByVal afData() As Single, ByVal nDaysBack As Integer) As Single()

        Const cAPI As String = "Min(afData() As Single,nDaysBack As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single
            Dim nPos As Integer, nNp As Integer

            ' Same full-range convention as Maximum: start at 0 and span afData.Length points.
            nPos = 0
            nNp = afData.Length
            ' Nothing from indMovingMinimum means failure. Any other result is passed through
            ' CleanData before it is returned.
            afOut = moIndicators.indMovingMinimum(nPos, nNp, nDaysBack, afData)
            If IsNothing(afOut) Then
                _SetVBAFailure(True)
                ' Here the flag is raised before the zero array is built, the reverse of the order
                ' in Maximum. Both orders give the same result, because neither step depends on
                ' the other.
                ReDim afOut(afData.Length - 1)
            Else
                If Not CIndicatorLib.CleanData(afOut) Then _SetVBAFailure(True)
            End If

            Minimum = afOut

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("AVG", "OTIndi2016.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.enuShort)> _
    Public Function Average(ByVal nDaysBack As Integer) As Single()

        Const cAPI As String = "Avg(nDaysBack As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' Defaults to closing prices, in line with the "C" field in this overload's CProperty
            ' attribute.
            Average = Average(SymbolData.ArrClose, nDaysBack)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("AVG", "OTIndi2016.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.enuShort)> _
    Public Function Average(ByVal afData() As Single, ByVal nDaysBack As Integer) As Single()

        Const cAPI As String = "Avg(afData() As Single,nDaysBack As Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' Delegates fully to MovingAverageSimple. No zero-filled fallback or failure flag is
            ' added here, so whatever that routine returns or throws reaches the caller.
            Average = MovingAverageSimple(afData, nDaysBack)

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("SEAFUT", "OTIndi2016.CSeasonalityIndicator", "Indicator", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function SeasonalityFutures() As Single()

        Const cAPI As String = "SeasonalityFutures() As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afLong() As Single
            Dim afShort() As Single, bSeparateArrays As Boolean

            ' Only futures symbols reach the seasonality calculation. Every other symbol type goes
            ' straight to the zero-filled fallback with the failure flag raised.
            If SymbolData.SymbolType = enuSymbolType.enuSymbolTypeFuture Then
                '   Have Futures array, propagate
                If moSeasonality.GetEntryFilterData(SymbolData, moIndicators, afLong, afShort, bSeparateArrays) Then
                    ' Only the success of GetEntryFilterData decides the failure flag here; the
                    ' Boolean result of CleanData is not checked.
                    CIndicatorLib.CleanData(afLong)
                Else
                    _SetVBAFailure(True)
                    ' The fallback length comes from SymbolData.ArrHigh, the same High series the
                    ' one-argument price functions use, so the series matches their bar count.
                    ReDim afLong(SymbolData.ArrHigh.Length - 1)
                End If
            Else
                _SetVBAFailure(True)
                ReDim afLong(SymbolData.ArrHigh.Length - 1)
            End If

            ' The returned series is afLong as filled by GetEntryFilterData.
            SeasonalityFutures = afLong

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

#End Region
#Region "CoT Indicators"

    <COTLanguageFunctions(), CProperty("COT_INDEX", "OTIndi2016.CCOTIndex", "Indicator", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function COTIndex(ByVal nPeriods As Integer) As Single()

        Const cAPI As String = "COTIndex(nPeriods As Integer ) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afLong() As Single
            Dim afShort() As Single, bSeparateArrays As Boolean

            ' The period has to be stored on the shared moCOTIndex object before
            ' GetEntryFilterData runs, because that call reads its parameters from the object. The
            ' value stays on the object after this call and is overwritten by the next COTIndex
            ' call.
            moCOTIndex.ParameterValue(0) = nPeriods

            ' This gate accepts commodity symbols, while SeasonalityFutures and COTNetLongs accept
            ' futures symbols, so the same symbol may be able to get one of these series but not
            ' the others.
            If SymbolData.SymbolType = enuSymbolType.enuSymbolTypeCommodity Then
                '   Have Futures array, propagate
                If moCOTIndex.GetEntryFilterData(SymbolData, moIndicators, afLong, afShort, bSeparateArrays) Then
                    ' Here the Boolean from CleanData is checked, so a cleaning failure also
                    ' raises the failure flag while the data is still returned.
                    If Not CIndicatorLib.CleanData(afLong) Then _SetVBAFailure(True)
                Else
                    _SetVBAFailure(True)
                    ReDim afLong(SymbolData.ArrHigh.Length - 1)
                End If
            Else
                _SetVBAFailure(True)
                ' A symbol that is not a commodity gets zeros of bar-count length, taken from
                ' ArrHigh.
                ReDim afLong(SymbolData.ArrHigh.Length - 1)
            End If

            COTIndex = afLong

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("COT_NET", "OTIndi2016.CCOTNetLongs", "Indicator", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function COTNetLongs() As Single()

        Const cAPI As String = "COTNetLongs() As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afLong() As Single
            Dim afShort() As Single, bSeparateArrays As Boolean

            ' Net longs come from the shared moNetLongs object and are available only for futures
            ' symbols. Any other type goes to the zero fallback.
            If SymbolData.SymbolType = enuSymbolType.enuSymbolTypeFuture Then
                '   Have Futures array, propagate
                If moNetLongs.GetEntryFilterData(SymbolData, moIndicators, afLong, afShort, bSeparateArrays) Then
                    CIndicatorLib.CleanData(afLong)
                Else
                    _SetVBAFailure(True)
                    ReDim afLong(SymbolData.ArrHigh.Length - 1)
                End If
            Else
                _SetVBAFailure(True)
                ' The fallback array matches the symbol's High series in length, so the caller can
                ' index it bar by bar.
                ReDim afLong(SymbolData.ArrHigh.Length - 1)
            End If

            COTNetLongs = afLong

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

#End Region
#Region "Market Breadth Indicators"

    <COTLanguageFunctions(), CProperty("MB_AD", "OTIndi2016.CMarketBreadthAD", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_AdvanceDeclineLine(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "MBADLine(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' indMarketBreadth selects the breadth series from the enum in its first argument and
            ' the exchange in its second. It returns the data in afIn and the point count and
            ' start position in nNP and nPos, all by reference. Here the advance/decline volume
            ' line is requested.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuLineAdvDeclVol, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                ' ReDim Preserve keeps the existing values at their indices and adds zeros at the
                ' end. For example, 100 values with NumRec = 120 keep indices 0 to 99, and indices
                ' 100 to 119 become 0. An array already at least NumRec long is left as it is.
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ' Breadth fallbacks take their size from SymbolData.NumRec, not from ArrHigh as
                ' the COT functions do.
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            ' nNP and nPos are filled by the library but not used afterward; only the padded array
            ' is returned.
            MB_AdvanceDeclineLine = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_50MA", "OTIndi2016.CMarketBreadth50", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_Above50MA(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "mBAbove50MA(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' Same flow as the advance/decline line, with the enuOB50 breadth series selected.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuOB50, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                ' Padding lines the breadth series up with the symbol's record count, so the
                ' output has at least NumRec entries.
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            MB_Above50MA = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_150MA", "OTIndi2016.CMarketBreadth150", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
        Public Function MB_Above150MA(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "MBAbove150MA(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' Selects the enuOB150 series. Cleaning, padding and the fallback are the same as in
            ' the other breadth functions.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuOB150, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                ' Only a shorter result is extended. Longer results are returned at their library
                ' length.
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            MB_Above150MA = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_200MA", "OTIndi2016.CMarketBreadth200", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_Above200MA(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "MBAbove200MA(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' Selects the enuOB200 series for the given exchange.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuOB200, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ' On failure, NumRec zeros are returned, for example 500 records give indices 0 to
                ' 499.
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            MB_Above200MA = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_HL2WK", "OTIndi2016.CMarketBreadth2W", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_HighLowRatio2Week(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "MBHighLowRatio2Week(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' Requests the enuNHNL2WKRatio series. The output follows the same clean-then-pad
            ' rule.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL2WKRatio, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            MB_HighLowRatio2Week = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_HL4WK", "OTIndi2016.CMarketBreadth4W", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_HighLowRatio4Week(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "MBHighLowRatio4Week(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' Same as the 2-week ratio but with the enuNHNL4WKRatio series.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL4WKRatio, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ' An array of NumRec zeros keeps the caller's per-bar indexing valid after a
                ' failure.
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            MB_HighLowRatio4Week = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_TRIN", "OTIndi2016.CMarketBreadthARMS", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_TradersIndex(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange, ByVal nPeriods As Integer) As Single()

        Const cAPI As String = "MBTraderIndex(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single, afTemp() As Single
            Dim nPos As Integer, nNP As Integer

            ' Two steps: the raw enuARMS series goes into afTemp, then indSimpleMovAvg smooths it
            ' over nPeriods into afIn, using the nNP and nPos that the first call returned.
            ' AndAlso skips the smoothing when the fetch fails, and a failure in either step leads
            ' to the zero fallback.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuARMS, nExchange, SymbolData, afTemp, nNP, nPos) _
                    AndAlso moIndicators.indSimpleMovAvg(nNP, nPos, afTemp, nPeriods, afIn) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                ' Cleaning and padding apply to the smoothed array, not to the raw afTemp series.
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            MB_TradersIndex = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    <COTLanguageFunctions(), CProperty("MB_BPI", "OTIndi2016.CMarketBreadthBPI", "Market Breadth", "", "", "", CProperty.enuLongsShorts.enuLong)> _
    Public Function MB_BullishPercentIndex(ByVal nExchange As CIndicatorLibBase.enuMarketBreadthExchange) As Single()

        Const cAPI As String = "MBBullishPercentIndex(nExchange as Integer) As Single()"
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim afOut() As Single, afIn() As Single
            Dim nPos As Integer, nNP As Integer

            ' Selects the enuBPI series. The rest of the flow is the same as the other breadth
            ' wrappers.
            If moIndicators.indMarketBreadth(CIndicatorLibBase.enuMarketBreadthIndicator.enuBPI, nExchange, SymbolData, afIn, nNP, nPos) Then

                '   Cleandata first to minimum of zero, then make sure output is equal length
                '   of number of records in data (prepend data).
                CIndicatorLib.CleanData(afIn)
                If afIn.Length < SymbolData.NumRec Then ReDim Preserve afIn(SymbolData.NumRec - 1)

            Else
                '   Failure, return array of zeros
                _SetVBAFailure(True)
                ' A failed BPI fetch returns NumRec zeros with the failure flag raised.
                ReDim afIn(SymbolData.NumRec - 1)
            End If

            ' The returned array has at least NumRec entries on both the success and failure
            ' paths, unless an exception was caught first.
            MB_BullishPercentIndex = afIn

        Catch exc As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function


#End Region

End Module
