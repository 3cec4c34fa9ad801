' The engine's notification manager, handed to the paper clients and the lab and game controls (CTesting.Initialize).
Public Class CNotificationManager
End Class
