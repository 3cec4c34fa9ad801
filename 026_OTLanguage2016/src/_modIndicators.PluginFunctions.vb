' Exposes plugin-backed indicators as language functions, each returning an array of Single
' values. Most wrappers pack their arguments into a Single array and pass it, with an indicator
' name and a Boolean flag, to PluginData. The score and GA functions instead call PluginAIScore or
' PluginGAValue. Those helpers look the name up in CLanguageLib.mcolIndicators, build and
' configure the plottable, load its strategy block, and pull the long or short entry-filter data
' for SymbolData. Every public function catches only exceptions that FilterNativeException
' accepts, logs them with native details, and then returns Nothing.
#Region "Imports"

Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports DrasaDex.COTSharedData
Imports DrasaDex.modShared
Imports DrasaDex
Imports Editor

#End Region 'Imports

Partial Public Module _modIndicators

#Region "OTHurstCycleTrader Plugin Functions"

    '''<summary>
    ''' OTHurstCycleTrader2016.CShiftedMA
    '''</summary>
    <COTLanguageFunctions()> _
    <CProperty("HSMA_Lower", "OTHurstCycleTrader2016.CShiftedMA", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function HurstShiftedMA_Lower(ByVal nPeriods As Integer, ByVal fShift As Single, ByVal fOffset As Single, ByVal nInterpolationBars As Integer, ByVal nType As Integer) As Single()
        ' The When clause and the Catch body both use this, so it is declared outside the Try
        ' where both can reach it.
        Dim sNativeExceptionInfo As String = String.Empty


        ' If anything in this block throws, the function result is never assigned, and a caught
        ' exception leaves the caller with Nothing instead of an array.
        Try
            ' VB array bounds are upper indices, so this holds six slots, 0 to 5: five from the
            ' arguments and one fixed value.
            Dim afParameters(5) As Single

            ' The slot order follows the argument order, and the integer counts are stored as
            ' Single values next to the real-valued shift and offset.
            afParameters(0) = nPeriods
            afParameters(1) = fShift
            afParameters(2) = fOffset
            afParameters(3) = nInterpolationBars
            afParameters(4) = nType
            ' The sixth slot is set to -1 whatever the caller passes.
            afParameters(5) = -1

            ' The indicator is requested by its display name, and the False flag and the six-slot
            ' array go unchanged to PluginData.
            HurstShiftedMA_Lower = PluginData("Shifted Moving Average Envelope", False, afParameters)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' The When filter runs before the stack unwinds, which is when
            ' Marshal.GetExceptionPointers can still see the native exception record. If the
            ' filter returns False, the exception is not caught here and travels on up the call
            ' stack.
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function

#End Region 'OTHurstCycleTrader Plugin Functions

#Region "OTARMSupport Plugin Functions"

    '''<summary>
    ''' OTARMSupport2016.CMarketIndicator
    ''' OTARMSupport2016.CHigherLow
    '''</summary>
    <COTLanguageFunctions()> _
    <CProperty("MTI", "OTARMSupport2016.CMarketIndicator", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function MarketTimingIndicator() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' With no arguments to pass, Nothing stands in for the parameter array, so PluginData
            ' receives only the name and the True flag.
            MarketTimingIndicator = PluginData("Market Timing Indicator", True, Nothing)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' Only exceptions that FilterNativeException accepts are caught, and after logging the
            ' caller gets Nothing.
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' HigherLow_Long and HigherLow_Short build identical five-slot arrays for the same indicator
    ''' name. They differ only in the flag given to PluginData: True here and False in the short
    ''' version, matching their Longs and Shorts attribute settings.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("HLLH_Long", "OTARMSupport2016.CHigherLow", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)> _
    Public Function HigherLow_Long(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fAnchor As Single, ByVal nLookback As Integer, ByVal fMinimumHump As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Five slots, indices 0 to 4, one per argument in declaration order, with the ATR
            ' period and lookback counts converted to Single.
            Dim afVariables(4) As Single
            afVariables(0) = fSensitivity
            afVariables(1) = nATRPeriods
            afVariables(2) = fAnchor
            afVariables(3) = nLookback
            afVariables(4) = fMinimumHump
            HigherLow_Long = PluginData("Higher Low Indicator", True, afVariables)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Mirror of HigherLow_Long; changing the slot layout in one and not the other makes the two
    ''' sides configure the same indicator differently.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("HLLH_Short", "OTARMSupport2016.CHigherLow", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function HigherLow_Short(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fAnchor As Single, ByVal nLookback As Integer, ByVal fMinimumHump As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afVariables(4) As Single
            afVariables(0) = fSensitivity
            afVariables(1) = nATRPeriods
            afVariables(2) = fAnchor
            afVariables(3) = nLookback
            afVariables(4) = fMinimumHump
            ' Passing False is the only difference from the long version's request.
            HigherLow_Short = PluginData("Higher Low Indicator", False, afVariables)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Its attribute marks Both, yet the flag passed to PluginData is False, so the attribute
    ''' setting and the flag are chosen separately in each wrapper.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("R2VRatio", "OTARMSupport2016.CR2VRatio", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function R2V(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' An upper bound of 0 gives exactly one slot.
            Dim afVariables(0) As Single
            afVariables(0) = nPeriods
            R2V = PluginData("R2V Ratio", False, afVariables)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' NNS_Long and NNS_Short go through PluginAIScore rather than PluginData. It builds the "NN
    ''' Score" indicator directly, sets nNNScoreID and the strategy text on it, and returns either
    ''' the long or the short entry-filter output.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("NNS_Long", "OTARMSupport2016.CIndicatorNNScore", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)> _
    Public Function NNS_Long(ByVal nNNScoreID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' True makes PluginAIScore return afOutLong. On a lookup or data failure, this wrapper
            ' gets a zeroed array of SymbolData.NumRec values, not Nothing.
            NNS_Long = PluginAIScore("NN Score", nNNScoreID, sStrategy, True)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Same request as NNS_Long with bLong set to False, so the cleaned short output array comes
    ''' back.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("NNS_Short", "OTARMSupport2016.CIndicatorNNScore", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function NNS_Short(ByVal nNNScoreID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            NNS_Short = PluginAIScore("NN Score", nNNScoreID, sStrategy, False)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Same flow as the NN Score pair, with nConsensusID going into parameter slot 0 of the "CB
    ''' Score" indicator.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("CBS_Long", "OTARMSupport2016.CIndicatorCBScore", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)> _
    Public Function CBS_Long(ByVal nConsensusID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            CBS_Long = PluginAIScore("CB Score", nConsensusID, sStrategy, True)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' The False flag selects afOutShort from the same "CB Score" computation.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("CBS_Short", "OTARMSupport2016.CIndicatorCBScore", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function CBS_Short(ByVal nConsensusID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            CBS_Short = PluginAIScore("CB Score", nConsensusID, sStrategy, False)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' nGASignalsID fills parameter slot 0 of the "GA Rules" indicator. The long and short versions
    ''' share the lookup and differ only in which output array is returned.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("GAR_Long", "OTARMSupport2016.CIndicatorGARules", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)> _
    Public Function GAR_Long(ByVal nGASignalsID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            GAR_Long = PluginAIScore("GA Rules", nGASignalsID, sStrategy, True)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Short side of GA Rules, with the same ID and strategy handling as GAR_Long.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("GAR_Short", "OTARMSupport2016.CIndicatorGARules", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function GAR_Short(ByVal nGASignalsID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            GAR_Short = PluginAIScore("GA Rules", nGASignalsID, sStrategy, False)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' The GA Value functions need two more numbers than the score functions, so they use
    ''' PluginGAValue. It places nStat, nRule and nGASignalsID in slots 0 to 2 and the strategy in
    ''' string slot 3.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("GAV_Long", "OTARMSupport2016.CIndicatorGAValue", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)> _
    Public Function GAV_Long(ByVal nStat As Integer, ByVal nRule As Integer, ByVal nGASignalsID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            GAV_Long = PluginGAValue("GA Value", nStat, nRule, nGASignalsID, sStrategy, True)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Short side of GA Value; the arguments are forwarded unchanged, with False as the side flag.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("GAV_Short", "OTARMSupport2016.CIndicatorGAValue", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)> _
    Public Function GAV_Short(ByVal nStat As Integer, ByVal nRule As Integer, ByVal nGASignalsID As Integer, ByVal sStrategy As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            GAV_Short = PluginGAValue("GA Value", nStat, nRule, nGASignalsID, sStrategy, False)

        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Maps the name to a type name through CLanguageLib.mcolIndicators and creates the indicator
    ''' with gdelCreatePlottable. It then sets two numeric parameters and the strategy string, loads
    ''' the object with gdelLoadPlottableStrategyBlock, and calls GetEntryFilterData over
    ''' SymbolData. There is no Try here, so exceptions pass to the calling wrapper's filter.
    ''' </summary>
    Private Function PluginAIScore(ByVal sIndicatorName As String, ByVal nScoreID As Integer, ByVal sStrategy As String, ByVal bLong As Boolean) As Single()
        Dim oIndicator As CIndicatorBase, afParameters() As Single

        ' One GetEntryFilterData call returns both output arrays, and bLong decides which one
        ' leaves this function.
        Dim afOutLong() As Single, afOutShort() As Single, bHasShorts As Boolean

        ' Slot 0 carries the score ID and slot 1 a numeric 0; parameter index 1 also receives the
        ' strategy text as a string below.
        ReDim afParameters(1)
        afParameters(0) = nScoreID
        afParameters(1) = 0

        ' An unknown name skips creation entirely and goes straight to the failure path at the
        ' end, so a missing indicator raises no exception.
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            Dim sTypename As String = CStr(CLanguageLib.mcolIndicators(sIndicatorName))
            oIndicator = gdelCreatePlottable(sTypename)
            ' The copy runs up to the indicator's own NumParameters, so that count must not exceed
            ' the two slots filled above or the index goes past afParameters.
            For nIndex As Integer = 0 To oIndicator.NumParameters - 1
                oIndicator.ParameterValue(nIndex) = afParameters(nIndex)
            Next

            ' The strategy is set after the numeric values and before the loader call, so the
            ' object handed to the loader already has all its settings.
            oIndicator.ParameterValueString(1) = sStrategy
            ' The loader's return value replaces oIndicator, so GetEntryFilterData runs on whatever
            ' object the loader hands back.
            oIndicator = gdelLoadPlottableStrategyBlock(oIndicator)

            ' A True result returns at once without calling _SetVBAFailure. A False result, like a
            ' missing name, drops through to the failure path.
            If oIndicator.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, afOutLong, afOutShort, bHasShorts) Then
                If bLong Then
                    ' CleanData runs only on the side being returned, just before it is handed
                    ' back.
                    OTIndi2016.CIndicatorLib.CleanData(afOutLong)
                    Return afOutLong
                Else
                    OTIndi2016.CIndicatorLib.CleanData(afOutShort)
                    Return afOutShort
                End If
            End If
        End If

        ' Reached when the name is not in mcolIndicators or GetEntryFilterData returns False;
        ' exceptions from creation, loading or data retrieval never get here.
        _SetVBAFailure(True)

        If bLong Then
            ' ReDim without Preserve discards anything GetEntryFilterData may have written and
            ' yields NumRec zeros. For example, 250 records give indices 0 to 249, and zero
            ' records give an empty array rather than Nothing.
            ReDim afOutLong(SymbolData.NumRec - 1)
            Return afOutLong
        Else
            ReDim afOutShort(SymbolData.NumRec - 1)
            Return afOutShort
        End If
    End Function

    ''' <summary>
    ''' Same construction as PluginAIScore, but with four numeric slots: nStat, nRule and nScoreID
    ''' in slots 0 to 2, and a 0 in slot 3, whose string value becomes the strategy name.
    ''' </summary>
    Private Function PluginGAValue(ByVal sIndicatorName As String, ByVal nStat As Integer, ByVal nRule As Integer, ByVal nScoreID As Integer, ByVal sStrategy As String, ByVal bLong As Boolean) As Single()
        Dim oIndicator As CIndicatorBase, afParameters() As Single

        Dim afOutLong() As Single, afOutShort() As Single, bHasShorts As Boolean

        ' Four slots, so the NumParameters copy loop below must not run past index 3.
        ReDim afParameters(3)
        afParameters(0) = nStat
        afParameters(1) = nRule
        afParameters(2) = nScoreID
        afParameters(3) = 0

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            Dim sTypename As String = CStr(CLanguageLib.mcolIndicators(sIndicatorName))
            oIndicator = gdelCreatePlottable(sTypename)
            For nIndex As Integer = 0 To oIndicator.NumParameters - 1
                oIndicator.ParameterValue(nIndex) = afParameters(nIndex)
            Next

            ' The strategy goes to index 3 here and index 1 in PluginAIScore, each being the last
            ' slot of that helper's parameter array.
            oIndicator.ParameterValueString(3) = sStrategy
            ' As in PluginAIScore, later calls use the object the loader returns, not the one just
            ' configured.
            oIndicator = gdelLoadPlottableStrategyBlock(oIndicator)

            ' Success returns the chosen side after CleanData; failure falls through to the zeroed
            ' result below.
            If oIndicator.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, afOutLong, afOutShort, bHasShorts) Then
                If bLong Then
                    OTIndi2016.CIndicatorLib.CleanData(afOutLong)
                    Return afOutLong
                Else
                    OTIndi2016.CIndicatorLib.CleanData(afOutShort)
                    Return afOutShort
                End If
            End If
        End If

        ' Reached on the same two conditions as in PluginAIScore: an unknown name or a False
        ' result from GetEntryFilterData.
        _SetVBAFailure(True)

        If bLong Then
            ' Upper bound NumRec - 1 gives one zero per record, fresh from ReDim.
            ReDim afOutLong(SymbolData.NumRec - 1)
            Return afOutLong
        Else
            ReDim afOutShort(SymbolData.NumRec - 1)
            Return afOutShort
        End If
    End Function

#End Region 'OTARMSupport Plugin Functions

#Region "OTWaveTrader Plugin Functions"


    '''<summary>
    ''' OTWaveTrader2016.CDevLastHigh
    '''</summary>
    <CProperty("WT_LH", "OTWaveTrader2016.CDevLastHigh", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function WT_LH(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal nCount As Integer) As Single()
        ' Three slots: sensitivity, ATR periods and count, in that order, passed with the True
        ' flag.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afParameters(2) As Single

            afParameters(0) = fSensitivity
            afParameters(1) = nATRPeriods
            afParameters(2) = nCount

            ' WT_LL uses the same slot layout under a different indicator name.
            WT_LH = PluginData("WaveTrader Last High", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


    '''<summary>
    ''' OTWaveTrader2016.CDevLastLow
    '''</summary>
    <CProperty("WT_LL", "OTWaveTrader2016.CDevLastLow", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function WT_LL(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal nCount As Integer) As Single()
        ' Same three-slot layout as WT_LH, so both wave functions take their settings in matching
        ' positions.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afParameters(2) As Single

            afParameters(0) = fSensitivity
            afParameters(1) = nATRPeriods
            afParameters(2) = nCount

            WT_LL = PluginData("WaveTrader Last Low", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


    '''<summary>
    ''' OTWaveTrader2016.CWTZigZag
    '''</summary>
    <CProperty("WT_ZZ", "OTWaveTrader2016.CWTZigZag", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function WT_ZZ(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer) As Single()
        ' Two slots only, sensitivity and ATR periods; unlike the last-high and last-low
        ' functions, there is no count.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afParameters(1) As Single

            afParameters(0) = fSensitivity
            afParameters(1) = nATRPeriods

            WT_ZZ = PluginData("WaveTrader ZigZag", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


#End Region 'OTWaveTrader Plugin Functions

#Region "OTVolumeSystemsTwo Plugin Functions"


    '''<summary>
    ''' OTVolumeSystemsTwo2016.CVolumeFlowOscillator
    '''</summary>
    <COTLanguageFunctions()> _
    <CProperty("VFO", "OTVolumeSystemsTwo2016.CVolumeFlowOscillator", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    Public Function VFO(ByVal nPeriods As Integer, ByVal nSmoothing As Integer) As Single()
        ' Two slots, the period count and then the smoothing count.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afParameters(1) As Single

            afParameters(0) = nPeriods
            afParameters(1) = nSmoothing

            VFO = PluginData("Volume Flow Oscillator", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


    '''<summary>
    ''' OTVolumeSystemsTwo2016.CVolumeHeatIndicator
    '''</summary>
    <CProperty("VHI", "OTVolumeSystemsTwo2016.CVolumeHeatIndicator", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function VHI(ByVal nPeriods As Integer, ByVal nSmoothing As Integer, ByVal fBandwidth As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Four slots, although the function takes three arguments.
            Dim afParameters(3) As Single

            afParameters(0) = nPeriods
            afParameters(1) = nSmoothing
            afParameters(2) = fBandwidth
            ' The fourth slot is set to 0 regardless of the caller's arguments.
            afParameters(3) = 0

            VHI = PluginData("Volume Heat Indicator", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


    '''<summary>
    ''' OTVolumeSystemsTwo2016.CVolWeightedMA
    '''</summary>
    <CProperty("VWMA", "OTVolumeSystemsTwo2016.CVolWeightedMA", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function VWMA(ByVal nPeriods As Integer) As Single()
        ' A single period count in a one-slot array, passed with the True flag.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim afParameters(0) As Single

            afParameters(0) = nPeriods

            VWMA = PluginData("Volume Weighted Moving Average", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


    '''<summary>
    ''' OTVolumeSystemsTwo2016.CVolWeightedMACD
    '''</summary>
    <CProperty("VWMACD", "OTVolumeSystemsTwo2016.CVolWeightedMACD", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function VWMACD(ByVal nShortPeriods As Integer, ByVal nLongPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' The short period goes in slot 0 and the long period in slot 1, so swapping the
            ' arguments swaps the two settings.
            Dim afParameters(1) As Single

            afParameters(0) = nShortPeriods
            afParameters(1) = nLongPeriods

            VWMACD = PluginData("Volume Weighted MACD", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


#End Region 'OTVolumeSystemsTwo Plugin Functions

#Region "OTGuppyTwo Plugin Functions"


    '''<summary>
    ''' OTGuppyTwo2016.CGuppyCBL
    '''</summary>
    <CProperty("G_CBL", "OTGuppyTwo2016.CGuppyCBL", "Plugins", "", "", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function GuppyCBL(ByVal nCount As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' A one-slot array holding the count, converted to Single.
            Dim afParameters(0) As Single

            afParameters(0) = nCount

            GuppyCBL = PluginData("Guppy CBL", True, afParameters)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


#End Region 'OTGuppyTwo Plugin Functions

#Region "OTPairTrader Plugin Functions"


    '''<summary>
    ''' OTPairTrader2016.CPairTrader
    '''</summary>
    <CProperty("PairTrader_1", "OTPairTrader2016.CPairTrader", "Plugins", "", "Pair Trader Indicator", "", CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function PairTrader_1() As Single()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' Takes no arguments, so Nothing replaces the parameter array. Its attribute is the
            ' only one in this module with a non-empty fifth argument, the same text as the name
            ' given to PluginData.
            PairTrader_1 = PluginData("Pair Trader Indicator", True, Nothing)
        Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sNativeExceptionInfo, False)
        End Try

    End Function


#End Region 'OTPairTrader Plugin Functions

End Module
