Imports System.Math
Imports DrasaDex
Imports OTUtility2016
''' <summary>
''' Draws both legs' closes on one shared scale. The second leg is multiplied by the pair ratio so
''' the two lines are comparable.
''' </summary>
Public Class CPairTrader
    Inherits CIndicatorBase

    Public Sub New()
        Name = "Pair Trader Indicator" : ShortName = "PairTrader"
        AddLine("Leg 1", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Leg 2", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    ''' <summary>
    ''' Leg 1 is returned as the long series and the ratio-adjusted leg 2 as the short series, in
    ''' separate arrays. Calculate reports no failure, so this returns True whenever no exception
    ''' escapes. The arrays can then still be Nothing or unadjusted.
    ''' </summary>
    Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, _
                                                 ByVal oIndicators As CIndicatorLibBase, _
                                                 ByRef afLongIndicator() As Single, _
                                                 ByRef afShortIndicator() As Single, _
                                                 ByRef bSeperateArrays As Boolean) As Boolean
        Const sPROC_NAME As String = "GetEntryFilterData"
        Dim sNativeStackTrace As String = String.Empty

        Try
            ' No plot object is passed, so Calculate stops before drawing.
            Calculate(oDP, oIndicators, Nothing, afLongIndicator, afShortIndicator)
            bSeperateArrays = True
            GetEntryFilterData = True
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Function

    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
        Const sPROC_NAME As String = "Plot"
        Dim sNativeStackTrace As String = String.Empty

        Dim afStock1() As Single, afStock2() As Single
        Try
            ' The arrays are only needed for drawing and are discarded afterwards.
            Calculate(oDP, oIndicators, oPlot, afStock1, afStock2)
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Sub

    Public Sub Calculate(ByVal oDP As CNSDPBase, _
                                   ByVal oIndicators As CIndicatorLibBase, _
                                   ByVal oPlot As CSystemPlotExBase, ByRef afStock1() As Single, ByRef afStock2() As Single)

        Const sPROC_NAME As String = "Calculate"
        Dim sNativeStackTrace As String = String.Empty
        Try

            'Don't draw in [1 Tick Quotes/Trades], [Market Depth] data ranges. Pair Trader support not needed.
            If Not oDP.IsPairTrader Then Exit Sub

            'Get the plot manager graphic object
            Dim oGraph As DrasaDex.IOTPicture = Nothing
            ' oGraph stays Nothing without a plot object. It is only used after the exit on a
            ' missing plot.
            If oPlot IsNot Nothing Then oGraph = oPlot.GraphManager

            'Verify data to calculate indicator
            If oDP.PairDP1.NumRec = 0 OrElse oDP.PairDP2.NumRec = 0 Then Exit Sub

            Dim fMaxClose As Single, fMinClose As Single
            Dim iEndBar As Integer

            'NOTE: Paint the indicator up to the end of the data range(LastRefBar--oDP.NumRec-1)
            'Do not paint the entire indicator array because it might be longer than the current range
            Dim tsDateStart As DateTime, tsDateEnd As DateTime

            'Determine the end points for the indicators
            iEndBar = oDP.NumRec
            tsDateStart = oDP.Date(0)
            tsDateEnd = oDP.Date(iEndBar - 1)

            'Adjust the time for intraday data 
            Dim bIsIntraday As Boolean = oDP.SymbolType = DrasaDex.enuSymbolType.enuSymbolTypeStock AndAlso _
                                         oDP.Periodicity <> enuPeriodicity.enuPeriodDaily AndAlso _
                                         oDP.Periodicity <> enuPeriodicity.enuPeriodDaily

            ' For intraday share data, both ends of the range take the later of the two legs'
            ' first-bar times of day. This lets both legs start at a time both have. For example,
            ' first bars at 09:30 and 09:31 give 09:31 on the start and end dates.
            If bIsIntraday Then
                'Set start/end time for the entire data range
                Dim tsRefTime As DateTime = TIIf(oDP.PairDP1.Date(0).TimeOfDay > oDP.PairDP2.Date(0).TimeOfDay, oDP.PairDP1.Date(0), oDP.PairDP2.Date(0))
                tsDateStart = New DateTime(tsDateStart.Year, tsDateStart.Month, tsDateStart.Day, tsRefTime.Hour, tsRefTime.Minute, tsRefTime.Second)
                tsDateEnd = New DateTime(tsDateEnd.Year, tsDateEnd.Month, tsDateEnd.Day, tsRefTime.Hour, tsRefTime.Minute, tsRefTime.Second)

            End If

            'Copy the source data to the calculation arrays
            CUtility.GetDataSetByDateRange(oDP.PairDP1, tsDateStart, tsDateEnd, afStock1)
            CUtility.GetDataSetByDateRange(oDP.PairDP2, tsDateStart, tsDateEnd, afStock2)

            'Set the traces name
            masLineName(0) = oDP.PairDP1.Symbol
            masLineName(1) = oDP.PairDP2.Symbol

            'Verify both arrays have the same final length
            If afStock1.Length <> afStock2.Length Then Exit Sub

            'Save the final data rage length
            iEndBar = afStock1.Length

            ' iEndBar is the smaller of the extracted length and the main range's bar count. It
            ' bounds every loop and plot below.
            If oDP.NumRec < iEndBar Then iEndBar = oDP.NumRec

            'Don't draw if there are no datapoints
            If iEndBar <= 0 Then Exit Sub

            'Get the pair ratios
            Dim arrClosing() As Single = oDP.ArrPairRatio()

            ' j indexes the ratio array and advances only for bars whose date is inside the range.
            ' It can therefore lag behind i.
            Dim j As Integer = 0
            If Not arrClosing Is Nothing Then
                If bIsIntraday Then
                    'Use time range to get the array index
                    For i As Integer = 0 To iEndBar - 1
                        ' Intraday matching compares calendar days only. A bar earlier in the day
                        ' than the adjusted start time still counts.
                        Dim tsDate As DateTime = oDP.PairDP2.Date(i)
                        If tsDate.Date >= tsDateStart.Date AndAlso tsDate.Date <= tsDateEnd.Date Then
                            'Use adjusted ratio 
                            afStock2(i) *= Abs(arrClosing(j))
                            j += 1
                        End If
                    Next
                Else
                    'Use the Index to get the array index
                    For i As Integer = 0 To iEndBar - 1
                        ' Non-intraday matching compares full timestamps against the range ends.
                        If oDP.PairDP2.Date(i) >= tsDateStart AndAlso oDP.PairDP2.Date(i) <= tsDateEnd Then
                            'Use adjusted ratio 
                            afStock2(i) *= Abs(arrClosing(j))
                            j += 1
                        End If
                    Next i
                End If
            End If
            'Create the arrays for the Min and the Max
            Dim afMin() As Single = oIndicators.indMinArray(0, iEndBar, afStock1, afStock2)
            ' Per-bar minimum and maximum across both legs. These give the shared band that both
            ' traces are drawn against.
            Dim afMax() As Single = oIndicators.indMaxArray(0, iEndBar, afStock1, afStock2)

            ' The overall minimum is the y position of the symbol labels.
            fMinClose = oIndicators.indMin(0, iEndBar, afMin)
            fMaxClose = oIndicators.indMax(0, iEndBar, afMax)


            'Plot the chart

            If oPlot Is Nothing Then Exit Sub
            With oPlot

                ' Both legs use the same afMin/afMax, so they are plotted on one scale.
                .PlotFullIndicator(0, iEndBar - 1, afStock1, manLineColor(0), manLineStyle(0), manLineWidth(0), afMin, afMax)
                .PlotFullIndicator(0, iEndBar - 1, afStock2, manLineColor(1), manLineStyle(1), manLineWidth(1), afMin, afMax)
                .PlotFullScaleAuto(afMin, afMax)


                'PlotText    1 based
                'Write name for the first stock
                .PlotFullText(1, fMinClose, "-" & oDP.PairDP1.Symbol, afMin, afMax, oGraph.TextWidth("-" & oDP.PairDP1.Symbol), oGraph.TextHeight("-" & oDP.PairDP1.Symbol), manLineColor(0), , enuTextFormat.enuTextFormatLeftBottom)

                'Write name for the second stock
                If CInt(1 + oGraph.TextWidth("-" & oDP.PairDP1.Symbol)) < iEndBar - 1 Then
                    ' The second label starts right after the first label's width, at the same y.
                    .PlotFullText(CInt(1 + oGraph.TextWidth("-" & oDP.PairDP1.Symbol)), fMinClose, "-" & oDP.PairDP2.Symbol, afMin, afMax, oGraph.TextWidth("-" & oDP.PairDP2.Symbol), oGraph.TextHeight("-" & oDP.PairDP2.Symbol), manLineColor(1), , enuTextFormat.enuTextFormatLeftBottom)

                Else
                    'Manual fix.  In case that the text is longer than the data range.
                    Dim fDeltaX As Single = oGraph.XDevToUser(oGraph.TextWidth("-" & oDP.PairDP1.Symbol), oGraph.GetScale(enuPCDChartZone.enuChartZonePricePlot)) - oGraph.XDevToUser(1, oGraph.GetScale(enuPCDChartZone.enuChartZonePricePlot)) + 1
                    ' The first label's width is converted from device to user units before being
                    ' used as the x offset. The label is drawn only if it still starts inside the
                    ' plotted bars.
                    If CInt(1 + fDeltaX) <= iEndBar - 1 Then

                        .PlotFullText(CInt(1 + fDeltaX), fMinClose, "-" & oDP.PairDP2.Symbol, afMin, afMax, oGraph.TextWidth("-" & oDP.PairDP2.Symbol), oGraph.TextHeight("-" & oDP.PairDP2.Symbol), manLineColor(1), , enuTextFormat.enuTextFormatLeftBottom)

                    End If
                End If
            End With

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try

    End Sub 'Calculate

End Class 'CPairTrader
