Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' COM clients bind by this GUID, so keep the signature unchanged.
''' </summary>
<Guid("B6BB7050-D0B9-4D57-9AFF-55F32C56CB8D")> _
Public Interface ISDKAuthorize

    'Functions to expose to SDK
    Function Authorized(ByVal nCustNum As Integer) As Boolean

End Interface
