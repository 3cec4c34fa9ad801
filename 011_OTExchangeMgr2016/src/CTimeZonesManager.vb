Option Explicit On

Imports DrasaDex

' One of the program's time zones (enuNSTimeZone) and the system's zone it stands for.
Public Class CTimeZone

    Private mnID As enuNSTimeZone
    Private moZone As TimeZoneInfo

    Friend Sub New(ByVal nID As enuNSTimeZone, ByVal oZone As TimeZoneInfo)
        mnID = nID
        moZone = oZone
    End Sub

    Public ReadOnly Property ID() As enuNSTimeZone
        Get
            Return mnID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return moZone.Id
        End Get
    End Property

    ' A time of this zone in GMT; a time that a clock change skips is taken an hour later.
    Public Function ToGMT(ByVal dDate As Date, ByVal bIgnoreDST As Boolean) As Date
        dDate = Date.SpecifyKind(dDate, DateTimeKind.Unspecified)
        If bIgnoreDST Then Return dDate - moZone.BaseUtcOffset
        If moZone.IsInvalidTime(dDate) Then dDate = dDate.AddHours(1)
        Return Date.SpecifyKind(TimeZoneInfo.ConvertTimeToUtc(dDate, moZone), DateTimeKind.Unspecified)
    End Function

    Public Function FromGMT(ByVal dDate As Date, ByVal bIgnoreDST As Boolean) As Date
        dDate = Date.SpecifyKind(dDate, DateTimeKind.Utc)
        If bIgnoreDST Then Return Date.SpecifyKind(dDate + moZone.BaseUtcOffset, DateTimeKind.Unspecified)
        Return Date.SpecifyKind(TimeZoneInfo.ConvertTimeFromUtc(dDate, moZone), DateTimeKind.Unspecified)
    End Function

End Class

' The time zones by their enuNSTimeZone number (goTZManager) and conversions between them.
Public Class CTimeZonesManager

    ' The system zone of each enuNSTimeZone from enuTZDateline on, in the enum's order.
    Private Shared ReadOnly masZones() As String = {"Etc/GMT+12", "Pacific/Pago_Pago", "Pacific/Honolulu", "America/Anchorage",
        "America/Los_Angeles", "America/Denver", "America/Phoenix", "America/Regina", "America/Chicago", "America/Mexico_City",
        "America/Guatemala", "America/New_York", "America/Bogota", "America/Indiana/Indianapolis", "America/Halifax", "America/La_Paz",
        "America/Santiago", "America/St_Johns", "America/Sao_Paulo", "America/Argentina/Buenos_Aires", "America/Godthab", "Etc/GMT+2",
        "Atlantic/Azores", "Atlantic/Cape_Verde", "Etc/UTC", "Atlantic/Reykjavik", "Europe/Budapest", "Europe/Paris", "Europe/Warsaw",
        "Europe/Berlin", "Africa/Lagos", "Africa/Johannesburg", "Europe/Bucharest", "Europe/Athens", "Asia/Jerusalem", "Africa/Cairo",
        "Europe/Helsinki", "Africa/Nairobi", "Europe/Moscow", "Asia/Tehran", "Asia/Yerevan", "Asia/Riyadh", "Asia/Dubai", "Asia/Baghdad",
        "Asia/Kabul", "Asia/Tashkent", "Asia/Yekaterinburg", "Asia/Kolkata", "Asia/Kathmandu", "Asia/Colombo", "Asia/Almaty",
        "Asia/Novosibirsk", "Asia/Rangoon", "Asia/Bangkok", "Asia/Krasnoyarsk", "Asia/Irkutsk", "Asia/Taipei", "Australia/Perth",
        "Asia/Shanghai", "Asia/Singapore", "Asia/Tokyo", "Asia/Yakutsk", "Asia/Seoul", "Australia/Adelaide", "Australia/Darwin",
        "Australia/Sydney", "Pacific/Port_Moresby", "Asia/Vladivostok", "Australia/Hobart", "Australia/Brisbane", "Pacific/Guadalcanal",
        "Pacific/Fiji", "Pacific/Auckland", "Pacific/Tongatapu"}

    Private ReadOnly mcolZones As New Dictionary(Of enuNSTimeZone, CTimeZone)

    Default Public ReadOnly Property Item(ByVal nZone As enuNSTimeZone) As CTimeZone
        Get
            Dim oZone As CTimeZone = Nothing
            If nZone < enuNSTimeZone.enuTZFirst OrElse nZone > enuNSTimeZone.enuTZLast Then nZone = enuNSTimeZone.enuTZSystem
            If Not mcolZones.TryGetValue(nZone, oZone) Then
                oZone = New CTimeZone(nZone, FindZone(nZone))
                mcolZones.Add(nZone, oZone)
            End If
            Return oZone
        End Get
    End Property

    Private Shared Function FindZone(ByVal nZone As enuNSTimeZone) As TimeZoneInfo
        If nZone = enuNSTimeZone.enuTZSystem Then Return TimeZoneInfo.Local
        Try
            Return TimeZoneInfo.FindSystemTimeZoneById(masZones(nZone - 1))
        Catch ex As TimeZoneNotFoundException
            Return TimeZoneInfo.Utc
        End Try
    End Function

    Public Function ConvertDate(ByVal dDate As Date, ByVal nFrom As enuNSTimeZone, ByVal nTo As enuNSTimeZone, ByVal bIgnoreDST As Boolean) As Date
        If nFrom = nTo Then Return dDate
        Return Item(nTo).FromGMT(Item(nFrom).ToGMT(dDate, bIgnoreDST), bIgnoreDST)
    End Function

End Class
