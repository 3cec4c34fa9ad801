Option Explicit On

' A commodity's seasonality data, handed to its bar series (015 CSeasonality.Item, CNSDPBase.Initialize).
<System.Runtime.InteropServices.Guid(IOTSeasonalityDataGUID)>
Public Interface IOTSeasonalityData
    ReadOnly Property Commodity() As String
End Interface
