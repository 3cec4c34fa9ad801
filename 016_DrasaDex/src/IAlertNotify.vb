' A callback sink that receives a fired IAlert and exposes its own Name.
Option Explicit On

<System.Runtime.InteropServices.Guid("358B43C4-FDBD-4536-9F77-71B7479AF5C6")> _
Public Interface IAlertNotify

    ReadOnly Property Name() As String
    Sub AlertFired(oAlert As IAlert)

End Interface
