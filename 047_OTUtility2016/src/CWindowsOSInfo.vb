Option Explicit On

' The operating system for log headers.
Public Class CWindowsOSInfo

    Public ReadOnly Property Description As String
        Get
            Return Environment.OSVersion.VersionString & If(Environment.Is64BitOperatingSystem, " (64 bit)", " (32 bit)")
        End Get
    End Property

End Class
