Option Explicit On

Imports DrasaDex

' The seasonality module's computations the seasonality plug-in (004 CDirectionalSeasonalityTwo) runs
' on a chart's bars: how often a bar's seasonal period (its month, quarter, week, day or hour) rose in
' the years before it.
Public Class CSeasonalityModule

    Public Enum enuSeasonalityStats
        enuObservations
    End Enum

    ' For each bar from dStart to dEnd, the share (0..1) of the earlier runs of its seasonal period within
    ' nLookback years that closed higher than the bar before them (than the reference symbol did, when
    ' bMarketRelative); 0 where there is none. False without bars or without the reference's data.
    Public Shared Function indMonthlySeasonality2(ByVal oDP As CNSDPBase, ByVal nStat As enuSeasonalityStats, ByVal dStart As Date, ByVal dEnd As Date, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String, ByVal nPeriodicity As enuSeasonalityPeriodicity, ByVal nLookback As Integer, ByRef afSeasonality() As Single) As Boolean
        If oDP Is Nothing OrElse oDP.NumRec = 0 Then Return False
        Dim afRef() As Single = Nothing
        If bMarketRelative Then
            afRef = New OTIndi2016.CCustomDataCache().GetData(oDP, sRefSymbol, "", "", enuSymbolType.enuSymbolTypeInvalid, OTIndi2016.CCustomDataCache.enuField.fldClose)
            If afRef Is Nothing Then Return False
        End If
        ' The runs of bars in one seasonal period: their key, last bar and whether they rose.
        Dim anKey As New List(Of Integer), anLast As New List(Of Integer), abUp As New List(Of Boolean)
        Dim anRun(oDP.NumRec - 1) As Integer
        For i As Integer = 0 To oDP.NumRec - 1
            Dim nKey As Integer = SeasonKey(oDP.Date(i), nPeriodicity)
            If i = 0 OrElse nKey <> anKey(anKey.Count - 1) Then
                anKey.Add(nKey) : anLast.Add(i) : abUp.Add(False)
            End If
            Dim k As Integer = anKey.Count - 1, nFirst As Integer = If(k = 0, 0, anLast(k - 1))
            anLast(k) = i : anRun(i) = k
            Dim fChange As Single = oDP.Close(i) - If(k = 0, oDP.Open(0), oDP.Close(nFirst))
            If bMarketRelative Then fChange = Ratio(oDP.Close(i), If(k = 0, oDP.Open(0), oDP.Close(nFirst))) - Ratio(afRef(i), afRef(nFirst))
            abUp(k) = fChange > 0
        Next
        ReDim afSeasonality(oDP.NumRec - 1)
        For i As Integer = 0 To oDP.NumRec - 1
            If oDP.Date(i) < dStart OrElse oDP.Date(i) > dEnd Then Continue For
            Dim nUp As Integer, nCount As Integer
            nUp = 0 : nCount = 0
            For k As Integer = anRun(i) - 1 To 0 Step -1
                If oDP.Date(anLast(k)) < oDP.Date(i).AddYears(-nLookback) Then Exit For
                If anKey(k) = anKey(anRun(i)) Then
                    nCount += 1
                    If abUp(k) Then nUp += 1
                End If
            Next
            If nCount > 0 Then afSeasonality(i) = CSng(nUp / nCount)
        Next
        Return True
    End Function

    Private Shared Function Ratio(ByVal fValue As Single, ByVal fBase As Single) As Single
        Return If(fBase = 0, 0, fValue / fBase - 1)
    End Function

    ' The bar's seasonal period: quarter, month, week of year or quarter, day of month or week, hour of week or day.
    Private Shared Function SeasonKey(ByVal d As Date, ByVal nPeriodicity As enuSeasonalityPeriodicity) As Integer
        Select Case nPeriodicity
            Case enuSeasonalityPeriodicity.enuSeasonalityQuarterly : Return (d.Month - 1) \ 3
            Case enuSeasonalityPeriodicity.enuSeasonalityWeekOfYear : Return (d.DayOfYear - 1) \ 7
            Case enuSeasonalityPeriodicity.enuSeasonalityWeekOfQuarter : Return (d - New Date(d.Year, ((d.Month - 1) \ 3) * 3 + 1, 1)).Days \ 7
            Case enuSeasonalityPeriodicity.enuSeasonalityDayOfMonth : Return d.Day
            Case enuSeasonalityPeriodicity.enuSeasonalityDayOfWeek : Return d.DayOfWeek
            Case enuSeasonalityPeriodicity.enuSeasonalityHourOfWeek : Return d.DayOfWeek * 24 + d.Hour
            Case enuSeasonalityPeriodicity.enuSeasonalityHourOfDay : Return d.Hour
            Case Else : Return d.Month
        End Select
    End Function

End Class
