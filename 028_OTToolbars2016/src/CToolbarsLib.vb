' Gives COM callers entry points that forward to modOTError and goSecurity. Each call sits in a
' Try whose Catch filter, modOTError.FilterNativeException, fills sEH with native exception detail
' before the stack unwinds. A caught exception is logged through LogError with False as the last
' argument. An exception the filter rejects is not caught and reaches the caller.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports DrasaDex.modOTError

<ComClass(CToolbarsLib.ClassId, CToolbarsLib.InterfaceId)> _
Public Class CToolbarsLib

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs fix the class and interface identity that COM clients bind to; changing them
    ''' breaks existing registrations.
    ''' </summary>
    Public Const ClassId As String = "5B7FFE3F-0675-401A-9C61-52150438488F"
    Public Const InterfaceId As String = "66E802CC-98D1-4349-9CC1-980E5376A7F9"
#End Region

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Dim sEH As String = String.Empty
        Try
            modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEH)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, False)
        End Try
    End Sub

    Public Sub ReInitialize()
        Dim sEH As String = String.Empty
        Try
            ' Does nothing when goSecurity has not been created.
            If Not goSecurity Is Nothing Then goSecurity.Initialize()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEH)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, False)
        End Try
    End Sub


    Public Function ErrorOccurred() As Boolean
        Dim sEH As String = String.Empty
        Try
            ' If an exception is caught here, the function returns its default value, False.
            ErrorOccurred = modOTError.ErrorOccurred()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEH)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, False)
        End Try
    End Function

    Public Sub ResetError()
        Dim sEH As String = String.Empty
        Try
            modOTError.ResetError()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEH)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, False)
        End Try
    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Dim sEH As String = String.Empty
        Try
            ' Raises error number -1 when bErrorHasBeenSolved is True and -2 otherwise, so the
            ' raised error goes through the same filter and logging path as real failures.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CVotingEngineLib.TestErrorHandling", "Testing error handling", Nothing, Nothing)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEH)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sEH, False)
        End Try
    End Sub

End Class
