' Registers the pair trading library with the host by exposing a fixed library ID of 233 and the
' display name "Pair Trader", and passes the error path and log file on to modOTError. Every
' member wraps its body in a Try block whose filter collects native exception details into sErr,
' and the handler logs the managed stack followed by that native information.
Imports DrasaDex
Public Class CSystemsLib
    Inherits CLibraryBase
    ''' <summary>
    ''' Public constant so the value can be read without an instance. LibraryID returns it.
    ''' </summary>
    Public Const gnLibraryID As Integer = 233
    Public Overrides Sub InitError(sPath As String, sLogFile As String)
        Dim sErr As String = String.Empty

        Try
            modOTError.InitError(sPath, sLogFile)
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErr)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErr, False)
        End Try

    End Sub

    Public Overrides ReadOnly Property LibraryID() As Integer
        Get
            Dim sErr As String = String.Empty

            Try
                Return gnLibraryID
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErr)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErr, False)
            End Try

        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sErr As String = String.Empty

            Try
                Return "Pair Trader"
            Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sErr)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErr, False)
            End Try

        End Get
    End Property


End Class
