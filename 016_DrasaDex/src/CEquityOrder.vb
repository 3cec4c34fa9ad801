Option Explicit On

' One order of an equity (portfolio) simulation.
<System.Runtime.InteropServices.Guid(CEquityOrder_GUID)>
Public Class CEquityOrder
    Public dDate As Date
End Class
