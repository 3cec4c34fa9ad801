' Builds a volatility channel around a simple moving average of closes and emits a signal when the
' close crosses outside it. The constructor registers four parameters and three lines. CreatePlot
' runs RunSignals over every record with plotting on, and CreateSignals runs it over a
' caller-given range with plotting off. RunSignals gets Wilder's volatility and the SMA from the
' indicator library, sets each band at the SMA plus or minus a multiple of that volatility, and
' adds long or short signals at crossings.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CTurtleATRChannel
    Inherits CSystemBase

    ''' <summary>
    ''' Parameters are read by position: ParameterValue(0) to (3) are used by index in CreatePlot
    ''' and CreateSignals, so inserting or reordering parameters shifts every reader. The three
    ''' lines are drawn from entries 0, 1 and 2 of manLineColor, manLineStyle and manLineWidth.
    ''' </summary>
    Public Sub New()
        Name = "Turtle ATR Channel" : ShortName = "Turtle ATR Channel"
        AddParameter("SMA Periods", enuParamType.enuParamTypeInteger, 350)
        ' The default bands are asymmetric: with an SMA of 100 and a volatility of 2, the upper
        ' band is 100 + 7 × 2 = 114 and the lower is 100 − 3 × 2 = 94.
        AddParameter("Upper Multiple", enuParamType.enuParamTypeFloat, 7)
        AddParameter("Lower Multiple", enuParamType.enuParamTypeFloat, 3)
        AddParameter("ATR Periods", enuParamType.enuParamTypeInteger, 20)
        AddLine("SMA", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Upper Band", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Lower Band", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

#Region "Create Signals Method"

    Public Overrides Sub CreatePlot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase,
                                    ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
        Const sFUNC_NAME As String = "CTurtleATRChannel.CreatePlot"
        Dim sErr As String = String.Empty
        Try
            ' Covers the whole series, records 0 to NumRec − 1, and passes the plot object with
            ' bPlot True so RunSignals also draws the three lines. The multiples are passed as
            ' Single, and the period counts go through CInt, which rounds.
            RunSignals(0, oDP.NumRec - 1, oDP, oSignals, oIndicators, oPlot, True, MyBase.manLineColor,
                       MyBase.manLineStyle, MyBase.manLineWidth, CInt(MyBase.ParameterValue(0)), MyBase.ParameterValue(1),
                       MyBase.ParameterValue(2), CInt(MyBase.ParameterValue(3)))


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Sub
    Public Overrides Sub _
        CreateSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase,
                      ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase)
        Const sFUNC_NAME As String = "CTurtleATRChannel.CreateSignals"
        Dim sErr As String = String.Empty
        Try
            ' oPlot is Nothing and bPlot is False, so RunSignals only adds signals for nStartRec
            ' to nEndRec and never reaches its plotting calls.
            RunSignals(nStartRec, nEndRec, oDP, oSignals, oIndicators, Nothing, False, MyBase.manLineColor,
                       MyBase.manLineStyle, MyBase.manLineWidth, CInt(MyBase.ParameterValue(0)), MyBase.ParameterValue(1),
                       MyBase.ParameterValue(2), CInt(MyBase.ParameterValue(3)))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Sub

#End Region

#Region "Warmup Function"
    ''' <summary>
    ''' Reports how many bars this system needs before it is usable, read from afMaxParam by the
    ''' same indices as the parameters.
    ''' </summary>
    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
        Const sFUNC_NAME As String = "CTurtleATRChannel.WarmupPeriod"
        Dim sErr As String = String.Empty
        Try
            ' The warmup is driven by the longer of the SMA and ATR periods (parameters 0 and 3).
            WarmupPeriod = CInt(Math.Max(afMaxParam(0), afMaxParam(3)))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Function
#End Region

#Region "Support Functions"
    ''' <summary>
    ''' Shared and stateless: everything arrives as arguments, oSignals receives the results, and
    ''' the work arrays are local to each call. It returns early without adding anything when the
    ''' range is too short or either indicator call returns False.
    ''' </summary>
    Private Shared Sub _
        RunSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase,
                   ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase,
                   ByVal bPlot As Boolean, ByVal anColor() As Integer, ByVal anStyle() As enuLineStyle,
                   ByVal anWidth() As Short, ByVal nPeriods As Integer, ByVal fUpper As Single,
                   ByVal fLower As Single, ByVal nATRPeriods As Integer)
        Const sFUNC_NAME As String = "CTurtleATRChannel.RunSignals"
        Dim lTerm As Integer
        Dim lRec As Integer
        Dim afWVolatility() As Single
        Dim afSMA() As Single
        Dim afUATRC() As Single
        Dim afLATRC() As Single
        Dim lWarmupPeriod As Integer

        lTerm = nEndRec - nStartRec + 1
        ' Test: Do we have enough bars to start plotting?
        lWarmupPeriod = Math.Max(nPeriods, nATRPeriods) + 1
        If (lTerm) < lWarmupPeriod Then
            Exit Sub
        End If

        ' at least 1 element in each array
        ReDim afSMA(nEndRec + 1)
        ' The arrays are indexed by absolute record number, not by offset from nStartRec, so each
        ' holds nEndRec + 2 elements even when nStartRec is large.
        ReDim afUATRC(nEndRec + 1)
        ReDim afWVolatility(nEndRec + 1)
        ReDim afLATRC(nEndRec + 1)


        ' Get the ATR values
        If oIndicators.indWildersVolatility(nStartRec, lTerm, oDP.ArrHigh(), oDP.ArrLow(), oDP.ArrClose(),
                                            nATRPeriods, afWVolatility) = False Then
            Exit Sub
        End If
        ' Get the SMA of the closing price
        If oIndicators.indSimpleMovAvg(nStartRec, lTerm, oDP.ArrClose(), nPeriods, afSMA) = False Then
            Exit Sub
        End If

        ' For each volatility, get upper and lower channel
        For lRec = nStartRec + lWarmupPeriod To nEndRec
            ' Bands are computed only from the first fully warmed bar onward; earlier slots keep
            ' the zero that ReDim gave them.
            afUATRC(lRec) = afSMA(lRec) + (fUpper * afWVolatility(lRec))
            afLATRC(lRec) = afSMA(lRec) - (fLower * afWVolatility(lRec))

            ' A signal needs a fresh cross: the close must be beyond the band now and on or inside
            ' it one bar earlier, so a run of closes above the upper band yields only one long.
            ' Because the long test comes first, a bar cannot produce both signals.
            If (oDP.ArrClose()(lRec) > afUATRC(lRec)) And
               (oDP.ArrClose()(lRec - 1) <= afUATRC(lRec - 1)) Then
                ' A new long entry
                oSignals.AddSignal(enuSignals.enuSignalsLong, lRec)

            ElseIf (oDP.ArrClose()(lRec) < afLATRC(lRec)) _
                        And (oDP.ArrClose()(lRec - 1) >= afLATRC(lRec - 1)) Then
                ' A new short entry
                oSignals.AddSignal(enuSignals.enuSignalsShort, lRec)
            Else
                ' No signal exists
            End If
        Next lRec

        ' Plot the SMA
        If bPlot Then
            ' Plot the sma of the closing price
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afSMA, anColor(0), anStyle(0), anWidth(0))
            ' Plot the upper ATR channel line
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afUATRC, anColor(1), anStyle(1), anWidth(1))
            ' Plot the lower ATR channel line
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afLATRC, anColor(2), anStyle(2), anWidth(2))
        End If

        Exit Sub
    End Sub

#End Region

End Class
