Option Explicit On

''' <summary>
''' Declares no members, so the GUID attribute is all that gives this interface a fixed COM
''' identity.
''' </summary>
<System.Runtime.InteropServices.Guid(INSIndicatorLibGUID)>
Public Interface INSIndicatorLib
End Interface
