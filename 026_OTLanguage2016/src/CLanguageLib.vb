' Keeps the sorted list the host passes to InitSDK in a shared field, so that other code in this
' assembly can read it after that call.
Imports System.Collections.SortedList

Public Class CLanguageLib

    ''' <summary>
    ''' This is shared by all instances and holds a reference to the caller's list, not a copy; it
    ''' stays Nothing until InitSDK runs.
    ''' </summary>
    Friend Shared mcolIndicators As System.Collections.SortedList

    Public Sub InitSDK(ByVal colIndicators As System.Collections.SortedList)
        Const sPROC As String = "CLanguageLib::InitSDK"
        Dim sNatStack As String = String.Empty
        Try
            '
            mcolIndicators = colIndicators
            '
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Sub

End Class
