' Williams %R indicator for the host, built on CIndicatorBase. The constructor registers one
' integer period parameter and one plot line, and ValidParameters checks that period. Plot and
' GetEntryFilterData each call oIndicators.indWillR to compute the series from the high, low and
' close arrays of oDP. Plot draws the result with -20 and -80 reference lines, while
' GetEntryFilterData returns the same series for both long and short filtering. Each method logs
' the exceptions that FilterNativeException accepts.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

Public NotInheritable Class CWILLR

	Inherits CIndicatorBase

	Public Sub New()
		Name = "Williams %R" : ShortName = "WILR" : MenuCategory = "Indicator"
		' Default 14. It lives at index 0 of mafParamValue and every method reads it back as
		' CInt(mafParamValue(0)).
		AddParameter("Periods", enuParamType.enuParamTypeInteger, 14)
		AddLine("%R", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
	End Sub

	Public Overrides Sub Plot(
		ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase,
		ByVal oSignals As DrasaDex.CVoteLineBase)

		Const sPROCEDURE_NAME As String = "Plot"

		Dim sSTACK_TRACE As String = String.Empty
		Dim afWILLR() As Single

		Try

			Dim afLines(1) As Single
			Dim afLineNames(1) As String

			With oDP
				' Nothing is drawn when the library call returns False, so a failed calculation
				' leaves the chart without this indicator.
				If (oIndicators.indWillR(0, .NumRec, .ArrHigh, .ArrLow, .ArrClose, CInt(mafParamValue(0)), afWILLR)) Then
					oPlot.PlotFullIndicator(0, (.NumRec - 1), afWILLR, manLineColor(0), manLineStyle(0), manLineWidth(0), afWILLR, afWILLR)
					' Index 0 holds -20 and index 1 holds -80, and afLineNames keeps the same
					' order so each label pairs with its level.
					afLines(1) = -80 : afLines(0) = -20
					afLineNames(1) = "-80" : afLineNames(0) = "-20"
					oPlot.PlotFullScaleCustom(2, afLines, afLineNames, afWILLR, afWILLR, False, oPlot.Palette(enuPCDPalette.enuPalGridlines))
				End If
			End With

		Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSTACK_TRACE)

			' The filter runs before the stack unwinds, which is when Marshal.GetExceptionPointers
			' can return the native exception data. The sSTACK_TRACE handed to the filter is
			' appended after the managed trace.
			LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSTACK_TRACE, False)

		End Try

	End Sub

	Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean

		Const sPROCEDURE_NAME As String = "ValidParameters"

		Dim sSTACK_TRACE As String = String.Empty

		Try

			' Exit Function leaves the default False as the result, so a period of 1 is rejected
			' with this message while 2 passes.
			If (mafParamValue(0) < 2) Then

				sErrorDescription = "Periods cannot be less than two (2)."
				Exit Function

			End If

			Return True

		Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSTACK_TRACE)

			LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSTACK_TRACE, False)

		End Try

	End Function

	Public Overrides Function GetEntryFilterData(
		ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase,
		ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single,
		ByRef bSeperateArrays As Boolean) As Boolean

		Const sPROCEDURE_NAME As String = "GetEntryFilterData"

		Dim sSTACK_TRACE As String = String.Empty

		Try

			With oDP
				GetEntryFilterData = oIndicators.indWillR(0, .NumRec, .ArrHigh, .ArrLow, .ArrClose, CInt(mafParamValue(0)), afLongIndicator)
				' Both outputs then refer to one array, so writing to one is seen through the
				' other. bSeperateArrays is set to False to match.
				If (GetEntryFilterData) Then afShortIndicator = afLongIndicator
				bSeperateArrays = False
			End With

		Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSTACK_TRACE)

			LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSTACK_TRACE, False)

		End Try

	End Function

End Class
