Option Explicit On

' The voting engine's licence object (goSecurity). No licence store is read here, so every
' licensed library is refused; libraries with LibraryID 0 need no licence.
<System.Runtime.InteropServices.Guid(CSecurityClassId)>
Public Class CSecurity

    Public Function AuthorizedSystem(ByVal nLibraryID As Integer) As Boolean
        Return False
    End Function

    Public ReadOnly Property AuthorizedPairTrader() As Boolean
        Get
            Return False
        End Get
    End Property

End Class
