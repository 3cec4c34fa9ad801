' Zero lag exponential moving average of closing prices, built on CIndicatorBase. The constructor
' registers a period parameter with a default of 20 and one line. ValidParameters accepts any
' period of at least one. Plot and GetEntryFilterData both compute the series through
' oIndicators.indZeroLagExponentialMovingAverage from oDP.ArrClose. Plot draws it with
' PlotPriceIndicator, and GetEntryFilterData returns it as a single array shared by the long and
' short outputs.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

Public NotInheritable Class CZeroLagExpMovAvg

	Inherits CIndicatorBase

	Public Sub New()
		Name = "Zero Lag Exponential Moving Average" : ShortName = "ZMA" : MenuCategory = "Indicator"
		AddParameter("Periods", enuParamType.enuParamTypeInteger, 20)
		AddLine("ZMA", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
	End Sub

	Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As DrasaDex.CVoteLineBase)

		Const sPROCEDURE_NAME As String = "Plot"

		Dim sSTACK_TRACE As String = String.Empty
		Dim afZeroLagXAverage() As Single

		Try

			With oDP
				' The period is converted by CInt, which rounds half to even, so 20 arrives as 20
				' and 20.5 also as 20. Nothing is plotted when the call returns False.
				If (oIndicators.indZeroLagExponentialMovingAverage(0, .NumRec, .ArrClose, CInt(mafParamValue(0)), afZeroLagXAverage)) Then
					oPlot.PlotPriceIndicator(0, (.NumRec - 1), afZeroLagXAverage, manLineColor(0), manLineStyle(0), manLineWidth(0))
				End If
			End With

		Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSTACK_TRACE)

			' Only exceptions for which FilterNativeException returns True are caught and logged
			' here. Any others propagate to the caller of Plot.
			LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSTACK_TRACE, False)

		End Try

	End Sub

	Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean

		Const sPROCEDURE_NAME As String = "ValidParameters"

		Dim sSTACK_TRACE As String = String.Empty

		Try

			' A period of 0 or a negative value lands here. The function then returns its default,
			' False, with sErrorDescription set.
			If (mafParamValue(0) < 1) Then

				sErrorDescription = "Periods cannot be less than one (1)."
				Exit Function

			End If

			Return True

		Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSTACK_TRACE)

			LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSTACK_TRACE, False)

		End Try

	End Function

	Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

		Const sPROCEDURE_NAME As String = "GetEntryFilterData"

		Dim sSTACK_TRACE As String = String.Empty

		Try

			With oDP
				' The library call's success flag becomes the result directly. On False,
				' afShortIndicator keeps whatever the caller passed in.
				GetEntryFilterData = oIndicators.indZeroLagExponentialMovingAverage(0, .NumRec, .ArrClose, CInt(mafParamValue(0)), afLongIndicator)
				If (GetEntryFilterData) Then afShortIndicator = afLongIndicator
				' Set whether or not the calculation succeeded, since at most one array is ever
				' produced.
				bSeperateArrays = False
			End With

		Catch e As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sSTACK_TRACE)

			LogError(e, Err.Number, Err.Description, e.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSTACK_TRACE, False)

		End Try

	End Function

End Class
