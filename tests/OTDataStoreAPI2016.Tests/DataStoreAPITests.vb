Imports OTDataStoreAPI2016
Imports Xunit

Public Class DataStoreAPITests

    Public Sub New()
        DrasaDex.modOTError.InitError(IO.Path.GetTempPath(), "OTDataStoreAPI2016.Tests.log")
    End Sub

    Private Shared Function CanConnect(nPort As Integer) As Boolean
        Using oClient As New Net.Sockets.TcpClient()
            Try
                oClient.Connect(Net.IPAddress.Loopback, nPort)
                Return True
            Catch ex As Net.Sockets.SocketException
                Return False
            End Try
        End Using
    End Function

    <Fact>
    Public Sub TerminateThroughTheAPIStopsTheEngineListening()
        Dim sExe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EvneRix.exe")
        Using p As Process = Process.Start(New ProcessStartInfo("mono", """" & sExe & """") With {.UseShellExecute = False})
            Try
                Dim tEnd As Date = Now.AddSeconds(30)
                Do Until CanConnect(50606) OrElse Now > tEnd
                    Threading.Thread.Sleep(200)
                Loop
                Assert.True(CanConnect(50606))
                Dim oAPI As New CDataStoreAPI
                ' Under Mono the engine's Dispose1 ends in the remoting runtime's NotImplementedException once its
                ' channel is closed; what is checked is that the call reached the engine and stopped it listening.
                Record.Exception(Sub() oAPI.Terminate())
                Assert.False(CanConnect(50606))
            Finally
                For Each c As Runtime.Remoting.Channels.IChannel In Runtime.Remoting.Channels.ChannelServices.RegisteredChannels
                    Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(c)
                Next
                p.Kill()
                p.WaitForExit()
            End Try
        End Using
    End Sub

End Class
