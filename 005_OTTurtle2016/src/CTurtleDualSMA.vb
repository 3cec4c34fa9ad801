' Generates crossover signals from a fast and a slow simple moving average of closes. CreatePlot
' covers all records and draws both averages, while CreateSignals covers a given range without
' drawing. Each passes the two period parameters to RunSignals. RunSignals gets both averages from
' the indicator library and adds a long when the fast average moves above the slow one and a short
' when it moves below.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CTurtleDualSMA
    Inherits CSystemBase

    Public Sub New()
        Name = "Turtle Dual SMA" : ShortName = "Turtle Dual SMA"
        ' Parameter 0 is the fast period and parameter 1 the slow one. The two lines map to
        ' entries 0 and 1 of the line colour, style and width arrays in that order.
        AddParameter("Fast Periods", enuParamType.enuParamTypeInteger, 50)
        AddParameter("Slow Periods", enuParamType.enuParamTypeInteger, 200)
        AddLine("Fast SMA", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Slow SMA", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

#Region "Create Signals Method"

    Public Overrides Sub CreatePlot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase,
                                    ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
        Const sFUNC_NAME As String = "CTurtleDualSMA.CreatePlot"
        Dim sErr As String = String.Empty
        Try
            ' Covers the whole series, 0 to NumRec − 1, with bPlot True so both averages are
            ' drawn.
            RunSignals(0, oDP.NumRec - 1, oDP, oSignals, oIndicators, oPlot, True, MyBase.manLineColor,
                       MyBase.manLineStyle, MyBase.manLineWidth, CInt(MyBase.ParameterValue(0)),
                       CInt(MyBase.ParameterValue(1)))


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Sub

    Public Overrides Sub _
        CreateSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase,
                      ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase)
        Const sFUNC_NAME As String = "CTurtleDualSMA.CreateSignals"
        Dim sErr As String = String.Empty
        Try
            ' With oPlot set to Nothing and bPlot False, RunSignals only adds signals for
            ' nStartRec to nEndRec.
            RunSignals(nStartRec, nEndRec, oDP, oSignals, oIndicators, Nothing, False, MyBase.manLineColor,
                       MyBase.manLineStyle, MyBase.manLineWidth, CInt(MyBase.ParameterValue(0)),
                       CInt(MyBase.ParameterValue(1)))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Sub

    Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
        Const sFUNC_NAME As String = "CTurtleDualSMA.WarmupPeriod"
        Dim sErr As String = String.Empty
        Try
            ' The warmup is driven by the slow period (parameter 1).
            WarmupPeriod = CInt(afMaxParam(1))

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try

    End Function
#End Region

#Region "Support Functions"

    ''' <summary>
    ''' Shared and stateless. It returns without signals if the range is shorter than the warmup or
    ''' either average cannot be computed.
    ''' </summary>
    Private Shared Sub _
        RunSignals(ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByVal oDP As CNSDPBase,
                   ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase,
                   ByVal bPlot As Boolean, ByVal anColor() As Integer, ByVal anStyle() As enuLineStyle,
                   ByVal anWidth() As Short, ByVal nFPeriods As Integer, ByVal nSPeriods As Integer)
        Const sFUNC_NAME As String = "ModTurtleDualSMA.RunSignals"
        Dim lTerm As Integer = nEndRec - nStartRec + 1
        Dim lRec As Integer
        Dim lWarmupPeriod As Integer
        Dim afFastSMA() As Single
        Dim afSlowSMA() As Single
        Dim bRetVal As Boolean

        ' Warmup Period is driven by the slow SMA
        lWarmupPeriod = nSPeriods + 1
        ' Example: a slow period of 200 gives a warmup of 201, so at least 201 records are needed
        ' and the first bar tested is nStartRec + 201.
        If lTerm < lWarmupPeriod Then Exit Sub

        ' Sized by absolute record index to nEndRec + 2 elements, so afFastSMA(lRec) and
        ' afSlowSMA(lRec) can be addressed for any lRec up to nEndRec.
        ReDim afFastSMA(nEndRec + 1)
        ReDim afSlowSMA(nEndRec + 1)

        ' Both averages use the same start and length, so their entries line up bar for bar in the
        ' loop below.
        bRetVal = oIndicators.indSimpleMovAvg(nStartRec, lTerm, oDP.ArrClose(), nFPeriods, afFastSMA)
        If bRetVal = False Then
            Exit Sub
        End If
        bRetVal = oIndicators.indSimpleMovAvg(nStartRec, lTerm, oDP.ArrClose(), nSPeriods, afSlowSMA)
        If bRetVal = False Then
            Exit Sub
        End If

        ' The loop reads lRec - 1, so it must start above 0. Starting at nStartRec + lWarmupPeriod keeps both
        ' averages past their lookback.
        For lRec = nStartRec + lWarmupPeriod To nEndRec
            ' A cross is a change of sides between consecutive bars. With fast at 101 over slow at
            ' 100 today, and fast at 99 against slow at 100 yesterday, a long is added. Equality
            ' on the prior bar counts as not yet crossed, and a tie today gives no signal.
            If afFastSMA(lRec) > afSlowSMA(lRec) And afFastSMA(lRec - 1) <= afSlowSMA(lRec - 1) Then
                ' PLace the long signal
                oSignals.AddSignal(enuSignals.enuSignalsLong, lRec)
            ElseIf afFastSMA(lRec) < afSlowSMA(lRec) And afFastSMA(lRec - 1) >= afSlowSMA(lRec - 1) Then
                ' This is the mirror case: the fast average drops below the slow one after being
                ' at or above it on the prior bar.
                oSignals.AddSignal(enuSignals.enuSignalsShort, lRec)
            Else
                ' Not a signal - do nothing
            End If
        Next lRec

        ' Plot the fast and slow SMA
        If bPlot Then
            ' Plot the fast SMA
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afFastSMA, anColor(0), anStyle(0), anWidth(0))
            ' Plot the slow SMA
            oPlot.PlotPriceIndicator(lWarmupPeriod, nEndRec, afSlowSMA, anColor(1), anStyle(1), anWidth(1))
        End If
        Exit Sub

    End Sub
#End Region

End Class
