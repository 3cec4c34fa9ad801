Option Explicit On

' The time-zone manager (011 CTimeZonesManager): converts a date between the program's time zones.
<System.Runtime.InteropServices.Guid(INSTimeZoneMgrGUID)>
Public Interface INSTimeZoneMgr
    Function ConvertDate(ByVal dDate As Date, ByVal nFrom As enuNSTimeZone, ByVal nTo As enuNSTimeZone, ByVal bIgnoreDST As Boolean) As Date
End Interface
