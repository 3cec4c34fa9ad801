' An interface with a fixed COM GUID and no members to implement.
Option Explicit On

<System.Runtime.InteropServices.Guid(IOTGraphNotify_GUID)>
Public Interface IOTGraphNotify
End Interface
