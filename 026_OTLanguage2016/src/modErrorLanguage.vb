' Exposes DrasaDex.modOTError's error routines (initialising the log, querying and resetting the
' error state, and registering exception filters) as public members of this assembly, each a thin
' pass-through. Every wrapper uses the same guard: the Catch runs only when FilterNativeException
' returns True for the current exception pointers. sNatStack, which starts empty, is appended to
' the managed stack trace under a native-stack heading before it goes to LogError. An exception
' the filter rejects passes up to the caller unchanged.
Imports System.Runtime.InteropServices
Imports DrasaDex

Public Module modErrorLanguage
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Const sPROC As String = "modError.InitError"
        Dim sNatStack As String = String.Empty
        Try
            '
            Call modOTError.InitError(sPath, sLogFileName)
            '
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean
        Const sPROC As String = "modError.ErrorOccurred"
        Dim sNatStack As String = String.Empty
        Dim bErrorOccurred As Boolean
        Try
            '
            bErrorOccurred = modOTError.ErrorOccurred()
            '
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
        ' If the wrapped call throws and the exception is caught and logged, bErrorOccurred keeps
        ' its default of False, so the result reports no error.
        ErrorOccurred = bErrorOccurred
    End Function

    Public Sub ResetError()
        Const sPROC As String = "modError.ResetError"
        Dim sNatStack As String = String.Empty
        Try
            '
            Call modOTError.ResetError()
            '
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Const sPROC As String = "modError.TestErrorHandling"
        Dim sNatStack As String = String.Empty
        Try
            '
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "modErrorLanguage.TestErrorHandling", "Testing error handling")

            '
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            ' Err.Number and Err.Description here carry the raised -1 or -2 and "Testing error
            ' handling".
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        Const sPROC As String = "modErrorUtils.AddFilterException"
        Dim sNatStack As String = String.Empty
        Try
            '
            Call modOTError.AddFilterException(sExceptionTypeName)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Sub

    ''' <summary>
    ''' This overload also passes an error number to modOTError along with the exception type name.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Const sPROC As String = "modErrorUtils.AddFilterException"
        Dim sNatStack As String = String.Empty
        Try
            '
            Call modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNatStack)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNatStack, False)
        End Try
    End Sub
End Module
