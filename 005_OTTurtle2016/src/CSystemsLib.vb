' Identifies this library to the host through CLibraryBase overrides: a fixed numeric ID, a
' display name, and error-log setup handed to modOTError. Each member wraps its work in a Try
' whose When filter passes the native exception pointers to modOTError.FilterNativeException. A
' matching exception is logged through LogError with the managed stack trace and the native
' details.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CSystemsLib
    Inherits CLibraryBase

    Public Overrides Sub InitError(ByVal sPath As String, ByVal sLogFile As String)
        Dim sErr As String = String.Empty
        Try
            Call modOTError.InitError(sPath, sLogFile)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
            ' The filter runs before the stack unwinds, so GetExceptionPointers still describes
            ' the exception being filtered. If the filter returns False, the exception passes to
            ' the caller instead.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
        End Try
    End Sub

    Public Overrides ReadOnly Property LibraryID As Integer
        Get
            Dim sErr As String = String.Empty
            Try
                ' This assignment is the only place the result is set; if the Catch ran instead,
                ' the getter would return the Integer default, 0.
                LibraryID = 213
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                    "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Const sFUNC_NAME As String = "CSystemsLib.Name"
            Dim sErr As String = String.Empty
            Try
                Name = "Turtle Trader"
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErr)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine &
                    "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sErr, False)
            End Try

        End Get
    End Property

End Class
