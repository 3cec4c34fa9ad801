Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' An exchange's trade dates for one periodicity and compression. Intraday bars run from each session's open
' in steps of the compression and carry the time they end (the last one the session's close); daily and longer
' bars carry their last trade day. Dates are in the time zone asked for, or the exchange's.
Public Class CTradePeriodPC
    Inherits CTradePeriodPCBase
    Implements INSTradePeriodPC

    Private Const MAX_DAYS As Integer = 3660
    Private moTP As CTradePeriod
    Private mnTimeZone As enuNSTimeZone = enuNSTimeZone.enuTZInvalid

    Friend Sub New(ByVal nTimeZone As enuNSTimeZone)
        mnTimeZone = nTimeZone
    End Sub

    Friend Overrides Sub Initialize(ByVal oTradePeriod As CTradePeriod, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nBasePeriodicity As enuPeriodicity, ByVal nBaseCompression As Short)
        moTP = oTradePeriod
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        mnBasePeriodicity = nBasePeriodicity
        mnBaseCompression = nBaseCompression
    End Sub

    Friend Overrides Sub Terminate()
        mcolNotify.Clear()
    End Sub

    Friend Overrides Sub Destroy()
        Terminate()
        moTP = Nothing
    End Sub

    Friend Overrides Sub Reset()
        moTP.LoadHolidays()
    End Sub

    Friend Overrides Sub Refresh(ByVal oTradePeriod As CTradePeriod)
        moTP = oTradePeriod
    End Sub

    Friend Overrides ReadOnly Property Country() As String
        Get
            Return moTP.Exchange.Country
        End Get
    End Property

    Friend Overrides ReadOnly Property Exchange() As String Implements INSTradePeriodPC.Exchange
        Get
            Return moTP.Exchange.Name
        End Get
    End Property

    Friend Overrides ReadOnly Property CalculatedTimeZone() As enuNSTimeZone
        Get
            Return If(mnTimeZone = enuNSTimeZone.enuTZInvalid, moTP.Exchange.TimeZone, mnTimeZone)
        End Get
    End Property

    Public Function IsHoliday(ByVal dDate As Date) As Boolean
        Return moTP.IsHoliday(ToExchange(dDate))
    End Function

    Public ReadOnly Property HasOvernightSessions() As Boolean
        Get
            Return moTP.HasOvernightSessions
        End Get
    End Property

    Private ReadOnly Property Intraday() As Boolean
        Get
            Return CPeriod.IsIntradayPeriodicity(mnPeriodicity)
        End Get
    End Property

    Private ReadOnly Property BarMinutes() As Integer
        Get
            Return If(mnPeriodicity = enuPeriodicity.enuPeriodMinutes, Math.Max(1, CInt(mnCompression)), 1)
        End Get
    End Property

    Private Function ToExchange(ByVal dDate As Date) As Date
        If Not Intraday Then Return dDate
        Return goTZManager.ConvertDate(dDate, CalculatedTimeZone, moTP.Exchange.TimeZone, False)
    End Function

    Private Function FromExchange(ByVal dDate As Date) As Date
        If Not Intraday Then Return dDate
        Return goTZManager.ConvertDate(dDate, moTP.Exchange.TimeZone, CalculatedTimeZone, False)
    End Function

    ' ---- trade days and periods (exchange time) ----

    Private Function DayOnOrBefore(ByVal dDate As Date) As Date
        Dim dDay As Date = dDate.Date
        For i As Integer = 0 To MAX_DAYS
            If moTP.IsTradeDay(dDay) Then Return dDay
            dDay = dDay.AddDays(-1)
        Next
        Return dDate.Date
    End Function

    Private Function PeriodStart(ByVal dDate As Date) As Date
        Select Case mnPeriodicity
            Case enuPeriodicity.enuPeriodWeekly : Return dDate.Date.AddDays(1 - Weekday(dDate))
            Case enuPeriodicity.enuPeriodMonthly : Return New Date(dDate.Year, dDate.Month, 1)
            Case enuPeriodicity.enuPeriodQuarterly : Return New Date(dDate.Year, ((dDate.Month - 1) \ 3) * 3 + 1, 1)
            Case enuPeriodicity.enuPeriodYearly : Return New Date(dDate.Year, 1, 1)
            Case Else : Return dDate.Date
        End Select
    End Function

    Private Function PeriodEnd(ByVal dDate As Date) As Date
        Select Case mnPeriodicity
            Case enuPeriodicity.enuPeriodWeekly : Return PeriodStart(dDate).AddDays(6)
            Case enuPeriodicity.enuPeriodMonthly : Return PeriodStart(dDate).AddMonths(1).AddDays(-1)
            Case enuPeriodicity.enuPeriodQuarterly : Return PeriodStart(dDate).AddMonths(3).AddDays(-1)
            Case enuPeriodicity.enuPeriodYearly : Return PeriodStart(dDate).AddYears(1).AddDays(-1)
            Case Else : Return dDate.Date
        End Select
    End Function

    ' ---- intraday sessions (exchange time) ----

    ' The session holding dDate (after its open, up to its close), or Nothing.
    Private Function SessionOf(ByVal dDate As Date) As Date()
        For Each dDay As Date In New Date() {dDate.Date.AddDays(-1), dDate.Date}
            For Each aSession As Date() In moTP.Sessions(dDay)
                If dDate >= aSession(0) AndAlso dDate <= aSession(1) Then Return aSession
            Next
        Next
        Return Nothing
    End Function

    Private Function BarEnd(ByVal aSession As Date(), ByVal dDate As Date) As Date
        Dim n As Integer = Math.Max(1, CInt(Math.Ceiling((dDate - aSession(0)).TotalMinutes / BarMinutes)))
        Dim dEnd As Date = aSession(0).AddMinutes(n * BarMinutes)
        Return If(dEnd > aSession(1), aSession(1), dEnd)
    End Function

    Private Function LastCloseBefore(ByVal dDate As Date) As Date
        Dim dDay As Date = dDate.Date
        For i As Integer = 0 To MAX_DAYS
            Dim colSessions As List(Of Date()) = moTP.Sessions(dDay)
            For n As Integer = colSessions.Count - 1 To 0 Step -1
                If colSessions(n)(1) <= dDate Then Return colSessions(n)(1)
            Next
            dDay = dDay.AddDays(-1)
        Next
        Return dDate
    End Function

    Private Function FirstSessionAfter(ByVal dDate As Date) As Date()
        Dim dDay As Date = dDate.Date
        For i As Integer = 0 To MAX_DAYS
            For Each aSession As Date() In moTP.Sessions(dDay)
                If aSession(0) >= dDate Then Return aSession
            Next
            dDay = dDay.AddDays(1)
        Next
        Return New Date() {dDate, dDate.AddMinutes(BarMinutes)}
    End Function

    ' ---- bars (exchange time) ----

    Private Function TradeDate(ByVal dDate As Date) As Date
        If Not Intraday Then Return DayOnOrBefore(PeriodEnd(dDate))
        Dim aSession As Date() = SessionOf(dDate)
        If aSession Is Nothing Then Return LastCloseBefore(dDate)
        Return BarEnd(aSession, dDate)
    End Function

    Private Function NextBar(ByVal dDate As Date) As Date
        Dim dBar As Date = TradeDate(dDate)
        If Intraday Then
            Dim aSession As Date() = SessionOf(dBar)
            If Not aSession Is Nothing AndAlso dBar < aSession(1) Then Return BarEnd(aSession, dBar.AddMinutes(BarMinutes))
            aSession = FirstSessionAfter(dBar)
            Return BarEnd(aSession, aSession(0))
        End If
        Dim dNext As Date = PeriodEnd(dBar).AddDays(1)
        For i As Integer = 0 To MAX_DAYS
            If moTP.IsTradeDay(dNext) Then Return TradeDate(dNext)
            dNext = dNext.AddDays(1)
        Next
        Return dBar
    End Function

    Private Function PrevBar(ByVal dDate As Date) As Date
        Dim dBar As Date = TradeDate(dDate)
        If Not Intraday Then Return TradeDate(PeriodStart(dBar).AddDays(-1))
        Dim aSession As Date() = SessionOf(dBar)
        If aSession Is Nothing Then Return LastCloseBefore(dBar.AddTicks(-1))
        Dim n As Integer = CInt(Math.Ceiling((dBar - aSession(0)).TotalMinutes / BarMinutes))
        If n > 1 Then Return aSession(0).AddMinutes((n - 1) * BarMinutes)
        Return LastCloseBefore(aSession(0).AddTicks(-1))
    End Function

    Private Function DaySessions(ByVal dBar As Date) As List(Of Date())
        If Intraday Then
            Dim aSession As Date() = SessionOf(dBar)
            If Not aSession Is Nothing Then Return New List(Of Date()) From {aSession}
        End If
        Return moTP.Sessions(dBar)
    End Function

    ' ---- INSTradePeriodPC ----

    Public Function MakeTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeTradeDate
        Return FromExchange(TradeDate(ToExchange(dDate)))
    End Function

    Public Function NextTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.NextTradeDate
        Return FromExchange(NextBar(ToExchange(dDate)))
    End Function

    Public Function PrevTradeDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.PrevTradeDate
        Return FromExchange(PrevBar(ToExchange(dDate)))
    End Function

    Public Function MakeOpenDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeOpenDate
        Dim colSessions As List(Of Date()) = DaySessions(TradeDate(ToExchange(dDate)))
        If colSessions.Count = 0 Then Return MakeTradeDate(dDate)
        Return goTZManager.ConvertDate(colSessions(0)(0), moTP.Exchange.TimeZone, CalculatedTimeZone, False)
    End Function

    Public Function MakeCloseDate(ByVal dDate As Date) As Date Implements INSTradePeriodPC.MakeCloseDate
        Dim colSessions As List(Of Date()) = DaySessions(TradeDate(ToExchange(dDate)))
        If colSessions.Count = 0 Then Return MakeTradeDate(dDate)
        Return goTZManager.ConvertDate(colSessions(colSessions.Count - 1)(1), moTP.Exchange.TimeZone, CalculatedTimeZone, False)
    End Function

    Public Function DateBarsAfter(ByVal dDate As Date, ByVal nBars As Integer) As Date Implements INSTradePeriodPC.DateBarsAfter
        Dim dBar As Date = TradeDate(ToExchange(dDate))
        For i As Integer = 1 To Math.Abs(nBars)
            dBar = If(nBars > 0, NextBar(dBar), PrevBar(dBar))
        Next
        Return FromExchange(dBar)
    End Function

    ' Bars from the one of dStartDate to the one of dEndDate (negative when the end lies before), at most MaxTBOSize.
    Public Function NumTradeBarsBetween(ByVal dStartDate As Date, ByVal dEndDate As Date) As Integer Implements INSTradePeriodPC.NumTradeBarsBetween
        Dim dBar As Date = TradeDate(ToExchange(dStartDate))
        Dim dEnd As Date = TradeDate(ToExchange(dEndDate))
        If dEnd < dBar Then Return -NumTradeBarsBetween(dEndDate, dStartDate)
        Dim nMax As Integer = MaxTBOSize(mnPeriodicity, mnCompression)
        Dim n As Integer
        Do While dBar < dEnd AndAlso n < nMax
            dBar = NextBar(dBar)
            n += 1
        Loop
        Return n
    End Function

    Public Function IsValidDate(ByVal dDate As Date) As Boolean Implements INSTradePeriodPC.IsValidDate
        Return MakeTradeDate(dDate) = dDate
    End Function

    Public Sub GetDateBounds(ByRef dMinDate As Date, ByRef dMaxDate As Date) Implements INSTradePeriodPC.GetDateBounds
        dMinDate = DATE_EARLIEST
        dMaxDate = DATE_LATEST
    End Sub

    ' Bar offset of a date from the trade-period root date.
    Public Function ConvertDateToTBO(ByVal dDate As Date) As Single Implements INSTradePeriodPC.ConvertDateToTBO
        Return NumTradeBarsBetween(TP_RootDate, dDate)
    End Function

    Public ReadOnly Property NumBarsPerYear() As Integer Implements INSTradePeriodPC.NumBarsPerYear
        Get
            Select Case mnPeriodicity
                Case enuPeriodicity.enuPeriodWeekly : Return 52
                Case enuPeriodicity.enuPeriodMonthly : Return 12
                Case enuPeriodicity.enuPeriodQuarterly : Return 4
                Case enuPeriodicity.enuPeriodYearly : Return 1
            End Select
            Dim nBars As Integer
            Dim dDay As Date = TP_RootDate
            For i As Integer = 0 To 6
                For Each aSession As Date() In moTP.Sessions(dDay.AddDays(i))
                    nBars += If(Intraday, CInt(Math.Ceiling((aSession(1) - aSession(0)).TotalMinutes / BarMinutes)), 1)
                    If Not Intraday Then Exit For
                Next
            Next
            Return nBars * 52
        End Get
    End Property

End Class
