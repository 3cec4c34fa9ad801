' Entry of this library for the programs that load it: its error log, and the shared busy cursor and process window.
Public Class CBaseLib

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String, ByVal oMouse As INSMouse, ByVal oProcess As IOTProcessStatus)
        modOTError.InitError(sPath, sLogFileName)
        If oMouse IsNot Nothing Then goMouse = oMouse
        If oProcess IsNot Nothing Then goProcess = oProcess
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, Optional ByVal nErrorNr As Integer = Integer.MinValue)
        modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
    End Sub

    Public Function ErrorOccurred() As Boolean
        Return modOTError.ErrorOccurred()
    End Function

End Class
