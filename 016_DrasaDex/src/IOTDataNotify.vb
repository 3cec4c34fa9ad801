Option Explicit On

<System.Runtime.InteropServices.Guid(IOTDataNotifyGUID)>
Public Interface IOTDataNotify
    ReadOnly Property Name() As String
    ReadOnly Property IsChart() As Boolean
    ''' <summary>
    ''' NotifyTick carries two flags, bTrade and bLastTick, beside the IOTRTData it concerns.
    ''' </summary>
    Sub NotifyTick(ByVal oData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean)
    Sub NotifyBars(ByVal oData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer)
    ''' <summary>
    ''' These bracketed parameters have no ByVal keyword, but Visual Basic passes them by value
    ''' anyway, so they behave like the other members' parameters.
    ''' </summary>
    Sub NotifyChange([oData] As IOTRTData, [nMessage] As enuDataChangedType, [nPeriodicity] As enuPeriodicity, [nCompression] As Short)
End Interface
