''' <summary>
''' Derives from CNSDPBase without adding or overriding any member.
''' </summary>
Public Class COTDPBase
    Inherits CNSDPBase

End Class
