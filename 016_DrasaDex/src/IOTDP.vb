Option Explicit On

<System.Runtime.InteropServices.Guid(IOTDPGUID)>
Public Interface IOTDP
    Inherits INSDP
End Interface
