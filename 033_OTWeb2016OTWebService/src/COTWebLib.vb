Namespace Global.OTWeb2016

	' The web library's error-log entry points (022 frmMain InitError/AnyErrorsOccurred): each forwards to DrasaDex.modOTError.
	Public Class COTWebLib

		''' <summary>
		''' Opens the error log named sLogFileName under the folder sPath through modOTError, the
		''' same module that the other members of this stateless class query and configure.
		''' </summary>
		Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String, ByVal bShowErrors As Boolean)
			DrasaDex.modOTError.InitError(sPath, sLogFileName)
		End Sub

		''' <summary>
		''' Reports what modOTError has recorded, so the answer covers errors from every caller of
		''' that module, not just calls made through this instance.
		''' </summary>
		Public Function ErrorOccurred() As Boolean
			Return DrasaDex.modOTError.ErrorOccurred()
		End Function

		''' <summary>
		''' Adds the exception type name to modOTError's filter list.
		''' </summary>
		Public Sub AddFilterException(ByVal sExceptionTypeName As String)
			DrasaDex.modOTError.AddFilterException(sExceptionTypeName)
		End Sub

		''' <summary>
		''' Does the same as the overload above, but also passes nErrorNr along with the type name.
		''' </summary>
		Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
			DrasaDex.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
		End Sub

	End Class

End Namespace
