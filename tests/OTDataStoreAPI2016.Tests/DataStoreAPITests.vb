Imports OTDataStoreAPI2016
Imports Xunit

Public Class DataStoreAPITests

    Public Sub New()
        DrasaDex.modOTError.InitError(IO.Path.GetTempPath(), "OTDataStoreAPI2016.Tests.log")
    End Sub

    ''' <summary>
    ''' True only when a TCP connect to the loopback port succeeds; a SocketException means nothing
    ''' is listening there, and any other exception propagates.
    ''' </summary>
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
        Dim sLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", "EvneRix.log")
        ' Deleted first, so the check that no log exists covers only this run.
        IO.File.Delete(sLog)
        ' UseShellExecute is off so that p is the mono process itself, which the Finally block can
        ' kill.
        Using p As Process = Process.Start(New ProcessStartInfo("mono", """" & sExe & """") With {.UseShellExecute = False})
            Try
                Dim tEnd As Date = Now.AddSeconds(30)
                ' Polls every 200 ms, for up to 30 s, until the engine is listening.
                Do Until CanConnect(50606) OrElse Now > tEnd
                    Threading.Thread.Sleep(200)
                Loop
                Assert.True(CanConnect(50606))
                Dim oAPI As New CDataStoreAPI
                ' the call returns to the caller, then the engine stops listening; it logs no error of its own call
                oAPI.Terminate()
                tEnd = Now.AddSeconds(30)
                ' Polls again, for up to 30 s, until the port stops accepting connections.
                Do While CanConnect(50606) AndAlso Now < tEnd
                    Threading.Thread.Sleep(200)
                Loop
                Assert.False(CanConnect(50606))
                Assert.False(IO.File.Exists(sLog))
            Finally
                ' Unregisters every remoting channel registered in this process, so none is left
                ' open after the test.
                For Each c As Runtime.Remoting.Channels.IChannel In Runtime.Remoting.Channels.ChannelServices.RegisteredChannels
                    Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(c)
                Next
                p.Kill()
                p.WaitForExit()
            End Try
        End Using
    End Sub

End Class
