' Wrappers that forward to the same-named routines imported from modOTError for error-log setup,
' the error status query and filter registration. Each call is guarded by an exception filter that
' inspects the native exception pointers. Exceptions the filter accepts are logged with native
' detail and swallowed; the rest pass on to the caller.
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError

Public Class COmniPilotLanguageLib

	#Region "Error/Exception handling via DLL interface"
	<CLSCompliant(False)> Sub _InitError(ByVal sPath As String, ByVal sLogFileName As String)
		Dim sExceptionDetail As String = String.Empty
		Try
			InitError(sPath, sLogFileName)

		#Region "Trap fatal exception"
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionDetail)
			' The log entry joins the managed stack trace and the native detail text under a
			' heading, separated by blank lines.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sExceptionDetail, False)
		#End Region
		End Try
	End Sub

	<CLSCompliant(False)> Function _ErrorOccurred() As Boolean
		Dim sExceptionDetail As String = String.Empty
		Try
			Return ErrorOccurred()

		#Region "Trap fatal exception"
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionDetail)
			' After a caught exception the function ends without Return, so callers receive False.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sExceptionDetail, False)
		#End Region
		End Try

	End Function

	<CLSCompliant(False)> Sub _AddFilterException(ByVal sExceptionTypeName As String)
		Dim sExceptionDetail As String = String.Empty
		Try
			AddFilterException(sExceptionTypeName)

		#Region "Trap fatal exception"
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionDetail)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sExceptionDetail, False)
		#End Region
		End Try

	End Sub

	''' <summary>
	''' Overload that passes an error number along with the type name to the two-argument
	''' AddFilterException.
	''' </summary>
	<CLSCompliant(False)> Sub _AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
		Dim sExceptionDetail As String = String.Empty
		Try
			AddFilterException(sExceptionTypeName, nErrorNr)

		#Region "Trap fatal exception"
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionDetail)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sExceptionDetail, False)
		#End Region
		End Try

	End Sub
	#End Region

End Class
