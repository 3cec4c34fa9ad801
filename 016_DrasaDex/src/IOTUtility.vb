Option Explicit On

''' <summary>
''' Has no members; only its COM id from IOTUtility_GUID is set.
''' </summary>
<System.Runtime.InteropServices.Guid(IOTUtility_GUID)>
Public Interface IOTUtility
End Interface
