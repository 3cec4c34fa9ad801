Imports DrasaDex
Imports DrasaDex.modLocalize
Imports OTUtility2016

' Script-level control of the main program: start it, open a profile, stop it; and the log levels.
<CLSCompliant(False)>
Public Module _CMisc

    ' A message is logged when its importance is at most the level chosen (None logs nothing).
    Public Enum enuLogImportance
        enuImportNone = 0
        enuImportCritical = 1
        enuImportInformation = 2
        enuImportVerbose = 3
        ''' <summary>
        ''' Every alias below equals one of the four base values, so enuWarning, High and
        ''' enuCritical are all 1 and cannot be told apart once set.
        ''' </summary>
        enuCritical = enuImportCritical
        High = enuImportCritical
        enuWarning = enuImportCritical
        enuInformation = enuImportInformation
        enuInfo = enuImportInformation
        Normal = enuImportInformation
        completedaction = enuImportInformation
        updated = enuImportVerbose
    End Enum

    ''' <summary>
    ''' The process name is also the prefix of the ProgIds built in StartOT and the name that
    ''' _KillOT and _WaitForOTClose look up.
    ''' </summary>
    Private Const OTPROCESSNAME As String = "OT2016"

    ' The main program's objects by ProgId, from the classes loaded in this process (no COM here).
    Private Function CreateOTObject(ByVal sProgId As String) As Object
        ' The first type found whose first ProgId attribute or full name equals sProgId is created
        ' with its parameterless constructor, and Nothing is returned when no type matches.
        For Each oAsm As Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            Dim aTypes() As Type
            Try
                aTypes = oAsm.GetTypes()
            Catch ex As Reflection.ReflectionTypeLoadException
                ' An assembly whose types cannot all be loaded is skipped whole, even if the
                ' wanted type in it would load.
                Continue For
            End Try
            For Each t As Type In aTypes
                Dim aAttr() As Object = t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False)
                ' For example, "OT2016.CCtrlSignalWatch" matches a class carrying that ProgId or a
                ' class whose namespace-qualified name is exactly that.
                If (aAttr.Length > 0 AndAlso DirectCast(aAttr(0), Runtime.InteropServices.ProgIdAttribute).Value = sProgId) OrElse t.FullName = sProgId Then
                    Return Activator.CreateInstance(t)
                End If
            Next
        Next
        Return Nothing
    End Function

    Public Function StartOT() As Boolean
        If OTStarted() Then Return True
        _LogActionOP(TL("Starting OT ..."), enuLogImportance.enuInformation)
        ' TryCast yields Nothing when no type is found or it lacks the interface, so such failures
        ' reach the OTStarted check below instead of throwing.
        goWalkForward = TryCast(CreateOTObject(OTPROCESSNAME & ".CCtrlWalkforward"), IOTWalkForward)
        goSignalWatch = TryCast(CreateOTObject(OTPROCESSNAME & ".CCtrlSignalWatch"), IOTSignalWatch)
        If Not OTStarted() Then
            ' Both globals are cleared so that one created object is not left without the other.
            goWalkForward = Nothing : goSignalWatch = Nothing
            _LogActionOP(TL("OT could not be started!"), enuLogImportance.enuCritical)
            Return False
        End If
        _LogActionOP(TL("OT started."), enuLogImportance.enuInformation)
        Return True
    End Function

    Public Function OpenProfile(ByVal sProfile As String) As Boolean
        If Not OTStarted() Then
            _LogActionOP(TL("Cannot open profile %1, without starting OT!. Call StartOT() first!", sProfile), enuLogImportance.enuCritical)
            Return False
        End If
        If goWalkForward.OpenProfile(sProfile) Then
            _LogActionOP(TL("Profile %1 opened.", sProfile), enuLogImportance.enuInformation)
            Return True
        End If
        _LogActionOP(TL("Profile %1 could not be opened!", sProfile), enuLogImportance.enuCritical)
        Return False
    End Function

    ' Closes the main program (when bForce also ends its process) and waits up to nWaitSec seconds.
    Public Sub _KillOT(ByVal bForce As Boolean, ByVal nWaitSec As Integer)
        If goWalkForward IsNot Nothing Then
            Try
                ' Any exception from CloseOT is swallowed so the wait and the forced kill still
                ' run.
                goWalkForward.CloseOT(enumShutdownMethod.OTClosedByOmniPilot)
            Catch ex As Exception
            End Try
        End If
        ' Without bForce a timeout is ignored, and the globals are cleared below even while
        ' processes may still be running.
        If Not _WaitForOTClose(nWaitSec) AndAlso bForce Then
            For Each p As Process In Process.GetProcessesByName(OTPROCESSNAME)
                ' Every process with that name is killed, not only one created from here.
                p.Kill()
            Next
        End If
        goWalkForward = Nothing : goSignalWatch = Nothing
    End Sub

    Public Function _WaitForOTClose(ByVal nWaitSec As Integer) As Boolean
        ' With nWaitSec at 0 or below, any running process makes this return False on the first
        ' check; with 5, it polls about every 100 ms for roughly 5 seconds.
        Dim tEnd As Date = Now.AddSeconds(nWaitSec)
        Do While Process.GetProcessesByName(OTPROCESSNAME).Length > 0
            If Now > tEnd Then Return False
            Threading.Thread.Sleep(100)
            ' Pumping messages keeps the UI responsive while this thread sleeps.
            Application.DoEvents()
        Loop
        Return True
    End Function

End Module
