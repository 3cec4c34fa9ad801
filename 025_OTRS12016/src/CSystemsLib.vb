' Library entry point that hands error-log setup to modOTError and reports the library's fixed
' identifier 254 and its display name "RS1". Every member wraps its work in the same filtered
' Try/Catch that the indicator and system classes use.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CSystemsLib
    Inherits CLibraryBase

    Public Overrides Sub InitError(ByVal sPath As String, ByVal sLogFile As String)
        Const FUNCTION_NAME As String = "InitError"

        Dim sNativeStackInfo As String = String.Empty

        Try

            ' Passes the log path and file name straight through; any exception the filter accepts
            ' is logged and does not reach the caller.
            modOTError.InitError(sPath, sLogFile)

        Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
            LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)

        End Try

    End Sub

    Public Overrides ReadOnly Property LibraryID() As Integer
        Get
            Const FUNCTION_NAME As String = "LibraryID"

            Dim sNativeStackInfo As String = String.Empty

            Try
                ' A constant identifier; if the Catch ever ran, the getter would log and then
                ' return 0.
                Return (254)

            Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
                LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)

            End Try

        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Const FUNCTION_NAME As String = "Name"

            Dim sNativeStackInfo As String = String.Empty

            Try
                ' If the Catch ever ran, the getter would log and then return Nothing.
                Return ("RS1")

            Catch exc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeStackInfo)
                LogError(exc, Err.Number, Err.Description, exc.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sNativeStackInfo, False)

            End Try

        End Get
    End Property

End Class
