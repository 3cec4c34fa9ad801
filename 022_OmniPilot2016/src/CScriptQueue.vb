Imports System.Threading
Imports DrasaDex
Imports OTOmniPilotLanguage2016

' A queue of script events worked off by its own CWorker thread. It is the host of the script's subscriptions
' (OmniPilot.OnTime/OnEvery/OnSignal/...): due times and the main program's signal notifications put events in.
Friend Class CScriptQueue
    Implements INSAnalyzeNotify

    ''' <summary>
    ''' NoEvent is only what Dequeue returns when the queue is empty; it is never queued.
    ''' </summary>
    Friend Enum enuScriptEvent
        NoEvent
        OnStart
        OnTime
        OnEvery
        OnSignal
        OnOrder
        OnAlert
        OnBroker
        OnPosition
    End Enum

    ''' <summary>
    ''' Each record fills only the delegate and objects of its own event kind; the other fields stay
    ''' Nothing.
    ''' </summary>
    Friend Structure TypeScriptEvent
        Dim nEvent As enuScriptEvent
        Dim delOnTime As OmniPilot.DelegateOnTime
        Dim delOnEvery As OmniPilot.DelegateOnEvery
        Dim delOnSignal As OmniPilot.DelegateOnSignal
        Dim delOnOrder As OmniPilot.DelegateOnOrder
        Dim delOnAlert As OmniPilot.DelegateOnAlert
        Dim delOnBroker As OmniPilot.DelegateOnBroker
        Dim delOnPosition As OmniPilot.DelegateOnPosition
        Dim oSymbol As SymbolObject
        Dim oSignal As SignalObject
        Dim oOrder As OrderObject
        Dim oAlert As AlertObject
        Dim oPosition As PositionObject
        Dim sBroker As String
    End Structure

    ' A time subscription: OnTime fires daily at its time of day, OnEvery every interval.
    Private Class CTimed
        Public delOnTime As OmniPilot.DelegateOnTime
        Public delOnEvery As OmniPilot.DelegateOnEvery
        Public tsInterval As TimeSpan
        ''' <summary>
        ''' The next due time; TimerTick pushes it forward by tsInterval after queuing an event.
        ''' </summary>
        Public dNext As Date
    End Class

    Private ReadOnly msName As String
    ''' <summary>
    ''' This queue also serves as the lock for mcolTimed and mcolSubscribers, so all three are read
    ''' and changed only under SyncLock mcolQueue.
    ''' </summary>
    Private ReadOnly mcolQueue As New Queue(Of TypeScriptEvent)
    ''' <summary>
    ''' Handed to the worker. StartScript sets it and StopScript resets it.
    ''' </summary>
    Private ReadOnly moSignalEvent As New ManualResetEvent(False)
    Private ReadOnly mcolTimed As New List(Of CTimed)
    ''' <summary>
    ''' Holds delegates of several kinds together; NotifyVote picks out the signal delegates by
    ''' their type.
    ''' </summary>
    Private ReadOnly mcolSubscribers As New List(Of [Delegate])
    Private moTimer As Timer
    Private moWorker As CWorker

    Friend Sub New(ByVal sName As String)
        msName = sName
    End Sub

    Friend ReadOnly Property Name As String
        Get
            Return msName
        End Get
    End Property

    Friend ReadOnly Property Count As Integer
        Get
            SyncLock mcolQueue
                Return mcolQueue.Count
            End SyncLock
        End Get
    End Property

    Friend Function Dequeue() As TypeScriptEvent
        SyncLock mcolQueue
            ' An empty queue returns a NoEvent record instead of throwing, so callers can poll
            ' without checking Count first.
            If mcolQueue.Count = 0 Then Return New TypeScriptEvent With {.nEvent = enuScriptEvent.NoEvent}
            Return mcolQueue.Dequeue()
        End SyncLock
    End Function

    Friend Sub Enqueue(ByVal tEvent As TypeScriptEvent)
        SyncLock mcolQueue
            mcolQueue.Enqueue(tEvent)
        End SyncLock
    End Sub

    ' Empties the queue and drops the subscriptions of an earlier run.
    Friend Sub ClearQueue()
        SyncLock mcolQueue
            mcolQueue.Clear()
            ' Subscriptions go under the same lock as the queue, so a timer tick or vote cannot
            ' refill the queue from the old run's subscribers midway through.
            mcolTimed.Clear()
            mcolSubscribers.Clear()
        End SyncLock
    End Sub

    Friend Sub OnStart()
        Enqueue(New TypeScriptEvent With {.nEvent = enuScriptEvent.OnStart})
    End Sub

    ' Starts the worker on the script's module (named after the script file).
    Friend Sub StartScript(ByVal sFile As String)
        ' Backslashes become forward slashes before the extension is cut off, so
        ' "Scripts\Trend.vb" yields "Trend" before ScriptNameFix.
        moWorker = New CWorker(Me, moSignalEvent, OTVBA2016.CIDE.ScriptNameFix(IO.Path.GetFileNameWithoutExtension(sFile.Replace("\", "/"))))
        ' Signal votes reach this queue only if the signal watch exists when the script starts.
        If OTOmniPilotLanguage2016.modMain.goSignalWatch IsNot Nothing Then OTOmniPilotLanguage2016.modMain.goSignalWatch.SubscribeAnalyzeNotification(Me, Name)
        moSignalEvent.Set()
        ' Due times are checked every 200 ms, so OnTime and OnEvery events can be queued up to
        ' that much late.
        moTimer = New Timer(AddressOf TimerTick, Nothing, 200, 200)
    End Sub

    Friend Sub StopScript(ByVal bCloseWindows As Boolean, ByVal hWnd As IntPtr)
        ' The timer goes first, so no timed events are queued once stopping has begun.
        If moTimer IsNot Nothing Then moTimer.Dispose() : moTimer = Nothing
        moSignalEvent.Reset()
        If moWorker IsNot Nothing Then moWorker.ThreadStop(bCloseWindows, hWnd)
    End Sub

    Friend ReadOnly Property ThreadStopped As Boolean
        Get
            ' Tests the Stopped and Aborted bits of the state flags; with no worker at all, the
            ' queue counts as stopped.
            Return moWorker Is Nothing OrElse (moWorker.ThreadState And (ThreadState.Stopped Or ThreadState.Aborted)) <> 0
        End Get
    End Property

    Friend ReadOnly Property Running As Boolean
        Get
            Return Not ThreadStopped
        End Get
    End Property

    Private Sub TimerTick(ByVal state As Object)
        SyncLock mcolQueue
            For Each t As CTimed In mcolTimed
                ' Missed periods collapse into one event. For example, with an interval of 1
                ' minute, dNext at 10:00 and a tick at 10:03:30, one event is queued and dNext
                ' steps through 10:01, 10:02 and 10:03 to 10:04.
                If Now >= t.dNext Then
                    ' The kind is chosen by which delegate the entry holds; an OnTime entry never
                    ' has delOnEvery set.
                    mcolQueue.Enqueue(New TypeScriptEvent With {.nEvent = If(t.delOnTime IsNot Nothing, enuScriptEvent.OnTime, enuScriptEvent.OnEvery), .delOnTime = t.delOnTime, .delOnEvery = t.delOnEvery})
                    Do While t.dNext <= Now
                        t.dNext = t.dNext.Add(t.tsInterval)
                    Loop
                End If
            Next
        End SyncLock
    End Sub

#Region " Subscriptions (OmniPilot._InitializeOTSubscribe) "

    Friend Sub SubscribeOnTime(ByVal bSubscribe As Boolean, ByVal dTime As Date, ByVal delCallback As OmniPilot.DelegateOnTime)
        SyncLock mcolQueue
            ' Drops any entry with the same delegate and time of day, so subscribing twice keeps
            ' one entry and unsubscribing only removes it.
            mcolTimed.RemoveAll(Function(t) t.delOnTime IsNot Nothing AndAlso t.delOnTime.Equals(delCallback) AndAlso t.dNext.TimeOfDay = dTime.TimeOfDay)
            If Not bSubscribe Then Exit Sub
            Dim dNext As Date = Today.Add(dTime.TimeOfDay)
            ' A time already past today moves to tomorrow. Subscribing for 09:00 at 10:00 first
            ' fires at 09:00 the next day.
            If dNext < Now Then dNext = dNext.AddDays(1)
            mcolTimed.Add(New CTimed With {.delOnTime = delCallback, .tsInterval = TimeSpan.FromDays(1), .dNext = dNext})
        End SyncLock
    End Sub

    Friend Sub SubscribeOnEvery(ByVal bSubscribe As Boolean, ByVal tsInterval As TimeSpan, ByVal delCallback As OmniPilot.DelegateOnEvery)
        SyncLock mcolQueue
            mcolTimed.RemoveAll(Function(t) t.delOnEvery IsNot Nothing AndAlso t.delOnEvery.Equals(delCallback) AndAlso t.tsInterval = tsInterval)
            ' The first firing comes one full interval after subscribing, not immediately.
            If bSubscribe Then mcolTimed.Add(New CTimed With {.delOnEvery = delCallback, .tsInterval = tsInterval, .dNext = Now.Add(tsInterval)})
        End SyncLock
    End Sub

    ' Signal, order, alert, broker and position callbacks; signals arrive through INSAnalyzeNotify.NotifyVote.
    Private Sub Subscribe(ByVal bSubscribe As Boolean, ByVal delCallback As [Delegate])
        SyncLock mcolQueue
            ' Removing first means a repeated subscribe keeps the delegate only once. Removing a
            ' delegate that is not in the list changes nothing.
            mcolSubscribers.Remove(delCallback)
            If bSubscribe Then mcolSubscribers.Add(delCallback)
        End SyncLock
    End Sub

    Friend Sub SubscribeOnSignal(ByVal bSubscribe As Boolean, ByVal delCallback As OmniPilot.DelegateOnSignal)
        Subscribe(bSubscribe, delCallback)
    End Sub

    Friend Sub SubscribeOnOrder(ByVal bSubscribe As Boolean, ByVal delCallback As OmniPilot.DelegateOnOrder, ByVal nType As OmniPilot._enumOrderEventType)
        Subscribe(bSubscribe, delCallback)
    End Sub

    Friend Sub SubscribeOnAlert(ByVal bSubscribe As Boolean, ByVal delCallback As OmniPilot.DelegateOnAlert)
        Subscribe(bSubscribe, delCallback)
    End Sub

    Friend Sub SubscribeOnBroker(ByVal bSubscribe As Boolean, ByVal delCallback As OmniPilot.DelegateOnBroker, ByVal nType As OmniPilot._enumBrokerEventType)
        Subscribe(bSubscribe, delCallback)
    End Sub

    Friend Sub SubscribeOnPosition(ByVal bSubscribe As Boolean, ByVal delCallback As OmniPilot.DelegateOnPosition, ByVal nType As OmniPilot._enumPositionEventType)
        Subscribe(bSubscribe, delCallback)
    End Sub

#End Region

#Region " INSAnalyzeNotify "

    Private ReadOnly Property INSAnalyzeNotify_Name As String Implements INSAnalyzeNotify.Name
        Get
            Return "OmniPilot2016.CScriptQueue: " & msName
        End Get
    End Property

    Private Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer, ByVal nCurrentSignalEnum As enuSignals, ByVal nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote
        SyncLock mcolQueue
            ' Each signal subscriber gets its own event, so one vote with two subscribers queues
            ' two events sharing the same symbol and signal values.
            For Each del As OmniPilot.DelegateOnSignal In mcolSubscribers.OfType(Of OmniPilot.DelegateOnSignal)()
                mcolQueue.Enqueue(New TypeScriptEvent With {.nEvent = enuScriptEvent.OnSignal, .delOnSignal = del, .oSymbol = New SymbolObject(sSymbol, sCountry),
                    .oSignal = New SignalObject(sStrategy, sProfile, nPeriodicity, nCompression, nCurrentSignal, nCurrentAdv, nPreviousSignal, nPreviousAdv)})
            Next
        End SyncLock
    End Sub

    Private Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern
    End Sub

    Private Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle
    End Sub

#End Region

End Class
