' Trades breakouts from bands set at a simple moving average of closes plus and minus a multiple
' of their standard deviation. CreatePlot covers every record and draws the average and both
' bands, while CreateSignals covers a caller-given range without drawing. Both go through
' RunSignals, which gets the deviation and the average from the indicator library, builds the
' bands, and adds a long or short signal when the close crosses out of them.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CTurtleBollingerBreak
    Inherits CSystemBase

    ''' <summary>
    ''' Parameter 0 is the period, shared by the average and the deviation, and parameter 1 is the
    ''' band multiple. The three lines use entries 0 to 2 of the line colour, style and width
    ''' arrays.
    ''' </summary>
    Public Sub New()
        Name = "Turtle Bollinger Breakout" : ShortName = "Turtle Bollinger Breakout"
        AddParameter("Periods", enuParamType.enuParamTypeInteger, 20)
        ' Example: with a 20-bar average of 50 and a deviation of 1.5, a width of 2 places the
        ' bands at 53 and 47.
        AddParameter("Band Width", enuParamType.enuParamTypeFloat, 2)
        AddLine("SMA", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Upper Band", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Lower Band", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

#Region "Create Signals Method"

    Public Overrides Sub CreatePlot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase,
                                    ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
        Const sFUNC_NAME As String = "CTurtleBollingerBreak.CreatePlot"
        Dim sErr As String = String.Empty
        Try

            ' Runs over records 0 to NumRec − 1 with bPlot True. Band Width is passed as a Single
            ' and the period through CInt.
            RunSignals(0, oDP.NumRec - 1, oDP, oSignals, oIndicators, oPlot, True, MyBase.manLineColor,
                       MyBase.manLineStyle, MyBase.manLineWidth, CInt(MyBase.ParameterValue(0)),
                       MyBase.ParameterValue(1))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Sub

    Public Overrides Sub CreateSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase,
                                       ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase)
        Const sFUNC_NAME As String = "CTurtleBollingerBreak.CreateSignals"
        Dim sErr As String = String.Empty
        Try
            ' oPlot is Nothing and bPlot is False here, so RunSignals stops after adding signals.
            RunSignals(nStartRec, nEndRec, oDP, oSignals, oIndicators, Nothing, False, MyBase.manLineColor,
                       MyBase.manLineStyle, MyBase.manLineWidth, CInt(MyBase.ParameterValue(0)), MyBase.ParameterValue(1))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Sub
    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
        Const sFUNC_NAME As String = "CTurtleBollingerBreak.WarmupPeriod"
        Dim sErr As String = String.Empty
        Try
            ' Only the period parameter sets the warmup, because both indicators use the same
            ' length.
            WarmupPeriod = CInt(afMaxParam(0))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Function
#End Region

#Region "Support Functions"
    ''' <summary>
    ''' Shared, with no state kept between calls. It leaves oSignals untouched when the range is
    ''' shorter than the warmup or an indicator call returns False.
    ''' </summary>
    Private Shared Sub _
        RunSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase,
                   ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase,
                   ByVal bPlot As Boolean, ByVal anColor() As Integer, ByVal anStyle() As enuLineStyle,
                   ByVal anWidth() As Short, ByVal nPeriods As Integer, ByVal fBandWidth As Single)
        Const sFUNC_NAME As String = "CTurtleBollingerBreak.RunSignals"
        Dim lTerm As Integer
        Dim lRec As Integer
        Dim afSMA() As Single
        Dim afSTDV() As Single
        Dim afUBand() As Single
        Dim afLBand() As Single
        Dim lWarmupPeriod As Integer

        lTerm = nEndRec - nStartRec + 1
        'Standard Deviation needs period+1 values
        lWarmupPeriod = nPeriods + 1
        If (lTerm) < lWarmupPeriod Then
            Exit Sub
        End If

        ' at least 1 element in each array
        ReDim afSMA(nEndRec + 1)
        ' Indexed by absolute record number, so each array is sized to nEndRec + 2 elements
        ' regardless of nStartRec.
        ReDim afSTDV(nEndRec + 1)
        ReDim afUBand(nEndRec + 1)
        ReDim afLBand(nEndRec + 1)


        ' Get the Standard Deviation
        If oIndicators.indStdDev(nStartRec, lTerm, oDP.ArrClose(), nPeriods, afSTDV) = False Then
            Exit Sub
        End If
        ' Get the SMA
        If oIndicators.indSimpleMovAvg(nStartRec, lTerm, oDP.ArrClose(), nPeriods, afSMA) = False Then
            Exit Sub
        End If

        ' For each volatility, get upper and lower channel
        For lRec = nStartRec + lWarmupPeriod To nEndRec
            ' The same multiple widens both sides, so the bands sit symmetrically about the
            ' average.
            afUBand(lRec) = afSMA(lRec) + (fBandWidth * afSTDV(lRec))
            afLBand(lRec) = afSMA(lRec) - (fBandWidth * afSTDV(lRec))

            ' A long needs the close above the upper band now and at or below it on the prior bar;
            ' a short mirrors this on the lower band. The ElseIf allows at most one signal per
            ' bar, and the long takes precedence.
            If (oDP.ArrClose()(lRec) > afUBand(lRec)) And
               (oDP.ArrClose()(lRec - 1) <= afUBand(lRec - 1)) Then
                ' A new long entry
                oSignals.AddSignal(enuSignals.enuSignalsLong, lRec)

            ElseIf (oDP.ArrClose()(lRec) < afLBand(lRec)) _
                        And (oDP.ArrClose()(lRec - 1) >= afLBand(lRec - 1)) Then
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
            ' Plot the upper Band
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afUBand, anColor(1), anStyle(1), anWidth(1))
            ' Plot the lower Band
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afLBand, anColor(2), anStyle(2), anWidth(2))
        End If

        Exit Sub
    End Sub

#End Region
End Class
