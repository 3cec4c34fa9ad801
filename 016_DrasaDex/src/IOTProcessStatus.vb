Option Explicit On

<System.Runtime.InteropServices.Guid(IOTProcessStatusGUID)>
Public Interface IOTProcessStatus
    ReadOnly Property MDIName() As String
    ReadOnly Property MDIhWnd() As Integer
    ''' <summary>
    ''' MDILeft, MDITop, MDIWidth and MDIHeight are each settable on their own; MDIMove takes all
    ''' four in one call.
    ''' </summary>
    Property MDILeft() As Single
    Property MDITop() As Single
    Property MDIWidth() As Single
    Property MDIHeight() As Single
    Property MDIWindowState() As System.Windows.Forms.FormWindowState
    Property MDIVisible() As Boolean
    ReadOnly Property MDIEnabled() As Boolean
    Sub ZOrder(ByVal nOrder As Integer)
    ''' <summary>
    ''' MDIActiveForm returns a Windows Forms Form.
    ''' </summary>
    Function MDIActiveForm() As System.Windows.Forms.Form
    Sub MDIMove(ByVal fLeft As Single, ByVal fTop As Single, ByVal fWidth As Single, ByVal fHeight As Single)
    Sub CancelProcess()
    Sub ProcessError(ByVal sErrorMessage As String)
    ''' <summary>
    ''' The Process properties are read-write; ProcessPercent and ProcessMinorPercent are Singles.
    ''' </summary>
    Property ProcessMajor() As String
    Property ProcessPercent() As Single
    Property ProcessMinorPercent() As Single
    Property ProcessIsDone() As Boolean
    ''' <summary>
    ''' AnalyzeTime and PatternsTime each take an Integer count of milliseconds.
    ''' </summary>
    Sub AnalyzeTime(ByVal nNumMiliSeconds As Integer)
    Sub PatternsTime(ByVal nNumMiliSeconds As Integer)
    Sub DebugStats(ByVal sStats As String)
    Property ProcessIsCancelable() As Boolean
    Property ProcessIsCanceled() As Boolean
    Sub PauseQueue(ByVal bPause As Boolean)
    ''' <summary>
    ''' DoEvents takes a bPauseQueue flag, while PauseQueue takes its pause flag as a separate call.
    ''' </summary>
    Sub DoEvents(ByVal bPauseQueue As Boolean)
    Sub PauseDataServer(ByVal bPause As Boolean)
    Sub RTTimeSinceLastUpdate(ByVal nNumSecond As Integer)
    ReadOnly Property MDIScaleWidth() As Single
    ReadOnly Property MDIScaleHeight() As Single
    Property MousePointer() As enuMousePointers
    ''' <summary>
    ''' Each timer is exposed as an Enabled and Interval pair, both read-write. tmrTestingTag adds
    ''' an Integer tag for the testing timer.
    ''' </summary>
    Property tmrAnimationEnabled() As Boolean
    Property tmrAnimationInterval() As Integer
    Property tmrGameEnabled() As Boolean
    Property tmrGameInterval() As Integer
    Property tmrPeriodicTasksEnabled() As Boolean
    Property tmrPeriodicTasksInterval() As Integer
    Property tmrProcessCmdsEnabled() As Boolean
    Property tmrProcessCmdsInterval() As Integer
    Property tmrProcessSymbolEnabled() As Boolean
    Property tmrProcessSymbolInterval() As Integer
    Property tmrSimulationModeEnabled() As Boolean
    Property tmrSimulationModeInterval() As Integer
    Property tmrTestingEnabled() As Boolean
    Property tmrTestingInterval() As Integer
    Property tmrTestingTag() As Integer
    Property tmrTestVisibleDelayEnabled() As Boolean
    Property tmrTestVisibleDelayInterval() As Integer
    ''' <summary>
    ''' The menu properties are Booleans, some for Enabled and some for Visible.
    ''' </summary>
    Property mnuFileEnabled() As Boolean
    Property mnuWindowEnabled() As Boolean
    Property mnuModeEnabled() As Boolean
    Property mnuTestVisible() As Boolean
    Property mnuDebugVisible() As Boolean
    Property mnuStrategyFinderVisible() As Boolean
    ''' <summary>
    ''' SBHeight and SBTop are read-only Singles.
    ''' </summary>
    ReadOnly Property SBHeight() As Single
    ReadOnly Property SBTop() As Single
    Property GameSymbol() As String
End Interface
