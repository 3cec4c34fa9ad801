Option Explicit On
Option Strict On

Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports DrasaDex

' The program's side of the data-store engine (006 CStoreEngine in its own process): the engine object
' over its local remoting channel, 127.0.0.1 on the port of the EnginePort setting.
Public Class CDataStoreAPI

    Private ReadOnly moEngine As IStoreEngine

    Public Sub New()
        If Not ChannelServices.RegisteredChannels.Any(Function(c) TypeOf c Is TcpChannel OrElse TypeOf c Is TcpClientChannel) Then
            ChannelServices.RegisterChannel(New TcpClientChannel(), False)
        End If
        Dim nPort As Integer = CInt(Val(Configuration.ConfigurationManager.AppSettings("EnginePort")))
        moEngine = CType(Activator.GetObject(GetType(IStoreEngine), "tcp://127.0.0.1:" & nPort & "/CStoreEngine"), IStoreEngine)
    End Sub

    ' Stops the engine: it closes its channel.
    Public Sub Terminate()
        moEngine.Terminate()
    End Sub

End Class
