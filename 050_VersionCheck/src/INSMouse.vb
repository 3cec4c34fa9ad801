Option Strict On
Option Explicit On

' The busy-cursor contracts that CBusy implements (VCheck.INSMouse, INSMouseCB, INSMouseForm and
' IOTProcessStatus in modGUIDs); the members are those of CBusy's Implements clauses.

Public Interface INSMouse
    Property DefaultMousePointer() As enuMousePointers
    Sub Reset()
    Sub Done()
    Sub Busy()
    Sub HourGlass()
    Property Pointer() As enuMousePointers
    Property MouseIcon() As System.Windows.Forms.Cursor
    Property Dragging() As Boolean
    Property DropSupported() As Boolean
    Sub AddNotify(ByVal oMouseCB As INSMouseCB, ByVal sKey As String)
    Sub RemoveNotify(ByVal sKey As String)
End Interface

''' <summary>
''' Told of every change of the top pointer.
''' </summary>
Public Interface INSMouseCB
    Sub UpdatePointer(ByVal nPointer As enuMousePointers)
End Interface

''' <summary>
''' The form whose pointer CBusy sets.
''' </summary>
Public Interface INSMouseForm
    Property MousePointer() As enuMousePointers
    Property MouseIcon() As System.Windows.Forms.Cursor
End Interface

Public Interface IOTProcessStatus
    Sub AnalyzeTime(ByVal nNumMiliSeconds As Integer)
    Sub PatternsTime(ByVal nNumMiliSeconds As Integer)
    Sub CancelProcess()
    Sub DebugStats(ByVal sStats As String)
    Sub ProcessError(ByVal sErrorMessage As String)
    Property ProcessIsCancelable() As Boolean
    Property ProcessIsCanceled() As Boolean
    Property ProcessIsDone() As Boolean
    Property ProcessMajor() As String
    Property ProcessMinorPercent() As Single
    Property ProcessPercent() As Single
    Sub RTTimeSinceLastUpdate(ByVal nNumSecond As Integer)
    Sub PauseQueue(ByVal bPause As Boolean)
    Sub DoEvents(ByVal bPauseQueue As Boolean)
    Sub PauseDataServer(ByVal bPause As Boolean)
    Property GameSymbol() As String
End Interface
