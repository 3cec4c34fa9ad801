Imports System.Runtime.Remoting.Messaging
Imports DrasaDex
Imports OTControl2016
Imports Xunit

Public Class ControlTests

    ' The main program's engine as these tests see it: every call is recorded; OTStatus reports a running program.
    Private Class Engine
        Inherits Runtime.Remoting.Proxies.RealProxy
        Public ReadOnly Calls As New List(Of String)
        Public Sub New(ByVal t As Type)
            MyBase.New(t)
        End Sub
        Public Overrides Function Invoke(ByVal msg As IMessage) As IMessage
            Dim oCall As IMethodCallMessage = CType(msg, IMethodCallMessage)
            Dim aArgs() As Object = oCall.Args
            Calls.Add(oCall.MethodName & If(aArgs.Length > 0, "(" & String.Join(",", aArgs) & ")", ""))
            If oCall.MethodName = "OTStatus" Then aArgs = New Object() {True, True}
            Dim oType As Type = CType(oCall.MethodBase, Reflection.MethodInfo).ReturnType
            Return New ReturnMessage(If(oType Is GetType(Boolean), True, If(oType.IsValueType AndAlso oType IsNot GetType(Void), Activator.CreateInstance(oType), Nothing)), aArgs, aArgs.Length, oCall.LogicalCallContext, oCall)
        End Function
    End Class

    Public Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "OTControl2016.Tests.log")
    End Sub

    <Fact>
    Public Sub StartOTFindsTheControlObjectsByProgIdAndTheyDriveTheEngine()
        Dim oWalk As New Engine(GetType(IOTWalkForward)), oSig As New Engine(GetType(IOTSignalWatch))
        DrasaDex.modMain.goOTWalkForward = CType(oWalk.GetTransparentProxy(), IOTWalkForward)
        DrasaDex.modMain.goOTSignalWatch = CType(oSig.GetTransparentProxy(), IOTSignalWatch)
        Assert.NotNull(GetType(CCTRLWalkForward).Assembly)

        Assert.True(OTOmniPilotLanguage2016._CMisc.StartOT())
        Assert.IsType(Of CCTRLWalkForward)(OTOmniPilotLanguage2016.modMain.goWalkForward)
        Assert.IsType(Of CCTRLSignalWatch)(OTOmniPilotLanguage2016.modMain.goSignalWatch)
        Assert.True(OTOmniPilotLanguage2016._CMisc.OpenProfile("Demo"))
        OTOmniPilotLanguage2016.modMain.goWalkForward.RunToDoDefault(True)
        OTOmniPilotLanguage2016.modMain.goSignalWatch.GetProfileLists("Demo")
        Assert.Equal({"OTStatus(False,False)", "OTStatus(False,False)", "OpenProfile(Demo)", "RunToDoDefault(True)"}, oWalk.Calls)
        Assert.Equal({"GetProfileLists(Demo)"}, oSig.Calls)
    End Sub

End Class
