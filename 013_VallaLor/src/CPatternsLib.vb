' Exposes error-tracking operations to COM callers and forwards each one to DrasaDex.modOTError.
' Every method wraps its call in the same Try block. The exception filter passes the native
' exception pointers and sNativeInfo to FilterNativeException before the catch body runs. When the
' filter returns True, the catch logs the managed exception, the Err number and description, and
' the stack trace with the native info appended; when it returns False, the exception reaches the
' caller.
Option Explicit On 

' This DOES NOT inherit from CTemplateLib because it needs access to the InitError function
''' <summary>
''' The two GUIDs are the COM class and interface IDs. Changing either breaks macro code bound to
''' the registered ones.
''' </summary>
<ComClass("5520D950-2E33-474E-9F3A-DEC4111DA481", "0AE50F3D-F150-4D13-890A-8992CEAF32F3")> _
Public Class CPatternsLib

    Public Sub InitError(ByVal sPath As String, sLogFileName As String)
        Dim sNativeInfo As String
        sNativeInfo = String.Empty

        ' The pointers are read inside the When filter, which runs before the stack unwinds.
        Try
            Call DrasaDex.modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean
        Dim sNativeInfo As String
        sNativeInfo = String.Empty

        Try
            ' If the forwarded call throws and the filter catches it, the function returns the
            ' default False.
            ErrorOccurred = DrasaDex.modOTError.ErrorOccurred()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function

    Public Sub ResetError()
        Dim sNativeInfo As String
        sNativeInfo = String.Empty

        Try
            Call DrasaDex.modOTError.ResetError()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub


    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Const ThisMethod As String = "CPatternsLib.TestErrorHandling"
        Dim sNativeInfo As String
        sNativeInfo = String.Empty

        Try
            ' IIf picks the error number, for example True gives Err.Number -1 and False gives -2.
            ' Err.Raise always throws, so this method runs the filter and logging path.
            Call Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), ThisMethod, "Testing error handling")
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Sub

End Class
