Option Explicit On
Option Strict On

Imports DrasaDex
Imports OTUtility2016

' The daily breadth of an exchange on the bars of a chart, counted over every stock of that exchange
' in the symbols database (table Stocks), from each stock's daily bars fetched through the chart's
' series; kept per exchange and chart dates, since every breadth indicator of a chart asks again.
Friend Class CMarketBreadthData

    Private Shared ReadOnly mcolCache As New Dictionary(Of String, CMarketBreadthData)
    Private Shared ReadOnly masExchanges() As String = {"NYSE", "NASDAQ", "OTC"}
    Private Shared ReadOnly manMAPeriods() As Integer = {50, 150, 200}
    Private Shared ReadOnly manNHNLPeriods() As Integer = {10, 20}

    ' Per chart bar: advancing/declining stocks and their volumes, stocks over each average and those
    ' that have the bars for it, new highs and lows over 2 and 4 weeks, stocks on a buy signal and
    ' stocks with a bar on that date.
    Private mafAdv(), mafDec(), mafAdvVol(), mafDecVol(), mafBuy(), mafStocks() As Single
    Private mafOver(2)(), mafHasMA(2)(), mafNH(1)(), mafNL(1)() As Single

    Friend Shared Function Series(nIndicator As CIndicatorLibBase.enuMarketBreadthIndicator, nExchange As CIndicatorLibBase.enuMarketBreadthExchange, oDP As CNSDPBase) As Single()
        If nExchange < 0 OrElse nExchange > CIndicatorLibBase.enuMarketBreadthExchange.enuOTC Then Return Nothing
        Dim sKey = String.Join("|", nExchange, oDP.NumRec, oDP.Date(0), oDP.Date(oDP.NumRec - 1))
        If Not mcolCache.ContainsKey(sKey) Then mcolCache(sKey) = New CMarketBreadthData(masExchanges(nExchange), oDP)
        Dim o = mcolCache(sKey)
        Select Case nIndicator
            Case CIndicatorLibBase.enuMarketBreadthIndicator.enuLineAdvDeclVol
                Return Cumulative(Diff(o.mafAdvVol, o.mafDecVol))
            Case CIndicatorLibBase.enuMarketBreadthIndicator.enuOB50 To CIndicatorLibBase.enuMarketBreadthIndicator.enuOB200
                Dim n = nIndicator - CIndicatorLibBase.enuMarketBreadthIndicator.enuOB50
                Return Ratio(o.mafOver(n), o.mafHasMA(n), 100)
            Case CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL2WKRatio, CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL4WKRatio
                Dim n = nIndicator - CIndicatorLibBase.enuMarketBreadthIndicator.enuNHNL2WKRatio
                Return Ratio(o.mafNH(n), o.mafNL(n), 1)
            Case CIndicatorLibBase.enuMarketBreadthIndicator.enuARMS
                Return Ratio(Ratio(o.mafAdv, o.mafDec, 1), Ratio(o.mafAdvVol, o.mafDecVol, 1), 1)
            Case CIndicatorLibBase.enuMarketBreadthIndicator.enuBPI
                Return Ratio(o.mafBuy, o.mafStocks, 100)
            Case CIndicatorLibBase.enuMarketBreadthIndicator.enuMCO, CIndicatorLibBase.enuMarketBreadthIndicator.enuMSI
                Dim afNet = Diff(o.mafAdv, o.mafDec), afMCO = Diff(Ema(afNet, 19, 0), Ema(afNet, 39, 0))
                Return If(nIndicator = CIndicatorLibBase.enuMarketBreadthIndicator.enuMCO, afMCO, Cumulative(afMCO))
        End Select
        Return Nothing
    End Function

    Private Shared Function Cumulative(a() As Single) As Single()
        Dim r = NewArr(a), f As Double
        For i = 0 To a.Length - 1 : f += a(i) : r(i) = CSng(f) : Next
        Return r
    End Function

    Private Sub New(sExchange As String, oDP As CNSDPBase)
        Dim n = oDP.NumRec - 1
        ReDim mafAdv(n), mafDec(n), mafAdvVol(n), mafDecVol(n), mafBuy(n), mafStocks(n)
        For k = 0 To 2 : ReDim mafOver(k)(n), mafHasMA(k)(n) : Next
        For k = 0 To 1 : ReDim mafNH(k)(n), mafNL(k)(n) : Next
        Dim rs As dao.Recordset = goGlobals.gdbSymbols.OpenRecordset("Stocks", dao.RecordsetTypeEnum.dbOpenTable)
        Do While Not rs.EOF
            If String.Equals(Convert.ToString(rs.Fields("Exchange").Value), sExchange, StringComparison.OrdinalIgnoreCase) Then
                Dim oStock = oDP.GetDPEx(Convert.ToString(rs.Fields("Symbol").Value), Convert.ToString(rs.Fields("Country").Value), sExchange, enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1)
                If oStock IsNot Nothing AndAlso oStock.NumRec > 0 Then AddStock(oStock, oDP)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ' Counts one stock on each chart bar that it has a bar of its own for.
    Private Sub AddStock(oStock As CNSDPBase, oDP As CNSDPBase)
        Dim afClose = oStock.ArrClose, afMA(2)() As Single, abBuy = PointAndFigureBuy(afClose)
        For k = 0 To 2 : afMA(k) = Sma(afClose, manMAPeriods(k), 0) : Next
        For i = 0 To oDP.NumRec - 1
            Dim r = oStock.FindRecordByDate(oDP.Date(i))
            If r < 0 OrElse oStock.Date(r).Date <> oDP.Date(i).Date Then Continue For
            mafStocks(i) += 1
            If abBuy(r) Then mafBuy(i) += 1
            If r > 0 AndAlso afClose(r) > afClose(r - 1) Then mafAdv(i) += 1 : mafAdvVol(i) += oStock.Volume(r)
            If r > 0 AndAlso afClose(r) < afClose(r - 1) Then mafDec(i) += 1 : mafDecVol(i) += oStock.Volume(r)
            For k = 0 To 2
                If r + 1 < manMAPeriods(k) Then Continue For
                mafHasMA(k)(i) += 1
                If afClose(r) > afMA(k)(r) Then mafOver(k)(i) += 1
            Next
            For k = 0 To 1
                If r < manNHNLPeriods(k) Then Continue For
                Dim fHigh = oStock.High(r - 1), fLow = oStock.Low(r - 1)
                For j = r - manNHNLPeriods(k) To r - 1 : fHigh = Math.Max(fHigh, oStock.High(j)) : fLow = Math.Min(fLow, oStock.Low(j)) : Next
                If oStock.High(r) > fHigh Then mafNH(k)(i) += 1
                If oStock.Low(r) < fLow Then mafNL(k)(i) += 1
            Next
        Next
    End Sub

    ' Point-and-figure of the closes with 2% boxes and a 3-box reversal: a stock is on a buy signal
    ' from an X column rising above the previous X column until an O column falls below the previous O.
    Private Shared Function PointAndFigureBuy(afClose() As Single) As Boolean()
        Dim ab(afClose.Length - 1) As Boolean, bBuy As Boolean
        Dim nDir, nTop, nBottom, nPrevTop, nPrevBottom As Integer, bPrevTop, bPrevBottom As Boolean
        For i = 0 To afClose.Length - 1
            If afClose(i) <= 0 Then ab(i) = bBuy : Continue For
            Dim nBox = CInt(Math.Floor(Math.Log(afClose(i)) / Math.Log(1.02)))
            If i = 0 Then
                nTop = nBox : nBottom = nBox
            ElseIf nDir >= 0 AndAlso nBox > nTop Then
                nTop = nBox : nDir = 1
            ElseIf nDir <= 0 AndAlso nBox < nBottom Then
                nBottom = nBox : nDir = -1
            ElseIf nDir = 1 AndAlso nBox <= nTop - 3 Then
                nPrevTop = nTop : bPrevTop = True : nBottom = nBox : nDir = -1
            ElseIf nDir = -1 AndAlso nBox >= nBottom + 3 Then
                nPrevBottom = nBottom : bPrevBottom = True : nTop = nBox : nDir = 1
            End If
            If nDir = 1 AndAlso bPrevTop AndAlso nTop > nPrevTop Then bBuy = True
            If nDir = -1 AndAlso bPrevBottom AndAlso nBottom < nPrevBottom Then bBuy = False
            ab(i) = bBuy
        Next
        Return ab
    End Function

End Class
