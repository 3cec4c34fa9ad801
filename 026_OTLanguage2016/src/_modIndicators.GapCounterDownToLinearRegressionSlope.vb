Option Strict Off
Option Explicit On
#Region "Imports"
Imports DrasaDex
Imports DrasaDex.enuBarsRequired
Imports DrasaDex.enuOTErrorCodesInternal
Imports DrasaDex.enuPriceUnit
Imports DrasaDex.modGeneral
Imports DrasaDex.modOTError
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Drawing.Color
Imports System.Reflection
Imports System.Resources
Imports System.Windows.Forms
Imports OTIndi2016

#End Region 'Imports

Partial Public Module _modIndicators

	'''Indicator: Counter for number gaps down (and the percentage value)
	''' <param name="nPeriods">Numbers of bars/periods to count the gaps</param>
	''' <param name="fValue">Percentage value considered minimal significant 
	''' gap in the default or fATRPeriods' values of the average true range 
	''' (ATR) indicator values.</param>
	''' <param name="enuUnits">Price-movement unit value ruler of the fTarget 
	''' and fStop delta values AND the fValue percentage value. If enumerated 
	''' as ATR values or %, then the ATR indicator is used which has valid 
	''' default values (see below).</param>
	''' <param name="nATRPeriods">Number of periods of the average 
	''' true range (ATR) indicator. Used when enuUnits is enumerated as ATR or 
	''' %.</param>
	''' <returns>The number of gaps down in the last nPeriods. </returns>
	''' <remarks>This indicator counts the number gaps down within the last 
	''' nPeriods bars that exceed the fValue percentage of the enuUnits-unit 
	''' price movement value within the current bar. In addition to the close vs 
	''' prior close of the last nPeriods, it also compares each bar's close vs its 
	''' low to assure a true gap has occurred.</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("GAP_DOWN", "", "Indicator", "50,2,3,14", _
        "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function GapCounterDown(ByVal nPeriods As Integer, _
    ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, _
    ByVal nATRPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught before the array overload returns. Callers
        ' can then receive Nothing instead of an array.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This reads the current symbol's open, high, low and close series when the call is
            ' made. The array overload does the calculation, the failure flagging and the sizing
            ' of the result.
            FunctionResult = GapCounterDown(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fValue, enuUnits, nATRPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            ' The Catch filter runs before the stack unwinds, so Marshal.GetExceptionPointers
            ' still refers to the live exception. When the filter returns False the exception is
            ' not caught here and propagates. Entering the Catch block loads Err from ex, which is
            ' why Err.Number and Err.Description describe this exception.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        ' After a caught exception this returns Nothing, not an empty or zero-filled array.
        Return FunctionResult

    End Function

	''' <summary>Indicator: Counter for number gaps down (and the percentage value)</summary>
	''' <param name="afOpen">Array of open data for each bar/period</param>
	''' <param name="afHigh">Array of high data for each bar/period</param>
	''' <param name="afLow">Array of low data for each bar/period</param>
	''' <param name="afClose">Array of close data for each bar/period</param>
	''' <param name="nPeriods">Numbers of bars/periods to count the gaps</param>
	''' <param name="fValue">Percentage value considered minimal significant 
	''' gap in the default or fATRPeriods' values of the average true range 
	''' (ATR) indicator values.</param>
	''' <param name="enuUnits">Price-movement unit value ruler of the fTarget 
	''' and fStop delta values AND the fValue percentage value. If enumerated 
	''' as ATR values or %, then the ATR indicator is used which has valid 
	''' default values (see below).</param>
	''' <param name="nATRPeriods">Number of periods of the average 
	''' true range (ATR) indicator. Used when enuUnits is enumerated as ATR or 
	''' %.</param>
	''' <returns>The number of gaps down in the last nPeriods. </returns>
	''' <remarks>This indicator counts the number gaps down within the last 
	''' nPeriods bars that exceed the fValue percentage of the enuUnits-unit 
	''' price movement value within the current bar. In addition to the close vs 
	''' prior close of the last nPeriods, it also compares each bar's close vs its 
	''' low to assure a true gap has occurred.</remarks>
    <Editor.CProperty("GAP_DOWN", "", "Indicator", "50,2,3,14", _
        "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function GapCounterDown(ByVal afOpen() As Single, _
        ByVal afHigh() As Single, ByVal afLow() As Single, _
        ByVal afClose() As Single, ByVal nPeriods As Integer, _
        ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, _
        ByVal nATRPeriods As Integer) As Single()

        ' On success indGapCounter fills this array. On failure it is replaced with a zero-filled
        ' array of the input length.
        Dim afTempResult() As Single
        Dim FunctionResult() As Single
        ' The filter writes the native stack text into this string. It must start empty so a log
        ' entry carries only this exception's details.
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The range is start 0 and end equal to the open array's length, so every bar is
            ' included. The high, low and close arrays must be at least as long as afOpen.
            Dim nStartBar As Integer = 0
            ' If afOpen is Nothing, this line throws. It is caught only if the filter accepts it,
            ' and the function then returns Nothing.
            Dim nEndBar As Integer = afOpen.Length
            ' These two flags are the reverse of the pair GapCounterUp passes (True, False). The
            ' two counters therefore reach indGapCounter with different settings.
            Dim bDeferCalculations As Boolean = False
            Dim bCleanData As Boolean = True
            ' A False return means the library produced no usable series. The Else branch then
            ' substitutes zeros so callers still get one value per bar.
            If moIndicators.indGapCounter(nStartBar, nEndBar, afOpen, afHigh, _
                afLow, afClose, nPeriods, _
                fValue, enuUnits, _
                nATRPeriods, _
                bDeferCalculations, _
                bCleanData, _
                afTempResult) Then
                ' CleanData runs here even though bCleanData already asked the library to clean. A
                ' False result only raises the failure flag; the computed array is still returned
                ' unchanged.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                ' The failure flag is set before the substitute array is built. The flag survives
                ' even if the ReDim below throws.
                _SetVBAFailure(True)
                ' The upper bound is Length - 1, so the array holds one zero per bar. For example,
                ' 5 bars give indices 0 to 4, all 0. An empty input gives bound -1 and an empty
                ' array.
                ReDim afTempResult(afOpen.Length - 1)
            End If

            ' Both the success path and the failure path reach this line. A returned array always
            ' has the input's length unless an exception was caught.
            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Counter for number gaps up (and the percentage 
    ''' value)</summary>
    ''' <param name="nPeriods">Numbers of bars/periods to count the gaps</param>
    ''' <param name="fValue">Percentage value considered minimal significant 
    ''' gap in the default or fATRPeriods' values of the average true range 
    ''' (ATR) indicator values.</param>
    ''' <param name="enuUnits">Price-movement unit value ruler of the fTarget 
    ''' and fStop delta values AND the fValue percentage value. If enumerated 
    ''' as ATR values or %, then the ATR indicator is used which has valid 
    ''' default values (see below).</param>
    ''' <param name="nATRPeriods">Number of periods of the average 
    ''' true range (ATR) indicator. Used when enuUnits is enumerated as ATR or 
    ''' %.</param>
    ''' <returns>The number of gaps up in the last nPeriods.</returns>
    ''' <remarks>This indicator counts the number gaps up within the last 
    ''' nPeriods bars that exceed the fValue percentage of the enuUnits-unit 
    ''' price movement value within the current bar. In addition to the close vs 
    ''' prior close of the last nPeriods, it also compares each bar's close vs its 
    ''' high to assure a true gap has occurred.</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("GAP_UP", "", "Indicator", "50,2,3,14", _
        "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function GapCounterUp(ByVal nPeriods As Integer, _
        ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, _
        ByVal nATRPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught before the array overload returns.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This reads the current symbol's open, high, low and close series at call time. It
            ' relies on the array overload for failure flagging and for sizing the result.
            FunctionResult = GapCounterUp(SymbolData.ArrOpen(), SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fValue, enuUnits, nATRPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            ' The filter runs before unwinding, so the exception pointers are still valid.
            ' Exceptions the filter rejects are not caught here.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

	''' <summary>Indicator: Counter for number gaps up (and the percentage 
	''' value)</summary>
	''' <param name="afOpen">Array of open data for each bar/period</param>
	''' <param name="afHigh">Array of high data for each bar/period</param>
	''' <param name="afLow">Array of low data for each bar/period</param>
	''' <param name="afClose">Array of close data for each bar/period</param>
	''' <param name="nPeriods">Numbers of bars/periods to count the gaps</param>
	''' <param name="fValue">Percentage value considered minimal significant 
	''' gap in the default or fATRPeriods' values of the average true range 
	''' (ATR) indicator values.</param>
	''' <param name="enuUnits">Price-movement unit value ruler of the fTarget 
	''' and fStop delta values AND the fValue percentage value. If enumerated 
	''' as ATR values or %, then the ATR indicator is used which has valid 
	''' default values (see below).</param>
	''' <param name="nATRPeriods">Number of periods of the average 
	''' true range (ATR) indicator. Used when enuUnits is enumerated as ATR or 
	''' %.</param>
	''' <returns>The number of gaps up in the last nPeriods.</returns>
	''' <remarks>This indicator counts the number gaps up within the last 
	''' nPeriods bars that exceed the fValue percentage of the enuUnits-unit 
	''' price movement value within the current bar. In addition to the close vs 
	''' prior close of the last nPeriods, it also compares each bar's close vs its 
	''' high to assure a true gap has occurred.</remarks>
    <Editor.CProperty("GAP_UP", "", "Indicator", "50,2,3,14", _
        "", "O,H,L,C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function GapCounterUp(ByVal afOpen() As Single, _
        ByVal afHigh() As Single, ByVal afLow() As Single, _
        ByVal afClose() As Single, ByVal nPeriods As Integer, _
        ByVal fValue As Single, ByVal enuUnits As enuPriceUnit, _
        ByVal nATRPeriods As Integer) As Single()

        ' On success indGapCounter fills this array. On failure it becomes zeros of the open
        ' array's length.
        Dim afTempResult() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' nStartBar and nEndBar are set but not passed: the call below uses the literals 0 and
            ' afOpen.Length. Editing these locals has no effect on the range.
            Dim nStartBar As Integer = 0
            Dim nEndBar As Integer = afOpen.Length
            ' Deferred calculation on and library cleaning off. This is the reverse of the flags
            ' GapCounterDown passes.
            Dim bDeferCalculations As Boolean = True
            Dim bCleanData As Boolean = False
            ' The range runs from bar 0 to afOpen.Length, so every bar is included. The other
            ' three arrays must be at least as long as afOpen.
            If moIndicators.indGapCounter(0, afOpen.Length, afOpen, _
                            afHigh, afLow, afClose, nPeriods, _
                            fValue, enuUnits, nATRPeriods, bDeferCalculations, _
                            bCleanData, afTempResult) Then
                ' With bCleanData False, this is the only cleaning applied to the result. A False
                ' return flags failure but keeps the computed values.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' One zero per bar keeps the result aligned with the input bars. An empty input
                ' gives an empty array.
                ReDim afTempResult(afOpen.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: For the last time, the current bar makes a new high 
    ''' for the current nPeriods of bars</summary>
    ''' <param name="nPeriods">Optional number of bars/periods to 
    ''' determine the new highest high value for the Indicator</param>
    ''' <returns>Highest high value found within the this current trading 
    ''' session day for the last nPeriods bars</returns>
    ''' <remarks>The highest high value is determined by looking back a 
    ''' specified number of bars/periods for the current session day.</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("HHV", "OTIndi2016.CHighestHigh", "Indicator", "", _
        "", "H", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function HighestHigh(ByVal nPeriods As Integer) As Single()
        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This passes only the high series; the lookback length goes through unchanged.
            FunctionResult = HighestHigh(SymbolData.ArrHigh(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            ' Exceptions the filter rejects propagate past this function.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

	''' <summary>Indicator: For the last time, the current bar makes a new high 
	''' for the current nPeriods of bars</summary>
	''' <param name="afData">Array of data for each bar/period</param>
	''' <param name="nPeriods">Optional number of bars/periods to 
	''' determine the new highest high value for the Indicator</param>
	''' <returns>Highest high value found within the this current trading 
	''' session day for the last nPeriods bars</returns>
	''' <remarks>The highest high value is determined by looking back a 
	''' specified number of bars/periods for the current session day.</remarks>
    <Editor.CProperty("HHV", "OTIndi2016.CHighestHigh", "Indicator", "", _
        "", "H", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function HighestHigh(ByVal afData() As Single, _
        ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The range is bar 0 to afData.Length, so every bar of the series is included. If
            ' afData is Nothing, this throws before the library is called.
            If moIndicators.indHighestHigh(0, afData.Length, afData, nPeriods, afTempResult) Then
                ' A False return sets the failure flag but still returns the computed values.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The result has the same length as afData and is all zeros. Callers cannot tell
                ' this from a real series of zeros unless they check the failure flag.
                ReDim afTempResult(afData.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Relative volatility index smoothed by 
	'''a moving average</summary>
    ''' <param name="nRVIPeriods">Optional number of bars/periods to calculate 
    ''' the fast RVI values</param>
    ''' <param name="nStdDevs">Optional number of standard deviations (of the inertia) 
    ''' used for the lower/upper "volatility" range (such as the lower/upper 
    ''' Bollinger bands)</param>
    ''' <param name="nMovAvgPeriods">Optional number of bars/periods used to 
    ''' smooth the *C* inertia data</param>
    ''' <returns>Values of the inertia data</returns>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("INERTIA", "OTIndi2016.CInertia", "Indicator", "", _
        "", "H,L", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function Inertia(ByVal nRVIPeriods As Integer, _
        ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' High and low are the only price inputs. The three period and deviation arguments
            ' pass through unchanged.
            FunctionResult = Inertia(SymbolData.ArrHigh(), SymbolData.ArrLow(), _
                nRVIPeriods, nStdDevs, nMovAvgPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Relative volatility index smoothed by 
	'''a moving average</summary>
    ''' <param name="afHigh">Array of high data for each bar/period</param>
    ''' <param name="afLow">Array of low data for each bar/period</param>
    ''' <param name="nRVIPeriods">Optional number of bars/periods to calculate 
    ''' the fast RVI values</param>
    ''' <param name="nStdDevs">Optional number of standard deviations (of the inertia) 
    ''' used for the lower/upper "volatility" range (such as the lower/upper 
    ''' Bollinger bands)</param>
    ''' <param name="nMovAvgPeriods">Optional number of bars/periods used to 
    ''' smooth the *C* inertia data</param>
    ''' <returns>Values of the inertia data</returns>
    <Editor.CProperty("INERTIA", "OTIndi2016.CInertia", "Indicator", "", _
        "", "H,L", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function Inertia(ByVal afHigh() As Single, _
        ByVal afLow() As Single, ByVal nRVIPeriods As Integer, _
        ByVal nStdDevs As Integer, ByVal nMovAvgPeriods As Integer) As Single()

        Dim afTempResult() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The range length comes from afHigh, so afLow must be at least as long.
            If moIndicators.indInertia(0, afHigh.Length, afHigh, afLow, _
                nRVIPeriods, nStdDevs, nMovAvgPeriods, afTempResult) Then
                ' A False return flags failure but keeps the computed values.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The substitute array is sized by afHigh, matching the range passed to the
                ' library.
                ReDim afTempResult(afHigh.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Lower band of a keltner channel based on an 
    ''' exponential moving average for the center line</summary>
    ''' <param name="nPeriods">Optional number of bars/periods used to 
    ''' calculate the ATR values</param>
    ''' <returns>The values of the lower Keltner channel</returns>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("KLT_LOWER", "OTIndi2016.CKeltnerChannel", "Indicator", "", _
        "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function KeltnerChannelLower(ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This passes high, low and close in that order, matching the array overload's
            ' parameters.
            FunctionResult = KeltnerChannelLower(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Lower band of a keltner channel based on an 
    ''' exponential moving average for the center line</summary>
    ''' <param name="afHigh">Array of high data for each bar/period</param>
    ''' <param name="afLow">Array of low data for each bar/period</param>
    ''' <param name="afClose">Array of close data for each bar/period</param>
    ''' <param name="nPeriods">Optional number of bars/periods used to 
    ''' calculate the ATR values</param>
    ''' <returns>The values of the lower Keltner channel</returns>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("KLT_LOWER", "OTIndi2016.CKeltnerChannel", "Indicator", "", _
        "", "H,L,C", Editor.CProperty.enuLongsShorts.Longs)> _
    Public Function KeltnerChannelLower(ByVal afHigh() As Single, _
        ByVal afLow() As Single, ByVal afClose() As Single, _
        ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        ' indKeltnerChannel fills two arrays. This overload returns only afTempResult, so afTempRA
        ' is filled and then discarded.
        Dim afTempRA() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The range is bar 0 to afHigh.Length. The low and close arrays must be at least as
            ' long as afHigh.
            If moIndicators.indKeltnerChannel(0, afHigh.Length, _
                afHigh, afLow, afClose, nPeriods, afTempRA, afTempResult) Then
                ' Only the array that is returned gets cleaned and checked; afTempRA is ignored.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' Only afTempResult is resized here, because it is the array returned below.
                ReDim afTempResult(afHigh.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Upper band of a keltner channel based on an 
    ''' exponential moving average for the center line</summary>
    ''' <param name="nPeriods">Optional number of bars/periods used to 
    ''' calculate the ATR values</param>
    ''' <returns>The values of the upper Keltner channel</returns>
    <Editor.CProperty("KLT_UPPER", "OTIndi2016.CKeltnerChannel", "Indicator", "", _
        "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    <Editor.COTLanguageFunctions()> _
    Public Function KeltnerChannelUpper(ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This passes high, low and close in that order to the array overload.
            FunctionResult = KeltnerChannelUpper(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Upper band of a keltner channel based on an 
    ''' exponential moving average for the center line</summary>
    ''' <param name="afHigh">Array of high data for each bar/period</param>
    ''' <param name="afLow">Array of low data for each bar/period</param>
    ''' <param name="afClose">Array of close data for each bar/period</param>
    ''' <param name="nPeriods">Optional number of bars/periods used to 
    ''' calculate the ATR values</param>
    ''' <returns>The values of the upper Keltner channel</returns>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("KLT_UPPER", "OTIndi2016.CKeltnerChannel", "Indicator", "", _
        "", "H,L,C", Editor.CProperty.enuLongsShorts.Both)> _
    Public Function KeltnerChannelUpper(ByVal afHigh() As Single, _
        ByVal afLow() As Single, ByVal afClose() As Single, _
        ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        ' This overload returns afTempRA, the first of the two outputs. KeltnerChannelLower
        ' returns the second one from the same call.
        Dim afTempRA() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The arguments are the same as in KeltnerChannelLower. Only the choice of returned
            ' output differs, so both functions must keep that argument order.
            If moIndicators.indKeltnerChannel(0, afHigh.Length, _
                afHigh, afLow, afClose, nPeriods, _
                afTempRA, afTempResult) Then
                ' This checks afTempRA, not afTempResult, because afTempRA is the array handed
                ' back.
                If Not CIndicatorLib.CleanData(afTempRA) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure afTempRA is what gets resized, since afTempRA is the array assigned
                ' to the result.
                ReDim afTempRA(afHigh.Length - 1)
            End If

            FunctionResult = afTempRA

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Measures the difference between buying and selling 
    ''' forces while price movements remain within a trend, a divergence is 
    ''' signaled when the price trend and Klinger oscillator are heading in 
    ''' opposite directions. A bearish divergence implies that the price trend 
    ''' is likely to deverse and start heading lower soon while a bullish 
    ''' divergence implies that prices will soon turn around and begin an 
    ''' uptrend.</summary>
    ''' <param name="nPeriods">Optional number of bars/periods to determine the 
    ''' number of bars used as a Klinger oscillator "blocks" for smoothing 
    ''' calculations</param>
    ''' <returns>Values of the Klinger oscillator</returns>
    ''' <remarks>This indicator is discussed in Stocks & Commodities V. 15:2 
    ''' (56-62): Trading With The Klinger Oscillator by Stephen J. Klinger.</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("KVO", "OTIndi2016.CKlingerOscillator", "Indicator", "", _
        "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function KlingerOscillator(ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' Volume is the fourth series. It must come from the same symbol and be aligned bar
            ' for bar with the prices.
            FunctionResult = KlingerOscillator(SymbolData.ArrHigh(), SymbolData.ArrLow(), _
                SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Measures the difference between buying and selling 
    ''' forces while price movements remain within a trend, a divergence is 
    ''' signaled when the price trend and Klinger oscillator are heading in 
    ''' opposite directions. A bearish divergence implies that the price trend 
    ''' is likely to deverse and start heading lower soon while a bullish 
    ''' divergence implies that prices will soon turn around and begin an 
    ''' uptrend.</summary>
    ''' <param name="afHigh">Array of high data for each bar/period</param>
    ''' <param name="afLow">Array of low data for each bar/period</param>
    ''' <param name="afClose">Array of close data for each bar/period</param>
    ''' <param name="afVolume">Array of volume data for each bar/period</param>
    ''' <param name="nPeriods">Optional number of bars/periods to determine the 
    ''' number of bars used as a Klinger oscillator "blocks" for smoothing 
    ''' calculations</param>
    ''' <returns>Values of the Klinger oscillator</returns>
    ''' <remarks>This indicator is discussed in Stocks & Commodities V. 15:2 
    ''' (56-62): Trading With The Klinger Oscillator by Stephen J. Klinger.</remarks>
    <Editor.CProperty("KVO", "OTIndi2016.CKlingerOscillator", "Indicator", "", _
        "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function KlingerOscillator(ByVal afHigh() As Single, _
        ByVal afLow() As Single, ByVal afClose() As Single, _
        ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        ' indKlingerOscillator fills two arrays. This overload returns afTempResult, the first
        ' one, and discards afTempRA.
        Dim afTempRA() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This call differs from the others in this module in two ways. The end argument is
            ' the last index (afClose.Length - 1) rather than the length, and nPeriods comes
            ' before the arrays. The range length is taken from afClose.
            If moIndicators.indKlingerOscillator(0, _
                afClose.Length - 1, nPeriods, _
                afHigh, afLow, afClose, _
                afVolume, afTempResult, afTempRA) Then
                ' Only the returned oscillator array is cleaned and checked.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The result is sized by afClose, the same array whose length set the end
                ' argument.
                ReDim afTempResult(afClose.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: Measures the difference between buying and selling 
	'''forces while price movements remain within a trend, a divergence is 
	'''signaled when the price trend and Klinger oscillator are heading in 
	'''opposite directions. A bearish divergence implies that the price trend 
	'''is likely to deverse and start heading lower soon while a bullish 
	'''divergence implies that prices will soon turn around and begin an 
	'''uptrend.</summary>
    ''' <param name="nPeriods">Optional number of bars/periods to determine the 
    ''' number of bars used as a Klinger oscillator "blocks" for smoothing 
    ''' calculations</param>
    ''' <returns>Trigger values of the Klinger oscillator</returns>
    ''' <remarks>This indicator is discussed in Stocks & Commodities V. 15:2 
    ''' (56-62): Trading With The Klinger Oscillator by Stephen J. Klinger.</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("KVO_TRIGGER", "OTIndi2016.CKlingerOscillator", "Indicator", "", _
        "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Txt)> _
    Public Function KlingerOscillatorTrigger( _
    ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This passes the same four series as KlingerOscillator, in the same order.
            FunctionResult = KlingerOscillatorTrigger(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), _
                SymbolData.ArrVolume(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

	''' <summary>Indicator: Measures the difference between buying and selling 
	'''forces while price movements remain within a trend, a divergence is 
	'''signaled when the price trend and Klinger oscillator are heading in 
	'''opposite directions. A bearish divergence implies that the price trend 
	'''is likely to deverse and start heading lower soon while a bullish 
	'''divergence implies that prices will soon turn around and begin an 
	'''uptrend.</summary>
    ''' <param name="afHigh">Array of high data for each bar/period</param>
    ''' <param name="afLow">Array of low data for each bar/period</param>
    ''' <param name="afClose">Array of close data for each bar/period</param>
    ''' <param name="afVolume">Array of volume data for each bar/period</param>
    ''' <param name="nPeriods">Optional number of bars/periods to determine the 
    ''' number of bars used as a Klinger oscillator "blocks" for smoothing 
    ''' calculations</param>
    ''' <returns>Trigger values of the Klinger oscillator</returns>
    ''' <remarks>This indicator is discussed in Stocks & Commodities V. 15:2 
    ''' (56-62): Trading With The Klinger Oscillator by Stephen J. Klinger.</remarks>
    <Editor.CProperty("KVO_TRIGGER", "OTIndi2016.CKlingerOscillator", "Indicator", "", _
        "", "H,L,C,V", Editor.CProperty.enuLongsShorts.Txt)> _
    <Editor.COTLanguageFunctions()> _
    Public Function KlingerOscillatorTrigger(ByVal afHigh() As Single, _
        ByVal afLow() As Single, ByVal afClose() As Single, _
        ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        ' In this overload afTempRA is the array returned, while afTempResult is filled and then
        ' discarded. KlingerOscillator does the opposite.
        Dim afTempRA() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The arguments are the same as in KlingerOscillator: the end value is afClose.Length
            ' - 1 and nPeriods precedes the arrays. Only the returned output differs.
            If moIndicators.indKlingerOscillator(0, _
                afClose.Length - 1, nPeriods, _
                afHigh, afLow, afClose, afVolume, _
                afTempResult, afTempRA) Then
                ' This checks afTempRA because afTempRA is the array handed back.
                If Not CIndicatorLib.CleanData(afTempRA) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure the returned array, afTempRA, gets one zero per bar of afClose.
                ReDim afTempRA(afClose.Length - 1)
            End If

            FunctionResult = afTempRA

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator:Linear regression curve is the last point of the 
	''' regression line representing the value of the stock based on the 
	''' expected value of stock's closing price.</summary>
    ''' <param name="nPeriods">Optional number of periods to smooth the 
    ''' indicator values</param>
    ''' <returns>Returns an indicator value, which is simply the most recent 
    ''' value on the regression line, indicating the expected value of the 
    ''' closing price.</returns>
    ''' <remarks>Profit test the indicator and if profitable, then create an 
    '''actionable, rule-based indicator based on these principles:
    '''1.) When the stock's weekly LNREG turns positive, buy the stock if 
    '''the LNREG Slope indicator is also positive.
    '''2.) When the LNREG turns negative, sell the stock if the LNREG 
    'Slope indicator is also negative.
    '''3.) Closing price is increasing too rapidly when the value of the 
    '''closing price deviates from the regression line by more than three times 
    '''the standard error of regression (which is that Linear Regression 
    'Standard Error indicator).</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("LNREG", "OTIndi2016.CLinearRegressionCurve", "Indicator", "", _
        "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function LinearRegressionCurve(ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' Only the close series is used.
            FunctionResult = LinearRegressionCurve(SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

	''' <summary>Indicator:Linear regression curve is the last point of the 
	''' regression line representing the value of the stock based on the 
	''' expected value of stock's closing price.</summary>
    ''' <param name="afData">Array of data for each bar/period</param>
    ''' <param name="nPeriods">Optional number of periods to smooth the 
    ''' indicator values</param>
    ''' <returns>Returns an indicator value, which is simply the most recent 
    ''' value on the regression line, indicating the expected value of the 
    ''' closing price.</returns>
    ''' <remarks>Profit test the indicator and if profitable, then create an 
    '''actionable, rule-based indicator based on these principles:
    '''1.) When the stock's weekly LNREG turns positive, buy the stock if 
    '''the LNREG Slope indicator is also positive.
    '''2.) When the LNREG turns negative, sell the stock if the LNREG 
    'Slope indicator is also negative.
    '''3.) Closing price is increasing too rapidly when the value of the 
    '''closing price deviates from the regression line by more than three times 
    '''the standard error of regression (which is that Linear Regression 
    'Standard Error indicator).</remarks>
    <Editor.CProperty("LNREG", "OTIndi2016.CLinearRegressionCurve", "Indicator", "", _
        "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function LinearRegressionCurve(ByVal afData() As Single, _
        ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The range is bar 0 to afData.Length, so the whole series is processed. If afData is
            ' Nothing, this throws before the library is called.
            If moIndicators.indLinearRegressionCurve(0, afData.Length, afData, nPeriods, afTempResult) Then
                ' A False return flags failure but still returns the computed values.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' The array is zero-filled and has the same length as afData, so it stays aligned
                ' with the bars.
                ReDim afTempResult(afData.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: The linear regression line detects the least 
    ''' squares line, that would be the straight line best representing data on 
    ''' a scatterplot. Least squares lines best minimize the amount of vertical 
    ''' variation, allowing for prediction of the most likely value of the y  
    ''' variable for a given x value.</summary>
    ''' <param name="nPeriods">Optional number of bars/periods used to 
    ''' determine the number values used in creating the Indicator</param>
    ''' <returns>Values of the Linear Regression Line</returns>
    ''' <remarks>In this case the independent variable is size of the target 
    ''' with dependent variable as its risk/reward ratio. The target can be 
    ''' long (as in the case illustrated) or the target can be short (in which 
    ''' case the entry price is above the target price).</remarks>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("LNREG_LINE", "OTIndi2016.CLinearRegressionLine", "Indicator", "", _
        "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    Public Function LinearRegressionLine(ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' Only the close series is used.
            FunctionResult = LinearRegressionLine(SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

    ''' <summary>Indicator: The linear regression line detects the least 
	'''squares line, that would be the straight line best representing data on 
	'''a scatterplot. Least squares lines best minimize the amount of vertical 
	'''variation, allowing for prediction of the most likely value of the y  
	'''variable for a given x value.</summary>
    ''' <param name="afData">Array of data for each bar/period</param>
    ''' <param name="nPeriods">Optional number of bars/periods used to 
    ''' determine the number values used in creating the Indicator</param>
    ''' <returns>Values of the Linear Regression Line</returns>
    ''' <remarks>In this case the independent variable is size of the target 
    ''' with dependent variable as its risk/reward ratio. The target can be 
    ''' long (as in the case illustrated) or the target can be short (in which 
    ''' case the entry price is above the target price).</remarks>
    <Editor.CProperty("LNREG_LINE", "OTIndi2016.CLinearRegressionLine", "Indicator", "", _
        "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function LinearRegressionLine(ByVal afData() As Single, _
        ByVal nPeriods As Integer) As Single()

        Dim afTempResult() As Single
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' The range is bar 0 to afData.Length, as in LinearRegressionCurve; only the library
            ' routine differs.
            If moIndicators.indLinearRegressionLine(0, afData.Length, afData, nPeriods, afTempResult) Then
                ' A False return flags failure but keeps the computed values.
                If Not CIndicatorLib.CleanData(afTempResult) Then
                    _SetVBAFailure(True)
                End If
            Else
                _SetVBAFailure(True)
                ' On failure the result is one zero per input bar; an empty input gives an empty
                ' array.
                ReDim afTempResult(afData.Length - 1)
            End If

            FunctionResult = afTempResult

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

	''' <summary>Indicator: Slope is the gradient of the stock's linear 
	'''regression line.</summary>
    ''' <param name="nPeriods">Optional number of bars/periods to calculate the
    ''' slope of the index</param>
    ''' <returns>Value of the slope</returns>
    ''' <remarks>In this case the independent variable is size of the target 
    ''' with dependent variable as its risk/reward ratio. The target can be 
    ''' long (as in the case illustrated) or the target can be short (in which 
    ''' case the entry price is above the target price).</remarks>
    <Editor.CProperty("LNREG_SLOPE", "OTIndi2016.CLinearRegressionSlope", "Indicator", "", _
        "", "C", Editor.CProperty.enuLongsShorts.Shorts)> _
    <Editor.COTLanguageFunctions()> _
    Public Function LinearRegressionSlope(ByVal nPeriods As Integer) As Single()

        ' This stays Nothing if an exception is caught.
        Dim FunctionResult() As Single
        Dim sStackTraceAddendum As String = String.Empty

        Try

            ' This resolves to the LinearRegressionSlope overload that takes the close array and
            ' nPeriods. That overload does the failure flagging and sizing.
            FunctionResult = LinearRegressionSlope(SymbolData.ArrClose(), nPeriods)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sStackTraceAddendum)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTraceAddendum, False)

        End Try

        Return FunctionResult

    End Function

End Module
