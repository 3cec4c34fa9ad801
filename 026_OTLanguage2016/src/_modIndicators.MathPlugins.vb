' Wraps math routines from an indicator library, and plugin calculations, as functions tagged for
' a scripting language with a short script name and a category. Each math wrapper passes a Single
' array and the index range 0 to Length-1 to the shared moIndicators object, which is relied on to
' fill a result array. Every wrapper except the Integer-returning INT one then runs CleanData on
' that result. When the library call returns False, the wrapper raises the shared failure flag
' through _SetVBAFailure and returns a zero-filled array of the input's length instead. Overloads
' that take only periods feed SymbolData.ArrClose into the array overload, and plugin wrappers
' pack their arguments into a Single array for PluginData. Every method logs exceptions that
' FilterNativeException accepts and then returns Nothing.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTIndi2016
Imports OTEditor2016

Partial Public Module _modIndicators

	'************************************************************************************
	'* Globals
	'************************************************************************************

#Region "VBA ENGINE CUSTOM FUNCTIONS"

#Region "Math"

	''' <summary>
	''' FRAC wrapper. The result array afRes is never allocated here on the success path; the code
	''' relies on indFracPortion to fill it through its output argument, so the returned array is
	''' whatever that call produced and CleanData left.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("FRAC", , "Math")> _
	Public Function Fraction(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the fractional component of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/12/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Fraction()"
		' sNativeExceptionInfo is declared outside the Try so the exception filter can fill it and the
		' Catch can read it. A variable declared inside the Try block is not visible in the Catch.
		Dim sNativeExceptionInfo As String = String.Empty

		' If afData is Nothing, reading afData.Length throws a NullReferenceException inside this
		' block, so it goes through the exception filter below rather than reaching the library.
		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			' The range always spans the whole input. For a 5-element array it is 0 to 4, and for
			' an empty array nEndIndex becomes -1.
			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' The Boolean result of indFracPortion alone decides between keeping afRes and
			' replacing it with zeros.
			If (moIndicators.indFracPortion(nStartIndex, nEndIndex, afData, afRes)) Then
				' A False from CleanData only raises the failure flag. afRes is still returned, so
				' the script gets data while the flag is set.
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				' Failure path: afRes gets one zero per input element, so the output length still
				' matches the input. For example, 4 inputs give {0, 0, 0, 0}, and an empty input
				' makes ReDim afRes(-1) produce a zero-length array.
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			' Return exits before the Catch, so nothing after the Try block runs on success.
			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			' This runs only when FilterNativeException returns True; any other exception
			' propagates to the caller. After logging, control reaches End Function with no
			' Return, so the function yields Nothing and _SetVBAFailure is not called on this
			' path.
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' INT wrapper. It follows the same flow as FRAC, but the result is an Integer array from
	''' indInteger and there is no CleanData step, so the failure flag is raised only when
	''' indInteger returns False.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("INT", , "Math")> _
	Public Function GetInt(ByVal afData() As Single) As Integer()

		'************************************************************************************
		'* Purpose: Returns the integer component of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/12/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "GetInt()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim anRes() As Integer

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' The success branch is empty, so anRes goes back exactly as indInteger left it.
			If (moIndicators.indInteger(nStartIndex, nEndIndex, afData, anRes)) Then
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				' The zero-filled array is Integer here, one element per input value; for example,
				' 3 inputs give {0, 0, 0}.
				ReDim anRes(afData.Length - 1)
				'******************************************
			End If

			Return anRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			' As in FRAC, a caught exception leaves the function returning Nothing instead of an
			' Integer array.
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' LOG wrapper around indLog over the full input range, followed by CleanData. If CleanData
	''' reports False, the flag is set but the array from indLog is still returned.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("LOG", , "Math")> _
	Public Function Logarithm(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the logarithm of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/12/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Logarithm()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' Only the True/False result of indLog is tested; the values themselves are not
			' inspected here.
			If (moIndicators.indLog(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				' The zero-filled fallback keeps the output length equal to the input length even
				' when indLog fails.
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' LOG10 wrapper. Same structure as LOG, with indLog10 filling afRes; on failure the script
	''' gets zeros of the input's length plus the failure flag.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("LOG10", , "Math")> _
	Public Function Logarithm10(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the logarithm of (n) to the base ten.
		'* Modification history:
		'* Date		    Reason
		'* 07/12/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Logarithm10()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' The range passed is always the full array, 0 to afData.Length - 1, so partial ranges
			' cannot be requested through this wrapper.
			If (moIndicators.indLog10(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' MID overload without a data array. It computes over the currently loaded closes by
	''' forwarding SymbolData.ArrClose to the array overload, and both overloads carry the same
	''' "MID" tag.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("MID", , "Math")> _
	Public Function MidPoint(ByVal nPeriods As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the midpoint of the data object over a period of (n).
		'* Modification history:
		'* Date		    Reason
		'* 07/13/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "MidPoint()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			' Assigning to the function name and reaching End Function returns the inner result.
			' If the inner overload caught an exception it returned Nothing, and that Nothing
			' passes straight through. SymbolData.ArrClose is read at call time, so the result
			' follows whatever series is loaded then.
			MidPoint = MidPoint(SymbolData.ArrClose, nPeriods)

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' MID over a supplied array. nPeriods is forwarded to indMidPoint together with the full index
	''' range.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("MID", , "Math")> _
	Public Function MidPoint(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the midpoint of the data object over a period of (n).
		'* Modification history:
		'* Date		    Reason
		'* 07/13/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "MidPoint()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' This wrapper does no check of nPeriods. A period of 0, a negative one, or one longer
			' than the data reaches indMidPoint unchanged, and a False return sends control to the
			' zero-fill branch.
			If (moIndicators.indMidPoint(nStartIndex, nEndIndex, nPeriods, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				' On failure the output still has one element per input; for example, 10 closes
				' with a bad period give 10 zeros.
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' MODE overload without a data array. It runs over SymbolData.ArrClose and forwards both
	''' nPeriods and nType unchanged.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("MODE", , "Math")> _
	Public Function Mode(ByVal nPeriods As Integer, ByVal nType As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the mode or lack thereof of the series over a period of (n).
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Mode()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			' Any exception caught in the inner overload surfaces here as a Nothing result, not as
			' a second log entry.
			Mode = Mode(SymbolData.ArrClose, nPeriods, nType)

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' MODE over a supplied array. nType is passed through as a plain Integer; this wrapper gives
	''' it no meaning of its own.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("MODE", , "Math")> _
	Public Function Mode(ByVal afData() As Single, ByVal nPeriods As Integer, ByVal nType As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the mode or lack thereof of the series over a period of (n).
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Mode()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' indMode takes the period and type before the data and result arrays, so the argument
			' order here must match that call signature.
			If (moIndicators.indMode(nStartIndex, nEndIndex, nPeriods, nType, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' POWER wrapper. The exponent stays a Double while the data and result remain Single arrays.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("POWER", , "Math")> _
	Public Function Power(ByVal afData() As Single, ByVal dblExponent As Double) As Single()

		'************************************************************************************
		'* Purpose: Returns x raised to the y power.
		'* Modification history:
		'* Date		    Reason
		'* 07/16/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Power()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' dblExponent is forwarded unchanged. Whether a given exponent and input combination
			' succeeds is decided only by the library's Boolean result.
			If (moIndicators.indRaiseToPower(nStartIndex, nEndIndex, dblExponent, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' ROUND wrapper over the whole series through indRoundTheArray, followed by CleanData like the
	''' other Single-returning wrappers.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("ROUND", , "Math")> _
	Public Function Round(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the rounded value of the series.
		'* Modification history:
		'* Date		    Reason
		'* 07/17/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Round()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' The library call receives no digit count, so the rounding is entirely what
			' indRoundTheArray does.
			If (moIndicators.indRoundTheArray(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' SIN wrapper. It follows the same call, clean and zero-fill sequence as the others,
	''' delegating to indSine.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("SIN", , "Math")> _
	Public Function Sine(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the sine of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Sine()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' Only the Boolean result of indSine is tested here; the values themselves are not
			' inspected.
			If (moIndicators.indSine(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' SINH wrapper delegating to indSineH. CleanData then runs on its output before it is
	''' returned.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("SINH", , "Math")> _
	Public Function SineH(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the hyperbolic sine of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "SineH()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' If indSineH returns False, any partial afRes it may have produced is discarded by
			' the ReDim below.
			If (moIndicators.indSineH(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' SQRT wrapper delegating to indSquareRoot. No input values are screened here, so negative
	''' inputs reach the library as they are.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("SQRT", , "Math")> _
	Public Function SquareRoot(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the square root of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "SquareRoot()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' Whatever indSquareRoot places in afRes for such values goes through CleanData next,
			' and a False from CleanData sets the failure flag without altering the return.
			If (moIndicators.indSquareRoot(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' SUM overload without a data array. It sums over SymbolData.ArrClose with the given period by
	''' forwarding to the array overload.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("SUM", , "Math")> _
	Public Function Summation(ByVal nPeriods As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the summation of x over (n).
		'* Modification history:
		'* Date		    Reason
		'* 07/13/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Summation()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			' The result is whatever the array overload returned, including its zero-filled
			' fallback or Nothing.
			Summation = Summation(SymbolData.ArrClose, nPeriods)

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' SUM over a supplied array. nPeriods is forwarded unchecked with the full range 0 to
	''' Length-1.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("SUM", , "Math")> _
	Public Function Summation(ByVal afData() As Single, ByVal nPeriods As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the summation of x over (n).
		'* Modification history:
		'* Date		    Reason
		'* 07/13/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Summation()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' indSummation decides both success and result contents; a False return yields zeros
			' of the input length together with the failure flag.
			If (moIndicators.indSummation(nStartIndex, nEndIndex, nPeriods, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' TAN wrapper delegating to indTan, with the standard CleanData check on success.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("TAN", , "Math")> _
	Public Function Tangent(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the tangent of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Tangent()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' The input values go to indTan unchanged; this wrapper does no scaling of them.
			If (moIndicators.indTan(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' TANH wrapper delegating to indTanH; its structure matches TAN.
	''' </summary>
	<Editor.COTLanguageFunctions(), _
	Editor.CProperty("TANH", , "Math")> _
	Public Function Tangenth(ByVal afData() As Single) As Single()

		'************************************************************************************
		'* Purpose: Returns the hyperbolic tangent of x.
		'* Modification history:
		'* Date		    Reason
		'* 07/15/20		Created
		'************************************************************************************
		Const sPROCEDURE As String = "Tangenth()"
		Dim sNativeExceptionInfo As String = String.Empty

		Try

			Dim nStartIndex As Integer
			Dim nEndIndex As Integer
			Dim afMyData() As Single
			Dim afRes() As Single

			nStartIndex = 0
			nEndIndex = afData.Length - 1

			' As elsewhere, a False from CleanData still returns afRes and only sets the failure
			' flag.
			If (moIndicators.indTanH(nStartIndex, nEndIndex, afData, afRes)) Then
				If (Not OTIndi2016.CIndicatorLib.CleanData(afRes)) Then _SetVBAFailure(True)
			Else
				'******************************************
				'* Failure!
				'******************************************
				_SetVBAFailure(True)
				ReDim afRes(afData.Length - 1)
				'******************************************
			End If

			Return afRes

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

#End Region

#Region "Plugins"

	''' <summary>
	''' Plugin wrapper. Its tag adds a type name as a string in the second CProperty argument, while
	''' the call itself goes to PluginData using the display name "TB Indicator".
	''' </summary>
	<Editor.CProperty("TB", "OTTrendBreak2016.CTBIndicator", "Plugins")> _
	<Editor.COTLanguageFunctions()> _
	Public Function TrendBreak(ByVal nPeriod As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the TBIndicator array.
		'* Modification history:
		'* Date			Reason
		'* 11/02/16		Created
		'************************************************************************************
		Const sPROCEDURE As String = "TrendBreak()"
		Dim sNativeExceptionInfo As String = String.Empty

		' nPeriod becomes a one-element Single array. The Integer-to-Single conversion is exact
		' only up to 16777216, so 16777217 would arrive as 16777216.
		Try

			'********************************************
			'*** YOUR CODE COMES HERE ***
			'********************************************
			TrendBreak = PluginData("TB Indicator", True, New Single() {nPeriod})
			'********************************************

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			' Any failure inside PluginData that the filter accepts is logged, and the script then
			' receives Nothing.
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' Price retracement plugin. PluginData receives the arguments positionally as {nPoint,
	''' nPriceType}, so swapping them here changes which value lands in which slot.
	''' </summary>
	<Editor.COTLanguageFunctions()> _
	<Editor.CProperty("PRT", "TradabilityIndex2016.CPriceRetracement", "Plugins")> _
	Public Function PriceRetracement(ByVal nPoint As Integer, ByVal nPriceType As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the Price Retracement array.
		'* Modification history:
		'* Date			Reason
		'* 01/10/2017	Added to OT2016
		'************************************************************************************
		Const sPROCEDURE As String = "PriceRetracement()"
		Dim sNativeExceptionInfo As String = String.Empty

		' Both Integer arguments widen to Single in the array literal; for example, (3, 1) becomes
		' {3.0, 1.0}.
		Try

			'********************************************
			'*** YOUR CODE COMES HERE ***
			'********************************************
			PriceRetracement = PluginData("Price Retracement", True, New Single() {nPoint, nPriceType})
			'********************************************

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

	''' <summary>
	''' Retracement plugin, called with display name "Retracement". Its arguments are packed in the
	''' order {nTerm, nPoint}.
	''' </summary>
	<Editor.COTLanguageFunctions()> _
	<Editor.CProperty("RET", "TradabilityIndex2016.CRetracement", "Plugins")> _
	Public Function Retracement(ByVal nTerm As Integer, ByVal nPoint As Integer) As Single()

		'************************************************************************************
		'* Purpose: Returns the Retracement array.
		'* Modification history:
		'* Date			Reason
		'* 01/10/2017	Added to OT2016
		'************************************************************************************
		Const sPROCEDURE As String = "Retracement()"
		Dim sNativeExceptionInfo As String = String.Empty

		' No range check is done on nTerm or nPoint before they are handed to PluginData.
		Try

			'********************************************
			'*** YOUR CODE COMES HERE ***
			'********************************************
			Retracement = PluginData("Retracement", True, New Single() {nTerm, nPoint})
			'********************************************

		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
				"NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
		End Try

	End Function

    ''' <summary>
    ''' Tradability index plugin. The three Integer periods widen to Single, while fTILevel is
    ''' already Single and goes in as is; for example, (20, 5, 50, 0.5) becomes {20, 5, 50, 0.5}.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("TI", "TradabilityIndex2016.CTradabilityIndex", "Plugins")> _
    Public Function TradabilityIndex(ByVal nLookbackPeriod As Integer, ByVal nShortPeriod As Integer, ByVal nLongPeriod As Integer, ByVal fTILevel As Single) As Single()

        '************************************************************************************
        'Purpose: Returns the Tradability Index Filter array.
        'Modification history:
        '08/31/17   Added to OT2016
        '************************************************************************************
        Const sPROCEDURE As String = "TradabilityIndex()"
        Dim sNativeExceptionInfo As String = String.Empty

        ' The array order is lookback, short, long, then level, which fixes each value's position
        ' for PluginData.
        Try

            '********************************************
            '*** YOUR CODE COMES HERE ***
            '********************************************
            TradabilityIndex = PluginData("Tradability Index Filter", True, New Single() {nLookbackPeriod, nShortPeriod, nLongPeriod, fTILevel})
            '********************************************

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Know Sure Thing plugin. Its six Integer periods go as one Single array, the four ROC periods
    ''' first and then the two SMA periods.
    ''' </summary>
    <Editor.COTLanguageFunctions()> _
    <Editor.CProperty("KST", "OTPring2016.CIndKnowSureThing", "Plugins")> _
    Public Function KnowSureThing(ByVal nROCPeriod1 As Integer, ByVal nROCPeriod2 As Integer, ByVal nROCPeriod3 As Integer, ByVal nROCPeriod4 As Integer, _
        ByVal nSMAPeriod1 As Integer, ByVal nSMAPeriod2 As Integer) As Single()

        '************************************************************************************
        '* Purpose: Returns the Know Sure Thing array
        '* Modification history:
        '11/21/2015 Created
        '************************************************************************************
        Const sPROCEDURE As String = "KnowSureThing()"
        Dim sNativeExceptionInfo As String = String.Empty

        ' The result of PluginData is returned as is; no CleanData or failure flag step is applied
        ' to plugin output in this method.
        Try

            '********************************************
            KnowSureThing = PluginData("Know Sure Thing", True, New Single() {nROCPeriod1, nROCPeriod2, nROCPeriod3, nROCPeriod4, nSMAPeriod1, nSMAPeriod2})
            '********************************************

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' As in the other wrappers, an exception the filter accepts is logged here and the
            ' function returns Nothing.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Function

#End Region

#End Region

End Module
