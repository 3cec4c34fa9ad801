Option Explicit On

' A commodity's commitments-of-traders data, handed to its bar series (015 CCOTData.Item, CNSDPBase.Initialize).
<System.Runtime.InteropServices.Guid(IOTCOTCommodityDataGUID)>
Public Interface IOTCOTCommodityData
    ReadOnly Property Commodity() As String
End Interface
