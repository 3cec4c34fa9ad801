Option Explicit On

''' <summary>
''' No members are declared; the Guid constant is its only content, which makes it a marker
''' interface.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTDataNotifyTicksGUID)>
Public Interface IOTDataNotifyTicks
End Interface
