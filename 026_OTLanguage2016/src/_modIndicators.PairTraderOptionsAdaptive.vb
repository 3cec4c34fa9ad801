' Exposes plugin-backed indicators as callable language functions, each tagged with a CProperty
' attribute naming a plugin class and with the COTLanguageFunctions marker. Every function
' forwards three things to PluginData: a fixed lookup key, a Boolean flag, and its own parameters
' packed in order into a Single array. It then returns PluginData's array directly. The functions
' share no state and need no call order, so each call stands alone apart from whatever PluginData
' does with the key. Errors are handled the same way everywhere: an exception filter gathers
' native exception details, the Catch logs them, and the function ends without a Return, so the
' caller receives Nothing.
Imports DrasaDex
Imports OTIndicators2016
Imports Editor

Partial Public Module _modIndicators

#Region " Plugins "


    ''' <summary>
    ''' Takes no inputs, so it passes Nothing as the argument array and False as the flag. Most
    ''' other functions in this module pass True; only this one, DPT_Lower and ABOL_Lower pass
    ''' False.
    ''' </summary>
    <CProperty("PairTrader_2", "OTPairTrader2016.CPairTrader", "Plugins", "", "Pair Trader Indicator", "", CProperty.enuLongsShorts.eitherLongOrShort), _
     COTLanguageFunctions()> _
    Public Function PairTrader_2() As Single()
        ' The key happens to equal the attribute's description text here, but that does not hold
        ' across the module. For example, PairTraderRatio uses "Pair Trader Ratio" against a
        ' description of "Pair Trader Ratio Indicator", so keys must be kept as PluginData expects
        ' rather than derived from the attribute.
        Const strKey As String = "Pair Trader Indicator"

        ' Declared before the Try so that both the When filter expression and the Catch body can
        ' reach the same variable. The logged native section is whatever this holds once the
        ' filter has run.
        Dim sNativeExceptionInfo As String = String.Empty

        ' The When clause runs during the first pass of exception handling, before the stack
        ' unwinds, and that is where Marshal.GetExceptionPointers is read. If
        ' FilterNativeException returns False, this Catch is skipped and the exception propagates
        ' to the caller unlogged.
        Try
            Return PluginData(strKey, False, Nothing)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' Inside a Catch, Visual Basic fills Err.Number and Err.Description from ex. The
            ' detail text is the managed stack trace, two line breaks, a label, then the native
            ' info. Control then falls out of the function with no Return, so the result is
            ' Nothing.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Like PairTrader_2, this passes Nothing instead of an argument array, but with the flag set
    ''' to True and a different key. Nothing and a zero-length array are distinct values, so
    ''' swapping one for the other changes what PluginData receives.
    ''' </summary>
    <CProperty("PairTraderRatio", "OTPairTrader2016.CPairTraderRatio", "Plugins", "", "Pair Trader Ratio Indicator", "", CProperty.enuLongsShorts.shortSellOnly), _
     COTLanguageFunctions()> _
    Public Function PairTraderRatio() As Single()
        ' Does not match the attribute's description string, so this key cannot be rebuilt from
        ' the attribute.
        Const strKey As String = "Pair Trader Ratio"

        Dim sNativeExceptionInfo As String = String.Empty

        ' The filter and logging wrapper here is identical to PairTrader_2's, so a change to error
        ' handling must be repeated in every function of the module.
        Try
            Return PluginData(strKey, True, Nothing)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' The array literal converts both arguments to Single. nPeriod stays exact for magnitudes up
    ''' to 16,777,216. bNormalized becomes -1 for True and 0 for False under Visual Basic conversion
    ''' rules. For example, nPeriod 20 with bNormalized True arrives as {20, -1}.
    ''' </summary>
    <CProperty("PairCorrelation", "OTPairTrader2016.CPairCorrelation", "Plugins", "", "Pair Trader Correlation Indicator", "", CProperty.enuLongsShorts.shortSellOnly), _
   COTLanguageFunctions()> _
  Public Function PairCorrelation(ByVal nPeriod As Int32, ByVal bNormalized As Boolean) As Single()
        Const strKey As String = "Pair Correlation"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Position in the array is the only thing tying each value to its meaning, since no
            ' names travel with it. Reordering the parameters here without matching the consumer
            ' would silently swap period and flag.
            Return PluginData(strKey, True, New Single() {nPeriod, bNormalized})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Shares its plugin class and key with DPT_Lower and builds the same five-element array. Only
    ''' the flag (True here) and the long/short setting differ between the two. For example,
    ''' sensitivity 1.5, 14 ATR periods, 3 cycles, bAllCycles False and target 0.5 pass as {1.5, 14,
    ''' 3, 0, 0.5}.
    ''' </summary>
    <CProperty("DPT_Upper", "OTDynamicTarget2016.CPivotTarget", "Plugins", "", "Upper Dynamic Pivot Target Indicator", "", CProperty.enuLongsShorts.longBuyOnly), _
     COTLanguageFunctions()> _
    Public Function DPT_Upper(ByVal fSensitivity As Single, ByVal nATRPeriods As Int32, ByVal nCycles As Int32, ByVal bAllCycles As Boolean, ByVal fTarget As Single) As Single()
        Const strKey As String = "Pivot Target Indicator"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' bAllCycles sits fourth and becomes -1 or 0. The Int32 counts are widened to Single,
            ' which is exact for ordinary period counts.
            Return PluginData(strKey, True, New Single() {fSensitivity, nATRPeriods, nCycles, bAllCycles, fTarget})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Lower counterpart of DPT_Upper: same key, same class and same argument packing. The False
    ''' flag is the only difference in the call, so it alone decides which of the two results comes
    ''' back.
    ''' </summary>
    <CProperty("DPT_Lower", "OTDynamicTarget2016.CPivotTarget", "Plugins", "", "Lower Dynamic Pivot Target Indicator", "", CProperty.enuLongsShorts.eitherLongOrShort), _
     COTLanguageFunctions()> _
    Public Function DPT_Lower(ByVal fSensitivity As Single, ByVal nATRPeriods As Int32, ByVal nCycles As Int32, ByVal bAllCycles As Boolean, ByVal fTarget As Single) As Single()
        Const strKey As String = "Pivot Target Indicator"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Must stay element-for-element identical to DPT_Upper's array. Otherwise the upper
            ' and lower results would come from differently configured requests under the same
            ' key.
            Return PluginData(strKey, False, New Single() {fSensitivity, nATRPeriods, nCycles, bAllCycles, fTarget})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Uses its own key, separate from the two pivot target functions, and passes only the
    ''' sensitivity and ATR period count, in that order.
    ''' </summary>
    <CProperty("DTPD", "OTDynamicTarget2016.CPivotDirection", "Plugins", "", "Dynamic Target Pivot Direction Indicator", "", CProperty.enuLongsShorts.shortSellOnly), _
  COTLanguageFunctions()> _
    Public Function DTPD(ByVal fSensitivity As Single, ByVal nATRPeriods As Int32) As Single()
        Const strKey As String = "Pivot Direction Indicator"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' nATRPeriods is widened from Int32 to Single on its way into the array, while
            ' fSensitivity passes through unchanged.
            Return PluginData(strKey, True, New Single() {fSensitivity, nATRPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function
#End Region

#Region " Option Supporting Indicators/Studies "

    ''' <summary>
    ''' Attribute order is reversed compared with the Plugins region, which has no effect because
    ''' attributes are unordered. The Boolean leads the array as -1 or 0, followed by strike,
    ''' expiration and roll.
    ''' </summary>
    <COTLanguageFunctions(), _
     CProperty("CALLVAL", "OTOptionSupportTwo2016.CCallValue", "Plugins", "", "Call Value", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function CallValue(ByVal bInTheMoney As Boolean, ByVal nStrike As Int32, ByVal nExpiration As Int32, ByVal nRoll As Int32) As Single()
        Const strKey As String = "Call Value"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' nStrike is converted to Single, so integers past 16,777,216 are rounded. For
            ' example, 16,777,217 arrives as 16,777,216, and strikes expressed as large integers
            ' would lose their last digit.
            Return PluginData(strKey, True, New Single() {bInTheMoney, nStrike, nExpiration, nRoll})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Sends a one-element array holding the day count. The function shares this shape with
    ''' TheoreticalCall, and only the key tells the two apart.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("PUTTH", "OTOptionSupportTwo2016.CTheoreticalPut", "Plugins", "", "Theoretical Put", "", CProperty.enuLongsShorts.shortSellOnly)> _
   Public Function TheoreticalPut(ByVal nDaysToExpiration As Int32) As Single()
        Const strKey As String = "Theoretical Put"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' A day count of 30 arrives as {30}. Zero or negative values are forwarded unchanged,
            ' because nothing here checks the range.
            Return PluginData(strKey, True, New Single() {nDaysToExpiration})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Mirror of TheoreticalPut under the "Theoretical Call" key; the argument packing is
    ''' identical.
    ''' </summary>
    <CProperty("CALLTH", "OTOptionSupportTwo2016.CTheoreticalCall", "Plugins", "", "Theoretical Call", "", CProperty.enuLongsShorts.shortSellOnly), _
  COTLanguageFunctions()> _
    Public Function TheoreticalCall(ByVal nDaysToExpiration As Int32) As Single()
        Const strKey As String = "Theoretical Call"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {nDaysToExpiration})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Mirror of CallValue: the same four arguments in the same order, sent under the "Put Value"
    ''' key. The attributes must keep naming the put class so that each function points at its own
    ''' plugin.
    ''' </summary>
    <COTLanguageFunctions(), _
   CProperty("PUTVAL", "OTOptionSupportTwo2016.CPutValue", "Plugins", "", "Put Value", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function PutValue(ByVal bInTheMoney As Boolean, ByVal nStrike As Int32, ByVal nExpiration As Int32, ByVal nRoll As Int32) As Single()
        Const strKey As String = "Put Value"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' A True bInTheMoney with strike 50, expiration 2 and roll 1 is sent as {-1, 50, 2,
            ' 1}.
            Return PluginData(strKey, True, New Single() {bInTheMoney, nStrike, nExpiration, nRoll})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Takes no parameters and sends a zero-length array, not Nothing, unlike the two pair-trader
    ''' functions. Code reading the array sees Length 0 here.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("IMPVOL", "OTOptionSupportTwo2016.CImpliedVolatility", "Plugins", "", "Implied Volatility", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function ImpliedVolatility() As Single()
        Const strKey As String = "Implied Volatility"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' The empty literal creates a new array on every call.
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same empty-array call shape as ImpliedVolatility; only the key and the attributed class
    ''' differ.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("HISTVOL", "OTOptionSupportTwo2016.CHistoricalVolatility", "Plugins", "", "Historical Volatility", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function HistoricalVolatility() As Single()
        Const strKey As String = "Historical Volatility"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' The flag is True, as in every option-support function in this region.
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Parameterless volume query under the "Call Volume" key, with an empty argument array.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("CALLV", "OTOptionSupportTwo2016.CCallVolume", "Plugins", "", "Call Volume", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function CallVolume() As Single()
        Const strKey As String = "Call Volume"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Put-side counterpart of CallVolume; the pair differs only in key and attributed class.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("PUTV", "OTOptionSupportTwo2016.CPutVolume", "Plugins", "", "Put Volume", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function PutVolume() As Single()
        Const strKey As String = "Put Volume"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Open interest for calls, sent under its own key with no arguments.
    ''' </summary>
    <COTLanguageFunctions(), _
   CProperty("CALLOI", "OTOptionSupportTwo2016.CCallOI", "Plugins", "", "Call Open Interest", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function CallOpenInterest() As Single()
        Const strKey As String = "Call Open Interest"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Put counterpart of CallOpenInterest, with the same empty-array call.
    ''' </summary>
    <COTLanguageFunctions(), _
   CProperty("PUTOI", "OTOptionSupportTwo2016.CPutOI", "Plugins", "", "Put Open Interest", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function PutOpenInterest() As Single()
        Const strKey As String = "Put Open Interest"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Last function in the option region. Like the others, it forwards an empty array and the True
    ''' flag.
    ''' </summary>
    <COTLanguageFunctions(), _
   CProperty("PCRATIO", "OTOptionSupportTwo2016.CPutCallRatio", "Plugins", "", "Put Call Ratio", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function PutCallRatio() As Single()
        Const strKey As String = "Put Call Ratio"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

#Region " Adaptive/Advanced Indicators "

    ''' <summary>
    ''' The minimum and maximum period counts are forwarded as given, in that order, and nothing
    ''' here checks them against each other. In this region the attribute's description field is
    ''' empty for every function.
    ''' </summary>
    <CProperty("AADX", "OTAdvancedCycleTrader2016.CAdaptADX", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
   COTLanguageFunctions()> _
    Public Function AADX(ByVal nMinPeriods As Int32, ByVal nMaxPeriods As Int32) As Single()
        Const strKey As String = "Adaptive ADX"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' For example, nMinPeriods 10 and nMaxPeriods 40 arrive as {10, 40}. Swapping them
            ' would reach the plugin as a minimum above the maximum.
            Return PluginData(strKey, True, New Single() {nMinPeriods, nMaxPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Shares its key and class with ABOL_Lower and builds the same three-element array, with
    ''' fDeviation last. Unlike the pivot target pair, both bands carry the same long/short setting,
    ''' so the True flag is the only difference in the call.
    ''' </summary>
    <CProperty("ABOL_Upper", "OTAdvancedCycleTrader2016.CAdaptBollingerBands", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
       COTLanguageFunctions()> _
    Public Function ABOL_Upper(ByVal nMinPeriods As Int32, ByVal nMaxPeriods As Int32, ByVal fDeviation As Single) As Single()
        Const strKey As String = "Adaptive Bollinger Bands"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Periods 10 and 40 with deviation 2 pass as {10, 40, 2}.
            Return PluginData(strKey, True, New Single() {nMinPeriods, nMaxPeriods, fDeviation})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Lower band: the same request as ABOL_Upper except that the flag is False. Any change to the
    ''' parameters must be made in both functions together.
    ''' </summary>
    <CProperty("ABOL_Lower", "OTAdvancedCycleTrader2016.CAdaptBollingerBands", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
    COTLanguageFunctions()> _
    Public Function ABOL_Lower(ByVal nMinPeriods As Int32, ByVal nMaxPeriods As Int32, ByVal fDeviation As Single) As Single()
        Const strKey As String = "Adaptive Bollinger Bands"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, False, New Single() {nMinPeriods, nMaxPeriods, fDeviation})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Follows the two-argument min/max period shape used by AADX, under the "Adaptive CCI" key.
    ''' </summary>
    <CProperty("ACCI", "OTAdvancedCycleTrader2016.CAdaptCCI", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
    COTLanguageFunctions()> _
    Public Function ACCI(ByVal nMinPeriods As Int32, ByVal nMaxPeriods As Int32) As Single()
        Const strKey As String = "Adaptive CCI"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {nMinPeriods, nMaxPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Same packing as AADX and ACCI. Only the key and attributed class separate these three
    ''' functions.
    ''' </summary>
    <CProperty("ARSI", "OTAdvancedCycleTrader2016.CAdaptRelStrengthIndex", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
     COTLanguageFunctions()> _
    Public Function ARSI(ByVal nMinPeriods As Int32, ByVal nMaxPeriods As Int32) As Single()
        Const strKey As String = "Adaptive RSI"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {nMinPeriods, nMaxPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Sends four values: the period bounds, the Single trend level unchanged, and the smoothing
    ''' count widened to Single. For example, 10, 40, 0.25 and 3 arrive as {10, 40, 0.25, 3}.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("MMI", "OTAdvancedCycleTrader2016.CMarketMode", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly)> _
    Public Function MMI(ByVal nMinPeriods As Int32, ByVal nMaxPeriods As Int32, ByVal fTrendLevel As Single, ByVal nSmoothing As Int32) As Single()
        Const strKey As String = "Market Mode"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {nMinPeriods, nMaxPeriods, fTrendLevel, nSmoothing})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' nPeriods comes first and nMaxCycles second; both are widened from Int32.
    ''' </summary>
    <CProperty("SPECTRUM", "OTAdvancedCycleTrader2016.CSpectrumIndicator", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
     COTLanguageFunctions()> _
    Public Function SPECTRUM(ByVal nPeriods As Int32, ByVal nMaxCycles As Int32) As Single()
        Const strKey As String = "Spectrum"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {nPeriods, nMaxCycles})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Its attributed class comes from a different plugin assembly prefix than the rest of this
    ''' region. The key equals the attribute name, and the single period count is sent as a
    ''' one-element array.
    ''' </summary>
    <CProperty("MFLO", "OTTopGunTraining2016.CMFLO", "Plugins", "", "", "", CProperty.enuLongsShorts.shortSellOnly), _
     COTLanguageFunctions()> _
    Public Function MFLO(ByVal nPeriods As Int32) As Single()
        Const strKey As String = "MFLO"

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return PluginData(strKey, True, New Single() {nPeriods})

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

End Module
