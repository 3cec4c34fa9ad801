' The data library's entry for a program: its error log set-up (DrasaDex.modOTError's, one per process).
<ComClass(CNSDataLibClassId, CNSDataLibInterfaceId)>
Public Class CNSDataLib

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String, ByVal bShowErrors As Boolean)
        DrasaDex.modOTError.InitError(sPath, sLogFileName)
    End Sub

End Class
