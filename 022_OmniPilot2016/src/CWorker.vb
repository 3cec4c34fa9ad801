' Runs queued script events on a dedicated background thread and stops that thread on request. The
' constructor starts the thread at once. WorkIt polls the shared signal event, and while the queue
' holds items ProcessEvent dequeues one event and invokes the matching script handler through
' goIDE. ThreadStop sets a stop flag under moLock and waits for the thread, then aborts it if
' needed. It can close the top-level windows of named processes through EnumWindows and, if the
' thread still lives, close the external application through the object set by SetOTObjects.
Imports DrasaDex
Imports OTOmniPilotLanguage2016
Imports OTUtility2016

Friend Class CWorker

#Region "API Declarations"

    ''' <summary>
    ''' Signature that EnumWindows calls back. lParam carries the address of an unmanaged copy of
    ''' TypeCloseWindows, cast to Integer.
    ''' </summary>
    Private Delegate Function enumWindowsCallBack(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' Filter criteria carried through EnumWindows to CloseAllWindowsCallback. The structure is
    ''' marshalled to unmanaged memory, so the caption is held in a fixed inline buffer.
    ''' </summary>
    Private Structure TypeCloseWindows
        Dim nProcessID As Integer
        Dim hWndIgnore As IntPtr
        ''' <summary>
        ''' A caption longer than the 100-character buffer is truncated when marshalled.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=100)> Dim sCaptionIgnore As String
        ''' <summary>
        ''' When True, only windows with the WS_POPUP style bit are closed.
        ''' </summary>
        Dim bPopupOnly As Boolean
    End Structure

    Private Const GWL_STYLE As Int32 = -16
    Private Const WS_POPUP As Int64 = &H80000000L
    Private Const WS_CHILD As Int64 = &H40000000
    Private Const WS_CAPTION As Int64 = &HC00000  '//WS_BORDER | WS_DLGFRAME
    Private Const WS_BORDER As Int64 = &H800000
    Private Const WM_CLOSE As Int32 = &H10
    Private Const WM_GETTEXT As Int32 = &HD
    <Runtime.InteropServices.DllImport("user32", EntryPoint:="EnumWindows")> Private Shared Function EnumWindows(ByVal lpEnumFunc As enumWindowsCallBack, ByVal lParam As Integer) As Integer
    End Function
    <Runtime.InteropServices.DllImport("user32", EntryPoint:="GetWindowThreadProcessId")> Private Shared Function GetWindowThreadProcessId(ByVal hWnd As IntPtr, ByRef nProcessID As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetWindowLong")> Private Shared Function GetWindowLong(ByVal hWnd As Integer, ByVal nIndex As Int32) As Int32
    End Function
    <Runtime.InteropServices.DllImport("user32", EntryPoint:="IsWindowVisible")> Private Shared Function IsWindowVisible(ByVal hWnd As Integer) As Boolean
    End Function
    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
#End Region

#Region " Constructor "

    ''' <summary>
    ''' The thread starts before this returns, so WorkIt can run before SetOTObjects supplies its
    ''' objects. The queue name is added to the thread name to tell workers apart.
    ''' </summary>
    Friend Sub New(ByVal oQueue As CScriptQueue, ByVal oSignalEvent As System.Threading.ManualResetEvent, ByVal sModule As String)

        msModule = sModule
        moScriptQueue = oQueue
        moSignalEvent = oSignalEvent
        moThread = New Threading.Thread(AddressOf WorkIt)
        moThread.Name = "NSOmniPilot.CWorker: " & oQueue.Name
        moThread.Start()

    End Sub

    ''' <summary>
    ''' WaitForThreadStop uses these to cancel a running signal process, and ThreadStop uses them to
    ''' close the external application. ThreadStop clears both when it finishes.
    ''' </summary>
    Friend Sub SetOTObjects(oSignalWatch As IOTSignalWatch, oWalkForward As IOTWalkForward)
        moSignalWatch = oSignalWatch
        moWalkforward = oWalkForward
    End Sub

#End Region

#Region " Private Variables "

    Private moThread As System.Threading.Thread
    Private moScriptQueue As CScriptQueue
    Private moSignalEvent As System.Threading.ManualResetEvent
    Private msModule As String
    ''' <summary>
    ''' Milliseconds that WorkIt and ThreadStop wait for the lock guarding mbStopThread.
    ''' </summary>
    Private Const READERLOCKTIMEOUT As Int32 = 5000
    Private moLock As New Threading.ReaderWriterLock
    ''' <summary>
    ''' ThreadStop writes this on the caller's thread and WorkIt reads it on the worker thread. Both
    ''' accesses go through moLock.
    ''' </summary>
    Private mbStopThread As Boolean = False
    Private moWalkforward As IOTWalkForward
    Private moSignalWatch As IOTSignalWatch

#End Region

#Region " Properties "

    Friend ReadOnly Property ThreadState() As System.Threading.ThreadState
        Get
            ThreadState = moThread.ThreadState
        End Get
    End Property

#End Region

#Region " Main Function "

    ''' <summary>
    ''' Escalates in steps. It sets the flag, gives the loop 2 seconds to exit, then aborts the
    ''' thread, optionally closes windows and waits 3 more seconds. As a last resort it closes the
    ''' external application. The empty Catch discards every exception along the way.
    ''' </summary>
    Friend Sub ThreadStop(bCloseWindows As Boolean, hWnd As IntPtr)

        Dim bWaitSuccess As Boolean
        Dim hWndNULL As IntPtr

        Try

            If bCloseWindows Then CUtil.LogActionOP(TL("Waiting for script to stop."), _CMisc.enuLogImportance.updated)
            moLock.AcquireWriterLock(READERLOCKTIMEOUT)
            mbStopThread = True
            moLock.ReleaseWriterLock()
            ' With Now fixes the start time once. The loop ends 2 seconds after entry or as soon
            ' as the thread reports Stopped, and checks every 20 ms.
            With Now()
                Do While Now < .AddSeconds(2) And moThread.ThreadState <> Threading.ThreadState.Stopped
                    Threading.Thread.Sleep(20)
                Loop
            End With
            If moThread.ThreadState <> Threading.ThreadState.Stopped Then
                ' Abort interrupts a script that is still running. ProcessEvent catches the
                ' resulting ThreadAbortException.
                moThread.Abort()
            End If
            If bCloseWindows Then
                ' Closes this application's windows except hWnd and any whose caption starts with
                ' the help caption. The next two calls close only popup windows of two other
                ' processes, with no caption exception. hWndNULL is never assigned, so no handle
                ' is excluded there.
                CloseAllWindows(AppName(), hWnd, "OmniPilot Help", False)
                CloseAllWindows("OT2016", hWndNULL, "", True)
                CloseAllWindows("COT2016", hWndNULL, "", True)
            End If
            bWaitSuccess = WaitForThreadStop(3)

            If Not bWaitSuccess Then
                ' Runs only when SetOTObjects supplied a walk-forward object. It closes the
                ' external application, unsubscribes notifications and waits up to 5 seconds for
                ' the close, then gives the worker another 3 seconds.
                If moWalkforward IsNot Nothing Then
                    goShutdownDetection.Enabled = False
                    moWalkforward.CloseOT(DrasaDex.enumShutdownMethod.OTClosedByOmniPilot)
                    _modOTInteraction._UnsubscribeNotifications()
                    Call _CMisc._WaitForOTClose(5)
                    CUtil.LogActionOP(TL("Waiting for script to stop."), _CMisc.enuLogImportance.updated)
                    bWaitSuccess = WaitForThreadStop(3)
                End If
            End If


        Catch ex As Exception
        Finally
            ' These references are released whatever the outcome, so later waits have nothing to
            ' cancel or close.
            moWalkforward = Nothing
            moSignalWatch = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Polls about every 50 ms until the worker is Aborted or Stopped, or until nWaitSec has
    ''' passed. A negative nWaitSec waits without limit. For example, nWaitSec = 3 allows about 60
    ''' passes. Returns whether the thread ended.
    ''' </summary>
    Private Function WaitForThreadStop(ByVal nWaitSec As Integer) As Boolean

        Dim bSignalCancelled As Boolean
        Dim bDone As Boolean
        Dim tWait As Date = Now

        Do
            Try
                ' Cancels the signal process on each pass while it is cancellable. After the first
                ' exception, cancelling is not tried again.
                If Not bSignalCancelled AndAlso moSignalWatch IsNot Nothing AndAlso moSignalWatch.ProcessIsCancellable Then
                    moSignalWatch.CancelProcess()
                End If
            Catch ex As Exception
                bSignalCancelled = True
            End Try

            CUtil.Twiddle(True)
            Threading.Thread.Sleep(50)
            ' Processes pending window messages between checks.
            Application.DoEvents()
            ' ThreadState is a bit field, so each flag is tested with And. Either Aborted or
            ' Stopped counts as finished.
            bDone = ((moThread.ThreadState And Threading.ThreadState.Aborted) = Threading.ThreadState.Aborted) Or _
                    ((moThread.ThreadState And Threading.ThreadState.Stopped) = Threading.ThreadState.Stopped)

        Loop Until bDone Or (Now > tWait.AddSeconds(nWaitSec) And nWaitSec >= 0)
        CUtil.Twiddle(False)
        WaitForThreadStop = bDone

    End Function

    ''' <summary>
    ''' A process ID of 0 means the name was not found, and nothing is closed. The criteria are
    ''' copied into CoTaskMem, and the block's address is passed as lParam. The block is freed only
    ''' after EnumWindows returns, which it does once every callback has run.
    ''' </summary>
    Private Shared Sub CloseAllWindows(ByVal sProcessName As String, ByVal hWndDontClose As IntPtr, ByVal sCaptionIgnore As String, ByVal bPopupOnly As Boolean)

        Dim nProcessID As Integer
        Dim oCloseData As New TypeCloseWindows
        Dim pCloseData As System.IntPtr


        nProcessID = CUtility.ProcessID(sProcessName)
        If nProcessID = 0 Then
            Exit Sub
        End If
        oCloseData.nProcessID = nProcessID
        oCloseData.hWndIgnore = hWndDontClose
        oCloseData.sCaptionIgnore = sCaptionIgnore
        oCloseData.bPopupOnly = bPopupOnly
        pCloseData = System.Runtime.InteropServices.Marshal.AllocCoTaskMem(System.Runtime.InteropServices.Marshal.SizeOf(oCloseData))
        System.Runtime.InteropServices.Marshal.StructureToPtr(oCloseData, pCloseData, False)
        Call EnumWindows(AddressOf CloseAllWindowsCallback, pCloseData.ToInt32)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(pCloseData)

    End Sub

    ''' <summary>
    ''' Called for each top-level window and always returns True, so the enumeration visits every
    ''' window. A window gets WM_CLOSE only if it passes every filter below. An empty sCaptionIgnore
    ''' closes every window that qualifies.
    ''' </summary>
    Private Shared Function CloseAllWindowsCallback(ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean

        Dim ptrData As New System.IntPtr(lParam)
        Dim hWndProcessID As IntPtr
        Dim nProcessID As Integer
        Dim nLen As Integer
        Dim sHWndCaption As String
        Dim nWindowStyle As Int32
        Dim oCloseData As TypeCloseWindows
        Dim hCaption As IntPtr

        oCloseData = System.Runtime.InteropServices.Marshal.PtrToStructure(ptrData, GetType(TypeCloseWindows))
        ' The owning process ID comes back through the ByRef argument. The return value is the
        ' thread ID.
        nProcessID = GetWindowThreadProcessId(hWnd, hWndProcessID)
        If hWndProcessID.ToInt32 <> oCloseData.nProcessID Then
            Return True
        End If
        nWindowStyle = GetWindowLong(hWnd.ToInt32, GWL_STYLE)

        ' WS_CAPTION spans two bits, so this passes if either is set. The next line then requires
        ' WS_BORDER itself.
        If (nWindowStyle And WS_CAPTION) = 0 Then Return True
        If (nWindowStyle And WS_BORDER) = 0 Then Return True
        If Not IsWindowVisible(hWnd.ToInt32) Then Return True
        ' In a popup-only pass, a normal overlapped main window lacks bit &H80000000 and is
        ' skipped.
        If oCloseData.bPopupOnly = True And (nWindowStyle And WS_POPUP) = 0 Then Return True
        If hWnd.ToInt32 = oCloseData.hWndIgnore.ToInt32 Then Return True

        ' WM_GETTEXT writes at most 127 characters plus a terminator into a 128-byte ANSI copy of
        ' this NUL buffer. PtrToStringAnsi reads it back up to the first NUL.
        sHWndCaption = Strings.StrDup(128, Chr(0))
        hCaption = System.Runtime.InteropServices.Marshal.StringToCoTaskMemAnsi(sHWndCaption)
        nLen = SendMessage(hWnd, WM_GETTEXT, Len(sHWndCaption) - 1, hCaption.ToInt32)
        sHWndCaption = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(hCaption)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(hCaption)

        ' Windows with no title text are left open.
        If sHWndCaption.Length = 0 Then Return True

        If oCloseData.sCaptionIgnore.Length = 0 OrElse _
                Not sHWndCaption.StartsWith(oCloseData.sCaptionIgnore) Then
            ' PostMessage queues the close request and returns without waiting, so the window
            ' handles WM_CLOSE later on its own thread.
            PostMessage(hWnd, WM_CLOSE, 0, 0)
        End If
        Return True

    End Function

#End Region

#Region " WorkIt "

    ''' <summary>
    ''' WaitOne does not reset a ManualResetEvent. While the event stays signalled, each pass
    ''' handles one queued event and pauses 10 ms. The stop flag is checked only between passes, so
    ''' a stop takes effect once the current handler returns.
    ''' </summary>
    Private Sub WorkIt()

        Dim bClosing As Boolean
        Do

            Application.DoEvents()
            If moSignalEvent.WaitOne(50, False) AndAlso moScriptQueue.Count > 0 Then
                ProcessEvent()
                Threading.Thread.Sleep(10)
            End If
            moLock.AcquireReaderLock(READERLOCKTIMEOUT)
            bClosing = mbStopThread
            moLock.ReleaseReaderLock()

        Loop Until bClosing

    End Sub

#End Region

#Region " ProcessEvent "

    ''' <summary>
    ''' Dequeues one event and invokes the handler for its type, passing the event's symbol and
    ''' payload. NoEvent does nothing. OnStart needs OnStartUp in the module and shows a message
    ''' instead if it is missing.
    ''' </summary>
    Private Sub ProcessEvent()

        Dim oEvent As CScriptQueue.TypeScriptEvent = moScriptQueue.Dequeue

        If oEvent.nEvent = CScriptQueue.enuScriptEvent.NoEvent Then Exit Sub
        Try

            Select Case oEvent.nEvent
                Case CScriptQueue.enuScriptEvent.OnStart
                    If goIDE.MethodExists(msModule, "OnStartUp", Nothing) Then
                        goIDE.Invoke(msModule, "OnStartUp", Nothing)
                        CUtil.LogActionOP(TL("OnStartup completed."), _CMisc.enuLogImportance.completedaction)
                    Else
                        MsgBox(TL("Sub OnStartup() is not found! It is a required subroutine!"), MsgBoxStyle.Exclamation, TL("OnStartup missing"))
                    End If

                Case CScriptQueue.enuScriptEvent.OnTime
                    goIDE.Invoke(oEvent.delOnTime, Nothing)
                Case CScriptQueue.enuScriptEvent.OnEvery
                    goIDE.Invoke(oEvent.delOnEvery, Nothing)
                Case CScriptQueue.enuScriptEvent.OnSignal
                    goIDE.Invoke(oEvent.delOnSignal, oEvent.oSymbol, oEvent.oSignal)
                Case CScriptQueue.enuScriptEvent.OnOrder
                    goIDE.Invoke(oEvent.delOnOrder, oEvent.oSymbol, oEvent.oOrder)
                Case CScriptQueue.enuScriptEvent.OnAlert
                    goIDE.Invoke(oEvent.delOnAlert, oEvent.oSymbol, oEvent.oAlert)
                Case CScriptQueue.enuScriptEvent.OnBroker
                    goIDE.Invoke(oEvent.delOnBroker, oEvent.sBroker)
                Case CScriptQueue.enuScriptEvent.OnPosition
                    goIDE.Invoke(oEvent.delOnPosition, oEvent.oSymbol, oEvent.oPosition)
            End Select

        Catch ex As Threading.ThreadAbortException
            'Do Nothing intentionally
        Catch ex As Exception
            ' goIDE invocation can wrap exceptions, so an abort found as the inner exception is
            ' handled like a direct abort. Any other error is logged.
            If TypeOf ex.InnerException Is Threading.ThreadAbortException Then Exit Sub
            Dim sError As String = DrasaDex.CExceptionBase.GetInnerException(ex).ToString
            LogError(ex, Err.Number, Err.Description, True)
            CUtil.LogRuntimeErrors(sError)

        End Try

    End Sub

#End Region

End Class
