' Measures how an instrument performs against an index symbol: both close series are smoothed with
' a simple moving average, then passed to the library's relative strength routine over the main
' period. Plot and GetEntryFilterData both go through the private PlotIndicator. PlotIndicator
' fetches the index data at the chart's periodicity and compression, builds the series and pads it
' to the full record count. ValidParameters checks the period, smoothing and unit values that
' PlotIndicator later reads by index.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTIndi2016

Public NotInheritable Class CRS1SmoothStrength
    Inherits CIndicatorBase

    Public Sub New()
        Name = "RS1 Smooth Strength" : ShortName = "RSS"
        AddParameter("Periods", enuParamType.enuParamTypeInteger, 20)
        AddParameter("Smoothing Periods", enuParamType.enuParamTypeInteger, 5)
        AddParameter("Unit", enuParamType.enuParamTypeEnum, enuUnitType.enuUnitPrice)
        AddParameter("Index Symbol", enuParamType.enuParamTypeString, 0, "$SPX")
        AddLine("Strength", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

#Region "Local Constants"
    ''' <summary>
    ''' These indices follow the order of the AddParameter calls in the constructor; reordering
    ''' either one breaks every ParameterValue lookup.
    ''' </summary>
    Private Const mnPARAM_PERIOD As Integer = 0
    Private Const mnPARAM_SMOOTH As Integer = 1
    Private Const mnPARAM_UNIT As Integer = 2
    Private Const mnPARAM_SYMBOL As Integer = 3
#End Region

    ''' <summary>
    ''' Lowest finite Single value, written into bars past the computed range so they sit below any
    ''' real reading.
    ''' </summary>
    Private Const FLT_FLOOR As Single = -3.40282346638529E+38

#Region "Indicator-spectific Logic"

    Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        Const FUNCTION_NAME As String = "ValidParameters"

        Dim sNativeStackInfo As String = String.Empty

        Try
            ' Set first so that every early Exit Function, and any exception caught below, leaves
            ' the parameters reported as invalid.
            ValidParameters = False

            ' With the check further down, this accepts periods from 2 through 100; a smoothing
            ' period of 0 also passes.
            If ParameterValue(mnPARAM_PERIOD) < 2 Then
                sErrorDescription = "Period must be greater than two (2)."
                Exit Function
            ElseIf (ParameterValue(mnPARAM_SMOOTH) < 0) Then
                sErrorDescription = "Smoothing Period must be positive."
                Exit Function
            ElseIf (ParameterValue(mnPARAM_PERIOD) > 100) Then
                sErrorDescription = "Period must be less than one hundred (100)."
                Exit Function
            End If

            ' The unit must lie between enuUnitPrice and enuUnitReturn inclusive, so this check
            ' depends on the order of the enum.
            If (ParameterValue(mnPARAM_UNIT) < CInt(enuUnitType.enuUnitPrice)) Or (ParameterValue(mnPARAM_UNIT) > CInt(enuUnitType.enuUnitReturn)) Then
                sErrorDescription = "Invalid Unit value!"
                Exit Function
            End If

            ValidParameters = True

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            ' The When filter decides which exceptions are caught and fills sNativeStackInfo with
            ' the native details logged here; exceptions it rejects propagate to the caller.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)

        End Try

        Exit Function


    End Function

    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
        Const FUNCTION_NAME As String = "Plot"

        Dim sNativeStackInfo As String = String.Empty

        Try
            Dim afIndicator() As Single = Nothing

            ' The boolean result is ignored; PlotIndicator draws only when it succeeds and a plot
            ' object is present.
            PlotIndicator(oDP, afIndicator, oIndicators, oPlot, True)

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)
        End Try

    End Sub

    Public Overrides Function GetEntryFilterData(ByVal oDP As DrasaDex.CNSDPBase, ByVal oIndicators As DrasaDex.CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Const FUNCTION_NAME As String = "GetEntryFilterData"

        Dim sNativeStackInfo As String = String.Empty

        Try
            bSeperateArrays = False

            If PlotIndicator(oDP, afLongIndicator, oIndicators, Nothing, False) = False Then
                Return (False)
            End If

            ' Long and short filters share one array reference, which matches bSeperateArrays =
            ' False.
            afShortIndicator = afLongIndicator

            Return (True)

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            ' After logging, the function falls through and returns the default False.
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)
        End Try


    End Function

    Private Function PlotIndicator(ByVal oDP As DrasaDex.CNSDPBase, ByRef afIndicator() As Single, ByVal oIndicators As DrasaDex.CIndicatorLibBase, ByVal oPlot As DrasaDex.CSystemPlotBase, ByVal bShouldPlot As Boolean) As Boolean

        Dim afCloseArray() As Single = Nothing
        Dim nStart As Integer
        Dim nRecCount As Integer
        Dim nCount As Integer

        Dim enuUnits As enuUnitType = CType(ParameterValue(mnPARAM_UNIT), enuUnitType)

        If (oDP.NumRec <= 0) Then
            Return (False)
        End If

        Dim nPeriod As Integer = CInt(ParameterValue(mnPARAM_PERIOD))
        Dim nSmoothPeriod As Integer = CInt(ParameterValue(mnPARAM_SMOOTH))

        ' The instrument needs more records than the period; a period equal to NumRec gives no
        ' result.
        If (nPeriod >= oDP.NumRec) Then
            Return (False)
        End If

        ' The index series is requested with the instrument's periodicity and compression so both
        ' close arrays use the same bar spacing.
        Dim oDP2 As CNSDPBase = oDP.GetDPEx(ParameterValueString(mnPARAM_SYMBOL), "US", "", enuSymbolType.enuSymbolTypeIndex, oDP.Periodicity, oDP.Compression)

        If (IsNothing(oDP2) = True) Then
            Return (False)
        End If

        If (oDP2.NumRec <= 0) Then
            Return (False)
        End If

        nRecCount = oDP.NumRec

        ' nRecCount starts as the instrument's record count, and nStart and nRecCount after this
        ' call mark the range every later calculation uses. If the call returns False, no result
        ' is assigned and the function returns False.
        If (CIndicatorLib.GetCloseArrays(CType(oDP, COTDPBase), CType(oDP2, COTDPBase), afCloseArray, nStart, nRecCount)) Then

            Dim afSMA1() As Single = Nothing
            Dim afSMA2() As Single = Nothing

            ' afSMA1 smooths the instrument's own closes and afSMA2 smooths the index closes, both
            ' over the same range and smoothing period.
            If Not oIndicators.indSimpleMovAvg(nStart, nRecCount, oDP.ArrClose(), nSmoothPeriod, afSMA1) Then
                Return (False)
            End If

            If Not oIndicators.indSimpleMovAvg(nStart, nRecCount, afCloseArray, nSmoothPeriod, afSMA2) Then
                Return (False)
            End If

            ' The relative strength result becomes the return value.
            PlotIndicator = oIndicators.indRelativeStrength(nStart, nRecCount, nPeriod, enuUnits, afSMA1, afSMA2, afIndicator)

            ' Pads to NumRec: bars from nStart + nRecCount onward get FLT_FLOOR, except the final
            ' bar, which copies its neighbour. Example: NumRec 100 with 99 computed values leaves
            ' only index 99 to fill, and it takes the value at index 98.
            If (afIndicator.Length < oDP.NumRec) Then
                ReDim Preserve afIndicator(oDP.NumRec - 1)

                For nCount = (nStart + nRecCount) To oDP.NumRec - 1
                    afIndicator(nCount) = FLT_FLOOR

                    If (nCount > 0) AndAlso ((nCount + 1) = oDP.NumRec) Then
                        afIndicator(nCount) = afIndicator(nCount - 1)
                    End If
                Next
            End If

            ' Drawing starts at nStart + nPeriod so the warm-up bars of the relative strength
            ' window are not shown. The same array is passed as both scale bounds.
            If ((PlotIndicator = True) And (bShouldPlot = True) And (IsNothing(oPlot) = False)) Then
                oPlot.PlotFullIndicator(nStart + nPeriod, nRecCount + nStart - 1, afIndicator, manLineColor(0), manLineStyle(0), manLineWidth(0), afIndicator, afIndicator)
                oPlot.PlotFullScaleAuto(afIndicator, afIndicator)
            End If

        End If

    End Function

#End Region

End Class
