Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' Plots the profit of the last closed short breakout trade, in price points per unit. Parameters
''' [0] to [3] pass straight through to indLastTrade.
''' </summary>
Public Class CShortTurtleInd
    Inherits CIndicatorBase

    Public Sub New()
        Name = "Turtle Trade Short Indicator" : ShortName = "TTShort"
        AddParameter("Entry Periods", enuParamType.enuParamTypeInteger, 20)
        AddParameter("Exit Periods", enuParamType.enuParamTypeInteger, 10)
        AddParameter("Risk Exit Size", enuParamType.enuParamTypeFloat, 2)
        AddParameter("ATR Periods", enuParamType.enuParamTypeInteger, 20)
        AddLine("Profit", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    '[0]    Standard Entry: Channel Breakout Periods Used to Enter Short  (2 to 360)
    '[1]    Standard Exit: Channel Breakout Periods Used to Exit Short    (2 to 360)
    '[2]    Risk Exit Size: Coefficient for ATR in the Risk Exit          (0 to 10)
    '[3]    Number of ATR Periods in Above Formula                        (2 to 60)

    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)

        Dim sExInfo As String = String.Empty

        Try
            Dim afProfit() As Single
            Dim afHighChan() As Single
            Dim afLowChan() As Single
            Dim fMaxProfit As Single
            Dim fMinProfit As Single

            ' Bars before the warmup are never written by indLastTrade, so they stay zero.
            ReDim afProfit(0 To oDP.NumRec - 1)
            ReDim afHighChan(0 To oDP.NumRec - 1)
            ReDim afLowChan(0 To oDP.NumRec - 1)

            ' Starting both bounds at zero keeps zero inside the band even when every profit has
            ' the same sign.
            fMaxProfit = 0
            fMinProfit = 0

            If CShortTurtleInd.indLastTrade(oIndicators, 0, oDP.NumRec, Me.ParameterValue(0), Me.ParameterValue(1), Me.ParameterValue(2), Me.ParameterValue(3), oDP, afProfit, False) = True Then
                Dim lRec As Integer
                For lRec = 0 To oDP.NumRec - 1
                    ' IIf returns Object and evaluates both branches; the result is converted back
                    ' to Single.
                    fMaxProfit = IIf((afProfit(lRec) > fMaxProfit), afProfit(lRec), fMaxProfit)
                    fMinProfit = IIf((afProfit(lRec) < fMinProfit), afProfit(lRec), fMinProfit)
                Next

                ' The band is flat: every bar gets the highest and lowest profit seen over the
                ' whole data.
                For lRec = 0 To oDP.NumRec - 1
                    afHighChan(lRec) = fMaxProfit
                    afLowChan(lRec) = fMinProfit
                Next

                oPlot.PlotFullIndicator(0, oDP.NumRec - 1, afProfit, Me.ArrLineColor(0), Me.ArrLineStyle(0), Me.ArrLineWidth(0), afHighChan, afLowChan)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try

    End Sub

    Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

        Dim sExInfo As String = String.Empty

        Try
            ReDim afLongIndicator(0 To oDP.NumRec - 1)

            ' Although the array is named afLongIndicator, False here fills it with short-trade
            ' profits. On failure the result stays False.
            If CShortTurtleInd.indLastTrade(oIndicators, 0, oDP.NumRec, Me.ParameterValue(0), Me.ParameterValue(1), Me.ParameterValue(2), Me.ParameterValue(3), oDP, afLongIndicator, False) = True Then

                ' bSeperateArrays False tells the caller that one array serves both sides.
                afShortIndicator = afLongIndicator 'So this indicator may be used for both long and short entries.
                bSeperateArrays = False
                GetEntryFilterData = True
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Fills afIndicator from lStartRec plus the largest lookback onward. Earlier entries are left
    ''' untouched. Each bar holds the profit of the most recently closed trade, so an open trade
    ''' shows nothing until it exits. Returns False on a bad range or when any channel or ATR call
    ''' fails.
    ''' </summary>
    Friend Shared Function indLastTrade(ByVal oIndicators As CIndicatorLibBase, ByVal lStartRec As Integer, ByVal lNumRec As Integer, ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, ByVal fExitSize As Single, ByVal nATRPeriods As Integer, ByRef oDP As CNSDPBase, ByRef afIndicator() As Single, ByVal bLong As Boolean) As Boolean

        'DESCRIPTION:
        'Calculates the profit/loss of the last completed trade of a channel breakout system with an ATR based risk exit. Trades are entered and exited at the close.

        Dim afEntryChan(0 To oDP.NumRec - 1) As Single  'Highest high channel used for long entry
        Dim afLo(0 To oDP.NumRec - 1) As Single 'Lowest low channel used for short entry
        Dim afExitChan(0 To oDP.NumRec - 1) As Single  'Highest high channel used for short exit
        Dim afLoExit(0 To oDP.NumRec - 1) As Single 'Lowest low channel used for long exit
        Dim afClose(0 To oDP.NumRec - 1) As Single 'Close prices
        Dim afATR(0 To oDP.NumRec - 1) As Single     'average true range (volatility measure)
        Dim fCurRoundTurnsProfit As Single 'profit/loss from current trade
        ' Starting after the largest lookback means every channel and ATR value read is already
        ' formed. With periods of at least 2, lRec - 1 never goes below zero.
        Dim nMaxRequiredPeriods As Integer   'maximum of the entry/exit periods. used to make sure the TRUE is not set for these first few bars
        Dim fLastTradeProfit As Single 'profit/loss of the last completed trade
        Dim fEntryPrice As Single 'entry price for current trade
        Dim fRiskExitLevel As Single 'Level at which the risk exit will get hit

        Dim bCurTradeActive As Boolean 'indicates that there is a position on for current trade

        Dim lRec As Integer    'loop variable

        'Check that there are enough open positions to make the calculations for lStartRec
        nMaxRequiredPeriods = Math.Max(Math.Max(nATRPeriods, nEntryPeriods), nExitPeriods)

        'Verify parameters

        'Check that requested range is available in the array
        If lStartRec < 0 Or lNumRec <= 0 Then
            Exit Function
        End If

        'Check that the requested range lies within the available data.
        If lStartRec + lNumRec - 1 < 0 Or lStartRec + lNumRec - 1 > oDP.NumRec Then
            Exit Function
        End If

        'get the channel breakout
        If oIndicators.indHighestHigh(lStartRec, lNumRec, oDP.ArrHigh, nEntryPeriods, afEntryChan) = False Then
            Exit Function
        End If

        'get the channel breakout
        If oIndicators.indHighestHigh(lStartRec, lNumRec, oDP.ArrHigh, nExitPeriods, afExitChan) = False Then
            Exit Function
        End If

        If oIndicators.indLowestLow(lStartRec, lNumRec, oDP.ArrLow, nEntryPeriods, afLo) = False Then
            Exit Function
        End If

        If oIndicators.indLowestLow(lStartRec, lNumRec, oDP.ArrLow, nExitPeriods, afLoExit) = False Then
            Exit Function
        End If

        ' Both the ATR and the trade loop read this same close series.
        afClose = oDP.ArrClose
        If oIndicators.indWildersVolatility(lStartRec, lNumRec, oDP.ArrHigh, oDP.ArrLow, afClose, nATRPeriods, afATR) = False Then
            Exit Function
        End If

        ' Entry compares today's close with the channel of the bar before, so today's own high or
        ' low cannot block the breakout. VB And does not short-circuit.
        If bLong = True Then
            'Main Body
            For lRec = lStartRec + nMaxRequiredPeriods To lStartRec + lNumRec - 1
                'if trade is not active
                If bCurTradeActive = False And afClose(lRec) > afEntryChan(lRec - 1) Then
                    'New trade entered
                    bCurTradeActive = True
                    'entry price is the close
                    fEntryPrice = afClose(lRec)
                    'Set risk exit-level
                    fRiskExitLevel = fEntryPrice - (fExitSize * afATR(lRec))
                ElseIf bCurTradeActive = True Then
                    ' Profit is measured close to close. Example: entry 50, fExitSize 2, ATR 1.5
                    ' set the stop at 47. A close of 47 exits with -3.
                    fCurRoundTurnsProfit = afClose(lRec) - fEntryPrice
                    ' No exit is checked on the entry bar. Either exit can fire: a close below the
                    ' prior exit-period low, or a close at or below the stop.
                    If afClose(lRec) < afLoExit(lRec - 1) Or afClose(lRec) <= fRiskExitLevel Then 'If trade is already on
                        'Exit active trade
                        bCurTradeActive = False
                        ' It stays zero until the first exit and carries forward between exits.
                        fLastTradeProfit = fCurRoundTurnsProfit
                    End If
                End If
                'Store the profit at each point
                afIndicator(lRec) = fLastTradeProfit
            Next
        Else
            'Main Body
            For lRec = lStartRec + nMaxRequiredPeriods To lStartRec + lNumRec - 1
                'if trade is not active
                If bCurTradeActive = False And afClose(lRec) < afLo(lRec - 1) Then
                    'New trade entered
                    bCurTradeActive = True
                    'entry price
                    fEntryPrice = afClose(lRec)
                    ' The stop sits above entry for a short. Example: entry 50, fExitSize 2, ATR
                    ' 1.5 give 53.
                    fRiskExitLevel = fEntryPrice + (fExitSize * afATR(lRec))
                ElseIf bCurTradeActive = True Then
                    ' A short gains as the close falls. A close of 53 against entry 50 gives -3.
                    fCurRoundTurnsProfit = fEntryPrice - afClose(lRec)
                    ' Either exit can fire: a close above the prior exit-period high, or a close
                    ' at or above the stop fixed at entry.
                    If afClose(lRec) > afExitChan(lRec - 1) Or afClose(lRec) >= fRiskExitLevel Then 'If trade is already on
                        'Exit active trade
                        bCurTradeActive = False
                        ' Carries forward until the next exit.
                        fLastTradeProfit = fCurRoundTurnsProfit
                    End If
                End If
                'Store the profit at each point
                afIndicator(lRec) = fLastTradeProfit
            Next
        End If
        ' Reached only after all five indicator calls succeed.
        Return True

    End Function

End Class
