Option Explicit On

' An error re-thrown with its VB error number and description around the exception that caused it
' (used by 015 and 020).
Public Class CException
    Inherits ApplicationException

    Public ReadOnly Property ErrorNumber As Integer

    Public Sub New(ByVal nErrorNumber As Integer, ByVal sDescription As String, ByVal oInner As Exception)
        MyBase.New(sDescription, oInner)
        ErrorNumber = nErrorNumber
    End Sub

End Class
