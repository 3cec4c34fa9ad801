' COM-visible entry class that lets an unmanaged caller set up error logging, register exception
' filters, initialize the shared goSecurity object and open the strategy finder or maker dialogs.
' Each public method wraps one call in the same Try/Catch, whose When clause passes the native
' exception pointers to modOTError.FilterNativeException together with sFilterNativeReturn. Only
' exceptions that the filter accepts are caught, and they are passed to LogError along with the
' managed stack trace and the native text. The shown Catch blocks never rethrow, so a COM caller
' learns of a failure by polling ErrorOccurred afterwards.
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports OTStrategyWizard2016.modMain

''' <summary>
''' The first GUID is the class ID and the second is the interface ID; COM clients bind to these, so
''' changing either breaks existing registrations and callers.
''' </summary>
<ComVisible(True)> _
<ComClass("4C615C11-EADA-4C18-9AEA-908E5D9F5D27", "4FAB4F22-C269-4943-906A-7D9E5CDCF78B")> _
Public Class CStrategyFinderLib

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        ' Declared outside the Try so it is in scope for both the When filter, which receives it,
        ' and the Catch body, which appends it to the logged stack.
        Dim sFilterNativeReturn As String = String.Empty
        Try

            modOTError.InitError(sPath, sLogFileName)
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            ' Err.Number and Err.Description hold the values that VB sets for the caught
            ' exception, so the log records the same number and text a VB6 caller would see.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Function ErrorOccurred() As Boolean
        Dim sFilterNativeReturn As String = String.Empty
        Try

            ' So that the VB6 caller can check for errors.
            ErrorOccurred = modOTError.ErrorOccurred()
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Function

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Dim sFilterNativeReturn As String = String.Empty
        Try

            ' Raises error number -1 when bErrorHasBeenSolved is True and -2 otherwise, so a
            ' caller can drive both numbers through the filter, LogError and ErrorOccurred.
            Err.Raise(CInt(IIf(bErrorHasBeenSolved, -1, -2)), "CStrategyFinderLib.TestErrorHandling", "Testing error handling")
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)
        Dim sFilterNativeReturn As String = String.Empty
        Try

            modOTError.AddFilterException(sExceptionTypeName)
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String, ByVal nErrorNr As Integer)
        Dim sFilterNativeReturn As String = String.Empty
        Try

            ' Same registration as the overload above, but it also passes an error number to
            ' modOTError.
            modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Sub Init()
        Dim sFilterNativeReturn As String = String.Empty
        Try

            ' This call has no Nothing check, unlike ReInitialize, so any exception it raises goes
            ' to the filter and the log.
            goSecurity.Initialize()
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Sub ReInitialize()
        Dim sFilterNativeReturn As String = String.Empty
        Try

            ' When goSecurity has not been created yet, this method does nothing instead of
            ' raising an error.
            If Not (goSecurity Is Nothing) Then
                goSecurity.Initialize()
            End If
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Sub DisplayWizard(ByVal bEOD As Boolean)
        Dim sFilterNativeReturn As String = String.Empty
        Try

            ' The Using block disposes the form after the modal ShowDialog returns, and also when
            ' Initialize throws.
            Using frmStrategyFinder As New frmStrategyFinder
            frmStrategyFinder.Initialize(bEOD)
            frmStrategyFinder.ShowDialog()
            End Using
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

    Public Sub DisplayMaker(ByVal nNumSymbols As Integer)
        Dim sFilterNativeReturn As String = String.Empty
        Try

            Using frmStrategyMaker As New frmStrategyMaker
            frmStrategyMaker.Initialize(nNumSymbols)
            frmStrategyMaker.ShowDialog()
            End Using
        Catch exception As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFilterNativeReturn)
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFilterNativeReturn, False)
        End Try
    End Sub

End Class
