Option Explicit On

' Trace log slot of the real-time and option-data feeds (goRTTracing, goOptionsDataTracing).
Public Class CTracing
End Class
