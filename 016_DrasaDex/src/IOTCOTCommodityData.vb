Option Explicit On

' A commodity's commitments-of-traders data, handed to its bar series (015 CCOTData.Item, CNSDPBase.Initialize).
<System.Runtime.InteropServices.Guid(IOTCOTCommodityDataGUID)>
Public Interface IOTCOTCommodityData
    ReadOnly Property Commodity() As String
    ' The commercials' net long position at each of the first nNumRec dates, from the commodity's reports.
    Function NetLongs(ByVal adDate() As Date, ByVal nNumRec As Integer) As Single()
End Interface
