' Hosts this engine object as a .NET Remoting server on a loopback TCP channel and shuts that
' channel down on request. Initialize builds and registers the channel, then publishes this
' instance under the URI "CStoreEngine". Terminate schedules Dispose1, which stops listening,
' unregisters the channel and disconnects the instance. The moChannel field is the state they
' share: Dispose1 tears down only when it is set. Test queues ThreadProc on the thread pool to
' show the host process id.
Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Threading
Imports System.EnterpriseServices
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports DrasaDex.modOTError
Imports DrasaDex.modOTDebug


<ComClass("E25AF857-1579-4CF4-8E4B-9EBE3FE77225")>
Public Class CStoreEngine
    Inherits ServicedComponent
    Implements DrasaDex.IStoreEngine

#Region "Class Data"

    ''' <summary>
    ''' Holds the channel opened by InitializeRemoteChannel. Dispose1 sets it back to Nothing, so a
    ''' second Dispose1 call skips the teardown.
    ''' </summary>
    Dim moChannel As TcpChannel

#End Region

    Public Sub Initialize() Implements DrasaDex.IStoreEngine.Initialize
        Const lProcId As Long = 1

        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try
            ' InitializeRemoteChannel catches and logs its own failures, so this handler only sees
            ' what escapes that method.
            InitializeRemoteChannel()
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, False)
        End Try
    End Sub

    Private Sub InitializeRemoteChannel()
        Const lProcId As Long = 1806

        ' The port comes from the EnginePort setting (0 or none lets the system pick a free port); the
        ' channel listens on loopback and rejectRemoteRequests accepts calls from this machine only.
        ' The empty name keeps it from clashing with other registered channels over a default name.
        Dim oProp As Hashtable = New Hashtable
        Try

            oProp("name") = ""
            ' Val reads a leading number, so text such as "9001x" gives 9001, and CInt turns that
            ' Double into the Integer port.
            oProp("port") = CInt(Val(System.Configuration.ConfigurationManager.AppSettings("EnginePort")))
            oProp("bindTo") = Net.IPAddress.Loopback.ToString()
            oProp("rejectRemoteRequests") = True

            ' Passing Nothing for both sink providers leaves the channel with its default client
            ' and server sink chains.
            moChannel = New TcpChannel(oProp, Nothing, Nothing)
            ChannelServices.RegisterChannel(moChannel)
            ' Publishes this same instance, not a new one per call, under the URI "CStoreEngine".
            ' This comes after registration so the channel is already in place to serve it.
            RemotingServices.Marshal(Me, "CStoreEngine")

        Catch ex As Exception

            ' Every failure ends here, so Initialize still returns normally and the engine is just
            ' unreachable.
            LogError(ex, Err.Number, Err.Description & vbNewLine & "WARNING! OmniPilot application will not function properly.", ex.StackTrace, True)

        End Try


    End Sub


    ' 002 CDataStoreAPI.Terminate over the channel: the call returns to its caller, then the engine stops listening (Mono's
    ' StopListening ends the channel's threads, the one answering this call among them, so its answer is let go first).
    Public Sub Terminate() Implements DrasaDex.IStoreEngine.Terminate
        ' Terminate returns at once, and Dispose1 runs later on a thread-pool thread.
        Tasks.Task.Delay(500).ContinueWith(Sub(t) Dispose1())
    End Sub

    Public Sub Dispose1()
        Const lProcId As Long = 1806

        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try
            If (moChannel IsNot Nothing) Then
                ' The teardown runs in order: stop accepting connections, then remove the channel
                ' from the registry, then drop the published instance.
                moChannel.StopListening(Nothing)
                ChannelServices.UnregisterChannel(moChannel)
                RemotingServices.Disconnect(Me)
            End If

            moChannel = Nothing
            GC.SuppressFinalize(Me)

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' COM+ passes the configured construction string here when object construction is enabled, and
    ''' it is simply shown.
    ''' </summary>
    Protected Overrides Sub Construct(s As String)
        MsgBox(s)
    End Sub

    Public Sub Test()
        Const lProcId As Long = 1806

        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try
            ' Test returns without waiting for the message box, which runs on a pool thread.
            ThreadPool.QueueUserWorkItem(New WaitCallback(AddressOf ThreadProc))

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, False)
        End Try
    End Sub

    Public Shared Sub ThreadProc(stateInfo As [Object])
        Const lProcId As Long = 1808

        Dim bFilterNativeError As Boolean
        Dim sFilterStack As String = ""

        Try
            MsgBox("StoreEngine Process Id: " & Process.GetCurrentProcess().Id)

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sFilterStack) = True
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFilterStack, False)
        End Try
    End Sub

End Class
