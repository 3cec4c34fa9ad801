Option Strict On
Option Explicit On

Imports DrasaDex

' The rest of DrasaDex.IOTProcessStatus for CBusy, which has no main window: the window and timer
' settings keep the value they are given, MousePointer is the busy pointer.
Partial Public Class CBusy

    ''' <summary>
    ''' Completes the main-window part of IOTProcessStatus for an object with no window of its own.
    ''' The handle and name are empty, the window counts as always enabled, the status bar has no
    ''' size, and ZOrder does nothing. The position, size, state, timer and menu settings are
    ''' auto-properties that keep what they are given, and MDIMove sets the four position values at
    ''' once. MousePointer reads and writes Pointer, and MDIActiveForm returns the application's
    ''' active form.
    ''' </summary>
    Private ReadOnly Property MDIName() As String Implements IOTProcessStatus.MDIName
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' 0 stands for no window handle.
    ''' </summary>
    Private ReadOnly Property MDIhWnd() As Integer Implements IOTProcessStatus.MDIhWnd
        Get
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' Stored only: nothing is moved or resized, so a later get returns the value set, or 0 before
    ''' any set.
    ''' </summary>
    Private Property MDILeft() As Single Implements IOTProcessStatus.MDILeft
    Private Property MDITop() As Single Implements IOTProcessStatus.MDITop
    Private Property MDIWidth() As Single Implements IOTProcessStatus.MDIWidth
    Private Property MDIHeight() As Single Implements IOTProcessStatus.MDIHeight
    Private Property MDIWindowState() As FormWindowState Implements IOTProcessStatus.MDIWindowState
    Private Property MDIVisible() As Boolean Implements IOTProcessStatus.MDIVisible
    Private ReadOnly Property MDIEnabled() As Boolean Implements IOTProcessStatus.MDIEnabled
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' With no window there is nothing to reorder, so the order asked for is ignored.
    ''' </summary>
    Private Sub ZOrder(ByVal nOrder As Integer) Implements IOTProcessStatus.ZOrder
    End Sub
    Private Function MDIActiveForm() As Form Implements IOTProcessStatus.MDIActiveForm
        ' Nothing when no form of this application is active, as when another program has the
        ' focus.
        Return Form.ActiveForm
    End Function
    Private Sub MDIMove(ByVal fLeft As Single, ByVal fTop As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTProcessStatus.MDIMove
        MDILeft = fLeft : MDITop = fTop : MDIWidth = fWidth : MDIHeight = fHeight
    End Sub
    Private ReadOnly Property MDIScaleWidth() As Single Implements IOTProcessStatus.MDIScaleWidth
        Get
            ' No scale conversion: the scale size is the last width that MDIWidth or MDIMove
            ' stored.
            Return MDIWidth
        End Get
    End Property
    Private ReadOnly Property MDIScaleHeight() As Single Implements IOTProcessStatus.MDIScaleHeight
        Get
            Return MDIHeight
        End Get
    End Property
    Private Property MousePointer() As enuMousePointers Implements IOTProcessStatus.MousePointer
        Get
            ' Both directions go through Pointer, so the interface and CBusy's own code see one
            ' pointer value.
            Return Pointer
        End Get
        Set(ByVal nPointer As enuMousePointers)
            Pointer = nPointer
        End Set
    End Property
    ''' <summary>
    ''' Timer settings are kept but drive no timer: enabling one starts nothing, and an interval is
    ''' only read back.
    ''' </summary>
    Private Property tmrAnimationEnabled() As Boolean Implements IOTProcessStatus.tmrAnimationEnabled
    Private Property tmrAnimationInterval() As Integer Implements IOTProcessStatus.tmrAnimationInterval
    Private Property tmrGameEnabled() As Boolean Implements IOTProcessStatus.tmrGameEnabled
    Private Property tmrGameInterval() As Integer Implements IOTProcessStatus.tmrGameInterval
    Private Property tmrPeriodicTasksEnabled() As Boolean Implements IOTProcessStatus.tmrPeriodicTasksEnabled
    Private Property tmrPeriodicTasksInterval() As Integer Implements IOTProcessStatus.tmrPeriodicTasksInterval
    Private Property tmrProcessCmdsEnabled() As Boolean Implements IOTProcessStatus.tmrProcessCmdsEnabled
    Private Property tmrProcessCmdsInterval() As Integer Implements IOTProcessStatus.tmrProcessCmdsInterval
    Private Property tmrProcessSymbolEnabled() As Boolean Implements IOTProcessStatus.tmrProcessSymbolEnabled
    Private Property tmrProcessSymbolInterval() As Integer Implements IOTProcessStatus.tmrProcessSymbolInterval
    Private Property tmrSimulationModeEnabled() As Boolean Implements IOTProcessStatus.tmrSimulationModeEnabled
    Private Property tmrSimulationModeInterval() As Integer Implements IOTProcessStatus.tmrSimulationModeInterval
    Private Property tmrTestingEnabled() As Boolean Implements IOTProcessStatus.tmrTestingEnabled
    Private Property tmrTestingInterval() As Integer Implements IOTProcessStatus.tmrTestingInterval
    Private Property tmrTestingTag() As Integer Implements IOTProcessStatus.tmrTestingTag
    Private Property tmrTestVisibleDelayEnabled() As Boolean Implements IOTProcessStatus.tmrTestVisibleDelayEnabled
    Private Property tmrTestVisibleDelayInterval() As Integer Implements IOTProcessStatus.tmrTestVisibleDelayInterval
    ''' <summary>
    ''' Menu states are kept the same way, with no menu behind them.
    ''' </summary>
    Private Property mnuFileEnabled() As Boolean Implements IOTProcessStatus.mnuFileEnabled
    Private Property mnuWindowEnabled() As Boolean Implements IOTProcessStatus.mnuWindowEnabled
    Private Property mnuModeEnabled() As Boolean Implements IOTProcessStatus.mnuModeEnabled
    Private Property mnuTestVisible() As Boolean Implements IOTProcessStatus.mnuTestVisible
    Private Property mnuDebugVisible() As Boolean Implements IOTProcessStatus.mnuDebugVisible
    Private Property mnuStrategyFinderVisible() As Boolean Implements IOTProcessStatus.mnuStrategyFinderVisible
    Private ReadOnly Property SBHeight() As Single Implements IOTProcessStatus.SBHeight
        Get
            ' A status bar of zero height at top 0, so callers laying out by it lose no space.
            Return 0
        End Get
    End Property
    Private ReadOnly Property SBTop() As Single Implements IOTProcessStatus.SBTop
        Get
            Return 0
        End Get
    End Property

End Class
