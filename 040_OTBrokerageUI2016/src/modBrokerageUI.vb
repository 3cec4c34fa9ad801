' Exposes the error-handling calls of DrasaDex.modOTError to this library: starting the log,
' asking whether an error has occurred, and registering exception types to filter. Each member
' calls through and lets FilterNativeException decide in the When clause whether to handle an
' escaping exception. A handled exception is logged with its managed stack plus the native stack
' text. Exceptions the filter rejects are not caught here and reach the caller.
Imports System.Runtime.InteropServices

''' <summary>
''' Each member wraps the matching DrasaDex.modOTError call in the same log-and-skip handler.
''' </summary>
Public Module modBrokerageUI

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Dim sStack As String = String.Empty

        ' Marshal.GetExceptionPointers is read inside the When filter because the filter runs
        ' before the stack unwinds, while the native exception pointers still describe this
        ' exception.
        Try
            DrasaDex.modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sStack)
            ' Runs only when the filter returned True; the log text joins the managed stack trace,
            ' a blank line, a marker and the native stack text.
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean
        Dim sStack As String = String.Empty

        Try
            ' If the call throws and the filter handles it, the function returns its default
            ' False.
            ErrorOccurred = DrasaDex.modOTError.ErrorOccurred()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sStack)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
        End Try
    End Function

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        Dim sStack As String = String.Empty

        Try
            Call DrasaDex.modOTError.AddFilterException(sExceptionTypeName)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sStack)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
        End Try
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Dim sStack As String = String.Empty

        Try
            Call DrasaDex.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sStack)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
        End Try
    End Sub

End Module
