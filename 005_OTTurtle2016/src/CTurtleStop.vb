Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' Trailing lookback stop. A long exits when its control price reaches the lowest low, and a short
''' exits when it reaches the highest high. Parameter 0 is the lookback length for both extremes.
''' </summary>
Public Class CTurtleStop
    Inherits CStopBase

    Public Sub New()
        Name = "Turtle Stop" : ShortName = "Turtle Stop"
        AddParameter("Lookback Periods", enuParamType.enuParamTypeInteger, 10)
        AddLine("Stop", &HFF, enuLineStyle.enuLineStyleDash, 1)
    End Sub

#Region "Calculate Exit"
    Public Overrides Sub _
        CalculateExit(ByVal bLong As Boolean, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase,
                      ByVal lEntryRec As Integer, ByVal fEntryPrice As Single, ByVal bCloseThruStop As Boolean,
                      ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short,
                      ByRef tExitInfo As INSStops.TypeExitInfo)
        Const sFUNC_NAME As String = "CTurtleStop.CalculateExit"
        Dim sErr As String = String.Empty
        Dim lRec As Integer
        Dim lTerm As Integer
        Dim afHighs() As Single
        Dim afLows() As Single
        Dim afControl() As Single
        Dim lWarmupPeriod As Integer

        Try
            'Calculate the StopLoss for the end of the look back
            ReDim afHighs(oDP.NumRec - 1)
            ReDim afLows(oDP.NumRec - 1)

            ' On entry, nExitBar holds the last bar to scan. It is overwritten only when a stop is
            ' hit on or before that bar.
            lTerm = tExitInfo.nExitBar
            ' Warmup Period is driven by the max period variable
            lWarmupPeriod = CInt(MyBase.ParameterValue(0))
            ' Test: Do we have enough bars to start plotting?
            If (oDP.NumRec) <= lWarmupPeriod Then
                Exit Sub
            End If
            'Check to see if lEntryRec is zero - if it is, there is no trade
            lRec = lTerm - lEntryRec
            ' An entry bar of 0 or less means there is no trade. The check also keeps lEntryRec -
            ' 1 a valid index below.
            If lEntryRec <= 0 Then
                Exit Sub
            End If
            'Get the HH and LL
            If oIndicators.indHighestHigh(0, oDP.NumRec, oDP.ArrHigh(), CInt(MyBase.ParameterValue(0)), afHighs) = False Then
                Exit Sub
            End If
            If oIndicators.indLowestLow(0, oDP.NumRec, oDP.ArrLow(), CInt(MyBase.ParameterValue(0)), afLows) = False Then
                Exit Sub
            End If
            If bLong Then
                ' This is a long
                If bCloseThruStop Then
                    ' With bCloseThruStop only a close through the level exits. Otherwise the
                    ' bar's low is tested, so an intrabar touch is enough.
                    afControl = oDP.ArrClose
                Else
                    afControl = oDP.ArrLow
                End If
                'Set the current and next loss level for entry bar
                tExitInfo.fCurrentLossLevel = afLows(lEntryRec - 1)
                tExitInfo.fNextLossLevel = afLows(lEntryRec - 1)
                For lRec = lEntryRec To lTerm
                    'Next loss level becomes current level. LLV at this bar becomes next loss level
                    tExitInfo.fCurrentLossLevel = RoundLevel(tExitInfo.fNextLossLevel, oDP.TickSize)
                    tExitInfo.fNextLossLevel = RoundLevel(afLows(lRec), oDP.TickSize)
                    'Check to see if there is a stoploss exit at this bar
                    If afControl(lRec) <= tExitInfo.fCurrentLossLevel Then
                        'This is an exit bar
                        tExitInfo.nExitBar = lRec
                        ' The exit reason tells the host that this stop closed the trade.
                        tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                        'Exit the Calc Function here
                        Exit Sub
                    End If
                Next lRec
            Else
                ' This is a short
                If bCloseThruStop Then
                    afControl = oDP.ArrClose
                Else
                    ' Without bCloseThruStop a short is tested against the bar's high.
                    afControl = oDP.ArrHigh
                End If
                'Set the current and next loss level for entry bar
                tExitInfo.fCurrentLossLevel = afHighs(lEntryRec - 1)
                tExitInfo.fNextLossLevel = afHighs(lEntryRec - 1)
                For lRec = lEntryRec To lTerm
                    'Next loss level becomes current level. HHV at this bar becomes next loss level
                    tExitInfo.fCurrentLossLevel = RoundLevel(tExitInfo.fNextLossLevel, oDP.TickSize)
                    tExitInfo.fNextLossLevel = RoundLevel(afHighs(lRec), oDP.TickSize)
                    'Check to see if there is a stoploss exit at this bar
                    If afControl(lRec) >= tExitInfo.fCurrentLossLevel Then
                        'This is an exit bar
                        tExitInfo.nExitBar = lRec
                        tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                        'Exit the Calc Function here
                        Exit Sub
                    End If
                Next lRec
            End If
            Exit Sub
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try
    End Sub
#End Region

#Region "Plot Function"
    ''' <summary>
    ''' Draws the stop line for each trade found by the signals object, from its entry bar to its
    ''' end bar.
    ''' </summary>
    Public Overrides Sub _
        Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase,
             ByVal oPlot As CSystemPlotBase, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short)
        Const sFUNC_NAME As String = "CTurtleStop.Plot"
        Dim sErr As String = String.Empty
        Dim afHighs() As Single
        Dim afLows() As Single
        Dim afLongStops() As Single
        Dim afShortStops() As Single
        Dim bReverse As Boolean
        Dim bGotTrade As Boolean
        Dim fEntryPrice As Single
        Dim nLastStart As Integer
        Dim nLastEnd As Integer
        Dim nEntryBar As Integer
        Dim nExitBar As Integer
        Dim lRec As Integer
        Dim lWarmupPeriod As Integer

        Try
            'Calculate the StopLoss for the end of the look back
            ReDim afHighs(oDP.NumRec - 1)
            ReDim afLows(oDP.NumRec - 1)
            ReDim afLongStops(oDP.NumRec - 1)
            ReDim afShortStops(oDP.NumRec - 1)

            ' Warmup Period is driven by the max period variable
            lWarmupPeriod = CInt(MyBase.ParameterValue(0))
            ' Test: Do we have enough bars to start plotting?
            If (oDP.NumRec) <= lWarmupPeriod Then
                Exit Sub
            End If

            'Get the first Trade before we begin
            bGotTrade = oSignals.GetNextTrade(0, nEntryBar, nLastEnd, nExitBar, nLastStart, fEntryPrice, bReverse)
            If nEntryBar <= 0 Then
                Exit Sub
            End If

            'Get the HH and LL
            If oIndicators.indHighestHigh(0, oDP.NumRec, oDP.ArrHigh(), CInt(MyBase.ParameterValue(0)), afHighs) = False Then
                Exit Sub
            End If
            If oIndicators.indLowestLow(0, oDP.NumRec, oDP.ArrLow(), CInt(MyBase.ParameterValue(0)), afLows) = False Then
                Exit Sub
            End If
            'Now Set the Stop Arrays
            For lRec = 1 To oDP.NumRec - 1
                afLongStops(lRec) = RoundLevel(afLows(lRec - 1), oDP.TickSize)
                afShortStops(lRec) = RoundLevel(afHighs(lRec - 1), oDP.TickSize)
            Next lRec

            While bGotTrade
                'Plot the trade
                If bReverse Then
                    'If the Trade was reversed, simply extend the liine out to the end of the trade
                    oPlot.PlotPriceIndicator(nEntryBar, nLastEnd, afLongStops, manLineColor(0),
                                             MyBase.LineStyle(0), MyBase.LineWidth(0))
                Else
                    oPlot.PlotPriceIndicator(nEntryBar, nLastEnd, afShortStops, manLineColor(0),
                                             manLineStyle(0), manLineWidth(0))
                End If

                'Get the next trade
                bGotTrade = oSignals.GetNextTrade(nLastEnd, nEntryBar, nLastEnd, nExitBar, nLastStart, fEntryPrice, bReverse)
            End While
            Exit Sub
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try
    End Sub
#End Region

#Region "Summary Function"
    Public Overrides ReadOnly Property Summary() As String
        Get
            Const sFUNC_NAME As String = "CTurtleStop.Summary"
            Dim fLookback As Single
            Dim sErr As String = String.Empty
            Try
                fLookback = MyBase.ParameterValue(0)
                ' Shows the lookback parameter, formatted with an empty format string.
                Summary = "Turtle stop with a Lookback of " & Format(fLookback, "") & " points."
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                    "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
            End Try
        End Get
    End Property
#End Region

End Class
