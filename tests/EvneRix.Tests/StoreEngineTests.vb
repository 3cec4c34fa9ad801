Imports System.Net.Sockets
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports Xunit

Public Class StoreEngineTests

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

    <Fact>
    Public Sub Initialize_OpensLoopbackChannelServingEngine_Dispose1ClosesIt()
        Dim oEngine As New CStoreEngine
        oEngine.Initialize()
        Dim oChannel = ChannelServices.RegisteredChannels.OfType(Of TcpChannel)().Single()
        Dim oUrl As New Uri(oChannel.GetUrlsForUri("CStoreEngine")(0))
        Assert.True(CanConnect(oUrl.Port))
        oEngine.Dispose1()
        Assert.Empty(ChannelServices.RegisteredChannels.OfType(Of TcpChannel)())
        Assert.False(CanConnect(oUrl.Port))
    End Sub

End Class
