' Generates Bollinger Band reversal signals by comparing each close with upper and lower bands
' built from the length and deviation parameters set up in the constructor. CreateSignals and
' CreatePlot both hand off to RunPTBOL: the first covers a record range given by the caller and
' draws nothing, and the second covers every record and draws band lines, scaling and signal
' markers. Parameter index 0 is the length and index 1 the multiplier, and line index 0 is the
' upper band and index 1 the lower. RunPTBOL depends on that order.
Imports DrasaDex
Public Class CSystemBOLOnClose
    Inherits CSystemBase

    Public Sub New()
        Name = "Bollinger On Close" : ShortName = "Pair Bollinger On Close"
        AddParameter("Length", enuParamType.enuParamTypeInteger, 20)
        AddParameter("Deviations", enuParamType.enuParamTypeFloat, 2)
        AddLine("Upper Band", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Lower Band", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    ''' <summary>
    ''' The warmup is the rounded band length, so a Length of 20 needs 20 records before the bands
    ''' are usable. afMaxParm is not read.
    ''' </summary>
    Public Overrides Function WarmupPeriod(ByRef afMaxParm() As Single) As Integer
        Dim sErr As String = String.Empty

        Try

            Return Math.Round(ParameterValue(0))

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErr)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErr, False)
        End Try

    End Function
    Public Overrides Sub CreateSignals(lStartRec As Integer, lEndRec As Integer, oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase)
        Dim sErr As String = String.Empty

        Try
            RunPTBOL(lStartRec, lEndRec, oDP, oSignals, oIndicators, Nothing, False)
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErr)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErr, False)
        End Try

    End Sub
    Public Overrides Sub CreatePlot(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase)
        Dim sErr As String = String.Empty

        Try
            RunPTBOL(0, oDP.NumRec - 1, oDP, oSignals, oIndicators, oPlot, True)
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErr)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErr, False)
        End Try

    End Sub
    Private Sub RunPTBOL(nStartRec As Integer, nEndRec As Integer, oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase, bPlot As Boolean)

        Dim nLength As Integer = Math.Round(ParameterValue(0))
        Dim fMulti As Single = ParameterValue(1)
        Dim nNumRec As Integer = nEndRec - nStartRec + 1
        Dim arrTop As Single()
        Dim arrBot As Single()
        Dim arrClose As Single()
        Dim arrHigh As Single()
        Dim arrLow As Single()
        Dim arrMid As Single()
        Dim arrStdDev As Single()

        If nNumRec <= 0 Then
            Exit Sub
        End If

        If nEndRec < 0 Then Exit Sub
        If nStartRec < 0 Then Exit Sub
        If nStartRec > nEndRec Then Exit Sub

        arrHigh = oDP.ArrHigh
        arrLow = oDP.ArrLow
        arrClose = oDP.ArrClose

        ' Bands are computed only over the requested slice of the close array. If the indicator
        ' library reports failure, nothing is plotted and no signals are added.
        If oIndicators.indBollingerBands(nStartRec, nEndRec - nStartRec + 1, arrClose, nLength, fMulti, arrTop, arrMid, arrStdDev, arrBot) = False Then
            Exit Sub
        End If

        If bPlot = True Then
            ' Parenthesised band arguments are passed by value, so the plot calls cannot replace
            ' the local array references.
            oPlot.PlotFullIndicator(nStartRec, nEndRec, arrTop, manLineColor(0), manLineStyle(0), manLineWidth(0), (arrBot), (arrTop))
            oPlot.PlotFullIndicator(nStartRec, nEndRec, arrBot, manLineColor(1), manLineStyle(1), manLineWidth(1), (arrBot), (arrTop))
        End If

        ' The loop starts no earlier than record 1 because each test reads the previous record.
        For i As Integer = Math.Max(1, nStartRec) To nEndRec
            ' A short fires when the close falls back inside the upper band. For example, a prior
            ' close of 105 against a top of 104, then a close of 103 against 104, marks a short at
            ' the bar high on the price chart and at the band value in the indicator zone.
            If arrClose(i - 1) >= arrTop(i - 1) AndAlso arrClose(i) < arrTop(i) Then
                oSignals.AddSignalToPlot(enuSignals.enuSignalsShort, i, arrHigh(i), enuPCDChartZone.enuChartZonePricePlot)
                oSignals.AddSignalToPlot(enuSignals.enuSignalsShort, i, arrTop(i), enuPCDChartZone.enuChartZonePlot1)
            ElseIf arrClose(i - 1) <= arrBot(i - 1) AndAlso arrClose(i) > arrBot(i) Then
                oSignals.AddSignalToPlot(enuSignals.enuSignalsLong, i, arrLow(i), enuPCDChartZone.enuChartZonePricePlot)
                oSignals.AddSignalToPlot(enuSignals.enuSignalsLong, i, arrBot(i), enuPCDChartZone.enuChartZonePlot1)
            End If
        Next

        If bPlot Then
            ' The plot is scaled with the lower and upper bands as its range before the signals
            ' are drawn over it.
            oPlot.PlotFullScaleAuto((arrBot), (arrTop))
            oPlot.PlotFullSignals(oSignals, (arrBot), (arrTop))

        End If

    End Sub

End Class
