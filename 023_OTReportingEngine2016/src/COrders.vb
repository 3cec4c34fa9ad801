Option Strict Off
Option Explicit On

' The orders of a test run, read from the results database's table Orders_<strategy> (one row a
' closed or open trade: Symbol, Periodicity, Compression, TradeType (enuTradeTypes: 1 short,
' 2 long), EntryDate, EntryPrice, ExitDate, ExitPrice, Quantity, Commission), and the performance
' statistics the strategy wizard and the hot strategy finder read from them. A trade counts in the
' back test when it enters on or before the analysis' back-test end, else in the forward test.
' Percent figures are returned as percents (12.5 = 12.5%).

Public Class COrderData
    Public sSymbol As String
    ''' <summary>
    ''' Only enuShorts flips the sign in NetProfit, so every other value is priced as a long. The
    ''' filters below test this value bitwise against the requested type.
    ''' </summary>
    Public nTradeType As enuTradeTypes
    Public dEntryDate As Date
    Public dblEntryPrice As Double
    Public dExitDate As Date
    Public dblExitPrice As Double
    Public dblQuantity As Double
    Public dblCommission As Double

    ''' <summary>
    ''' Direction times price move times quantity, minus commission. For a short of 10 at 100 that
    ''' exits at 95 with commission 2, this is -1 * (95 - 100) * 10 - 2 = 48.
    ''' </summary>
    Public ReadOnly Property NetProfit As Double
        Get
            Return IIf(nTradeType = enuTradeTypes.enuShorts, -1, 1) * (dblExitPrice - dblEntryPrice) * dblQuantity - dblCommission
        End Get
    End Property

    ''' <summary>
    ''' Net profit relative to the money put in at entry. The trade above gives 48 / (100 * 10) *
    ''' 100 = 4.8.
    ''' </summary>
    Public ReadOnly Property NetProfitPct As Double
        Get
            ' A zero price or quantity returns 0 so the division cannot yield Infinity or NaN.
            If dblEntryPrice = 0 OrElse dblQuantity = 0 Then Return 0
            Return NetProfit / (dblEntryPrice * dblQuantity) * 100
        End Get
    End Property

    ''' <summary>
    ''' Fractional calendar days. Twelve hours gives 0.5, and an exit before the entry gives a
    ''' negative value.
    ''' </summary>
    Public ReadOnly Property DaysInTrade As Double
        Get
            Return (dExitDate - dEntryDate).TotalDays
        End Get
    End Property
End Class

Public Class COrders
    Implements IDisposable

    ''' <summary>
    ''' Dispose only drops this reference; it never closes the database.
    ''' </summary>
    Private moDB As dao.Database
    Private msTable As String
    Private msSymbol As String
    Private mtSettings As TypeAnalyzeSettings
    ''' <summary>
    ''' Stays Nothing until LoadOrders finds at least one matching closed trade. LoadOrders keeps it
    ''' sorted by exit date, and WorstWDD relies on that order.
    ''' </summary>
    Private maoOrders() As COrderData

    ''' <summary>
    ''' When True, Trades keeps every trade whatever its entry date, so the back-test and
    ''' forward-test figures come out the same.
    ''' </summary>
    Public BTFilterDisabled As Boolean

    ''' <summary>
    ''' InTest reads mtSettings, and only Initialize sets it, so call Initialize before asking for
    ''' back-test or forward-test statistics.
    ''' </summary>
    Public Sub New(ByVal oDB As dao.Database)
        moDB = oDB
    End Sub

    Public Sub Initialize(ByVal sStrategy As String, ByVal tSettings As TypeAnalyzeSettings, ByVal sSymbol As String)
        mtSettings = tSettings
        InitializeDB(sStrategy, sSymbol)
    End Sub

    Public Sub InitializeDB(ByVal sStrategy As String, ByVal sSymbol As String)
        msSymbol = sSymbol
        ChangeOrdersTable(sStrategy)
    End Sub

    ''' <summary>
    ''' Changing the table discards the cached trades, so LoadOrders must run again before any
    ''' statistic sees the new strategy.
    ''' </summary>
    Public Sub ChangeOrdersTable(ByVal sStrategy As String)
        msTable = "Orders_" & sStrategy
        maoOrders = Nothing
    End Sub

    ' Reads the closed trades of the period; with no orders table OrderData stays Nothing.
    Public Sub LoadOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Dim oList As New List(Of COrderData)
        Dim rs As dao.Recordset
        maoOrders = Nothing
        ' A missing table is not an error. maoOrders stays Nothing, FilterOrderData returns
        ' Nothing and the statistics return 0.
        If Not TableExists(moDB, msTable) Then Exit Sub
        ' The whole table is read, and the period, compression, symbol and open-trade filters are
        ' applied row by row below.
        rs = moDB.OpenRecordset("SELECT * FROM [" & msTable & "]", dao.RecordsetTypeEnum.dbOpenSnapshot)
        Do While Not rs.EOF
            ' A null ExitDate marks an open trade, which is skipped. The symbol matches without
            ' regard to case, and an empty msSymbol keeps every symbol.
            If CInt(rs.Fields("Periodicity").Value) = nPeriodicity AndAlso CInt(rs.Fields("Compression").Value) = nCompression _
               AndAlso Not IsDBNull(rs.Fields("ExitDate").Value) AndAlso (String.IsNullOrEmpty(msSymbol) OrElse StrComp(rs.Fields("Symbol").Value, msSymbol, CompareMethod.Text) = 0) Then
                ' The remaining fields are assigned straight to typed members, so a null price,
                ' quantity, commission or date in a closed trade makes the conversion throw.
                oList.Add(New COrderData With {.sSymbol = rs.Fields("Symbol").Value, .nTradeType = CInt(rs.Fields("TradeType").Value),
                    .dEntryDate = rs.Fields("EntryDate").Value, .dblEntryPrice = rs.Fields("EntryPrice").Value, .dExitDate = rs.Fields("ExitDate").Value,
                    .dblExitPrice = rs.Fields("ExitPrice").Value, .dblQuantity = rs.Fields("Quantity").Value, .dblCommission = rs.Fields("Commission").Value})
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        ' Sorting by exit date gives the trades the order in which their profits were realised,
        ' and the cumulative drawdown depends on that order.
        oList.Sort(Function(a, b) a.dExitDate.CompareTo(b.dExitDate))
        ' An empty result leaves maoOrders as Nothing rather than an empty array.
        If oList.Count > 0 Then maoOrders = oList.ToArray
    End Sub

    ''' <summary>
    ''' The TableDefs collection is refreshed first so that tables created after the database was
    ''' opened are found. Names match without regard to case.
    ''' </summary>
    Friend Shared Function TableExists(ByVal oDB As dao.Database, ByVal sTable As String) As Boolean
        oDB.TableDefs.Refresh()
        For Each td As dao.TableDef In oDB.TableDefs
            If StrComp(td.Name, sTable, CompareMethod.Text) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The setter stores the array as given and does not sort it, so a caller that sets it controls
    ''' the order WorstWDD sees.
    ''' </summary>
    Public Property OrderData As COrderData()
        Get
            Return maoOrders
        End Get
        Set(value As COrderData())
            maoOrders = value
        End Set
    End Property

    ' The trades that closed within dBegin..dEnd (inclusive) and are of the given type.
    Public Function FilterOrderData(ByVal dBegin As Date, ByVal dEnd As Date, ByVal nTradeType As enuTradeTypes) As COrderData()
        If maoOrders Is Nothing Then Return Nothing
        ' The type test is bitwise. Passing 1 keeps shorts, 2 keeps longs and 3 keeps both. The
        ' date range applies to exit dates only.
        Return maoOrders.Where(Function(o) o.dExitDate >= dBegin AndAlso o.dExitDate <= dEnd AndAlso (o.nTradeType And nTradeType) <> 0).ToArray
    End Function

    Private Function Trades(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As COrderData()
        ' Unlike FilterOrderData, this returns an empty array when nothing is loaded, which every
        ' statistic below treats as "no trades".
        If maoOrders Is Nothing Then Return New COrderData() {}
        ' Where keeps the source order, so results stay in exit-date order.
        Return maoOrders.Where(Function(o) (o.nTradeType And nTradeType) <> 0 AndAlso (String.IsNullOrEmpty(sSymbol) OrElse StrComp(o.sSymbol, sSymbol, CompareMethod.Text) = 0) _
            AndAlso (BTFilterDisabled OrElse InTest(o, bBackTest))).ToArray
    End Function

    Private Function InTest(ByVal o As COrderData, ByVal bBackTest As Boolean) As Boolean
        ' A trade belongs to the back test when it enters on or before the back-test end date.
        ' With that date at the end of January, a trade entering on 31 January is a back-test
        ' trade even if it exits in February.
        If bBackTest Then Return o.dEntryDate <= mtSettings.dBTEndDate
        ' Date.MinValue as the forward-test end means the forward test has no upper bound.
        Return o.dEntryDate > mtSettings.dBTEndDate AndAlso (mtSettings.dFTEndDate = Date.MinValue OrElse o.dEntryDate <= mtSettings.dFTEndDate)
    End Function

    Private Shared Function Avg(ByVal ad As IEnumerable(Of Double)) As Double
        ' IIf evaluates both arguments, so DefaultIfEmpty is needed to keep Average from throwing
        ' on an empty sequence. The Any test then returns 0 for that case. The source is
        ' enumerated twice.
        Return IIf(ad.Any, ad.DefaultIfEmpty.Average, 0)
    End Function

    Public Function NumberofTrades(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Integer
        Return Trades(sSymbol, bBackTest, nTradeType).Length
    End Function

    Public Function ProfitableTrades(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Integer
        ' A trade with a net profit of exactly 0 does not count as profitable, which matches
        ' AverageLoss counting it with the losers.
        Return Trades(sSymbol, bBackTest, nTradeType).Count(Function(o) o.NetProfit > 0)
    End Function

    Public Function AverageHitRate(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        Dim n As Integer = NumberofTrades(sSymbol, bBackTest, nTradeType)
        ' The trades are filtered twice. With 3 winners out of 4 trades this gives 75. When n is
        ' 0, the division still runs inside IIf, but it yields NaN rather than throwing, and 0 is
        ' returned.
        Return IIf(n = 0, 0, ProfitableTrades(sSymbol, bBackTest, nTradeType) * 100.0 / n)
    End Function

    Public Function AverageNetProfit(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).Select(Function(o) o.NetProfit))
    End Function

    Public Function AverageNetProfitPct(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).Select(Function(o) o.NetProfitPct))
    End Function

    ' The percent each symbol made over all its trades, averaged over the symbols.
    Public Function AverageNetProfitPctSymbol(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        ' Symbols are grouped case-insensitively. Symbol A with +2 and +3 and symbol B with -1
        ' give (5 + -1) / 2 = 2.
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).GroupBy(Function(o) o.sSymbol.ToUpperInvariant).Select(Function(g) g.Sum(Function(o) o.NetProfitPct)))
    End Function

    ' Each trade's percent annualised over the days it was held (at least one).
    Public Function AverageAPR(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        ' A 4.8% trade held 10 days gives 4.8 * 365 / 10 = 175.2. A trade held half a day is
        ' treated as one day, so it gives 4.8 * 365.
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).Select(Function(o) o.NetProfitPct * 365 / Math.Max(1, o.DaysInTrade)))
    End Function

    ' The summed percent of the trades annualised over the span from the first entry to the last exit.
    Public Function AverageAPROffProfitPct(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        Dim ao() As COrderData = Trades(sSymbol, bBackTest, nTradeType)
        If ao.Length = 0 Then Return 0
        ' Trades of +4 and +6 spanning 73 days from the first entry to the last exit give 10 * 365
        ' / 73 = 50. The percents are added, not compounded.
        Return ao.Sum(Function(o) o.NetProfitPct) * 365 / Math.Max(1, (ao.Max(Function(o) o.dExitDate) - ao.Min(Function(o) o.dEntryDate)).TotalDays)
    End Function

    Public Function AverageProfitNotLoss(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        ' This averages the percent of the winning trades only, so it is a percent, not a currency
        ' amount.
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).Where(Function(o) o.NetProfit > 0).Select(Function(o) o.NetProfitPct))
    End Function

    Public Function AverageLoss(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        ' Break-even trades count here, so they pull the average loss toward 0.
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).Where(Function(o) o.NetProfit <= 0).Select(Function(o) o.NetProfitPct))
    End Function

    Public Function AverageTradeLength(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        Return Avg(Trades(sSymbol, bBackTest, nTradeType).Select(Function(o) o.DaysInTrade))
    End Function

    ' Standard deviation of the trades' percents (population).
    Public Function StandardDeviation(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        Dim ad() As Double = Trades(sSymbol, bBackTest, nTradeType).Select(Function(o) o.NetProfitPct).ToArray
        If ad.Length = 0 Then Return 0
        Dim dMean As Double = ad.Average
        ' Divides by n, not n - 1, so a single trade gives 0.
        Return Math.Sqrt(ad.Sum(Function(d) (d - dMean) ^ 2) / ad.Length)
    End Function

    ' Worst drop, in percent, from a peak of the trades' compounded percents taken in exit order.
    Public Function WorstWDD(ByVal sSymbol As String, ByVal bBackTest As Boolean, ByVal nTradeType As enuTradeTypes) As Double
        ' dWorst starts at 0, so a run with no losing trades returns 0.
        Dim dEquity As Double = 1, dPeak As Double = 1, dWorst As Double
        For Each o As COrderData In Trades(sSymbol, bBackTest, nTradeType)
            ' The percents compound in exit order. +10% then -20% gives 1.1 then 0.88, the peak
            ' stays 1.1, and the drop is (1.1 - 0.88) / 1.1 = 20%.
            dEquity *= 1 + o.NetProfitPct / 100
            dPeak = Math.Max(dPeak, dEquity)
            dWorst = Math.Max(dWorst, (dPeak - dEquity) / dPeak * 100)
        Next
        Return dWorst
    End Function

    ''' <summary>
    ''' Only the references are released. After Dispose, the statistics return 0 and LoadOrders
    ''' would fail on the missing database.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        maoOrders = Nothing
        moDB = Nothing
    End Sub
End Class
