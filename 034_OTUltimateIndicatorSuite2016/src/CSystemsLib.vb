' Supplies a fixed library ID and display name to the CLibraryBase framework and forwards
' error-log setup to modOTError. Every member uses one pattern: the exception filter passes
' Marshal.GetExceptionPointers() and a local string to modOTError.FilterNativeException. Only when
' that returns True does the Catch log the exception, appending the string to the managed stack
' trace.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CSystemsLib
    Inherits CLibraryBase
    Public Const gnLibraryID As Integer = 202

    Public Overrides Sub InitError(sPath As String, sLogFile As String)
        ' Starts empty so the Catch has a defined string to append even if the filter leaves it
        ' unchanged.
        Dim sETPtr As String = String.Empty
        
        Try

        
            Call modOTError.InitError(sPath, sLogFile)
                
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sETPtr)

            ' The filter runs before the stack unwinds, so the exception pointers are still live
            ' when it reads them.
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sETPtr, False)

        End Try
    End Sub

    Public Overrides ReadOnly Property LibraryID As Integer
        Get
            Dim sETPtr As String = String.Empty
            
            Try

            
                LibraryID = gnLibraryID
                
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sETPtr)

                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sETPtr, False)

            End Try
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Dim sETPtr As String = String.Empty
            
            Try

            
                Name = "Ultimate Indicator Suite"
                
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sETPtr)

                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sETPtr, False)

            End Try
        End Get
    End Property

End Class
