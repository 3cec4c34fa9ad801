' Slope and intercept as Singles alongside five Integer fields, carried together as one value
' type.
Imports System.Runtime.InteropServices

<Guid("3C0C58BD-FE18-4B51-BE0C-865E4130F0F6")>
Public Structure tTrendLine
    Public fSlope As Single
    Public fIntercept As Single
    Public nStart As Integer
    Public nBroken As Integer
    Public nStop As Integer
    Public nStopValid As Integer
    Public nValid As Integer
End Structure
