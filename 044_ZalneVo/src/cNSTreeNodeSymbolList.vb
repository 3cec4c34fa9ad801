' Adds a write-only SetText property that sets Text to the given value padded with 2000 spaces,
' logging rather than rethrowing any exception the filter accepts.
Option Strict Off
Option Explicit On
Imports system.Text
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports DrasaDex.modState
Imports DrasaDex.modOTError
Imports DrasaDex.modUtilitySP
Imports DrasaDex.modNSConst

Public Class CNSTreeNodeSymbolList
    Inherits ZalneVo.CNSTreeNodeBase

    Public WriteOnly Property SetText As String
        Set(ByVal Value As String)
            ' Set Text property to the passed string, including a bit of padding.
            Dim sBkTrace As String = String.Empty
            Try
                ' For example, "ab" becomes a 2002-character string: "ab" followed by 2000 spaces.
                Text = Value & Space(2000)
            Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sBkTrace)
                Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf + vbCrLf + "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sBkTrace, False)
            End Try
        End Set
    End Property


End Class
