Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' Helpers of the strategy blocks and the DSS run (015 CDSSManager): a series in another of the profile's
' periods, and the records of the optimization (backtest) window.
Public Class CStrategyBlockUtils

    ' oDPOut: oDP's symbol in the period nTimeframe steps from oPeriod among the sorted periods (Current+1 the next
    ' longer one); False when there is no such period or series.
    Public Shared Function AdjustTimeFrame(ByVal oDP As CNSDPBase, ByVal colPeriods As SortedList, ByVal nTimeframe As Integer, ByVal oPeriod As CPeriod, ByRef oDPOut As CNSDPBase) As Boolean
        Dim nIndex As Integer = colPeriods.IndexOfKey(oPeriod)
        If nIndex < 0 OrElse nIndex + nTimeframe < 0 OrElse nIndex + nTimeframe >= colPeriods.Count Then Return False
        Dim oTarget As CPeriod = CType(colPeriods.GetByIndex(nIndex + nTimeframe), CPeriod)
        Dim oNew As CNSDPBase = oDP.GetDPEx(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oTarget.Periodicity, oTarget.Compression)
        If oNew Is Nothing Then Return False
        oDPOut = oNew
        Return True
    End Function

    ' The optimization window: the backtest's records (the last nLenBT bars up to dBTEndDate when floating, else from
    ' dBTFixedStartDate); the key records are the forward test after it, to the last bar.
    Public Shared Sub GetOptimizationIntervals(ByVal oDP As CNSDPBase, ByVal tSettings As TypeAnalyzeSettings, ByRef nStartRecKey As Integer, ByRef nEndRecKey As Integer, ByRef nStartRecOpt As Integer, ByRef nEndRecOpt As Integer)
        nEndRecKey = oDP.NumRec - 1
        nEndRecOpt = nEndRecKey
        If tSettings.dBTEndDate <> Date.MinValue Then
            While nEndRecOpt >= 0 AndAlso oDP.Date(nEndRecOpt) > tSettings.dBTEndDate
                nEndRecOpt -= 1
            End While
        End If
        If tSettings.bFloatingBacktest Then
            nStartRecOpt = Math.Max(0, nEndRecOpt - (tSettings.nLenBT - 1))
        Else
            nStartRecOpt = 0
            While nStartRecOpt < nEndRecOpt AndAlso oDP.Date(nStartRecOpt) < tSettings.dBTFixedStartDate
                nStartRecOpt += 1
            End While
        End If
        nStartRecKey = nEndRecOpt + 1
    End Sub

End Class
