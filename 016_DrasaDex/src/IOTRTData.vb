Option Explicit On

<System.Runtime.InteropServices.Guid(IOTRTDataGUID)>
Public Interface IOTRTData
    ReadOnly Property Handle() As Integer
    ''' <summary>
    ''' DP and DPObject take the same periodicity and compression, and both return IOTDP.
    ''' </summary>
    ReadOnly Property DP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP
    ReadOnly Property DPObject(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP
    ''' <summary>
    ''' DataRequestedPC and DataLoadDonePC take the same periodicity and compression and return
    ''' Booleans.
    ''' </summary>
    Function DataRequestedPC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
    Function DataLoadDonePC(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
    Sub LoadData(ByVal sPathName As String, ByVal nPathIndex As Short)
    ''' <summary>
    ''' RequestAllMissingData takes three flags and a day count, nDays.
    ''' </summary>
    Sub RequestAllMissingData(ByVal bIntraday As Boolean, ByVal nDays As Integer, ByVal bRealTime As Boolean, ByVal bWait As Boolean)
End Interface
