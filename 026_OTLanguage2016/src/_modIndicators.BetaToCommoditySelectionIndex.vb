' Exposes a set of technical indicators to the scripting language as module functions, each
' returning one Single value per input bar. Most indicators come as a pair: a short overload reads
' the current symbol's series from SymbolData and forwards them, and an array overload calls the
' matching ind* method on moIndicators over the whole series. A successful call is followed by
' CIndicatorLib.CleanData. A failure sets the shared flag through _SetVBAFailure instead of
' throwing, and exceptions accepted by FilterNativeException are logged rather than rethrown. Beta
' has no short form because it also needs a reference symbol.
#Region "Imports"

Imports System.Runtime.InteropServices

Imports DrasaDex
Imports Editor
Imports OTIndi2016
Imports OTUtility2016

#End Region

Partial Public Module _modIndicators

	'BETA - Beta

	<CProperty("BETA", "OTIndi2016.CBeta", "Indicator", "", "", "", CProperty.enuLongsShorts.LONGS)>
	<COTLanguageFunctions()>
	Public Function Beta(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal sRefSymbol As String) As Single()
		' sExceptionInfo is declared before Try so the When filter can hand it to
		' FilterNativeException, which runs before the stack unwinds. Whatever text it leaves
		' there is appended to the logged stack below.
		Dim sExceptionInfo As String = String.Empty
		Try
			' The call always covers the whole series, starting at bar 0 and spanning every
			' element of afData.
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afData.Length

			Dim afResult As Single()
			' The reference symbol's closes come from GetClose(sRefSymbol) and are paired with
			' afData inside indBeta. Nothing here checks that the two series have equal length.
			' Note that nPeriods comes before the data in this call, which differs from several
			' other ind* calls in this module.
			If moIndicators.indBeta(nStart, nNumPoints, nPeriods, afData, GetClose(sRefSymbol), afResult) Then
				' A False from CleanData only sets the failure flag. The array is still returned
				' to the script.
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' On failure the caller still gets an array of zeros, one per input bar. For 250
				' bars, ReDim afResult(249) gives 250 elements of 0. For an empty input, ReDim
				' afResult(-1) gives an empty array.
				ReDim afResult(afData.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			' After logging, execution falls off End Function, so the script receives Nothing
			' rather than a zero-filled array.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'BOL_LOWER - Lower Bollinger Band

	<CProperty("BOL_LOWER", "OTIndi2016.CBollingerBands", "Indicator", "", "", "C", CProperty.enuLongsShorts.LONG_CLOSE)>
	<COTLanguageFunctions()>
	Public Function BollingerBandLower(ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
		' Uses the current symbol's closing prices as the data series and leaves all the work to
		' the array overload below.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return BollingerBandLower(SymbolData.ArrClose(), nPeriods, fDeviations)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			' This handler mainly covers failures while reading SymbolData.ArrClose. An exception
			' inside the array overload is first offered to that overload's own filter.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	''' <summary>
	''' Computes all four Bollinger series in one indBollingerBands call but returns only the lower
	''' band. Upper, width and middle are discarded, so a script that asks for several bands repeats
	''' the full calculation each time.
	''' </summary>
	<COTLanguageFunctions()>
	<CProperty("BOL_LOWER", "OTIndi2016.CBollingerBands", "Indicator", "", "", "C", CProperty.enuLongsShorts.LONG_CLOSE)>
	Public Function BollingerBandLower(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afData.Length

			Dim afUpper, afWidth, afMiddle, afLower As Single()
			' Here the data array comes before nPeriods and fDeviations, and four result arrays
			' follow in the order upper, width, middle, lower.
			If moIndicators.indBollingerBands(nStart, nNumPoints, afData, nPeriods, fDeviations, afUpper, afWidth, afMiddle, afLower) Then
				' Only afLower is cleaned because it is the only array handed back.
				If Not CIndicatorLib.CleanData(afLower) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' The fallback is sized from afData, so a failed call still yields one zero per
				' bar.
				ReDim afLower(afData.Length - 1)
			End If
			Return afLower
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'BOL_MIDDLE - Middle Bollinger Band

	<COTLanguageFunctions()>
	<CProperty("BOL_MIDDLE", "OTIndi2016.CBollingerBands", "Indicator", "", "", "C", CProperty.enuLongsShorts.SHORTS)>
	Public Function BollingerBandMiddle(ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
		' Same close-price forwarding as the lower band, but to the middle-band overload.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return BollingerBandMiddle(SymbolData.ArrClose(), nPeriods, fDeviations)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	''' <summary>
	''' Identical to the lower-band overload except that afMiddle is the array cleaned and returned.
	''' </summary>
	<COTLanguageFunctions()>
	<CProperty("BOL_MIDDLE", "OTIndi2016.CBollingerBands", "Indicator", "", "", "C", CProperty.enuLongsShorts.SHORTS)>
	Public Function BollingerBandMiddle(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afData.Length

			Dim afUpper, afWidth, afMiddle, afLower As Single()
			If moIndicators.indBollingerBands(nStart, nNumPoints, afData, nPeriods, fDeviations, afUpper, afWidth, afMiddle, afLower) Then
				If Not CIndicatorLib.CleanData(afMiddle) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' Zero-filled fallback with one element per input bar, as for the lower band.
				ReDim afMiddle(afData.Length - 1)
			End If
			Return afMiddle
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'BOL_UPPER - Upper Bollinger Band

	<CProperty("BOL_UPPER", "OTIndi2016.CBollingerBands", "Indicator", "", "", "C", CProperty.enuLongsShorts.SHORT_CLOSE)>
	<COTLanguageFunctions()>
	Public Function BollingerBandUpper(ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
		' Forwards the current symbol's closes to the upper-band overload.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return BollingerBandUpper(SymbolData.ArrClose(), nPeriods, fDeviations)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	''' <summary>
	''' A third projection of the same indBollingerBands call, returning afUpper.
	''' </summary>
	<COTLanguageFunctions()>
	<CProperty("BOL_UPPER", "OTIndi2016.CBollingerBands", "Indicator", "", "", "C", CProperty.enuLongsShorts.SHORT_CLOSE)>
	Public Function BollingerBandUpper(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal fDeviations As Single) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afData.Length

			Dim afUpper, afWidth, afMiddle, afLower As Single()
			If moIndicators.indBollingerBands(nStart, nNumPoints, afData, nPeriods, fDeviations, afUpper, afWidth, afMiddle, afLower) Then
				If Not CIndicatorLib.CleanData(afUpper) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' An empty afData gives an empty array here rather than an error.
				ReDim afUpper(afData.Length - 1)
			End If
			Return afUpper
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'BULL - Bull Power

	<COTLanguageFunctions()>
	<CProperty("BULL", "OTIndi2016.CBullPower", "Indicator", "", "", "H,C", CProperty.enuLongsShorts.LONGS)>
	Public Function BullPower(ByVal nPeriods As Integer) As Single()
		' Bull Power reads highs and closes, matching the "H,C" named in the attribute, and passes
		' them in that order.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return BullPower(SymbolData.ArrHigh(), SymbolData.ArrClose(), nPeriods)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	<COTLanguageFunctions()>
	<CProperty("BULL", "OTIndi2016.CBullPower", "Indicator", "", "", "H,C", CProperty.enuLongsShorts.LONGS)>
	Public Function BullPower(ByVal afHigh() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			' Both the bar count and the fallback length come from afHigh alone. afClose is not
			' checked against it here.
			Dim nNumPoints As Integer = afHigh.Length

			Dim afResult As Single()
			' nPeriods comes after both price arrays in this call.
			If moIndicators.indBullPower(nStart, nNumPoints, afHigh, afClose, nPeriods, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				ReDim afResult(afHigh.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CHMF - Chaikin Money Flow

	<COTLanguageFunctions()>
	<CProperty("CHMF", "OTIndi2016.CChaikinMoneyFlow", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.LONGS)>
	Public Function ChaikinMoneyFlow(ByVal nPeriods As Integer) As Single()
		' Reads the current symbol's high, low, close and volume series, in the H,L,C,V order the
		' attribute names, and forwards them.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return ChaikinMoneyFlow(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), SymbolData.ArrVolume(), nPeriods)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	<COTLanguageFunctions()>
	<CProperty("CHMF", "OTIndi2016.CChaikinMoneyFlow", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.LONGS)>
	Public Function ChaikinMoneyFlow(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, ByVal nPeriods As Integer) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			' The point count comes from afHigh only, and the other three series are passed as
			' given.
			Dim nNumPoints As Integer = afHigh.Length

			Dim afResult As Single()
			' In this call nPeriods comes before the four arrays, while indChaikinVolatility and
			' indChoppiness take it after them.
			If moIndicators.indChaikinMoneyFlow(nStart, nNumPoints, nPeriods, afHigh, afLow, afClose, afVolume, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				ReDim afResult(afHigh.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CHOSC - Chaikin Oscillator

	<CProperty("CHOSC", "OTIndi2016.CChaikinOsc", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.LONGS)>
	<COTLanguageFunctions()>
	Public Function ChaikinOscillator() As Single()
		' Takes no arguments, so only the four series of the current symbol are forwarded.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return ChaikinOscillator(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), SymbolData.ArrVolume())
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	<COTLanguageFunctions()>
	<CProperty("CHOSC", "OTIndi2016.CChaikinOsc", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.LONGS)>
	Public Function ChaikinOscillator(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afHigh.Length

			Dim afResult As Single()
			' Unlike its neighbours, indChaikinOsc receives no period count from this code.
			If moIndicators.indChaikinOsc(nStart, nNumPoints, afHigh, afLow, afClose, afVolume, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' Same fallback as the other indicators: one zero per element of afHigh.
				ReDim afResult(afHigh.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CHVTY - Chaikin Volatility

	<CProperty("CHVTY", "OTIndi2016.CChaikinVolatility", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.LONGS)>
	<COTLanguageFunctions()>
	Public Function ChaikinVolatility(ByVal nPeriods As Integer) As Single()
		' Only highs and lows are needed, so closes are not read for this indicator.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return ChaikinVolatility(SymbolData.ArrHigh(), SymbolData.ArrLow(), nPeriods)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	<COTLanguageFunctions()>
	<CProperty("CHVTY", "OTIndi2016.CChaikinVolatility", "Indicator", "", "", "H,L", CProperty.enuLongsShorts.LONGS)>
	Public Function ChaikinVolatility(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal nPeriods As Integer) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afHigh.Length

			Dim afResult As Single()
			' The period count comes last, after the high and low arrays.
			If moIndicators.indChaikinVolatility(nStart, nNumPoints, afHigh, afLow, nPeriods, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' A failed calculation yields zeros sized to afHigh.
				ReDim afResult(afHigh.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CMO - Chande Momentum Oscillator

	<COTLanguageFunctions()>
	<CProperty("CMO", "OTIndi2016.CChandeMomentum", "Indicator", "", "", "C", CProperty.enuLongsShorts.LONGS)>
	Public Function ChandeMomentumOscillator(ByVal nPeriods As Integer) As Single()
		' Forwards the current symbol's closes to the array overload.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return ChandeMomentumOscillator(SymbolData.ArrClose(), nPeriods)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	<COTLanguageFunctions()>
	<CProperty("CMO", "OTIndi2016.CChandeMomentum", "Indicator", "", "", "C", CProperty.enuLongsShorts.LONGS)>
	Public Function ChandeMomentumOscillator(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afData.Length

			Dim afResult As Single()
			' Here nPeriods comes before the data array, as it does for indBeta.
			If moIndicators.indChandeMomentumOscillator(nStart, nNumPoints, nPeriods, afData, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' Zero-filled fallback with one element per bar of afData.
				ReDim afResult(afData.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CHP - Choppiness

	<CProperty("CHP", "OTIndi2016.CChoppiness", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.LONGS)>
	<COTLanguageFunctions()>
	Public Function Choppiness(ByVal nPeriods As Integer) As Single()
		' Reads highs, lows and closes of the current symbol and forwards them with the period
		' count.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return Choppiness(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	''' <summary>
	''' CProperty and COTLanguageFunctions appear in either order across this module; attribute
	''' order has no effect on how .NET applies attributes.
	''' </summary>
	<CProperty("CHP", "OTIndi2016.CChoppiness", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.LONGS)>
	<COTLanguageFunctions()>
	Public Function Choppiness(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afHigh.Length

			Dim afResult As Single()
			' The three price arrays come first and nPeriods last, then the output array.
			If moIndicators.indChoppiness(nStart, nNumPoints, afHigh, afLow, afClose, nPeriods, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' Sized from afHigh, so callers get one zero per bar when indChoppiness reports
				' failure.
				ReDim afResult(afHigh.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CCI - Commodity Channel Index

	<COTLanguageFunctions()>
	<CProperty("CCI", "OTIndi2016.CCCI", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.LONGS)>
	Public Function CommodityChannelIndex(ByVal nPeriods As Integer) As Single()
		' Forwards the current symbol's highs, lows and closes to the array overload.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return CommodityChannelIndex(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	<CProperty("CCI", "OTIndi2016.CCCI", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.LONGS)>
	<COTLanguageFunctions()>
	Public Function CommodityChannelIndex(ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal nPeriods As Integer) As Single()
		Dim sExceptionInfo As String = String.Empty
		Try
			Dim nStart As Integer = 0
			Dim nNumPoints As Integer = afHigh.Length

			Dim afResult As Single()
			' Same argument layout as indChoppiness: the three arrays, then nPeriods, then the
			' output.
			If moIndicators.indCCI(nStart, nNumPoints, afHigh, afLow, afClose, nPeriods, afResult) Then
				If Not CIndicatorLib.CleanData(afResult) Then Call _SetVBAFailure(True)
			Else
				Call _SetVBAFailure(True)
				' A failure gives a zero array the length of afHigh instead of Nothing.
				ReDim afResult(afHigh.Length - 1)
			End If
			Return afResult
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			' As with every handler here, nothing is returned after logging, so the caller
			' receives Nothing.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

	'CSI - Commodity Selection Index

	<COTLanguageFunctions()>
	<CProperty("CSI", "OTIndi2016.CCommoditySelectionIndex", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.LONGS)>
	Public Function CommoditySelectionIndex(ByVal nPeriods As Integer, ByVal fCommission As Single) As Single()
		' Takes a commission value in addition to the period count and forwards both, after the
		' high, low and close arrays, to the five-argument overload.
		Dim sExceptionInfo As String = String.Empty
		Try

			Return CommoditySelectionIndex(SymbolData.ArrHigh(), SymbolData.ArrLow(), SymbolData.ArrClose(), nPeriods, fCommission)
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sExceptionInfo)
			' Covers exceptions raised while reading the SymbolData series that the forwarding
			' call does not handle itself.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False) ' catch native exception
		End Try
	End Function

End Module
