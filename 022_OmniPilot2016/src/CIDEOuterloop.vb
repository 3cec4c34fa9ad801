Imports System.IO
Imports System.Reflection
Imports DrasaDex
Imports OTOmniPilotLanguage2016
Imports OTUtility2016
Imports OTVBA2016

' OmniPilot's script environment: compiles the OmniPilot scripts (errors to the Build pane as "FileName: x; Line: n; ..."),
' finds and runs their Subs and callbacks, and hands the scripts' subscriptions and the UI thread to the language (031).
Friend Class CIDEOuterloop

    Private ReadOnly moForm As frmMain
    Private ReadOnly moUserControl As Control
    Private ReadOnly moQueueControl As CScriptQueue
    Private ReadOnly moQueueEvents As CScriptQueue
    Private moAssembly As Assembly
    Private mbCompiled As Boolean

    Friend Sub New(ByVal oForm As frmMain, ByVal oUserControl As Control, ByVal oQueueControl As CScriptQueue, ByVal oQueueEvents As CScriptQueue)
        moForm = oForm : moUserControl = oUserControl : moQueueControl = oQueueControl : moQueueEvents = oQueueEvents
    End Sub

    Friend ReadOnly Property Compiled As Boolean
        Get
            Return mbCompiled
        End Get
    End Property

    ' Pretty formatting of the code on save (Build > Settings), kept in the INI table.
    Friend Property PrettyFormat As Boolean
        Get
            Using oIni As New CIni(AppPath() & INI_DB, INI_TABLE)
                Return CBool(oIni.LoadData("Build", "PrettyFormat", True))
            End Using
        End Get
        Set(ByVal value As Boolean)
            Using oIni As New CIni(AppPath() & INI_DB, INI_TABLE)
                oIni.SaveData("Build", "PrettyFormat", value)
            End Using
        End Set
    End Property

    Friend Sub CompileAll()
        Compile(True, "")
    End Sub

    ' All scripts build one assembly (the one that runs); a single file is only checked.
    Friend Sub Compile(ByVal bAll As Boolean, ByVal sFile As String)
        Dim aErrors() As CIDE.VBAErrorMsg = Nothing
        Dim asFiles() As String = If(bAll, CIDE.GetScriptFiles(enumVBAScriptType.enuOmniPilot), {sFile})
        Dim oAssembly As Assembly = CIDE.CompileScripts(asFiles, msDEFAULTREFERENCES.Split(","c), msDEFAULTIMPORTS.Split(","c), aErrors)
        mbCompiled = oAssembly IsNot Nothing
        If mbCompiled AndAlso bAll Then moAssembly = oAssembly
        moForm.txtBuild.Text = If(mbCompiled, TL("Build succeeded."), String.Join(vbCrLf, aErrors.Select(Function(e) e.ToString())))
    End Sub

    Friend Sub ShowBuildSettings()
        PrettyFormat = (MsgBox(TL("Format the code (keywords) when saving a script?"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, TL("Build Settings")) = MsgBoxResult.Yes)
    End Sub

    ' A new run: the subscriptions of the last run end.
    Friend Sub StartScript()
        OmniPilot._TerminateOTSubscribe()
    End Sub

    ' The language calls back into this program: Broker calls on the UI thread, subscriptions into the queues.
    Friend Sub InitializeVBA()
        OTOmniPilotLanguage2016.modMain.goUserControl = moUserControl
        OmniPilot._InitializeOTSubscribe(AddressOf moQueueControl.SubscribeOnTime, AddressOf moQueueControl.SubscribeOnEvery, AddressOf moQueueEvents.SubscribeOnSignal,
            AddressOf moQueueEvents.SubscribeOnOrder, AddressOf moQueueEvents.SubscribeOnAlert, AddressOf moQueueEvents.SubscribeOnBroker, AddressOf moQueueEvents.SubscribeOnPosition)
    End Sub

    Private Function FindMethod(ByVal sModule As String, ByVal sMethod As String, ByVal aTypes() As Type) As MethodInfo
        If moAssembly Is Nothing Then Return Nothing
        Dim oType As Type = moAssembly.GetTypes().FirstOrDefault(Function(t) String.Compare(t.Name, sModule, True) = 0)
        If oType Is Nothing Then Return Nothing
        Return oType.GetMethods(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(Function(m) String.Compare(m.Name, sMethod, True) = 0 AndAlso
            (aTypes Is Nothing OrElse m.GetParameters().Select(Function(p) p.ParameterType).SequenceEqual(aTypes)))
    End Function

    Friend Function MethodExists(ByVal sModule As String, ByVal sMethod As String, ByVal aTypes() As Type) As Boolean
        Return FindMethod(sModule, sMethod, aTypes) IsNot Nothing
    End Function

    Friend Function Invoke(ByVal sModule As String, ByVal sMethod As String, ByVal aoArgs() As Object) As Object
        Dim oMethod As MethodInfo = FindMethod(sModule, sMethod, Nothing)
        If oMethod Is Nothing Then Throw New MissingMethodException(sModule, sMethod)
        Return oMethod.Invoke(Nothing, aoArgs)
    End Function

    Friend Function Invoke(ByVal delCallback As [Delegate], ByVal ParamArray aoArgs() As Object) As Object
        Return delCallback.DynamicInvoke(aoArgs)
    End Function

End Class
