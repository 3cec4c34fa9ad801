Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' The trading calendar of one exchange: its weekly sessions with the holidays of the exchange and of its
' whole country ("*") cut out, all in the exchange's time.
Public Class CTradePeriod

    Private moExchange As CExchange
    ''' <summary>
    ''' Each entry is {start, end} in exchange time, as converted in LoadHolidays.
    ''' </summary>
    Private ReadOnly mcolHolidays As New List(Of Date())

    Friend Sub New(ByVal oExchange As CExchange)
        moExchange = oExchange
        ' The constructor loads holidays at once, so the exchange's Country, Name and TimeZone
        ' must already be set.
        LoadHolidays()
    End Sub

    Public ReadOnly Property Exchange() As CExchange
        Get
            Return moExchange
        End Get
    End Property

    Friend Sub LoadHolidays()
        Dim rs As Common.DbDataReader = gdbExchanges.GetDataReader("SELECT * FROM [Holidays]")
        ' Clearing first makes a repeat call, for example from Reset, replace the holidays instead
        ' of adding duplicates.
        mcolHolidays.Clear()
        Do While rs.Read
            ' Keeps rows for this exchange and rows whose exchange is "*" in the same country.
            ' Both compare without case.
            If CExchange.IsExchange(rs, "Exchange", moExchange.Country, moExchange.Name) OrElse CExchange.IsExchange(rs, "Exchange", moExchange.Country, "*") Then
                ' Stored GMT bounds are converted with the exchange's current TimeZone. A null
                ' time column makes CDate throw.
                mcolHolidays.Add(New Date() {goTZManager.ConvertDate(CDate(rs("Start Time")), enuNSTimeZone.enuTZGMT, moExchange.TimeZone, False),
                                             goTZManager.ConvertDate(CDate(rs("End Time")), enuNSTimeZone.enuTZGMT, moExchange.TimeZone, False)})
            End If
        Loop
        rs.Close()
    End Sub

    ' The sessions that open on the day of dDay as {open, close}, earliest first; a holiday covering a whole
    ' session drops it, one covering its start or end shortens it.
    Public Function Sessions(ByVal dDay As Date) As List(Of Date())
        Dim colSessions As New List(Of Date())
        Dim dOpen As Date
        Dim dClose As Date
        dDay = dDay.Date
        For n As Integer = 0 To moExchange.SessionCount - 1
            ' VB's Weekday counts Sunday as 1, matching the stored weekdays. A session is listed
            ' only under the day it opens.
            If moExchange.GetSessionStartWDay(n) <> Weekday(dDay) Then Continue For
            dOpen = dDay + moExchange.GetSessionStartTime(n).TimeOfDay
            ' The mod-7 difference gives the days forward to the close. A session from Friday (6)
            ' to Monday (2) gives (2 - 6 + 7) Mod 7 = 3.
            dClose = dDay.AddDays((moExchange.GetSessionEndWDay(n) - moExchange.GetSessionStartWDay(n) + 7) Mod 7) + moExchange.GetSessionEndTime(n).TimeOfDay
            ' When the weekdays match but the close is not after the open, as in 18:00 to 3:00,
            ' the close moves to the next day. Equal times give 24 hours.
            If dClose <= dOpen Then dClose = dClose.AddDays(1)
            For Each aHoliday As Date() In mcolHolidays
                ' Holidays are applied in list order to bounds that earlier ones may have moved. A
                ' holiday covering the whole session sets close to open, so the check below drops
                ' it.
                If aHoliday(0) <= dOpen AndAlso aHoliday(1) >= dClose Then
                    dClose = dOpen
                ElseIf aHoliday(0) <= dOpen AndAlso aHoliday(1) > dOpen Then
                    dOpen = aHoliday(1)
                ElseIf aHoliday(0) < dClose AndAlso aHoliday(1) >= dClose Then
                    dClose = aHoliday(0)
                End If
            Next
            If dClose > dOpen Then colSessions.Add(New Date() {dOpen, dClose})
        Next
        ' Session list order is not time order, so the results are sorted by open time.
        colSessions.Sort(Function(a, b) a(0).CompareTo(b(0)))
        Return colSessions
    End Function

    Public Function IsTradeDay(ByVal dDay As Date) As Boolean
        Return Sessions(dDay).Count > 0
    End Function

    Public Function IsHoliday(ByVal dDate As Date) As Boolean
        For Each aHoliday As Date() In mcolHolidays
            ' Both holiday bounds count as part of the holiday.
            If dDate >= aHoliday(0) AndAlso dDate <= aHoliday(1) Then Return True
        Next
        Return False
    End Function

    Public ReadOnly Property HasOvernightSessions() As Boolean
        Get
            For n As Integer = 0 To moExchange.SessionCount - 1
                ' Only sessions whose start and end weekdays differ are counted here.
                If moExchange.GetSessionEndWDay(n) <> moExchange.GetSessionStartWDay(n) Then Return True
            Next
            Return False
        End Get
    End Property

End Class
