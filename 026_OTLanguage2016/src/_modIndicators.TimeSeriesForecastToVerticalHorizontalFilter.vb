#If TRIALMODE = 0 Then
Imports System.Runtime.InteropServices.Marshal
Imports DrasaDex.modOTError
Imports Editor
Imports OTIndi2016.CIndicatorLib
Imports DrasaDex

Partial Public Module _modIndicators


#Region "Indicator Functions"

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TimeSeriesForecast function.</summary>
	''' 
	''' <param name="afData">Data input variable or array to analyze</param>
	''' <param name="nPeriods">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Time Series Forecast can be used.
	'''     <para> 'Add your strategy logic here</para></example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TSF", "OTIndi2016.CTimeSeriesForecast", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TimeSeriesForecast(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
 ' Runs Time Series Forecast over afData and returns the cleaned output. If the indicator fails,
 ' the script is marked failed and a zero-filled array the length of afData is returned. If the
 ' Catch below handles a native exception, the return value is never assigned, so the caller
 ' receives Nothing.
 _Start:
		' Declared outside the Try because a variable declared inside the Try block is out of
		' scope in the When filter and the Catch body, and both of them use it.
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' The range is passed as start index and bar count, so 100 bars give 0 and 100. An empty
			' afData gives 0 and 0. If afData is Nothing, this line throws before the indicator is
			' reached.
			nStop = afData.Length

			' afRetData is still Nothing when it is handed to the indicator. Its contents are used
			' only after bSuccess has been checked.
			bSuccess = moIndicators.indTimeSeriesForecast(nStart, nStop, _
				nPeriods, afData, afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' When CleanData returns False, the script is marked failed but the cleaned array
				' is still returned. An indicator failure, by contrast, replaces the output with
				' zeros.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				' Marks the whole script failed. The strategy still gets a series back from the
				' next line rather than an exception.
				_SetVBAFailure(True)
				' Whatever the failed call left in afRetData is discarded. ReDim allocates a new
				' array of zeros with afData.Length elements, so 250 bars give indices 0 to 249,
				' all 0.0. An empty input gives an upper bound of -1, which is a zero-length
				' array.
				ReDim afRetData(afData.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TimeSeriesForecast = afRetData

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' This is reached only when FilterNativeException returns True. The filter runs in the
			' When clause before the stack unwinds, while GetExceptionPointers still describes the
			' fault. If the filter returns False, the exception propagates to the caller. This
			' path does not call _SetVBAFailure.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingBandLower function.</summary>
	''' 
	''' <param name="nPeriods">Intermediate Value</param>
	''' <param name="fPercent">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trading Band Lower can be used.
	'''     <para> 'Add your strategy logic here</para></example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TB_LOWER", "OTIndi2016.CPriceEnvelopes", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Shorts)>
	Public Function TradingBandLower(ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
 ' Trading Band Lower on the current symbol's High and Low series. All of the work is done in the
 ' array overload.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrHigh
			' These assignments copy array references, not elements, so the symbol's own High and
			' Low arrays are passed on. The call below resolves by argument types to the (High,
			' Low, nPeriods, fPercent) overload; it does not recurse.
			afArgs2 = _modMain.SymbolData.ArrLow

			'-------------------------------------------------------------
			' Call the function private method
			'-------------------------------------------------------------
			TradingBandLower = TradingBandLower(afArgs1, afArgs2 _
				, nPeriods, fPercent)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' The array overload has its own filtered handler. This one sees exceptions raised
			' while reading SymbolData, plus any that the inner filter declines.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingBandLower function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <param name="nPeriods">Intermediate Value</param>
	''' <param name="fPercent">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trading Band Lower can be used.
	'''     <para> 'Add your strategy logic here</para></example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TB_LOWER", "OTIndi2016.CPriceEnvelopes", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Shorts)>
	<COTLanguageFunctions()>
	Public Function TradingBandLower(ByVal afHigh() As Single, ByVal afLow() As Single _
		, ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
 ' indPriceEnvelopes fills two output arrays. This function returns afRetUTB and drops afRetMTB.
 ' TradingBandUpper makes the same call and returns afRetMTB, so the two functions differ only in
 ' which output they hand back. fPercent is an Integer, so only whole percentages reach the
 ' indicator.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetMTB() As Single
			Dim afRetUTB() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' Both the range and the fallback size come from afHigh alone, so afLow should have
			' the same length.
			nStop = afHigh.Length

			bSuccess = moIndicators.indPriceEnvelopes(nStart, nStop, _
				afHigh, afLow, nPeriods, fPercent, _
				afRetMTB, afRetUTB)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' Only afRetUTB is cleaned, because it is the only output returned from this
				' function.
				If CleanData(afRetUTB) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' The fallback is sized from afHigh: one zero per High bar.
				ReDim afRetUTB(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TradingBandLower = afRetUTB


		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingBandUpper function.</summary>
	''' 
	''' <param name="nPeriods">Intermediate Value</param>
	''' <param name="fPercent">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trading Band Upper can be used.
	'''    <para>' Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TB_UPPER", "OTIndi2016.CPriceEnvelopes", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Longs)>
	<COTLanguageFunctions()>
	Public Function TradingBandUpper(ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
 ' Trading Band Upper on the current symbol's High and Low series. The array overload does the
 ' work and picks the returned output.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------

			afArgs1 = _modMain.SymbolData.ArrHigh
			' These lines copy references only. The call below binds to the four-argument array
			' overload by argument types.
			afArgs2 = _modMain.SymbolData.ArrLow
			TradingBandUpper = TradingBandUpper(afArgs1, afArgs2 _
				, nPeriods, fPercent)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' Exceptions from inside the array overload are first offered to that overload's own
			' filter. Only exceptions it declines, or ones raised while reading SymbolData, reach
			' this handler.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingBandUpper function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <param name="nPeriods">Intermediate Value</param>
	''' <param name="fPercent">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trading Band Upper can be used.
	'''    <para>' Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TB_UPPER", "OTIndi2016.CPriceEnvelopes", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Longs)>
	<COTLanguageFunctions()>
	Public Function TradingBandUpper(ByVal afHigh() As Single, ByVal afLow() As Single _
		, ByVal nPeriods As Integer, ByVal fPercent As Integer) As Single()
 ' Makes the same indPriceEnvelopes call as TradingBandLower but returns afRetMTB; afRetUTB is
 ' computed and dropped. fPercent is an Integer, so fractional percentages cannot be expressed.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetMTB() As Single
			Dim afRetUTB() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' The range and the fallback length follow afHigh only, so afLow should match it.
			nStop = afHigh.Length

			bSuccess = moIndicators.indPriceEnvelopes(nStart, nStop, _
				afHigh, afLow, nPeriods, fPercent, _
				afRetMTB, afRetUTB)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' Only the returned output, afRetMTB, is cleaned.
				If CleanData(afRetMTB) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' Zero-filled fallback with one element per High bar. For example, 500 bars give
				' indices 0 to 499.
				ReDim afRetMTB(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TradingBandUpper = afRetMTB


		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingChannelIndex function.</summary>
	''' 
	''' <param name="nPeriods1">Intermediate Value</param>
	''' <param name="nPeriods2">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trading Channel Index can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TRCI", "OTIndi2016.CTradingChannelIndex", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TradingChannelIndex(ByVal nPeriods1 As Integer _
		, ByVal nPeriods2 As Integer) As Single()
 ' Trading Channel Index on the current symbol's High, Low and Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single
			Dim afArgs3() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrHigh
			afArgs2 = _modMain.SymbolData.ArrLow
			' All three assignments copy references, so the symbol's arrays are passed on
			' unchanged. The call below binds to the array overload by its parameter types.
			afArgs3 = _modMain.SymbolData.ArrClose
			TradingChannelIndex = TradingChannelIndex(afArgs1, afArgs2, afArgs3 _
				, nPeriods1, nPeriods2)


		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' This handler sees only what the array overload's filter declines, or exceptions
			' raised while reading SymbolData. On this path the function returns Nothing.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingChannelIndex function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <param name="afClose">Close data input variable or array to analyze</param>
	''' <param name="nPeriods1">Intermediate Value</param>
	''' <param name="nPeriods2">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trading Channel Index can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TRCI", "OTIndi2016.CTradingChannelIndex", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TradingChannelIndex(ByVal afHigh() As Single _
		, ByVal afLow() As Single _
		, ByVal afClose() As Single _
		, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
 ' Calls indTradingChannelIndex with three price arrays and two period counts, and returns its
 ' single output after cleaning.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' The range and the fallback size are taken from afHigh. afLow and afClose should be
			' the same length as afHigh.
			nStop = afHigh.Length

			bSuccess = moIndicators.indTradingChannelIndex(nStart, nStop, _
				afHigh, afLow, afClose, nPeriods1, nPeriods2, _
				afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' A CleanData failure flags the script but still returns the cleaned values.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' Any partial output is replaced by zeros sized to afHigh.
				ReDim afRetData(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TradingChannelIndex = afRetData


		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingRange function.</summary>
	''' 
	''' <example>Below is an example where Trading Range can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TRA", "OTIndi2016.CTradingRange", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Both)>
	Public Function TradingRange() As Single()
 ' Trading Range on the current symbol's High and Low series. It takes no parameters beyond the
 ' price data.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrHigh
			' This line copies a reference only. The call below binds to the (High, Low) overload.
			afArgs2 = _modMain.SymbolData.ArrLow
			TradingRange = TradingRange(afArgs1, afArgs2)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' The array overload handles its own filtered exceptions first. This handler returns
			' Nothing, not a zero series.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingRange function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <example>Below is an example where Trading Range can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TRA", "OTIndi2016.CTradingRange", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TradingRange(ByVal afHigh() As Single, ByVal afLow() As Single) As Single()
 ' Calls indTradingRange on two arrays and returns the cleaned result.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' Only afHigh sets the range and the fallback size, so afLow should match its length.
			nStop = afHigh.Length

			bSuccess = moIndicators.indTradingRange(nStart, nStop, _
				afHigh, afLow, afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' When cleaning fails, the cleaned array is still returned, but the script is
				' marked failed.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' The fallback is one zero per High bar, so an empty afHigh gives a zero-length
				' array.
				ReDim afRetData(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TradingRange = afRetData

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingRangeToClose function.</summary>
	''' 
	''' <example>Below is an example where Trading Range To Close can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TRC", "OTIndi2016.CTradingRangeToClose", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	Public Function TradingRangeToClose() As Single()
 ' Trading Range To Close on the current symbol's High, Low and Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single
			Dim afArgs3() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrHigh
			afArgs2 = _modMain.SymbolData.ArrLow
			' These assignments copy references only. The call below binds to the three-array
			' overload.
			afArgs3 = _modMain.SymbolData.ArrClose
			TradingRangeToClose = TradingRangeToClose(afArgs1, afArgs2, afArgs3)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' Reached only for exceptions that the inner filter declines, or for exceptions from
			' the SymbolData reads.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TradingRangeToClose function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <param name="afClose">Close data input variable or array to analyze</param>
	''' 
	''' <example>Below is an example where Trading Range To Close can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TRC", "OTIndi2016.CTradingRangeToClose", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TradingRangeToClose(ByVal afHigh() As Single _
		, ByVal afLow() As Single _
		, ByVal afClose() As Single) As Single()
 ' Calls indTradingRangeToClose and returns its single output after cleaning.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' afHigh alone determines the range and the fallback size. afLow and afClose should
			' match it.
			nStop = afHigh.Length

			bSuccess = moIndicators.indTradingRangeToClose(nStart, nStop, _
				afHigh, afLow, afClose, _
				afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' A CleanData failure sets the script failure flag without discarding the cleaned
				' data.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' Zero-filled fallback sized to afHigh.
				ReDim afRetData(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TradingRangeToClose = afRetData

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TrendIntensityIndex function.</summary>
	''' 
	''' <param name="nPeriods1">Intermediate Value</param>
	''' <param name="nPeriods2">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trend Intensity Index can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TRII", "OTIndi2016.CTrendIntensityIndex", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	Public Function TrendIntensityIndex(ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
 ' Trend Intensity Index on the current symbol's Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrClose
			' The Close array is passed by reference, not copied, and the call binds to the
			' (afData, nPeriods1, nPeriods2) overload.
			TrendIntensityIndex = TrendIntensityIndex(afArgs1, nPeriods1, nPeriods2)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' A handled native exception leaves the return value unset, so the strategy receives
			' Nothing.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TrendIntensityIndex function.</summary>
	''' 
	''' <param name="afData">Data input variable or array to analyze</param>
	''' <param name="nPeriods1">Intermediate Value</param>
	''' <param name="nPeriods2">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trend Intensity Index can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TRII", "OTIndi2016.CTrendIntensityIndex", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TrendIntensityIndex(ByVal afData() As Single, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer) As Single()
 ' Calls indTrendIntensityIndex on one input series with two period counts.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			nStop = afData.Length

			bSuccess = moIndicators.indTrendIntensityIndex(nStart, nStop, _
					afData, nPeriods1, nPeriods2, _
					afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' The cleaned output is returned even when CleanData reports failure. Only the
				' script flag changes.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' The fallback has afData.Length zeros; for example, 30 bars give indices 0 to 29.
				ReDim afRetData(afData.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TrendIntensityIndex = afRetData

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TripleExponentialAverage function.</summary>
	''' 
	''' <param name="nPeriods">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Triple Exponential Average can be used.
	'''   <para>' Add your strategy logic here</para></example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TRIX", "OTIndi2016.CTrix", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TripleExponentialAverage(ByVal nPeriods As Integer) As Single()
 ' Triple Exponential Average (TRIX) on the current symbol's Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrClose
			' This line copies a reference only. The call binds to the (afData, nPeriods)
			' overload.
			TripleExponentialAverage = TripleExponentialAverage(afArgs1, nPeriods)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' Exceptions raised inside the array overload are offered to its own filter before
			' this one.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TripleExponentialAverage function.</summary>
	''' 
	''' <param name="afData">Data input variable or array to analyze</param>
	''' <param name="nPeriods">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Triple Exponential Average can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TRIX", "OTIndi2016.CTrix", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	Public Function TripleExponentialAverage(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
 ' Calls indTrix and returns the cleaned afRetTRIX.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetTRIX() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			nStop = afData.Length

			bSuccess = moIndicators.indTrix(nStart, nStop, _
				afData, nPeriods, _
				afRetTRIX)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' A CleanData failure marks the script failed but leaves afRetTRIX as the return
				' value.
				If CleanData(afRetTRIX) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' Any partial TRIX output is discarded in favour of zeros, one per input element.
				ReDim afRetTRIX(afData.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TripleExponentialAverage = afRetTRIX

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TrixMomentum function.</summary>
	''' 
	''' <param name="nPeriods">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trix Momentum can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TRIX_MOM", "OTIndi2016.CTrixMomentum", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	Public Function TrixMomentum(ByVal nPeriods As Integer) As Single()
 ' TRIX Momentum on the current symbol's Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrClose
			' The Close array reference is passed on unchanged, and the call binds to the (afData,
			' nPeriods) overload.
			TrixMomentum = TrixMomentum(afArgs1, nPeriods)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' On this path the function returns Nothing, and _SetVBAFailure is not called.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TrixMomentum function.</summary>
	''' 
	''' <param name="afData">Data input variable or array to analyze</param>
	''' <param name="nPeriods">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Trix Momentum can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("TRIX_MOM", "OTIndi2016.CTrixMomentum", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	Public Function TrixMomentum(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
 ' Calls indTrixMomentum and returns the cleaned afRetTRIXMOM.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetTRIXMOM() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			nStop = afData.Length

			bSuccess = moIndicators.indTrixMomentum(nStart, nStop, _
				afData, nPeriods, _
				afRetTRIXMOM)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' When cleaning fails, the script is flagged but the cleaned series is still
				' returned.
				If CleanData(afRetTRIXMOM) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' The fallback is a zero array the length of afData.
				ReDim afRetTRIXMOM(afData.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TrixMomentum = afRetTRIXMOM

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TypicalPrice function.</summary>
	''' 
	''' <example>Below is an example where Typical Price can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TYPICAL", "OTIndi2016.CTypicalPrice", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TypicalPrice() As Single()
 ' Typical Price on the current symbol's High, Low and Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single
			Dim afArgs3() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrHigh
			afArgs2 = _modMain.SymbolData.ArrLow
			' All three lines copy references only. The call binds to the three-array overload.
			afArgs3 = _modMain.SymbolData.ArrClose
			TypicalPrice = TypicalPrice(afArgs1, afArgs2, afArgs3)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' Handles only what the inner filter declines, or failures while reading SymbolData.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>TypicalPrice function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <param name="afClose">Close data input variable or array to analyze</param>
	''' 
	''' <example>Below is an example where Typical Price can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("TYPICAL", "OTIndi2016.CTypicalPrice", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function TypicalPrice(ByVal afHigh() As Single, ByVal afLow() As Single _
		, ByVal afClose() As Single) As Single()
 ' Calls indTypicalPrice and returns its cleaned output.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' The range and the fallback size come from afHigh, so afLow and afClose should match
			' its length.
			nStop = afHigh.Length

			bSuccess = moIndicators.indTypicalPrice(nStart, nStop, _
				afHigh, afLow, afClose, _
				afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' A CleanData failure flags the script without replacing the returned values.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' The fallback has one zero per High bar.
				ReDim afRetData(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			TypicalPrice = afRetData

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>UltimateOscillator function.</summary>
	''' 
	''' <param name="nPeriods1">Intermediate Value</param>
	''' <param name="nPeriods2">Intermediate Value</param>
	''' <param name="nPeriods3">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Ultimate Oscillator can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("ULT", "OTIndi2016.CUltimateOscillator", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	Public Function UltimateOscillator(ByVal nPeriods1 As Integer _
		, ByVal nPeriods2 As Integer, ByVal nPeriods3 As Integer) As Single()
 ' Ultimate Oscillator on the current symbol's High, Low and Close series, with three period
 ' counts.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single
			Dim afArgs2() As Single
			Dim afArgs3() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrHigh
			afArgs2 = _modMain.SymbolData.ArrLow
			' These lines copy references only. The call binds to the overload taking three arrays
			' and three Integers.
			afArgs3 = _modMain.SymbolData.ArrClose
			UltimateOscillator = UltimateOscillator(afArgs1, afArgs2, afArgs3 _
				, nPeriods1, nPeriods2, nPeriods3)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' A native exception handled here makes the function return Nothing.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>UltimateOscillator function.</summary>
	''' 
	''' <param name="afHigh">High data input variable or array to analyze</param>
	''' <param name="afLow">Low data input variable or array to analyze</param>
	''' <param name="afClose">Close data input variable or array to analyze</param>
	''' <param name="nPeriods1">Intermediate Value</param>
	''' <param name="nPeriods2">Intermediate Value</param>
	''' <param name="nPeriods3">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Ultimate Oscillator can be used.
	'''     <para> 'Add your strategy logic here</para>
	''' </example>
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<CProperty("ULT", "OTIndi2016.CUltimateOscillator", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.Both)>
	<COTLanguageFunctions()>
	Public Function UltimateOscillator(ByVal afHigh() As Single _
		, ByVal afLow() As Single _
		, ByVal afClose() As Single _
			, ByVal nPeriods1 As Integer, ByVal nPeriods2 As Integer _
			, ByVal nPeriods3 As Integer) As Single()
 ' Calls indUltimateOscillator with three price arrays and three period counts, and returns the
 ' cleaned output.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim nStart As Integer
			Dim nStop As Integer
			Dim bSuccess As Boolean
			Dim afRetData() As Single


			'----------------------------------------------------------------------------
			' Set variables for this function and call the indicator method
			'	NOTE:  GrowthBar data arrays are 0 based
			'----------------------------------------------------------------------------
			nStart = 0
			' Only afHigh sets the range and the fallback size, so afLow and afClose should match
			' it.
			nStop = afHigh.Length

			bSuccess = moIndicators.indUltimateOscillator(nStart, nStop, _
				afHigh, afLow, afClose, nPeriods1, nPeriods2, nPeriods3, _
				afRetData)

			'-------------------------------------------------------------------
			' Test return from indicator and take necessary steps if an error
			'  or indicator failure occurs.
			'-------------------------------------------------------------------
			If bSuccess = True Then
				' The cleaned output is returned even when CleanData reports failure.
				If CleanData(afRetData) = False Then
					_SetVBAFailure(True)
				End If
			Else
				_SetVBAFailure(True)
				' Zero-filled fallback with one element per High bar.
				ReDim afRetData(afHigh.Length - 1)
			End If

			'-------------------------------------------------------------------
			' Return value of this function
			'-------------------------------------------------------------------
			UltimateOscillator = afRetData


		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

    ''' VBFUNCSTART - Comment used by Doc Gen,  do not remove.
	''' <summary>VerticalHorizontalFilter function.</summary>
	''' 
	''' <param name="nPeriods">Intermediate Value</param>
	''' 
	''' <example>Below is an example where Vertical Horizontal Filter can be used.
	'''   <para>' Add your strategy logic here</para>
	''' </example>
	''' 
	''' VBFUNCEND - Comment used by Doc Gen, do not remove.
	<COTLanguageFunctions()>
	<CProperty("VHF", "OTIndi2016.CVerticalHorizontalFilter", "Indicator", "", "", "C", CProperty.enuLongsShorts.Both)>
	Public Function VerticalHorizontalFilter(ByVal nPeriods As Integer) As Single()
 ' Vertical Horizontal Filter on the current symbol's Close series.
 _Start:
		Dim sStack As String = String.Empty

		Try

			'---------------------------------------------------------------------------------
			' Instantiate variables for this function implmentation
			'---------------------------------------------------------------------------------
			Dim afArgs1() As Single

			'---------------------------------------------------------------------------------
			' Call the indicator
			'---------------------------------------------------------------------------------
			afArgs1 = _modMain.SymbolData.ArrClose
			' Only the Close series is read. Its reference is passed on with nPeriods.
			VerticalHorizontalFilter = VerticalHorizontalFilter(afArgs1, nPeriods)

		Catch ex As Exception When FilterNativeException(GetExceptionPointers,sStack)
			' Reached only when FilterNativeException returns True. The return value is left
			' unset, so the function returns Nothing.
			LogError(ex,Err.Number,Err.Description,ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStack, False)
		End Try

	End Function

#End Region
End Module
#End If
