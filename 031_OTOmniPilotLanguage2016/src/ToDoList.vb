' Exposes scriptable entry points that each start one kind of to-do-list run on the shared
' goWalkForward object and then wait for it to finish. Every public method follows the same
' pattern. It refuses with a critical log entry unless OTStarted() is true and, except in
' UpdatePortfolio, a profile is open. It then calls goWalkForward.RunToDo with its own set of
' thirteen Boolean flags, or RunToDoDefault for Run, and blocks in a polling loop until
' goSignalWatch reports no pending commands. _TrainAI first rewrites training settings in a
' strategy's .ots ini file and reopens the profile before running, and native exceptions that pass
' the filter are logged rather than rethrown.
#If _MINIOT = 0 Then
Imports OTCore
Imports OTEngine
Imports OTNN
Imports OTSymbols
Imports FreeImageAPI
Imports OTFreeImageAPIWrapper
Imports DrasaDex

Public Class ToDoList
    ''' <summary>
    ''' Used as the category argument by the attributes below. It is marked non-CLS-compliant
    ''' because a public identifier that begins with an underscore is not CLS-compliant.
    ''' </summary>
    <CLSCompliant(False)> Public Const _CATEGORY As String = "ToDoList"
    ''' <summary>
    ''' Passed as the last attribute argument of every attributed method; it stays private because
    ''' only the attributes in this class use it.
    ''' </summary>
    Private Const _NAMESPACE As String = "ToDoList"
    <Editor.CProperty("DownloadData", "", _CATEGORY, "", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> <Editor.COTLanguageFunctions()> Public Shared Sub DownloadData()
        ' Handed to the exception filter and appended to the logged stack text, so it starts empty
        ' in case the filter never fills it.
        Dim sStackTrace As String = String.Empty
        Try
            ' The started check comes before the profile check; each failed guard logs with
            ' critical importance and returns without starting any run.
            If OTStarted() = False Then
                _LogActionOP(TL("Cannot call DownloadData, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call DownloadData, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            ' Only the fourth of RunToDo's thirteen positional flags is set here.
            goWalkForward.RunToDo(False, False, False, True, False, False, False, False, False, False, False, False, False)

            ' Blocks until the queued work drains: it polls every 100 ms and pumps Windows
            ' messages with DoEvents so the UI thread keeps processing while the caller waits. The
            ' loop ends at once if goSignalWatch is Nothing, and it never returns while
            ' CommandCount stays above zero.
            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            ' Err.Number and Err.Description reflect the caught exception; the managed stack trace
            ' and the native stack text are joined with a blank line between them.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub

    ''' <summary>
    ''' With no arguments this sets the seventh and ninth RunToDo flags, so it behaves like
    ''' Analyze(False, True).
    ''' </summary>
    <Editor.CProperty("Analyze", "", ToDoList._CATEGORY, "", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> <Editor.COTLanguageFunctions()> Public Shared Sub Analyze()
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(DrasaDex.modLocalize.TL("Cannot call Analyze, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call Analyze, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDo(False, False, False, False, False, False, True, False, True, False, False, False, False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
    
    ''' <summary>
    ''' Passes the same flags as the parameterless Analyze, except that the eighth flag takes
    ''' bForcedForAllSymbols; Analyze(True) therefore equals Analyze(True, True).
    ''' </summary>
    <Editor.COTLanguageFunctions()> <Editor.CProperty("Analyze", "", ToDoList._CATEGORY, "ForForAllSymbols", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> _
    Public Shared Sub Analyze(ByVal bForcedForAllSymbols As Boolean)
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(DrasaDex.modLocalize.TL("Cannot call Analyze, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call Analyze, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDo(False, False, False, False, False, False, True, bForcedForAllSymbols, True, False, False, False, False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
    ''' <summary>
    ''' The most general overload: the seventh flag is always set, and the eighth and ninth come
    ''' from the two arguments. For example, Analyze(False, False) passes True, False, False in
    ''' those three positions.
    ''' </summary>
    <Editor.COTLanguageFunctions()> <Editor.CProperty("Analyze", "", _CATEGORY, "ForcedForAllSymbols, CurrentListOnly", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> _
    Public Shared Sub Analyze(ByVal bForcedForAllSymbols As Boolean, ByVal bCurrentListOnly As Boolean)
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(DrasaDex.modLocalize.TL("Cannot call Analyze, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call Analyze, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDo(False, False, False, False, False, False, True, bForcedForAllSymbols, bCurrentListOnly, False, False, False, False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
    ''' <summary>
    ''' Calls RunToDoDefault(False) instead of passing an explicit flag set, so goWalkForward
    ''' decides which steps run.
    ''' </summary>
    <Editor.CProperty("Run", "", _CATEGORY, "", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> <Editor.COTLanguageFunctions()> Public Shared Sub Run()
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(TL("Cannot call ToDoList.Run, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call ToDoList.Run, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDoDefault(False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
    ''' <summary>
    ''' Sets only the first RunToDo flag.
    ''' </summary>
    <Editor.CProperty("UpdateCOT", "", ToDoList._CATEGORY, "", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> <Editor.COTLanguageFunctions()> Public Shared Sub UpdateCOT()
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(TL("Cannot call UpdateCOT, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call UpdateCOT, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDo(True, False, False, False, False, False, False, False, False, False, False, False, False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the fifth RunToDo flag.
    ''' </summary>
    <Editor.COTLanguageFunctions()> <Editor.CProperty("UpdateLists", "", _CATEGORY, "", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> _
    Public Shared Sub UpdateLists()
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(TL("Cannot call UpdateLists, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call UpdateLists, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDo(False, False, False, False, True, False, False, False, False, False, False, False, False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other public methods, this one requires only that OT is started, not that a
    ''' profile is open. It sets only the second RunToDo flag.
    ''' </summary>
    <Editor.CProperty("UpdatePortfolio", "", ToDoList._CATEGORY, "", "", "", Editor.CProperty.enuLongsShorts.Long, _NAMESPACE)> <Editor.COTLanguageFunctions()> Public Shared Sub UpdatePortfolio()
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(TL("Cannot call UpdatePortfolio, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            goWalkForward.RunToDo(False, True, False, False, False, False, False, False, False, False, False, False, False)

            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other methods here, this one has no editor attributes. It writes the training
    ''' settings into twenty sections of the strategy file and reopens the profile. It then runs
    ''' with the ninth, tenth and thirteenth flags set.
    ''' </summary>
    Public Shared Sub _TrainAI(sStrategy As String, bBackTest As Boolean, nNumBars As Integer, dEndDate As DateTime, bCollectOnly As Boolean)
        Dim sStackTrace As String = String.Empty
        Try
            If OTStarted() = False Then
                _LogActionOP(TL("Cannot call TrainAI, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If
            If ProfileIsOpen() = False Then
                _LogActionOP(TL("Cannot call TrainAI, without an open profile!"), _CMisc.enuLogImportance.enuCritical) : Return
            End If

            ' The outer loop runs over ten indices and the inner loop over two section prefixes,
            ' giving 10 × 2 = 20 sections. They are named "NN Score", "NN Score1" … "NN Score9"
            ' and "Consensus", "Consensus1" … "Consensus9", because index 0 gets no suffix.
            For nIdx As Integer = 0 To 9
                For nModel As Integer = 0 To 1
                    Dim sKey As String
                    If nModel = 0 Then sKey = "NN Score" Else sKey = "Consensus"
                    ' The file path is AppPath\Strategies\<sStrategy>.ots. For sStrategy "Alpha",
                    ' nIdx 3 and nModel 1, the section is "Consensus3" in Strategies\Alpha.ots.
                    Dim oIni As New OTUtility2016.CIni(OTUtility2016.modAppUtils.AppPath & "\Strategies\" & sStrategy & ".ots", sKey & CStr(IIf(nIdx = 0, "", nIdx))) 'we initialize all scores with that script and then we change whichever is needed.
                    ' The same back-test flag, bar count and end date are written to every
                    ' section, so all twenty sections share one training period.
                    oIni.SaveData("TrainPeriod", "BackTest", bBackTest)
                    oIni.SaveData("TrainPeriod", "NumBars", nNumBars)
                    oIni.SaveData("TrainPeriod", "LastDate", dEndDate)
                    ' Sample collection is switched on in every section whatever the arguments.
                    ' Training is switched on only when bCollectOnly is False, so bCollectOnly
                    ' True yields Collect = True and Value = False.
                    oIni.SaveData("Samples", "Collect", True)
                    oIni.SaveData("Train", "Value", Not bCollectOnly)
                    ' Disposed inside the loop, so each section object is finished before the next
                    ' one is created.
                    oIni.Dispose()
                Next
            Next

            ' Runs after all twenty sections are written and before RunToDo, so the profile is
            ' reloaded only once the strategy file holds its new settings.
            goWalkForward.ReOpenProfile()
            ' Sets the ninth, tenth and thirteenth flags; the ninth is the same position Analyze
            ' uses for bCurrentListOnly.
            goWalkForward.RunToDo(False, False, False, False, False, False, False, False, True, True, False, False, True)

            ' Uses the same wait as the other methods, so _TrainAI returns only after the command
            ' queue is empty or goSignalWatch is Nothing.
            While Not goSignalWatch Is Nothing AndAlso goSignalWatch.CommandCount > 0
                System.Threading.Thread.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            End While
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStackTrace, False)
        End Try
    End Sub
End Class
#End If
