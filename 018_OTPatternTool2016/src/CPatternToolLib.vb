' Wraps the shared error module for COM callers: setting up logging, querying whether an error
' occurred, and raising a test error. Each call runs inside a Try whose Catch applies only when
' the module's native-exception filter accepts the exception. That filter fills a local string
' with native details, which the logger appends after the managed stack trace.
Imports DrasaDex.modOTError
Imports OTUtility2016.modAppUtils

''' <summary>
''' The two fixed GUIDs give the class and its COM interface stable identities, so changing them
''' breaks existing COM clients.
''' </summary>
<Microsoft.VisualBasic.ComClass("6D8579FB-7C78-45F4-85B5-7DFE4059D3A4", "02332F3B-169F-46CE-94BE-1D247A7F4588")>
Public Class CPatternToolLib

    Public Sub InitError(ByVal sLogFileName As String)

        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Call DrasaDex.modOTError.InitError(OTUtility2016.modAppUtils.AppPath(), sLogFileName)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine _
                & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    Public Function ErrorOccurred() As Boolean

        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' If the filter accepts an exception here, the function logs it and returns its
            ' default value of False.
            ErrorOccurred = DrasaDex.modOTError.ErrorOccurred()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine _
                & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Function

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)

        Dim sNativeExceptionInfo As String = String.Empty

        Try

            ' IIf yields -1 when the error is marked solved and -2 otherwise, so the logged
            ' Err.Number tells the two test cases apart; if the filter declines, the error
            ' propagates to the caller.
            Call Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CPatternToolLib.TestErrorHandling", "Testing error handling")

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)

            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine _
                & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

End Class
