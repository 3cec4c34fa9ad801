Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' Channel breakout system with one parameter, the breakout period. It signals long on an upward
''' cross of the prior high channel and short on a downward cross of the prior low channel.
''' </summary>
Public Class COriginalTurtle
    Inherits CSystemBase

    Public Sub New()
        Name = "Original Turtle" : ShortName = "Turtle Original"
        AddParameter("Breakout Periods", enuParamType.enuParamTypeInteger, 20)
        AddLine("High Channel", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Low Channel", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    'PARAMETERS
    '[0] Long Period to Breakout

    Public Overrides Sub CreatePlot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)

        Dim sExInfo As String = String.Empty

        Try
            ' Plots over the whole data range.
            RunSignals(0, oDP.NumRec - 1, oDP, oSignals, oIndicators, oPlot, True, manLineColor, manLineStyle, manLineWidth, Me.ParameterValue(0))
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try

    End Sub

    'Creates a series of 1s and 2s on the ISignals object - 1 Enter Long/Cover Short, 2 for Exit Long/Enter Short.
    Public Overrides Sub CreateSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase)

        Dim sExInfo As String = String.Empty

        Try
            'Don't Plot Anything for CreateSignals
            RunSignals(nStartRec, nEndRec, oDP, oSignals, oIndicators, Nothing, False, manLineColor, manLineStyle, manLineWidth, Me.ParameterValue(0))
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Shared, so line settings come in as arguments.
    ''' </summary>
    Private Shared Sub RunSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase, ByVal bPlot As Boolean, ByVal anColor() As Integer, ByVal anStyle() As enuLineStyle, ByVal anWidth() As Short, ByVal nPeriods As Integer)

        Dim afHigh() As Single
        Dim afLow() As Single
        Dim lRec As Integer

        ' At least nPeriods + 1 bars are needed. For example, a period of 20 needs 21 bars, or
        ' nothing is signalled.
        If (nEndRec - nStartRec + 1) < nPeriods + 1 Then
            Exit Sub
        End If

        ReDim afHigh(0 To nEndRec + 1)
        ReDim afLow(0 To nEndRec + 1)

        If oIndicators.indDonchianChannels(nStartRec, nEndRec - nStartRec + 1, oDP.ArrHigh, oDP.ArrLow, nPeriods, 0, afHigh, afLow) = False Then
            Exit Sub
        End If

        ' Starting at nStartRec + nPeriods + 1 keeps lRec - 2 at nStartRec + nPeriods - 1 or above. A signal fires only on
        ' the crossing bar: the close must beat the prior channel today but not yesterday, so a
        ' run of closes above the channel signals once.
        For lRec = nStartRec + nPeriods + 1 To nEndRec
            'Rule 1: Enter long when N1 (number of days for breakout) days high is reached. Long signal if price closes above then day before closed below.
            If oDP.ArrClose(lRec) > afHigh(lRec - 1) And oDP.ArrClose(lRec - 1) <= afHigh(lRec - 2) Then
                oSignals.AddSignal(enuSignals.enuSignalsLong, lRec)
            ElseIf oDP.ArrClose(lRec) < afLow(lRec - 1) And oDP.ArrClose(lRec - 1) >= afLow(lRec - 2) Then
                oSignals.AddSignal(enuSignals.enuSignalsShort, lRec)
            End If
        Next

        If bPlot = True Then
            ' Colour, style and width index 0 draw the upper channel, index 1 the lower.
            oPlot.PlotPriceIndicator(nPeriods + 1, nEndRec, afHigh, anColor(0), anStyle(0), anWidth(0))
            oPlot.PlotPriceIndicator(nPeriods + 1, nEndRec, afLow, anColor(1), anStyle(1), anWidth(1))
        End If

    End Sub

    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer

        Dim sExInfo As String = String.Empty

        Try
            ' The warmup equals the largest breakout period tried. The implicit Single to Integer
            ' conversion rounds to the nearest whole number.
            WarmupPeriod = afMaxParam(0)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try

    End Function

End Class
