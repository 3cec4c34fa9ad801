' Generates long and short trade signals from the Trend Intensity Index of the closing prices.
' CreatePlot runs the shared RunSignals over every record, and CreateSignals runs it over a range
' the caller gives. Both pass a fixed start offset of 30 bars. A long signal needs an index above
' 80 that has not fallen since the prior bar; a short signal needs an index below 20 that has not
' risen.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CRS1System
    Inherits CSystemBase

    Public Sub New()
        Name = "RS1 System" : ShortName = "RS1"
    End Sub

    Public Overrides Sub CreatePlot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
        Const FUNCTION_NAME As String = "CreatePlot"

        Dim sNativeStackInfo As String = String.Empty

        Try
            ' Covers records 0 through NumRec - 1.
            RunSignals(0, oDP.NumRec - 1, 30, oDP, oSignals, oIndicators, oPlot, True, manLineColor, manLineStyle, manLineWidth)

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)
        End Try
    End Sub

    Public Overrides Sub CreateSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase)
        Const FUNCTION_NAME As String = "CreateSignals"

        Dim sNativeStackInfo As String = String.Empty

        Try
            RunSignals(nStartRec, nEndRec, 30, oDP, oSignals, oIndicators, Nothing, False, manLineColor, manLineStyle, manLineWidth)

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)
        End Try
    End Sub

    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
        Const FUNCTION_NAME As String = "WarmupPeriod"

        Dim sNativeStackInfo As String = String.Empty

        Try

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)
        End Try

    End Function

    Private Shared Sub RunSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal nPeriods As Integer _
    , ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase _
    , ByVal bPlot As Boolean, ByVal anColor() As Integer, ByVal anStyle() As enuLineStyle, ByVal anWidth() As Short)

        Dim afTrendIntensity() As Single = Nothing
        Dim nCount As Integer
        Dim nRecCount As Integer = nEndRec - nStartRec + 1

        ' Computed over the requested range with fixed arguments 60 and 30; if the library call
        ' fails, no signals are added.
        If Not oIndicators.indTrendIntensityIndex(nStartRec, nRecCount, oDP.ArrClose, 60, 30, afTrendIntensity) Then
            Exit Sub
        End If

        ' Skips the first nPeriods - 1 bars of the range; with nStartRec 0 and nPeriods 30,
        ' checking starts at bar 29.
        Dim nStart As Integer = nStartRec + nPeriods - 1

        ' The lower bound of 1 keeps nCount - 1 a valid index for the comparison with the prior
        ' bar.
        For nCount = Math.Max(nStart, 1) To nEndRec
            ' An equal reading counts as not falling for longs and not rising for shorts. Values
            ' from 20 through 80 add no signal.
            If afTrendIntensity(nCount) > 80 And afTrendIntensity(nCount) >= afTrendIntensity(nCount - 1) Then
                oSignals.AddSignal(enuSignals.enuSignalsLong, nCount)
            ElseIf afTrendIntensity(nCount) < 20 And afTrendIntensity(nCount) <= afTrendIntensity(nCount - 1) Then
                oSignals.AddSignal(enuSignals.enuSignalsShort, nCount)
            End If
        Next nCount

    End Sub

End Class
