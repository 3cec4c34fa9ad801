' Exposes indicator and plugin calculations as script-language functions, each marked with
' COTLanguageFunctions and a CProperty attribute that names a class. Each public function passes
' its arguments as a numeric parameter list to one of several private helpers. A helper looks up
' an indicator display name in CLanguageLib.mcolIndicators to get a ProgID, creates the plugin
' through gdelCreatePlottable, copies the parameters in by index, and asks GetEntryFilterData for
' per-bar series over the shared SymbolData. If the name is missing or the data call returns
' False, the helper calls _SetVBAFailure(True) and returns a zero-filled array of
' SymbolData.NumRec elements. Exceptions are logged only when FilterNativeException accepts them.
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports Editor
Imports System

Partial Public Module _modIndicators
	<CProperty("FRSI", "OTAdvancedCycleTraderTwo2016.CFocusedRelStrengthIndex", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()>
	Public Function FRSI(ByVal nMinPeriods As Integer, ByVal nMaxPeriods As Integer) As Single()
		' FilterNativeException fills this string with native exception details during the Catch
		' filter, and the handler appends it to the logged stack trace.
		Dim sNativeError As String = String.Empty
		Try
            ' Integer arguments widen to Single here, because every plugin parameter is set
            ' through the Single-valued ParameterValue.
            Return PluginData("Focused RSI", True, New Single() {nMinPeriods, nMaxPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("OSF", "OTAdvancedCycleTraderTwo2016.COptiSmooth", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function OSF(ByVal nPeriods As Integer) As Single()
		Dim sNativeError As String = String.Empty
		Try
            Return PluginData("OptiSmooth Filter", True, New Single() {nPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("SmoothD", "OTAdvancedCycleTraderTwo2016.CSmoothD", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function SmoothD(ByVal nShortPeriods As Integer, ByVal nMaxPeriods As Integer, ByVal nTriggerPeriods As Integer) As Single()
		Dim sNativeError As String = String.Empty
		Try
            Return PluginData("SmoothD", True, New Single() {nShortPeriods, nMaxPeriods, nTriggerPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<CProperty("RSS", "OTRS12016.CRS1SmoothStrength", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()>
	Public Function RSS(ByVal nPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nUnits As Integer, ByVal sRefSymbol As String) As Single()
        Dim sNativeError As String = String.Empty
        Try
            ' The reference symbol is a string parameter, so it cannot travel through the Single()
            ' list that PluginData takes. It goes to a dedicated helper instead.
            Return PluginDataRS1("RS1 Smooth Strength", nPeriods, nSmoothingPeriods, nUnits, sRefSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Function
    ''' <summary>
    ''' This follows IndicatorData's steps, but also sets the reference symbol as a string on
    ''' parameter slot 3 after the numeric slots are filled.
    ''' </summary>
    Private Function PluginDataRS1(ByVal sIndicatorName As String, ByVal nPeriods As Integer, ByVal nSmoothingPeriods As Integer, ByVal nUnits As Integer, ByVal sRefSymbol As String) As Single()
        Dim fData() As Single
        Dim fDataInverse() As Single
        ' The trailing 0 fills numeric slot 3. The string assignment below then supplies the real
        ' value for that slot. The loop reads fParam by the plugin's own NumParameters, so this
        ' array needs at least that many entries.
        Dim fParam() As Single = {nPeriods, nSmoothingPeriods, nUnits, 0}
        Dim bLong As Boolean = True

        ' The key is the indicator's display name, not the ProgID. The collection maps one to the
        ' other.
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
            Dim sProgIDString As String = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)
            Dim indicPlugin As CIndicatorBase = gdelCreatePlottable(sProgIDString)

            ' Parameters are copied by position. For example, with nPeriods=14,
            ' nSmoothingPeriods=3 and nUnits=1, slots 0 to 2 receive 14, 3 and 1, and slot 3
            ' receives 0.
            For nParam As Integer = 0 To indicPlugin.NumParameters - 1
                indicPlugin.ParameterValue(nParam) = fParam(nParam)
            Next

            ' This is set after the numeric loop, so the loop's 0 in slot 3 cannot overwrite the
            ' string that the plugin uses.
            indicPlugin.ParameterValueString(3) = sRefSymbol

            ' Only the first output array is returned. The second array filled by the plugin is
            ' ignored.
            If (indicPlugin.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, fData, fDataInverse, False) = True) Then
                OTIndi2016.CIndicatorLib.CleanData(fData)
                Return fData
            End If


        End If

        ' This point is reached both when the name is not registered and when GetEntryFilterData
        ' returns False. In either case the script failure flag is raised.
        _SetVBAFailure(True)

        ' ReDim allocates NumRec zeros (indices 0 to NumRec-1), so the caller still gets one value
        ' per bar and can index it safely.
        ReDim fData(SymbolData.NumRec - 1)

        Return fData
    End Function

	<COTLanguageFunctions(), CProperty("MF", "OTIndi2016.CIndMoneyFlow", "Indicator", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function MF(ByVal nPeriods As Integer) As Single()
		Dim sNativeError As String = String.Empty
		Try
            Return PluginData("Money Flow", True, New Single() {nPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("RelMom", "OTIndi2016.CIndRelativeMomentum", "Indicator", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function RelMom(ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim sNativeError As String = String.Empty
        Try
            Return PluginDataRelMom("Relative Momentum", nPeriods, sRefSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Function

    Private Function PluginDataRelMom(ByVal sIndicatorName As String, ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
        Dim fData() As Single
        Dim fDataInverse() As Single
        ' Numeric slot 1 starts at 0 and is then given the reference symbol as a string value.
        Dim fParam() As Single = {nPeriods, 0}
        Dim bLong As Boolean = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
            Dim sProgIDString As String = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)
            Dim indicPlugin As CIndicatorBase = gdelCreatePlottable(sProgIDString)

            For nParam As Integer = 0 To indicPlugin.NumParameters - 1
                indicPlugin.ParameterValue(nParam) = fParam(nParam)
            Next

            ' The reference symbol goes into slot 1 here, while the RS1 helper uses slot 3. Each
            ' plugin's parameter layout decides the index.
            indicPlugin.ParameterValueString(1) = sRefSymbol

            If (indicPlugin.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, fData, fDataInverse, False) = True) Then
                OTIndi2016.CIndicatorLib.CleanData(fData)
                Return fData
            End If


        End If

        _SetVBAFailure(True)

        ReDim fData(SymbolData.NumRec - 1)

        Return fData
    End Function

	<COTLanguageFunctions(), CProperty("TSB", "OTTradeScope2016.CTradeScopeBias", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function TSB(ByVal bSymbol As Boolean, ByVal sTradeScopeName As String) As Single()
		Dim sNativeError As String = String.Empty
		Try
            ' The name of the second output series must be passed as a string, so this call uses a
            ' helper that sets it on parameter slot 1.
            Return PluginTradeScopeBias("TradeScope Bias", bSymbol, sTradeScopeName)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions()>
	<CProperty("TSP_Upper", "OTTradeScope2016.CTradeScopeProbability", "Plugins", "", "", "", CProperty.enuLongsShorts.None)>
	Public Function TSP_Upper(ByVal bSymbol As Boolean, ByVal nSegment As Integer, ByVal sTradeScopeName As String) As Single()
		Dim sNativeError As String = String.Empty
		Try
            ' TSP_Upper and TSP_Lower resolve to the same plugin with the same parameters. Only
            ' the final flag differs, and it chooses which of the two output arrays is returned.
            Return PluginTradeScopeProbability("TradeScope Probability", bSymbol, nSegment, sTradeScopeName, True)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("TSP_Lower", "OTTradeScope2016.CTradeScopeProbability", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)>
	Public Function TSP_Lower(ByVal bSymbol As Boolean, ByVal nSegment As Integer, ByVal sTradeScopeName As String) As Single()
		Dim sNativeError As String = String.Empty
		Try
            Return PluginTradeScopeProbability("TradeScope Probability", bSymbol, nSegment, sTradeScopeName, False)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function

    ''' <summary>
    ''' The plugin fills two arrays, a long series and a short series. bUpper chooses which one to
    ''' clean and return, and it also decides which variable holds the zero-filled result on
    ''' failure.
    ''' </summary>
    Private Function PluginTradeScopeProbability(ByVal sIndicatorName As String, ByVal bSymbol As Boolean, ByVal nSegment As Integer, ByVal sTradeScopeName As String, ByVal bUpper As Boolean) As Single()
        Dim fDataLong() As Single
        Dim fDataShort() As Single
        ' Converting Boolean to Integer in VB yields -1 for True and 0 for False, so the plugin
        ' receives -1.0 or 0.0 in slot 0. nSegment goes to slot 1, and slot 2 is a placeholder for
        ' the name set next.
        Dim fParam() As Single = {CType(CType(bSymbol, Integer), Single), nSegment, 0}
        Dim bLong As Boolean = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
            Dim sProgIDString As String = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)
            Dim indicPlugin As CIndicatorBase = gdelCreatePlottable(sProgIDString)

            For nParam As Integer = 0 To indicPlugin.NumParameters - 1
                indicPlugin.ParameterValue(nParam) = fParam(nParam)
            Next

            indicPlugin.ParameterValueString(2) = sTradeScopeName

            ' The long series is returned when bUpper is True. The short series is returned
            ' otherwise.
            If (indicPlugin.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, fDataLong, fDataShort, False) = True) Then
                If bUpper = True Then
                    OTIndi2016.CIndicatorLib.CleanData(fDataLong)
                    Return fDataLong
                Else
                    OTIndi2016.CIndicatorLib.CleanData(fDataShort)
                    Return fDataShort
                End If
            End If


        End If

        _SetVBAFailure(True)

        ' This path produces the same zero-filled length whichever flag is set. Only the variable
        ' it uses differs.
        If bUpper = True Then
            ReDim fDataLong(SymbolData.NumRec - 1)
            Return fDataLong
        Else
            ReDim fDataShort(SymbolData.NumRec - 1)
            Return fDataShort
        End If

    End Function
    ''' <summary>
    ''' This uses the same parameter setup as the probability helper but has no segment argument.
    ''' The name goes in slot 1, and only the long series is ever returned.
    ''' </summary>
    Private Function PluginTradeScopeBias(ByVal sIndicatorName As String, ByVal bSymbol As Boolean, ByVal sTradeScopeName As String) As Single()
        Dim fDataLong() As Single
        Dim fDataShort() As Single
        ' As in the probability helper, a True bSymbol becomes -1.0 because of VB's
        ' Boolean-to-Integer conversion.
        Dim fParam() As Single = {CType(CType(bSymbol, Integer), Single), 0}
        Dim bLong As Boolean = True

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
            Dim sProgIDString As String = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)
            Dim indicPlugin As CIndicatorBase = gdelCreatePlottable(sProgIDString)

            For nParam As Integer = 0 To indicPlugin.NumParameters - 1
                indicPlugin.ParameterValue(nParam) = fParam(nParam)
            Next

            indicPlugin.ParameterValueString(1) = sTradeScopeName

            If (indicPlugin.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, fDataLong, fDataShort, False) = True) Then
                OTIndi2016.CIndicatorLib.CleanData(fDataLong)
                Return fDataLong
            End If

        End If

        _SetVBAFailure(True)

        ReDim fDataLong(SymbolData.NumRec - 1)

        Return fDataLong
    End Function

	<COTLanguageFunctions(), CProperty("Fib", "OTFibonacciTrader2016.CIndFibLevel", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function Fib(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal fLevel As Single) As Single()
		Dim sNativeError As String = String.Empty
		Try
            ' fSensitivity and fLevel are already Single values, so only nATRPeriods is widened.
            Return PluginData("Fibonacci Level", True, New Single() {fSensitivity, nATRPeriods, fLevel})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("HRI", "OTFibonacciTrader2016.CIndHarmonicRetracement", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function HRI(ByVal fSensitivity As Single, ByVal nATRPeriods As Integer, ByVal bUseMinorLevels As Boolean) As Single()
		Dim sNativeError As String = String.Empty
		Try
            ' CType of a Boolean to Single gives -1 for True and 0 for False. The trailing 0 is a
            ' fourth value, and IndicatorData copies it only if the plugin declares four or more
            ' parameters.
            Return PluginData("Harmonic Retracement", True, New Single() {fSensitivity, nATRPeriods, CType(bUseMinorLevels, Single), 0})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<CProperty("MVX15", "OTMVX152016.CMVX15Indicator", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()>
	Public Function MVX15(ByVal fSensitivity As Single) As Single()
		Dim sNativeError As String = String.Empty
		Try
			Return PluginData("MVX-15 Indicator", True, New Single() {fSensitivity})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<CProperty("DStoch", "OTUltimateIndicatorSuite2016.CIndicatorDoubleStochastic", "Plugins", "", "", "", CProperty.enuLongsShorts.None), COTLanguageFunctions()>
	Public Function DStoch(ByVal nRangePeriods As Integer, ByVal nEMAPeriods As Integer) As Single()
		Dim sNativeError As String = String.Empty
		Try
			Return PluginData("Double Stochastic", True, New Single() {nRangePeriods, nEMAPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("DSTrigger", "OTUltimateIndicatorSuite2016.CIndicatorDoubleStochastic", "Plugins", "", "", "", CProperty.enuLongsShorts.Shorts)>
	Public Function DSTrigger(ByVal nRangePeriods As Integer, ByVal nEMAPeriods As Integer) As Single()
		Dim sNativeError As String = String.Empty
		Try
			' The same plugin as DStoch, but bLong=False makes IndicatorData return the second
			' (inverse) array instead of the first.
			Return PluginData("Double Stochastic", False, New Single() {nRangePeriods, nEMAPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<CProperty("HullMA", "OTUltimateIndicatorSuite2016.CIndicatorHullMA", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs), COTLanguageFunctions()>
	Public Function HullMA(ByVal nPeriods As Integer) As Single()
		Dim sNativeError As String = String.Empty
		Try
			Return PluginData("Hull Moving Average", True, New Single() {nPeriods})
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
		End Try
	End Function
	<COTLanguageFunctions(), CProperty("MRPS", "OTUltimateIndicatorSuite2016.CIndicatorMansfieldRelPerf", "Plugins", "", "", "", CProperty.enuLongsShorts.Longs)>
	Public Function MRS(ByVal nPeriod As Integer, ByVal sRefSymbol As String) As Single()
        Dim sNativeError As String = String.Empty
        Try
            ' The reference symbol is a string, so this goes to PluginMRS instead of PluginData.
            Return PluginMRS("Mansfield Relative Strength", nPeriod, sRefSymbol)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Function

    ''' <summary>
    ''' This is the only helper that passes the created plugin through
    ''' gdelLoadPlottableStrategyBlock before asking it for data.
    ''' </summary>
    Private Function PluginMRS(ByVal sIndicatorName As String, ByVal nPeriod As Integer, ByVal sRefSymbol As String) As Single()
        Dim fData() As Single
        Dim fDataInverse() As Single
        Dim fParam() As Single = {nPeriod, 0}
        ' This is never assigned before it is passed to GetEntryFilterData, so it holds its
        ' default value of False at that point.
        Dim bSeparateArrays As Boolean

        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
            Dim sProgIDString As String = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)
            Dim indicPlugin As CIndicatorBase = gdelCreatePlottable(sProgIDString)

            For nParam As Integer = 0 To indicPlugin.NumParameters - 1
                indicPlugin.ParameterValue(nParam) = fParam(nParam)
            Next

            indicPlugin.ParameterValueString(1) = sRefSymbol

            ' indicPlugin is replaced with the returned object. The parameters and reference
            ' symbol are set beforehand, so whatever that call does, it sees the configured
            ' values.
            indicPlugin = gdelLoadPlottableStrategyBlock(indicPlugin)

            If (indicPlugin.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, fData, fDataInverse, bSeparateArrays) = True) Then
                OTIndi2016.CIndicatorLib.CleanData(fData)
                Return fData
            End If


        End If

        _SetVBAFailure(True)

        ReDim fData(SymbolData.NumRec - 1)

        Return fData
    End Function

	''' <summary>
	''' This is the general path for plugins that take only numeric parameters. It resolves the
	''' display name and hands the ProgID to IndicatorData. Because afParam is a ParamArray, callers
	''' that pass an explicit Single() array hand over that array itself.
	''' </summary>
	Private Function PluginData(ByVal sIndicatorName As String, ByVal bLong As Boolean, ByVal ParamArray afParam() As Single) As Single()
		If CLanguageLib.mcolIndicators.Contains(sIndicatorName) = True Then
			Dim sProgIDString As String = CType(CLanguageLib.mcolIndicators(sIndicatorName), String)
			' bLong is passed through unchanged and later chooses between the first and second
			' output arrays.
			Return IndicatorData(sProgIDString, bLong, afParam)
		End If


		_SetVBAFailure(True)
		' This assigns the function's implicit return variable, so the caller still gets NumRec
		' zeros when the name is not registered.
		ReDim PluginData(SymbolData.NumRec - 1)
	End Function
	''' <summary>
	''' Creates the plugin from a ProgID, copies as many numeric parameters as fit, and returns
	''' either the first or the inverse output array depending on bLong.
	''' </summary>
	Private Function IndicatorData(ByVal sProgID As String, ByVal bLong As Boolean, ByVal ParamArray afParam() As Single) As Single()
		Dim fData() As Single
		Dim fDataInverse() As Single
		Dim nParam As Integer
        Dim indicPlugin As CIndicatorBase = gdelCreatePlottable(sProgID)

		' When afParam is Nothing, no parameters are set and the plugin runs with whatever values
		' it holds after creation.
		If afParam Is Nothing = False Then
			If sProgID.IndexOf("OTMoneyZoneTwo") >= 0 Then
				'do nothing, they deprecated the eWave(0) without hiding it from the ParameterDefinitions
			End If

			' When the caller supplies at least as many values as the plugin declares, the first
			' NumParameters values are used and any extras are ignored. For example, HRI passes
			' four values, so a plugin with three parameters never sees the trailing 0.
			If indicPlugin.NumParameters <= afParam.Length Then
				For nParam = 0 To indicPlugin.NumParameters - 1
					indicPlugin.ParameterValue(nParam) = afParam(nParam)
				Next
			ElseIf sProgID.IndexOf("OTMoneyZoneTwo") >= 0 Then
				' For this ProgID family, when there are fewer values than parameters, all but the
				' last value fill the leading slots. For example, with 3 values and 5 parameters,
				' slots 0 and 1 get values 0 and 1, and slots 2 and 3 keep their existing values.
				For nParam = 0 To afParam.Length - 2
					indicPlugin.ParameterValue(nParam) = afParam(nParam)
				Next
				' The caller's last value always goes to the plugin's last slot. In the example
				' above, value 2 lands in slot 4.
				indicPlugin.ParameterValue(indicPlugin.NumParameters - 1) = afParam(afParam.Length - 1)
			End If
		End If

		' This is reached whatever happened with the parameters. A plugin with more parameters
		' than supplied values, outside the branch above, keeps its existing values for all slots.
		If (indicPlugin.GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib, fData, fDataInverse, False) = True) Then
			' A True bLong returns the first output array (fData). A False bLong returns the
			' second (fDataInverse). Only the returned array goes through CleanData.
			If bLong = True Then
				OTIndi2016.CIndicatorLib.CleanData(fData)
				Return fData
			Else
				OTIndi2016.CIndicatorLib.CleanData(fDataInverse)
				Return fDataInverse
			End If
		End If

		' This is reached only when GetEntryFilterData returns False. The failure flag is raised
		' and a zero-filled array of NumRec elements keeps the result aligned with the bars.
		_SetVBAFailure(True)
		ReDim fData(SymbolData.NumRec - 1)
		Return fData
	End Function
End Module
