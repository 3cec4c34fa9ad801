Option Explicit On

<System.Runtime.InteropServices.Guid(IOTSignalWatch_GUID)>
Public Interface IOTSignalWatch
End Interface
