Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Threading
Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' Test helpers that drive OT from a script, plus an analyze-notification sink. Every member
''' catches only the exceptions that FilterNativeException accepts; any other exception propagates
''' to the caller.
''' </summary>
<System.CLSCompliant(False)> _
Public Class _CTest
    Implements DrasaDex.INSAnalyzeNotify

    '########################################
    '#### HangOT
    '#### test hanging of OT
    '########################################
    Public Shared Sub _HangOT(ByVal sProfile As String)

        Dim sNativeExceptionInfo As String = String.Empty

        ' Static inside a Shared method gives one variable shared by all calls, so the
        ' signal-watch reference stays held after the method returns until the next call replaces
        ' it.
        Static sig As IOTSignalWatch
        Dim bDeep As Boolean
        Dim bIsBusy As Boolean

        ' The When filter runs before the stack unwinds, while Marshal.GetExceptionPointers still
        ' describes the faulting exception. An exception it accepts is logged, and the method then
        ' returns normally.
        Try
            ' Any running instance is killed first, so the hang is induced on a fresh start with
            ' the requested profile loaded.
            _CMisc._KillOT(True, 5)
            _CMisc.StartOT()
            _CMisc.OpenProfile(sProfile)
            sig = goSignalWatch

            goWalkForward.CloseOT(enumShutdownMethod.enuHang)

            ' Waits 5 seconds (5000 ms) so the requested hang can take hold before the status is
            ' queried and the log line reports OT as hung.
            Thread.Sleep(5000)

            goWalkForward.OTStatus(bDeep, bIsBusy)
            _LogActionOP(TL("_HangOT: OT should now be in a hung state."), _CMisc.enuLogImportance.enuInformation)
            Return

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    '########################################
    '#### CloseProfile
    '#### closes the currently open profile
    '########################################
    Public Shared Sub _CloseProfile()

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            _LogActionOP(TL("CloseProfile:"), _CMisc.enuLogImportance.enuInformation)

            ' Returns without touching goSignalWatch when OT is not running. The log entry above
            ' is written either way.
            If Not OTStarted() Then Return

            goSignalWatch.CloseProfile()
            Return

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    '########################################
    '#### TestMisc
    '#### not used
    '########################################
    Public Shared Sub _TestMisc()

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim bOk As Boolean

            ' Same guard as in _CloseProfile: none of the calls below run unless OT is started.
            If Not OTStarted() Then Return

            goWalkForward.CloseOpenProfileWindow()
            goWalkForward.OTStatus(bOk, bOk)
            bOk = goSignalWatch.ProcessIsCancellable()
            goSignalWatch.CancelProcess()
            ' Each call registers a new _CTest instance under the name "_CTest".
            goSignalWatch.SubscribeAnalyzeNotification(New _CTest, "_CTest")

            Return

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    '#############################################################################
    ' INotify Implementation
    ' not used
    '#############################################################################
    Public ReadOnly Property Name() As String Implements INSAnalyzeNotify.Name

        Get

            Dim sNativeExceptionInfo As String = String.Empty

            Try
                ' Fixed identifier. Exit Property returns the value just assigned.
                Name = "NSOmniPilotLanguage._CTest"
                Exit Property
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

            End Try

        End Get

    End Property

    ''' <summary>
    ''' The body only returns, so vote notifications are accepted and discarded.
    ''' </summary>
    Public Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalUnMasked As Integer, ByVal nPreviousSignalUnMasked As Integer, ByVal nCurrentSignalEnum As enuSignals, ByVal nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    ''' <summary>
    ''' tPatternInfo is ByRef but never touched, so the caller's array comes back unchanged.
    ''' </summary>
    Public Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

    'called right before the current signal update flushes the current queue, meaning
    'the end of an on demand update session for OT and immediately before the next current signal update begins
    '(NOTE: this is NOT called when used with the AGS at the current moment, no such notification is issued
    'during an AGS update session . . . it is only triggered from the HistSim update sessions that follow the AGS
    '(such as a symbol list update with regular update . . . it does trigger after the current signal hist sim
    'completes.
    Public Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Return

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            'If this procedure is not supposed to throw exceptions, just eat/log the exception as normal:
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)

        End Try

    End Sub

End Class
