Option Explicit On

' A long request the caller polls: pending flag, result, status text, cancel.
<System.Runtime.InteropServices.Guid(IOTProcessV2GUID)>
Public Interface IOTProcessV2
    ReadOnly Property PercentDone() As Short
    ReadOnly Property ProcessResult() As Object
    ReadOnly Property StatusMessage() As String
    Sub Cancel()
    Function ProcessIsPending() As Boolean
End Interface
