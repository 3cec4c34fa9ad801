' Declares a single callback that receives an Integer ID.
Option Explicit On
<System.Runtime.InteropServices.Guid("62ffc0f8-f6ae-45e6-997d-86a23dd5d990")>
Public Interface INSGenericCallback

    'UICOMPLETED
    Sub MyCallback(ByVal nID As Integer)

End Interface
