Option Explicit On

<System.Runtime.InteropServices.Guid(IOTPictureGUID)>
Public Interface IOTPicture
End Interface
