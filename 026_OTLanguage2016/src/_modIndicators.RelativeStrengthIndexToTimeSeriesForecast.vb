' Wraps indicator calculations on the moIndicators object as functions that take and return Single
' arrays holding one value per bar. Most indicators come as a pair of overloads. One takes no
' arrays, pulls the current symbol's series from SymbolData and hands them to the other. The array
' overload calls the matching moIndicators method over the range 0 to the array length, then
' passes the output to CIndicatorLib.CleanData. If either step returns False it calls
' _SetVBAFailure(True) rather than throwing. Exceptions that modOTError.FilterNativeException
' accepts are logged with native details, and the function then returns Nothing.
Option Strict Off
Option Explicit On

imports DrasaDex
Imports OTIndicators2016
Imports OTIndi2016
Imports Editor
Imports OTUtility2016.modMath
Imports OTUtility2016.modMath2
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

    ' *******************************************************************************************
    ' _Relative Strength Index
    ' *******************************************************************************************
    <CProperty("RSI", "OTIndi2016.CRelStrengthIndex", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function RelativeStrengthIndex(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "RelativeStrengthIndex()"

        ' Starts empty and is passed to FilterNativeException while the Catch filter runs.
        ' Whatever text it holds afterwards is appended to the logged stack trace under the
        ' native-info heading.
        Dim sNativeExceptionInfo As String = String.Empty

        ' Start of the range handed to the indicator method. Every array overload in this module
        ' starts at element 0.
        Dim nLB As Integer
        ' Set to the array length, which is one past the last index. For 100 bars nLB is 0, nUB is
        ' 100, and the last element is afData(99).
        Dim nUB As Integer
        ' Declared without a size. In this method it is sized only by the ReDim in the failure
        ' branch, so on success the returned array is whatever indRelStrengthIndex leaves in it.
        Dim afResult() As Single

        Try


            nLB = 0
            ' If afData is Nothing, reading Length throws here, before any indicator call. The
            ' Catch below handles that only if the filter accepts it.
            nUB = afData.Length

            ' nPeriods goes to the indicator method unchanged. Values such as 0, or a period
            ' longer than the data, are left to indRelStrengthIndex, which accepts or rejects them
            ' through its Boolean result.
            If moIndicators.indRelStrengthIndex(nLB, nUB, afData, nPeriods, afResult) Then
                ' When CleanData returns False the failure flag is raised, but the computed
                ' afResult is still returned rather than replaced with zeros. Only a failed
                ' indicator call zeroes the output.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                ' A False result from the indicator is reported only through the failure flag, not
                ' by an exception. The caller can tell this from real values only by that flag.
                _SetVBAFailure(True)
                ' Gives the caller an array the same length as the input, all zeros because a new
                ' Single array starts at 0. For 100 input bars that is indices 0 to 99, each 0. An
                ' empty input gives ReDim afResult(-1), which is an empty array.
                ReDim afResult(afData.Length - 1)
            End If

            ' Assigning through the function name sets the value the caller receives when Exit
            ' Function runs.
            RelativeStrengthIndex = afResult
            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Reached only when the filter returned True; an exception it rejects passes to the
            ' caller. After logging, the function ends without its name having been assigned, so
            ' the caller gets Nothing instead of an array.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function
    ' *******************************************************************************************
    '   Relative Volatility Index (Uses Close (Midpoint))
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("RVI", "OTIndi2016.CRelativeVolatilityIndex", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function RelativeVolatilityIndex(ByVal nPeriods As Integer, ByVal lStdDevPeriods As Integer) As Single()

        Const sFunctionName As String = "RelativeVolatilityIndex()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' Takes the current symbol's closing prices from SymbolData.ArrClose() and forwards
            ' both periods unchanged to the three-argument overload. That overload does all the
            ' failure reporting.
            RelativeVolatilityIndex = RelativeVolatilityIndex(SymbolData.ArrClose(), nPeriods, lStdDevPeriods)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' The three-argument overload catches its own filtered exceptions and returns Nothing.
            ' This handler therefore mainly sees exceptions raised while fetching the closes, or
            ' ones the inner overload passed on.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function
    ' *******************************************************************************************
    '   Relative Volatility Index
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("RVI", "OTIndi2016.CRelativeVolatilityIndex", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function RelativeVolatilityIndex(ByVal afData() As Single, ByVal nPeriods As Integer, _
                                                ByVal lStdDevPeriods As Integer) As Single()

        Const sFunctionName As String = "RelativeVolatilityIndex()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        Dim afResult() As Single

        Try


            nLB = 0
            ' Both the range and the length of a failure result come from afData alone.
            nUB = afData.Length

            ' nPeriods and lStdDevPeriods are both forwarded unchanged. indRelativeVolatilityIndex
            ' decides which window each one controls, and its Boolean result picks the branch
            ' below.
            If moIndicators.indRelativeVolatilityIndex(nLB, nUB, afData, nPeriods, lStdDevPeriods, afResult) Then
                ' A False from CleanData flags the failure, but the computed array still goes back
                ' to the caller.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zero-filled and the same length as afData, so a caller that indexes bar by bar
                ' keeps working after a failure.
                ReDim afResult(afData.Length - 1)
            End If

            RelativeVolatilityIndex = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Running Average Price (Uses Close)
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("RAP", "OTIndi2016.CRunningAveragePrice", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function RunningAveragePrice() As Single()

        Const sFunctionName As String = "RunningAveragePrice()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' There is no period parameter here. The whole close array of the current symbol is
            ' handed to the one-argument overload.
            RunningAveragePrice = RunningAveragePrice(SymbolData.ArrClose())

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Exceptions thrown inside the one-argument overload are logged there first. This
            ' handler covers the fetch of the close array and anything that overload lets through.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function
    ' *******************************************************************************************
    '   Running Average Price
    ' *******************************************************************************************
    <CProperty("RAP", "OTIndi2016.CRunningAveragePrice", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function RunningAveragePrice(ByVal afData() As Single) As Single()

        Const sFunctionName As String = "RunningAveragePrice()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        Dim afResult() As Single

        Try


            nLB = 0
            ' The full array is the range: for 250 closes, nLB is 0 and nUB is 250.
            nUB = afData.Length

            ' Only the range, the data and the output array are passed. The result for each bar
            ' depends entirely on what indRunningAveragePrice does over that full range.
            If moIndicators.indRunningAveragePrice(nLB, nUB, afData, afResult) Then
                ' Output that CleanData rejects is still returned, with the failure flag set.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zeros of the input length replace any partial output left by a failed call.
                ReDim afResult(afData.Length - 1)
            End If

            RunningAveragePrice = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    ' Correlation (Normalized) (Uses Close)
    ' *******************************************************************************************
    <CProperty("CORRNORM", "OTIndi2016.CCorrelationNormalized", "Indicator", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function CorrelationNormalized(ByVal nPeriods As Integer, ByVal sSymbol As String) As Single()

        Const sFunctionName As String = "Correlation()"

        Dim sNativeExceptionInfo As String = String.Empty


        Try


            ' The current symbol's closes are the first series, and the closes of sSymbol, fetched
            ' by GetClose, are the second. Swapping them would change which array sets the range
            ' and the failure length in the overload below.
            CorrelationNormalized = CorrelationNormalized(SymbolData.ArrClose(), GetClose(sSymbol), nPeriods)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Errors from GetClose, for example for an unknown sSymbol, surface here only as
            ' exceptions the filter accepts. Otherwise they go to the caller.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function
    ' *******************************************************************************************
    ' Correlation (Normalized)
    ' *******************************************************************************************
    <CProperty("CORRNORM", "OTIndi2016.CCorrelationNormalized", "Indicator", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function CorrelationNormalized(ByVal afData1() As Single, ByVal afData2() As Single, _
                                            ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "CorrelationNormalized()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        Dim afResult() As Single

        Try


            nLB = 0
            ' Only afData1's length sets the range; afData2 is passed as it is. When two symbols'
            ' histories differ in length, indCorrelationNormalized has to detect or tolerate the
            ' mismatch. For example, 250 bars in afData1 and 200 in afData2 still give nUB = 250.
            nUB = afData1.Length

            ' Both series and nPeriods go straight to the indicator method. Its Boolean return is
            ' the only signal used to choose between the cleaned result and the zero array.
            If moIndicators.indCorrelationNormalized(nLB, nUB, afData1, afData2, nPeriods, afResult) Then
                ' Only afResult is cleaned; the input arrays are handed over and not checked here.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Sized from afData1, so a failure output always matches the first series' bar
                ' count, whatever the length of afData2.
                ReDim afResult(afData1.Length - 1)
            End If

            CorrelationNormalized = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Correlation
    ' *******************************************************************************************
    <CProperty("CORR", "", "Indicator", "C, GetClose(""$SPX""), 50", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function Correlation(ByVal afData1() As Single, ByVal afData2() As Single, _
                                    ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "Correlation()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        Dim afResult() As Single

        Try


            nLB = 0
            ' The same one-sided length rule as CorrelationNormalized applies: afData1 alone sets
            ' nUB and the failure length.
            nUB = afData1.Length

            ' Both series are caller-supplied, so the order of afData1 and afData2 is exactly the
            ' order the caller wrote.
            If moIndicators.indCorrelation(nLB, nUB, afData1, afData2, nPeriods, afResult) Then
                ' Cleaned output that fails the check is still returned, with the failure flag
                ' set.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero array has afData1's length, even when afData2 is shorter or longer.
                ReDim afResult(afData1.Length - 1)
            End If

            Correlation = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   CoVariance
    ' *******************************************************************************************
    <CProperty("COV", "", "Indicator", "C, C, 50", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function CoVariance(ByVal afData1() As Single, ByVal afData2() As Single, _
                                    ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "CoVariance()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        Dim afResult() As Single

        Try


            nLB = 0
            ' As with the correlation functions, only afData1 sets the range. A 100-bar afData1
            ' gives nLB 0 and nUB 100, whatever afData2 holds.
            nUB = afData1.Length

            ' indCoVariance receives both series with the same nPeriods window. The Boolean it
            ' returns drives the branch below.
            If moIndicators.indCoVariance(nLB, nUB, afData1, afData2, nPeriods, afResult) Then
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure the caller gets afData1.Length zeros, so a plotted series has no
                ' missing bars.
                ReDim afResult(afData1.Length - 1)
            End If

            CoVariance = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Standard Deviation (Uses Close)
    ' *******************************************************************************************
    <CProperty("STD", "OTIndi2016.CStandardDev", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function StandardDeviation(ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "StandardDeviation()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' Forwards the current symbol's closes and nPeriods to the two-argument overload,
            ' which does the calculation and the failure handling.
            StandardDeviation = StandardDeviation(SymbolData.ArrClose(), nPeriods)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Logs exceptions the filter accepts that escape the fetch of the closes or the inner
            ' overload. After that, the function returns Nothing.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function
    ' *******************************************************************************************
    '   Standard Deviation
    ' *******************************************************************************************
    <CProperty("STD", "OTIndi2016.CStandardDev", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function StandardDeviation(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "StandardDeviation()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        Dim afResult() As Single

        Try


            nLB = 0
            ' nUB is the element count, not the last index, so 20 closes give nUB = 20.
            nUB = afData.Length

            ' The window length is passed unchanged to indStdDev, which is left to reject values
            ' it cannot use by returning False.
            If moIndicators.indStdDev(nLB, nUB, afData, nPeriods, afResult) Then
                ' Rejected cleaned output still reaches the caller, along with the failure flag.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' A failed calculation yields zeros of the input length rather than Nothing.
                ReDim afResult(afData.Length - 1)
            End If

            StandardDeviation = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '  Standard Error Band Lower
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("SEB_LOWER", "", "Indicator", "14, 14, 0", "", "C", CProperty.enuLongsShorts.Shorts)> _
    Public Function StandardErrorBandLower(ByVal nLRPeriods As Integer, ByVal nSmoothingPeriods As Integer, _
                                            ByVal nOffset As Integer) As Single()

        Const sFunctionName As String = "StandardErrorBandLower()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' Uses the current symbol's closes. The regression period, smoothing period and offset
            ' pass through unchanged to the four-argument overload.
            StandardErrorBandLower = StandardErrorBandLower(SymbolData.ArrClose(), nLRPeriods, nSmoothingPeriods, _
                                                                nOffset)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Exceptions logged here cause a return of Nothing, not a zero array.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    ' Standard Error Band Lower
    ' *******************************************************************************************
    <CProperty("SEB_LOWER", "", "Indicator", "14, 14, 0", "", "C", CProperty.enuLongsShorts.Shorts)> _
    <COTLanguageFunctions()> _
    Public Function StandardErrorBandLower(ByVal afData() As Single, ByVal nLRPeriods As Integer, _
                                            ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()

        Const sFunctionName As String = "StandardErrorBandLower()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        ' All three band arrays must exist because indStandardErrorBands fills them in one call.
        ' This function returns only the lower band.
        Dim afSEBLower() As Single
        Dim afSEBMid() As Single
        Dim afSEBUpper() As Single
        Dim bSuccess As Boolean

        Try


            nLB = 0
            nUB = afData.Length

            ' One call produces the lower, middle and upper bands together. Calling
            ' StandardErrorBandLower, Mid and Upper on the same data therefore repeats the whole
            ' band calculation three times.
            bSuccess = moIndicators.indStandardErrorBands(nLB, nUB, afData, nLRPeriods, nSmoothingPeriods, _
                                                            nOffset, afSEBLower, afSEBMid, afSEBUpper)

            If bSuccess Then
                ' Only the lower band goes through CleanData; the middle and upper bands are
                ' dropped without checking.
                If Not CIndicatorLib.CleanData(afSEBLower) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The zero array replaces only the lower band, sized from afData.
                ReDim afSEBLower(afData.Length - 1)
            End If

            ' The returned array is the lower band whether it came from the indicator or from the
            ' zero-filled ReDim.
            StandardErrorBandLower = afSEBLower

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Standard Error Band Mid
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("SEB_MIDDLE", "", "Indicator", "14, 14, 0", "", "C", CProperty.enuLongsShorts.Both)> _
    Public Function StandardErrorBandMid(ByVal nLRPeriods As Integer, _
                                            ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()

        Const sFunctionName As String = "StandardErrorBandMid()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' The same arguments as StandardErrorBandLower, so both read bands from identical
            ' input when called on one symbol.
            StandardErrorBandMid = StandardErrorBandMid(SymbolData.ArrClose(), nLRPeriods, nSmoothingPeriods, _
                                                                nOffset)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' As in the other no-array overloads, a logged exception leaves the result as Nothing.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Standard Error Band Mid
    ' *******************************************************************************************
    <CProperty("SEB_MIDDLE", "", "Indicator", "14, 14, 0", "", "C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function StandardErrorBandMid(ByVal afData() As Single, ByVal nLRPeriods As Integer, _
                                            ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()

        Const sFunctionName As String = "StandardErrorBandMid()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        ' Declared before the lower and upper arrays here, but the call below still passes them in
        ' the order lower, mid, upper. That positional order decides which array holds which band.
        Dim afSEBMid() As Single
        Dim afSEBLower() As Single
        Dim afSEBUpper() As Single
        Dim bSuccess As Boolean

        Try


            nLB = 0
            nUB = afData.Length

            ' The same call and argument order as the lower and upper functions; only the array
            ' read back afterwards differs. All three functions must keep this out-array order to
            ' stay in step.
            bSuccess = moIndicators.indStandardErrorBands(nLB, nUB, afData, nLRPeriods, nSmoothingPeriods, nOffset, _
                                                            afSEBLower, afSEBMid, afSEBUpper)

            If bSuccess Then
                ' Only the middle band is cleaned and returned.
                If Not CIndicatorLib.CleanData(afSEBMid) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The failure output is zeros of afData's length, matching the lower and upper
                ' functions, so bands from the three functions line up bar for bar.
                ReDim afSEBMid(afData.Length - 1)
            End If

            StandardErrorBandMid = afSEBMid

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Standard Error Band Upper
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("SEB_UPPER", "", "Indicator", "14, 14, 0", "", "C", CProperty.enuLongsShorts.Longs)> _
    Public Function StandardErrorBandUpper(ByVal nLRPeriods As Integer, _
                                            ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()

        Const sFunctionName As String = "StandardErrorBandUpper()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' Forwards the current symbol's closes with the three band parameters to the
            ' four-argument overload.
            StandardErrorBandUpper = StandardErrorBandUpper(SymbolData.ArrClose(), nLRPeriods, nSmoothingPeriods, _
                                                            nOffset)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Exceptions logged here leave the result as Nothing.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '   Standard Error Band Upper
    ' *******************************************************************************************
    <CProperty("SEB_UPPER", "", "Indicator", "14, 14, 0", "", "C", CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function StandardErrorBandUpper(ByVal afData() As Single, ByVal nLRPeriods As Integer, _
                                        ByVal nSmoothingPeriods As Integer, ByVal nOffset As Integer) As Single()

        Const sFunctionName As String = "StandardErrorBandUpper()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        ' Listed first here, but passed last to indStandardErrorBands, which is what makes it the
        ' upper band.
        Dim afSEBUpper() As Single
        Dim afSEBLower() As Single
        Dim afSEBMid() As Single
        Dim bSuccess As Boolean

        Try


            nLB = 0
            nUB = afData.Length

            ' The full three-band calculation runs again here, even if the lower or middle band
            ' was just computed for the same data.
            bSuccess = moIndicators.indStandardErrorBands(nLB, nUB, afData, nLRPeriods, nSmoothingPeriods, nOffset, _
                                                            afSEBLower, afSEBMid, afSEBUpper)
            If bSuccess Then
                ' Only the upper band is checked, so a problem CleanData would find in the other
                ' bands does not raise the flag here.
                If Not CIndicatorLib.CleanData(afSEBUpper) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zeros sized from afData, the same length as a successful band.
                ReDim afSEBUpper(afData.Length - 1)
            End If

            StandardErrorBandUpper = afSEBUpper

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '  Stochastics (K%)
    ' *******************************************************************************************
    <COTLanguageFunctions()> _
    <CProperty("STO", "OTIndi2016.CStochastics", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
        Public Function Stochastics(ByVal nPeriodK As Integer, ByVal nPeriodKslow As Integer, _
                                    ByVal nPeriodD As Integer) As Single()

        Const sFunctionName As String = "Stochastics()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' Passes high, low and close of the current symbol in that order. The array overload
            ' forwards them in the same order to indStochastic.
            Stochastics = Stochastics(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriodK, _
                                              nPeriodKslow, nPeriodD)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Exceptions from fetching any of the three series land here if the filter accepts
            ' them, and the result is then Nothing.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try


    End Function
    ' *******************************************************************************************
    ' Stochastics (K%)
    ' *******************************************************************************************
    <CProperty("STO", "OTIndi2016.CStochastics", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
        Public Function Stochastics(ByVal afHigh() As Single, ByVal afLow() As Single, _
                                    ByVal afClose() As Single, ByVal nPeriodK As Integer, _
                                    ByVal nPeriodKslow As Integer, ByVal nPeriodD As Integer) _
                As Single()

        Const sFunctionName As String = "Stochastics()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        ' Filled by indStochastic in the same call as afResult. This overload returns afResult,
        ' while StochasticDPerc returns afSlow from the same call.
        Dim afSlow() As Single
        Dim afResult() As Single

        Try


            nLB = 0
            ' afHigh alone sets the range and the failure length. afLow and afClose are passed
            ' without a length check here, so a shorter low or close array is left to
            ' indStochastic.
            nUB = afHigh.Length

            ' All three periods are forwarded as given. afResult and afSlow are the last two
            ' arguments, in that order, which decides what Stochastics and StochasticDPerc each
            ' return.
            If moIndicators.indStochastic(nLB, nUB, afHigh, afLow, afClose, nPeriodK, nPeriodKslow, nPeriodD, _
                                            afResult, afSlow) Then
                ' Only afResult is cleaned, because it is the only array returned.
                If Not CIndicatorLib.CleanData(afResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Zeros sized from afHigh replace the %K output when indStochastic fails.
                ReDim afResult(afHigh.Length - 1)
            End If

            Stochastics = afResult

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    ' *******************************************************************************************
    '  Stochastics (%D)
    ' *******************************************************************************************
    <CProperty("STO_D", "OTIndi2016.CStochastics", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
        Public Function StochasticDPerc(ByVal lPeriodK As Integer, ByVal lPeriodKslow As Integer, _
                                        ByVal lPeriodD As Integer) As Single()

        Const sFunctionName As String = "StochasticDPerc()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try


            ' Same series order as Stochastics: high, low, close. The three periods pass on
            ' unchanged.
            StochasticDPerc = StochasticDPerc(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), lPeriodK, lPeriodKslow, lPeriodD)

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' Exceptions accepted by the filter are logged here, and the caller receives Nothing.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try


    End Function
    ' *******************************************************************************************
    ' Stochastics (%D)
    ' *******************************************************************************************
    <CProperty("STO_D", "OTIndi2016.CStochastics", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
        Public Function StochasticDPerc(ByVal afHigh() As Single, ByVal afLow() As Single, _
                                        ByVal afClose() As Single, ByVal lPeriodK As Integer, _
                                        ByVal lPeriodKslow As Integer, ByVal lPeriodD As Integer) _
                                            As Single()

        Const sFunctionName As String = "StochasticDPerc()"

        Dim sNativeExceptionInfo As String = String.Empty

        Dim nLB As Integer
        Dim nUB As Integer
        ' Unlike in Stochastics, this array is the one returned. It is the second output filled by
        ' indStochastic.
        Dim afSlow() As Single
        Dim afResult() As Single

        Try


            nLB = 0
            ' As in Stochastics, afHigh sets nUB; 50 highs give nUB = 50 even if afLow or afClose
            ' has a different length.
            nUB = afHigh.Length

            ' Identical to the call in Stochastics, so calling both functions on the same data
            ' runs the stochastic calculation twice.
            If moIndicators.indStochastic(nLB, nUB, afHigh, afLow, afClose, lPeriodK, lPeriodKslow, _
                                            lPeriodD, afResult, afSlow) Then
                ' Only afSlow is cleaned here. A problem in afResult does not set the failure flag
                ' in this function.
                If Not CIndicatorLib.CleanData(afSlow) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure afSlow is replaced by zeros of afHigh's length, keeping the output
                ' aligned with the input bars.
                ReDim afSlow(afHigh.Length - 1)
            End If

            ' Returns the second output of indStochastic, or the zero array after a failed call.
            StochasticDPerc = afSlow

            Exit Function


        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try


    End Function

    ' *******************************************************************************************
    ' Time Series Forecast
    ' *******************************************************************************************
    <CProperty("TSF", "OTIndi2016.CTimeSeriesForecast", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function TimeSeriesForecast(ByVal nPeriods As Integer) As Single()

        Const sFunctionName As String = "TimeSeriesForecast()"

        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' Forwards the current symbol's closes and nPeriods to the two-argument
            ' TimeSeriesForecast overload.
            TimeSeriesForecast = TimeSeriesForecast(SymbolData.ArrClose(), nPeriods)

            Exit Function

        Catch exception As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeExceptionInfo)

            ' A logged exception leaves TimeSeriesForecast unassigned, so the caller gets Nothing
            ' rather than an array.
            modOTError.LogError(exception, Err.Number, Err.Description, exception.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)

        End Try
    End Function

End Module
