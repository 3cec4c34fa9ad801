Option Strict On
Option Explicit On

Public MustInherit Class CExceptionBase
	Inherits ApplicationException

	Public Const ERROR_CODE_BASE As Int32 = &H80040000 + 10000
	Private mnErrorCode As Int32

	''' <summary>
	''' Returns mnErrorCode. The filtered Catch runs only when FilterNativeException returns True;
	''' the getter then falls through and yields 0. Any other exception propagates unchanged.
	''' </summary>
	Public ReadOnly Property ErrorCode() As Int32
		Get
            Dim sNativeInfo As String = String.Empty
            Try
                Return mnErrorCode
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
            End Try
        End Get
	End Property

	''' <summary>
	''' Recurses down InnerException until it reaches an exception with none and returns that one.
	''' For example, A wrapping B wrapping C yields C, and an exception with no inner one is
	''' returned as is. Passing Nothing throws inside the Try.
	''' </summary>
	Public Shared Function GetInnerException(ByVal e As Exception) As Exception
        Dim sNativeInfo As String = String.Empty
        Try
            If e.InnerException Is Nothing Then
                Return e
            Else
                Return GetInnerException(e.InnerException)
            End If
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo) = True
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

End Class
