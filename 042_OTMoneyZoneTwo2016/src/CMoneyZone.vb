Imports DrasaDex

' The money zone: the price range that held 70% of the volume (the value area of a volume-at-price
' profile) over the last lookback sessions before each bar, as a high and a low line over the prices.
' A session is a trading day for intraday bars and one bar for daily ones, or the week, month or quarter
' the boundary names. The price levels are Size ticks or points apart, or Size levels across the range.
Public Class CMoneyZone
    Inherits CIndicatorBase

    Private Const mfVALUE_AREA As Double = 0.7

    Public Sub New()
        Name = "Money Zone" : ShortName = "MZ2"
        AddParameter("Size", enuParamType.enuParamTypeFloat, 1)
        AddParameter("Unit", enuParamType.enuParamTypeEnum, enuMoneyZoneUnit.enuMoneyZoneUnitTicksPerIncrement)
        AddParameter("EOD Lookback", enuParamType.enuParamTypeInteger, 1)
        AddParameter("Live Lookback", enuParamType.enuParamTypeInteger, 1)
        AddParameter("Boundary", enuParamType.enuParamTypeEnum, enuMoneyZoneBoundaries.enuDefault)
        ' Deprecated (the wave setting); read by nothing.
        AddParameter("Wave", enuParamType.enuParamTypeInteger, 0)
        ' How many of the last sessions the chart shows; the entry filters use every bar.
        AddParameter("Sessions Shown", enuParamType.enuParamTypeInteger, 1)
        AddLine("Money Zone High", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Money Zone Low", &HFF, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        If mafParamValue(0) <= 0 Then sErrorDescription = "Size must be greater than zero (0)." : Return False
        If mafParamValue(2) < 1 OrElse mafParamValue(3) < 1 Then sErrorDescription = "Lookback cannot be less than one (1)." : Return False
        Return True
    End Function

    Public Overrides Sub Plot(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotExBase, oSignals As CVoteLineBase)
        Dim afHigh() As Single = Nothing, afLow() As Single = Nothing, bStalled As Boolean
        If Not GetEntryFilterDataWithStartRec(oDP, 0, oIndicators, afHigh, afLow, bStalled) Then Exit Sub
        Dim anSession() As Integer = Sessions(oDP)
        Dim nFirst As Integer = oDP.NumRec - 1
        While nFirst > 0 AndAlso anSession(nFirst - 1) > anSession(oDP.NumRec - 1) - Math.Max(1, CInt(mafParamValue(6)))
            nFirst -= 1
        End While
        oPlot.PlotPriceIndicator(nFirst, oDP.NumRec - 1, afHigh, manLineColor(0), manLineStyle(0), manLineWidth(0))
        oPlot.PlotPriceIndicator(nFirst, oDP.NumRec - 1, afLow, manLineColor(1), manLineStyle(1), manLineWidth(1))
    End Sub

    Public Overrides Function GetEntryFilterData(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim bStalled As Boolean
        bSeperateArrays = True
        Return GetEntryFilterDataWithStartRec(oDP, 0, oIndicators, afLongIndicator, afShortIndicator, bStalled)
    End Function

    ' The zone's high and low for the bars from nStartRec on (0 before it and where no full lookback
    ' precedes); bStalled when no bar from nStartRec on has a zone.
    Public Function GetEntryFilterDataWithStartRec(oDP As CNSDPBase, nStartRec As Integer, oIndicators As CIndicatorLibBase, ByRef afMZHigh() As Single, ByRef afMZLow() As Single, ByRef bStalled As Boolean) As Boolean
        If oDP Is Nothing OrElse oDP.NumRec = 0 OrElse mafParamValue(0) <= 0 Then Return False
        Dim bIntraday As Boolean = oDP.Periodicity < enuPeriodicity.enuPeriodDaily
        Dim nLookback As Integer = Math.Max(1, CInt(mafParamValue(If(bIntraday, 3, 2))))
        Dim anSession() As Integer = Sessions(oDP)
        ReDim afMZHigh(oDP.NumRec - 1) : ReDim afMZLow(oDP.NumRec - 1)
        bStalled = True
        Dim nFrom As Integer = 0, nSession As Integer = Integer.MinValue, fHigh As Single, fLow As Single, bZone As Boolean
        For i As Integer = Math.Max(0, nStartRec) To oDP.NumRec - 1
            If anSession(i) <> nSession Then
                nSession = anSession(i)
                ' The window: the bars of the nLookback sessions before this one.
                nFrom = i
                While nFrom > 0 AndAlso anSession(nFrom - 1) >= nSession - nLookback
                    nFrom -= 1
                End While
                bZone = nFrom < i AndAlso anSession(nFrom) = nSession - nLookback AndAlso ValueArea(oDP, nFrom, i - 1, fHigh, fLow)
            End If
            If bZone Then afMZHigh(i) = fHigh : afMZLow(i) = fLow : bStalled = False
        Next
        Return True
    End Function

    ' A number per bar that grows by one from each session to the next.
    Private Function Sessions(oDP As CNSDPBase) As Integer()
        Dim an(oDP.NumRec - 1) As Integer
        Dim bIntraday As Boolean = oDP.Periodicity < enuPeriodicity.enuPeriodDaily
        Dim nKey As Long, nPrevKey As Long = Long.MinValue, n As Integer = -1
        For i As Integer = 0 To oDP.NumRec - 1
            Dim d As Date = oDP.Date(i)
            Select Case CType(CInt(mafParamValue(4)), enuMoneyZoneBoundaries)
                Case enuMoneyZoneBoundaries.enuWeekly : nKey = d.Date.AddDays(-((d.DayOfWeek + 6) Mod 7)).Ticks
                Case enuMoneyZoneBoundaries.enuMonthly : nKey = d.Year * 12 + d.Month
                Case enuMoneyZoneBoundaries.enuQuartly : nKey = d.Year * 4 + (d.Month - 1) \ 3
                Case Else : nKey = If(bIntraday, d.Date.Ticks, i)
            End Select
            If nKey <> nPrevKey Then n += 1 : nPrevKey = nKey
            an(i) = n
        Next
        Return an
    End Function

    ' The value area of bars nFrom to nTo: each bar's volume (1 without volumes) spread evenly over the
    ' price levels its range covers; from the level of most volume, the larger neighbour joins until 70% is in.
    Private Function ValueArea(oDP As CNSDPBase, nFrom As Integer, nTo As Integer, ByRef fHigh As Single, ByRef fLow As Single) As Boolean
        Dim fMin As Single = Single.MaxValue, fMax As Single = Single.MinValue
        For i As Integer = nFrom To nTo
            fMin = Math.Min(fMin, oDP.Low(i)) : fMax = Math.Max(fMax, oDP.High(i))
        Next
        Dim fStep As Single
        Select Case CType(CInt(mafParamValue(1)), enuMoneyZoneUnit)
            Case enuMoneyZoneUnit.enuMoneyZoneUnitTicksPerIncrement : fStep = mafParamValue(0) * If(oDP.TickSize > 0, oDP.TickSize, 0.01F)
            Case enuMoneyZoneUnit.enuMoneyZoneUnitIncrements : fStep = (fMax - fMin) / mafParamValue(0)
            Case Else : fStep = mafParamValue(0)
        End Select
        If fStep <= 0 Then fHigh = fMax : fLow = fMin : Return fMax >= fMin
        Dim nLevels As Integer = CInt(Math.Floor((fMax - fMin) / fStep)) + 1
        Dim adVolume(nLevels - 1) As Double, dTotal As Double
        Dim afVolume() As Single = oDP.ArrVolume
        For i As Integer = nFrom To nTo
            Dim nLo As Integer = Math.Min(nLevels - 1, CInt(Math.Floor((oDP.Low(i) - fMin) / fStep)))
            Dim nHi As Integer = Math.Min(nLevels - 1, CInt(Math.Floor((oDP.High(i) - fMin) / fStep)))
            Dim dVolume As Double = If(afVolume IsNot Nothing AndAlso afVolume.Length > i AndAlso afVolume(i) > 0, afVolume(i), 1)
            For n As Integer = nLo To nHi
                adVolume(n) += dVolume / (nHi - nLo + 1)
            Next
            dTotal += dVolume
        Next
        Dim nTop As Integer = Array.IndexOf(adVolume, adVolume.Max()), nBottom As Integer = nTop
        Dim dIn As Double = adVolume(nTop)
        While dIn < mfVALUE_AREA * dTotal - 0.000001 AndAlso (nBottom > 0 OrElse nTop < nLevels - 1)
            Dim dUp As Double = If(nTop < nLevels - 1, adVolume(nTop + 1), -1)
            Dim dDown As Double = If(nBottom > 0, adVolume(nBottom - 1), -1)
            If dUp >= dDown Then nTop += 1 : dIn += dUp Else nBottom -= 1 : dIn += dDown
        End While
        fLow = fMin + nBottom * fStep : fHigh = fMin + (nTop + 1) * fStep
        Return True
    End Function

End Class
