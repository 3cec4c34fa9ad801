' Sets up and tears down the process layer. Init loads the COT and seasonality databases into
' globals, initializes goSecurity and names the calling thread. ReInitialize repeats only the
' security step, and Dispose releases the two databases. The remaining methods pass calls through
' to modOTError so its error state can be driven from a COM client. Every method routes exceptions
' through the same filter-and-log pattern, so a failure the filter accepts is logged and not
' rethrown.
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Threading
Imports DrasaDex
Imports OTUtility2016
Imports OTWeb2016
Imports OTExchangeMgr2016

''' <summary>
''' Initialize all process-layer specific code
''' </summary>
''' <remarks></remarks>
<ComClass("DF25E6DA-B4D2-404E-9CEB-D34ABBF671DA", "8080059D-0414-42AB-B053-B22344E09DE1")> _
Public Class CProcessLib
    Implements IDisposable

#Region "Initialization_New() - This is where all layers will initialize code."
    ''' <summary>
    ''' Order matters: both database objects are built before goSecurity.Initialize, and any
    ''' exception stops the remaining steps. A failed COT load therefore leaves the seasonality
    ''' global and security setup untouched. Both files are opened from the Database folder under
    ''' AppPath().
    ''' </summary>
    Public Sub Init()
        Dim sNativeInfo As String = String.Empty
        Try
            goCOTData = New CCOTData(AppPath() & "\Database\cot32.otd", True)
            goSeasonality = New CSeasonality(AppPath() & "\Database\season32.otd", True)

            goSecurity.Initialize()

            ' The check keeps any name the host has already given this thread. In .NET Framework a
            ' thread name can be set only once.
            If Thread.CurrentThread.Name Is Nothing Then
                Thread.CurrentThread.Name = "Main Thread"
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Re-initialize the processing objects only.  Do not reload all the scan data again.  It is already in memory.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReInitialize()
        Dim sNativeInfo As String = String.Empty
        Try
            ' The null check skips security setup when goSecurity has not been created. Without
            ' it, a NullReferenceException would be raised and passed to the filter.
            If goSecurity IsNot Nothing Then
                goSecurity.Initialize()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

#End Region


#Region "Other - IDisposableInterface"

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sNativeInfo As String = String.Empty
        Try
            ' Each global is set to Nothing after disposal, so a second Dispose call skips it and
            ' CProcessGlobals.COTData and Seasonality then return Nothing. If disposing goCOTData
            ' throws, goSeasonality is not reached.
            If goCOTData IsNot Nothing Then
                goCOTData.Dispose()
                goCOTData = Nothing
            End If
            If goSeasonality IsNot Nothing Then
                goSeasonality.Dispose()
                goSeasonality = Nothing
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

#End Region

#Region "Expoed OTError Methods - Allows easy testing from VBA"
    ''' <summary>
    ''' Initialize the error object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Dim sNativeInfo As String = String.Empty
        Try
            modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Return true if any error has occured
    ''' </summary>
    ''' <remarks></remarks>
    Public Function ErrorOccurred() As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' When the catch runs, the function ends without a Return and yields False.
            Return modOTError.ErrorOccurred()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Sub ResetError()
        Dim sNativeInfo As String = String.Empty
        Try
            modOTError.ResetError()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Dim sNativeInfo As String = String.Empty
        Try
            ' Raises error number -1 when bErrorHasBeenSolved is True and -2 otherwise. This
            ' method's own handler catches the error, provided the filter accepts it. The error
            ' then goes to LogError with that number instead of reaching the caller.
            Err.Raise(IIf(bErrorHasBeenSolved, -1, -2), "CProcessLib.TestErrorHandling", "Testing error handling")
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

#End Region

End Class
