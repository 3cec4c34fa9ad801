' The library object of a plug-in assembly: its identity for the licence check and its error log.
Public MustInherit Class CLibraryBase

    Public Overridable Sub InitError(sPath As String, sLogFile As String)
        modOTError.InitError(sPath, sLogFile)
    End Sub

    Public MustOverride ReadOnly Property LibraryID As Integer
    Public MustOverride ReadOnly Property Name As String

End Class
