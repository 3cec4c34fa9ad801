Imports System.Net.Sockets
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports Xunit

''' <summary>
''' Tests two startups: the program's start, checked from inside its own message loop by a timer
''' that waits for the status window, and the store engine's channel, checked by connecting to its
''' loopback port before and after teardown. The timer must start before frmStatus.Main, because
''' Main returns only once the timer's tick clicks Exit.
''' </summary>
Public Class StoreEngineTests

    ''' <summary>
    ''' True only when something accepts on that loopback port; a refused connection throws
    ''' SocketException, giving False.
    ''' </summary>
    Private Shared Function CanConnect(nPort As Integer) As Boolean
        Using oClient As New TcpClient()
            Try
                oClient.Connect(Net.IPAddress.Loopback, nPort)
                Return True
            Catch ex As SocketException
                Return False
            End Try
        End Using
    End Function

    ' The program's start (frmStatus.Main) sets DrasaDex's error module going first, as the other programs do: under Mono
    ' the Catch filters of its engine and window call Marshal.GetExceptionPointers, which the module makes answer. Exit in
    ' the tray menu ends it.
    <Fact>
    Public Sub StartSetsUpTheErrorModuleForTheCatchFilters()
        ' oError starts non-null so the test fails if the window never appears.
        Dim oError As Exception = New Exception("not started"), oTimer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim frm As frmStatus = Windows.Forms.Application.OpenForms.OfType(Of frmStatus).FirstOrDefault()
                                    If frm Is Nothing Then Return
                                    ' Stopped first so no further tick runs while Exit shuts the
                                    ' program down.
                                    oTimer.Stop()
                                    oError = Record.Exception(Sub() Runtime.InteropServices.Marshal.GetExceptionPointers())
                                    CType(GetType(frmStatus).GetProperty("mnuExit", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm), Windows.Forms.MenuItem).PerformClick()
                                End Sub
        oTimer.Start()
        frmStatus.Main()
        oTimer.Dispose()
        Assert.Null(oError)
    End Sub

    <Fact>
    Public Sub Initialize_OpensLoopbackChannelServingEngine_Dispose1ClosesIt()
        Dim oEngine As New CStoreEngine
        oEngine.Initialize()
        ' Single throws unless Initialize registered exactly one TCP channel.
        Dim oChannel = ChannelServices.RegisteredChannels.OfType(Of TcpChannel)().Single()
        Dim oUrl As New Uri(oChannel.GetUrlsForUri("CStoreEngine")(0))
        Assert.True(CanConnect(oUrl.Port))
        ' The port was read beforehand, so it can still be probed after the channel is gone.
        oEngine.Dispose1()
        Assert.Empty(ChannelServices.RegisteredChannels.OfType(Of TcpChannel)())
        Assert.False(CanConnect(oUrl.Port))
    End Sub

End Class
