' Exposes the DrasaDex error module through a public class, so callers can set up logging, ask
' whether an error was recorded, clear that state, register exception types for filtering and
' raise a test error on purpose. Each method forwards to the modOTError member of the same name
' inside the shared Try/Catch filter pattern. Exceptions the filter accepts are logged, not
' rethrown. InitError hands over the log folder and file name unchanged.
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports System.Diagnostics
Imports System.Runtime.InteropServices


Public Class CGeneticAlgorithmLib

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Const cstrFunctionName As String = "CGeneticAlgorithmLib.InitError"
        Dim sNativeInfo As String = String.Empty

        Try
            DrasaDex.modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Returns modOTError.ErrorOccurred() directly. If that call throws and the filter accepts the
    ''' exception, the function ends without a Return and yields False, which the caller cannot tell
    ''' apart from no error.
    ''' </summary>
    Public Function ErrorOccurred() As Boolean

        Const cstrFunctionName As String = "CGeneticAlgorithmLib.ErrorOccurred"
        Dim sNativeInfo As String = String.Empty

        Try
            Return DrasaDex.modOTError.ErrorOccurred()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function
    Public Sub ResetError()
        Const cstrFunctionName As String = "CGeneticAlgorithmLib.ResetError"
        Dim sNativeInfo As String = String.Empty

        Try
            DrasaDex.modOTError.ResetError()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Raises a VB error numbered -1 when bErrorHasBeenSolved is True and -2 otherwise, with
    ''' cstrFunctionName as its source. If the filter accepts it, LogError sees Err.Number set to
    ''' that value. CInt is needed because IIf returns Object.
    ''' </summary>
    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Const cstrFunctionName As String = "CVotingEngineLib.TestErrorHandling"
        Dim sNativeInfo As String = String.Empty

        Try
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), cstrFunctionName, "Testing error handling")
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' AddFilterException has two overloads, one with only the type name and one that also carries
    ''' an error number. Each forwards its arguments unchanged to the matching modOTError overload.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        Const cstrFunctionName As String = "CGeneticAlgorithmLib.AddFilterException"
        Dim sNativeInfo As String = String.Empty

        Try
            DrasaDex.modOTError.AddFilterException(sExceptionTypeName)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub
    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Const cstrFunctionName As String = "CGeneticAlgorithmLib.AddFilterException"
        Dim sNativeInfo As String = String.Empty

        Try
            DrasaDex.modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

End Class
