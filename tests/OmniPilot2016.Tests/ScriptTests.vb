Imports System.IO
Imports Xunit

' Scripts through OmniPilot's own path: CIDEOuterloop compiles the script folder, CScriptQueue/CWorker run OnStartup
' and the queued OnTime callback; a compile error is reported in the Build pane with file and line.
Public Class ScriptTests

    ''' <summary>
    ''' CompileAll compiles every file in this folder.
    ''' </summary>
    Private ReadOnly msDir As String = OTUtility2016.modAppUtils.AppPath() & "/VBA/OmniPilot"
    Private ReadOnly msOut As String = Path.Combine(Path.GetTempPath(), "pilot_test_out.txt")

    Public Sub New()
        DrasaDex.modOTError.InitError(Path.GetTempPath(), "OmniPilotTests.log")
        Directory.CreateDirectory(msDir)
        ' xUnit builds a new instance per test, so each test starts with an empty script folder. A
        ' leftover Broken.txt would otherwise fail the other tests' compile.
        For Each s As String In Directory.GetFiles(msDir) : File.Delete(s) : Next
        File.Delete(msOut)
    End Sub

    ''' <summary>
    ''' Run replaces OUT with the output path and waits up to 8 seconds, checking every 50 ms, for
    ''' sUntil to appear. It returns whatever was written, or "" if nothing was.
    ''' </summary>
    Private Function Run(ByVal sScript As String, ByVal sUntil As String) As String
        Dim sFile As String = Path.Combine(msDir, "PilotTest.txt")
        File.WriteAllText(sFile, "#OmniPilot" & vbLf & sScript.Replace("OUT", msOut))
        Dim oForm As New frmMain
        Dim oQueue As New CScriptQueue("OnStartup, OnTime, OnEvery")
        goIDE = New CIDEOuterloop(oForm, oForm.moUserControl, oQueue, New CScriptQueue("OnSignal, OnOrder, OnAlert"))
        goIDE.CompileAll()
        ' If the compile fails, the Build pane's text becomes the assertion message.
        Assert.True(goIDE.Compiled, oForm.txtBuild.Text)
        goIDE.InitializeVBA()
        ' The queue is started before the script is handed to it.
        oQueue.OnStart()
        oQueue.StartScript(sFile)
        Dim tEnd As Date = Now.AddSeconds(8)
        Do Until (File.Exists(msOut) AndAlso File.ReadAllText(msOut).Contains(sUntil)) OrElse Now > tEnd
            Threading.Thread.Sleep(50)
        Loop
        ' The script is stopped even after a timeout, so a slow script does not outlive the test.
        oQueue.StopScript(False, IntPtr.Zero)
        Return If(File.Exists(msOut), File.ReadAllText(msOut), "")
    End Function

    <Fact>
    Public Sub OnStartupRuns()
        Assert.Equal("6", Run("Sub OnStartup()" & vbLf & "IO.File.WriteAllText(""OUT"", CStr(2 * 3))" & vbLf & "End Sub", "6"))
    End Sub

    <Fact>
    Public Sub QueuedOnTimeFires()
        ' OnTime fires 2 seconds ahead, inside Run's 8-second wait, and appends to the file that
        ' OnStartup created.
        Assert.Equal("started;time", Run("Sub OnStartup()" & vbLf & "IO.File.WriteAllText(""OUT"", ""started"")" & vbLf &
            "OmniPilot.OnTime(Now.AddSeconds(2).ToString(""HH:mm:ss""), AddressOf MyOnTime)" & vbLf & "End Sub" & vbLf & "Sub MyOnTime()" & vbLf & "IO.File.AppendAllText(""OUT"", "";time"")" & vbLf & "End Sub", "time"))
    End Sub

    <Fact>
    Public Sub CompileErrorReportedWithLine()
        File.WriteAllText(Path.Combine(msDir, "Broken.txt"), "#OmniPilot" & vbLf & "Sub OnStartup()" & vbLf & "NoSuchThing()" & vbLf & "End Sub")
        Dim oForm As New frmMain
        goIDE = New CIDEOuterloop(oForm, oForm.moUserControl, New CScriptQueue("a"), New CScriptQueue("b"))
        goIDE.CompileAll()
        Assert.False(goIDE.Compiled)
        Assert.StartsWith("FileName: Broken.txt; Line: 3; BC30451", oForm.txtBuild.Text)
    End Sub

End Class
