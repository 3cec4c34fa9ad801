' Lets script code register and unregister callbacks for repeating intervals, fixed times,
' signals, orders, alerts, broker connection changes and position changes. The host first hands in
' seven subscription delegates through _InitializeOTSubscribe. Each public routine then checks
' that its host delegate is present and that the script's callback is not Nothing, and passes the
' callback to the host with True to add it or False to remove it. The order, broker and position
' routines each share one host delegate per family and tell their events apart with an enum value.
' _TerminateOTSubscribe clears the delegates, after which every routine returns at its first
' check.
Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize

Imports Editor

Imports OTUtility2016

''' <summary>
''' Every member is Shared, so the stored host delegates are common to all callers and one
''' initialization serves every script that uses these routines.
''' </summary>
Public Class OmniPilot
    ''' <summary>
    ''' CLS rules forbid public identifiers that begin with an underscore, so each underscore-named
    ''' public member here is marked non-compliant. The value matches the "OmniPilot" literal used
    ''' in every CProperty attribute below.
    ''' </summary>
    <CLSCompliantAttribute(False)> _
    Public Const _CATEGORY As String = "OmniPilot"
    Private Const _NAMESPACE As String = "OmniPilot"


#Region "Initialization"
    ''' <summary>
    ''' Host-side subscribers for fixed-time and repeating-interval callbacks. Both stay Nothing
    ''' until _InitializeOTSubscribe runs, and the routines below treat Nothing as "unavailable" and
    ''' return without logging.
    ''' </summary>
    Private Shared mdelSubscribeOnTime As _DelegateSubscribeOnTime
    Private Shared mdelSubscribeOnEvery As _DelegateSubscribeOnEvery

    ''' <summary>
    ''' Signal and order subscribers. The single order delegate serves both the submitted and the
    ''' executed routines, which pass different _enumOrderEventType values.
    ''' </summary>
    Private Shared mdelSubscribeOnNewSignal As _DelegateSubscribeOnSignal
    Private Shared mdelSubscribeOnOrder As _DelegateSubscribeOnOrder

    ''' <summary>
    ''' Alert and broker subscribers. The broker delegate serves both connect and disconnect
    ''' routines, which are told apart by _enumBrokerEventType.
    ''' </summary>
    Private Shared mdelSubscribeOnAlert As _DelegateSubscribeOnAlert
    Private Shared mdelSubscribeOnBroker As _DelegateSubscribeOnBroker

    ''' <summary>
    ''' One position subscriber handles both opened and closed callbacks; the routines pass
    ''' _PositionAdded or _PositionRemoved to say which.
    ''' </summary>
    Private Shared mdelSubscribeOnPosition As _DelegateSubscribeOnPosition

    ''' <summary>
    ''' Stores the host's seven subscription delegates and must run before any script routine can
    ''' take effect. No argument is checked, so passing Nothing for one delegate disables only that
    ''' family of routines while the others keep working. A second call replaces all seven
    ''' references.
    ''' </summary>
    <CLSCompliantAttribute(False)> _
    Public Shared Sub _InitializeOTSubscribe(ByVal delSubscribeOnTime As _DelegateSubscribeOnTime, ByVal delSubscribeOnEvery As _DelegateSubscribeOnEvery, ByVal delSubscribeOnNewSignal As _DelegateSubscribeOnSignal, ByVal delSubscribeOnOrder As _DelegateSubscribeOnOrder, ByVal delSubscribeOnAlert As _DelegateSubscribeOnAlert, ByVal delSubscribeOnBroker As _DelegateSubscribeOnBroker, ByVal delSubscribeOnPosition As _DelegateSubscribeOnPosition)
        ' sNativeExceptionInfo is handed to the exception filter, and its content is appended to the logged stack
        ' trace. The same pattern repeats in every method below.
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            mdelSubscribeOnTime = delSubscribeOnTime
            mdelSubscribeOnEvery = delSubscribeOnEvery

            mdelSubscribeOnNewSignal = delSubscribeOnNewSignal
            mdelSubscribeOnOrder = delSubscribeOnOrder

            mdelSubscribeOnAlert = delSubscribeOnAlert
            mdelSubscribeOnBroker = delSubscribeOnBroker

            mdelSubscribeOnPosition = delSubscribeOnPosition

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            ' Err.Number and Err.Description come from VB's Err object, which is set when the
            ' exception is caught. The native details gathered by the filter are appended after
            ' the managed stack trace under a fixed heading.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub
    ''' <summary>
    ''' Resets all seven delegates to Nothing, so later script calls stop at their first check and
    ''' never reach the host. Running it before initialization does no harm, since every field
    ''' simply stays Nothing.
    ''' </summary>
    <CLSCompliantAttribute(False)> _
    Public Shared Sub _TerminateOTSubscribe()
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            mdelSubscribeOnTime = Nothing
            mdelSubscribeOnEvery = Nothing

            mdelSubscribeOnNewSignal = Nothing
            mdelSubscribeOnOrder = Nothing

            mdelSubscribeOnAlert = Nothing
            mdelSubscribeOnBroker = Nothing

            mdelSubscribeOnPosition = Nothing

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try
    End Sub

#End Region

#Region "Language"

    ''' <summary>
    ''' Registers a callback that repeats at an interval built from hours, minutes and seconds. The
    ''' TimeSpan constructor combines the three parts, so they need not stay in range: (0, 90, 0)
    ''' becomes 1:30:00, and (1, -30, 0) becomes 0:30:00. Only the total must be positive.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("OnEvery", "", "OmniPilot", "Hour, Minute, Second, AddressOf MyOnEvery", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub OnEvery(ByVal nHour As Integer, ByVal nMinute As Integer, ByVal nSecond As Integer, ByVal delCallback As DelegateOnEvery)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' The interval is built before the initialization check. A total outside TimeSpan's
            ' range therefore throws ArgumentOutOfRangeException here even when no host delegate
            ' is set.
            Dim dInterval As New TimeSpan(nHour, nMinute, nSecond)

            ' This check comes first, so when the host is not wired up the call returns silently
            ' and the interval and callback errors below are never logged.
            If mdelSubscribeOnEvery Is Nothing Then Exit Sub
            ' For example, (0, 0, 0) gives TimeSpan.Zero and (0, -1, 30) gives minus 30 seconds.
            ' Both are logged as critical, and nothing reaches the host.
            If dInterval <= New TimeSpan(0) Then _LogActionOP(TL("OT.OnEvery: Negative or zero intervals are not allowed!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub
            ' A Nothing callback could never be run by the host, so it is refused here with a
            ' critical log entry.
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnEvery: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' True asks the host to add the subscription. Only the normalized interval and the
            ' callback are passed, so how repeated or duplicate registrations are handled is up to
            ' the host.
            mdelSubscribeOnEvery.Invoke(True, dInterval, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors OnEvery but sends False so the host removes the subscription, and it applies the
    ''' same validation, so a zero or negative interval is refused here too. Because the parts are
    ''' normalized first, (0, 60, 0) and (1, 0, 0) reach the host as the same TimeSpan.
    ''' </summary>
    <CProperty("RemoveOnEvery", "", "OmniPilot", "Hour, Minute, Second, AddressOf MyOnEvery", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
    COTLanguageFunctions()> _
    Public Shared Sub RemoveOnEvery(ByVal nHour As Integer, ByVal nMinute As Integer, ByVal nSecond As Integer, ByVal delCallback As DelegateOnEvery)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim dInterval As New TimeSpan(nHour, nMinute, nSecond)

            If mdelSubscribeOnEvery Is Nothing Then Exit Sub
            If dInterval <= New TimeSpan(0) Then _LogActionOP(TL("OT.RemoveOnEvery: Negative or zero intervals are not allowed!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnEvery: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' The host receives the same interval and callback shape it got on subscribe, with
            ' False in place of True.
            mdelSubscribeOnEvery.Invoke(False, dInterval, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Text form of OnTime, which parses the string before registering. The callback is checked
    ''' before parsing, so a Nothing callback is reported even when the text is also invalid.
    ''' </summary>
    <CProperty("OnTime", "", "OmniPilot", "time, AddressOf MyOnTime", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
    COTLanguageFunctions()> _
    Public Shared Sub OnTime(ByVal sTime As String, ByVal delCallback As DelegateOnTime)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Declared outside the inner Try so the parsed value is still in scope for the Invoke
            ' that follows it.
            Dim dTime As Date

            If mdelSubscribeOnTime Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnTime: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            Try
                ' Date.Parse uses the current culture. Text holding only a time, such as "15:30",
                ' yields today's date at 15:30, while text that includes a date keeps that date. A
                ' Nothing string raises ArgumentNullException rather than FormatException, so this
                ' inner handler does not catch it and it goes to the outer filter.
                dTime = Date.Parse(sTime)
            Catch ex As FormatException
                ' The message text carries a %1 placeholder, with sTime passed as its argument, so
                ' the log shows the exact text that failed to parse.
                _LogActionOP(TL("OT.OnTime: String '%1' not recognized as a valid time!", sTime), _CMisc.enuLogImportance.enuCritical)
                ' Leaving here stops the unset default Date in dTime from ever being sent to the
                ' host.
                Exit Sub
            End Try

            ' The host receives the full parsed Date, date part included, not just the time of
            ' day.
            mdelSubscribeOnTime.Invoke(True, dTime, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub


    ''' <summary>
    ''' Text form of RemoveOnTime, with the same checks and parsing as the text OnTime. A time-only
    ''' string resolves to the current date, so "15:30" used on a later day produces a different
    ''' Date from the one it produced at subscription.
    ''' </summary>
    <CProperty("RemoveOnTime", "", "OmniPilot", "time, AddressOf MyOnTime", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
COTLanguageFunctions()> _
    Public Shared Sub RemoveOnTime(ByVal sTime As String, ByVal delCallback As DelegateOnTime)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            Dim dTime As Date

            If mdelSubscribeOnTime Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnTime: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            Try
                dTime = Date.Parse(sTime)
            Catch ex As FormatException
                _LogActionOP(TL("OT.RemoveOnTime: String '%1' not recognized as a valid time!", sTime), _CMisc.enuLogImportance.enuCritical)
                Exit Sub
            End Try

            ' False asks the host to remove the subscription keyed by this Date and callback.
            mdelSubscribeOnTime.Invoke(False, dTime, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Date overload of OnTime, chosen when the script passes a Date rather than a String. No
    ''' parsing takes place, and the value is forwarded unchanged, including its date part.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("OnTime", "", "OmniPilot", "time, AddressOf MyOnTime", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub OnTime(ByVal dTime As Date, ByVal delCallback As DelegateOnTime)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnTime Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnTime: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' There is no parse step to fail, so once both checks pass the host is always called.
            mdelSubscribeOnTime.Invoke(True, dTime, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Date overload of RemoveOnTime. Passing the same Date that was used to subscribe avoids the
    ''' current-date shift that the text form can cause.
    ''' </summary>
    <CProperty("RemoveOnTime", "", "OmniPilot", "time, AddressOf MyOnTime", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
     COTLanguageFunctions()> _
    Public Shared Sub RemoveOnTime(ByVal dTime As Date, ByVal delCallback As DelegateOnTime)
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            If mdelSubscribeOnTime Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnTime: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            mdelSubscribeOnTime.Invoke(False, dTime, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback that the host will call with a SymbolObject and a SignalObject. The
    ''' signal subscriber takes no event type, because only one kind of signal event exists here.
    ''' </summary>
    <CProperty("OnSignal", "", "OmniPilot", "AddressOf MyOnSignal", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
 COTLanguageFunctions()> _
    Public Shared Sub OnSignal(ByVal delCallback As DelegateOnSignal)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnNewSignal Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnSignal: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' True adds the callback to the host's signal subscriptions.
            mdelSubscribeOnNewSignal.Invoke(True, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a signal callback. The same callback delegate that was passed to OnSignal should be
    ''' given here.
    ''' </summary>
    <CProperty("RemoveOnSignal", "", "OmniPilot", "AddressOf MyOnSignal", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
COTLanguageFunctions()> _
    Public Shared Sub RemoveOnSignal(ByVal delCallback As DelegateOnSignal)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnNewSignal Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnSignal: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' False asks the host to drop this callback from its signal subscriptions.
            mdelSubscribeOnNewSignal.Invoke(False, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback for executed orders. It shares mdelSubscribeOnOrder with
    ''' OnOrderSubmitted, so the enum value is the only thing telling the host which event is meant,
    ''' and one callback can be registered for both events.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("OnOrderExecuted", "", "OmniPilot", "AddressOf MyOnOrderExecuted", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub OnOrderExecuted(ByVal delCallback As DelegateOnOrder)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnOrder Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnOrderExecuted: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' _OrderExecuted (value 2) selects the execution event within the shared order
            ' subscriber.
            mdelSubscribeOnOrder.Invoke(True, delCallback, _enumOrderEventType._OrderExecuted)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes an executed-order callback. Because it passes _OrderExecuted, a registration made
    ''' for _OrderSubmitted is not targeted by this call.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("RemoveOnOrderExecuted", "", "OmniPilot", "AddressOf MyOnOrderExecuted", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub RemoveOnOrderExecuted(ByVal delCallback As DelegateOnOrder)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnOrder Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnOrderExecuted: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' The same event type as OnOrderExecuted, so the host can match the registration to
            ' remove.
            mdelSubscribeOnOrder.Invoke(False, delCallback, _enumOrderEventType._OrderExecuted)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback for submitted orders through the same host delegate used for executed
    ''' orders.
    ''' </summary>
    <CProperty("OnOrderSubmitted", "", "OmniPilot", "AddressOf MyOnOrderSubmitted", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
COTLanguageFunctions()> _
    Public Shared Sub OnOrderSubmitted(ByVal delCallback As DelegateOnOrder)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnOrder Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnOrderSubmitted: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' _OrderSubmitted (value 0) selects the submission event.
            mdelSubscribeOnOrder.Invoke(True, delCallback, _enumOrderEventType._OrderSubmitted)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a submitted-order callback. It targets only the _OrderSubmitted registration of that
    ''' callback.
    ''' </summary>
    <CProperty("RemoveOnOrderSubmitted", "", "OmniPilot", "AddressOf MyOnOrderSubmitted", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
COTLanguageFunctions()> _
    Public Shared Sub RemoveOnOrderSubmitted(ByVal delCallback As DelegateOnOrder)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnOrder Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnOrderSubmitted: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            mdelSubscribeOnOrder.Invoke(False, delCallback, _enumOrderEventType._OrderSubmitted)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback that the host calls with a SymbolObject and an AlertObject. Like
    ''' signals, alerts need no event type argument.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("OnAlert", "", "OmniPilot", "AddressOf MyOnAlert", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub OnAlert(ByVal delCallback As DelegateOnAlert)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnAlert Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnAlert: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' True adds the callback to the host's alert subscriptions.
            mdelSubscribeOnAlert.Invoke(True, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes an alert callback previously passed to OnAlert.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("RemoveOnAlert", "", "OmniPilot", "AddressOf MyOnAlert", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub RemoveOnAlert(ByVal delCallback As DelegateOnAlert)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnAlert Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnAlert: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            mdelSubscribeOnAlert.Invoke(False, delCallback)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback for broker connection. The callback receives only the broker name as a
    ''' String, with no symbol object.
    ''' </summary>
    <CProperty("OnBrokerConnected", "", "OmniPilot", "AddressOf MyOnBrokerConnected", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
  COTLanguageFunctions()> _
    Public Shared Sub OnBrokerConnected(ByVal delCallback As DelegateOnBroker)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnBroker Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnBrokerConnected: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' _BrokerConnected (value 0) picks the connect event within the shared broker
            ' subscriber.
            mdelSubscribeOnBroker.Invoke(True, delCallback, _enumBrokerEventType._BrokerConnected)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a connect callback. A registration of the same callback for disconnects is not
    ''' targeted, because the event type differs.
    ''' </summary>
    <CProperty("RemoveOnBrokerConnected", "", "OmniPilot", "AddressOf MyOnBrokerConnected", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
    COTLanguageFunctions()> _
    Public Shared Sub RemoveOnBrokerConnected(ByVal delCallback As DelegateOnBroker)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnBroker Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnBrokerConnected: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            mdelSubscribeOnBroker.Invoke(False, delCallback, _enumBrokerEventType._BrokerConnected)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback for broker disconnection through the same host delegate used for
    ''' connection.
    ''' </summary>
    <CProperty("OnBrokerDisconnected", "", "OmniPilot", "AddressOf MyOnBrokerDisconnected", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
  COTLanguageFunctions()> _
    Public Shared Sub OnBrokerDisconnected(ByVal delCallback As DelegateOnBroker)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnBroker Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnBrokerDisconnected: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' _BrokerDisconnected (value 1) distinguishes this registration from a connect
            ' registration of the same callback.
            mdelSubscribeOnBroker.Invoke(True, delCallback, _enumBrokerEventType._BrokerDisconnected)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a disconnect callback. The event type must match the one used by
    ''' OnBrokerDisconnected.
    ''' </summary>
    <COTLanguageFunctions(), _
        CProperty("RemoveOnBrokerDisconnected", "", "OmniPilot", "AddressOf MyOnBrokerDisconnected", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub RemoveOnBrokerDisconnected(ByVal delCallback As DelegateOnBroker)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnBroker Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnBrokerDisconnected: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            mdelSubscribeOnBroker.Invoke(False, delCallback, _enumBrokerEventType._BrokerDisconnected)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback for newly opened positions. On the host side this maps to the
    ''' _PositionAdded event, and the callback receives the SymbolObject and PositionObject.
    ''' </summary>
    <CProperty("OnPositionOpened", "", "OmniPilot", "AddressOf MyOnPositionOpened", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
  COTLanguageFunctions()> _
    Public Shared Sub OnPositionOpened(ByVal delCallback As DelegateOnPosition)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnPosition Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnPositionOpened: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' Opening a position is expressed to the host as _PositionAdded (value 0).
            mdelSubscribeOnPosition.Invoke(True, delCallback, _enumPositionEventType._PositionAdded)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes an opened-position callback by sending the same _PositionAdded type with False.
    ''' </summary>
    <CProperty("RemoveOnPositionOpened", "", "OmniPilot", "AddressOf MyOnPositionOpened", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
    COTLanguageFunctions()> _
    Public Shared Sub RemoveOnPositionOpened(ByVal delCallback As DelegateOnPosition)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnPosition Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnPositionOpened: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            mdelSubscribeOnPosition.Invoke(False, delCallback, _enumPositionEventType._PositionAdded)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Registers a callback for closed positions, which the host sees as the _PositionRemoved
    ''' event.
    ''' </summary>
    <COTLanguageFunctions(), _
    CProperty("OnPositionClosed", "", "OmniPilot", "AddressOf MyOnPositionClosed", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot")> _
    Public Shared Sub OnPositionClosed(ByVal delCallback As DelegateOnPosition)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnPosition Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.OnPositionClosed: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' Closing a position is expressed as _PositionRemoved (value 2).
            mdelSubscribeOnPosition.Invoke(True, delCallback, _enumPositionEventType._PositionRemoved)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a closed-position callback; the _PositionRemoved type must match the one used by
    ''' OnPositionClosed.
    ''' </summary>
    <CProperty("RemoveOnPositionClosed", "", "OmniPilot", "AddressOf MyOnPositionClosed", "", "", CProperty.enuLongsShorts.LongOnly, "OmniPilot"), _
    COTLanguageFunctions()> _
    Public Shared Sub RemoveOnPositionClosed(ByVal delCallback As DelegateOnPosition)
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mdelSubscribeOnPosition Is Nothing Then Exit Sub
            If delCallback Is Nothing Then _LogActionOP(TL("OT.RemoveOnPositionClosed: Callback (nothing) is not valid!"), _CMisc.enuLogImportance.enuCritical) : Exit Sub

            ' False together with _PositionRemoved asks the host to drop this callback's
            ' closed-position registration.
            mdelSubscribeOnPosition.Invoke(False, delCallback, _enumPositionEventType._PositionRemoved)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, False)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Host-side subscriber signatures begin with bSubscribe: True means add and False means
    ''' remove. The second argument is the interval or time that keys the registration.
    ''' </summary>
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnEvery(ByVal bSubscribe As Boolean, ByVal dTimeSpan As System.TimeSpan, ByVal delCallBack As DelegateOnEvery)
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnTime(ByVal bSubscribe As Boolean, ByVal dTime As Date, ByVal delCallBack As DelegateOnTime)
    ''' <summary>
    ''' Time-based callbacks take no arguments, so a script handler must be a parameterless Sub to
    ''' match.
    ''' </summary>
    Public Delegate Sub DelegateOnEvery()
    Public Delegate Sub DelegateOnTime()

    ''' <summary>
    ''' The signal subscriber has no event type parameter, unlike the order, broker and position
    ''' subscribers.
    ''' </summary>
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnSignal(ByVal bSubscribe As Boolean, ByVal delCallBack As DelegateOnSignal)
    ''' <summary>
    ''' Script handlers for signals must accept a SymbolObject followed by a SignalObject, in that
    ''' order.
    ''' </summary>
    Public Delegate Sub DelegateOnSignal(ByVal oSymbol As SymbolObject, ByVal oSignal As SignalObject)
    ''' <summary>
    ''' The order subscriber carries an _enumOrderEventType, so one host delegate serves every order
    ''' event kind.
    ''' </summary>
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnOrder(ByVal bSubscribe As Boolean, ByVal delCallback As DelegateOnOrder, ByVal nType As _enumOrderEventType)
    Public Delegate Sub DelegateOnOrder(ByVal oSymbol As SymbolObject, ByVal oOrder As OrderObject)

    ''' <summary>
    ''' Alert subscription takes only the add/remove flag and the callback.
    ''' </summary>
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnAlert(ByVal bSubscribe As Boolean, ByVal delCallback As DelegateOnAlert)
    Public Delegate Sub DelegateOnAlert(ByVal oSymbol As SymbolObject, ByVal oAlert As AlertObject)
    ''' <summary>
    ''' The broker subscriber takes an _enumBrokerEventType to pick which connection event the
    ''' callback is for.
    ''' </summary>
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnBroker(ByVal bSubscribe As Boolean, ByVal delCallback As DelegateOnBroker, ByVal nType As _enumBrokerEventType)
    ''' <summary>
    ''' Broker callbacks receive only the broker name as a String, not a symbol object.
    ''' </summary>
    Public Delegate Sub DelegateOnBroker(ByVal sBroker As String)
    ''' <summary>
    ''' The position subscriber takes an _enumPositionEventType, so opened and closed share this
    ''' single signature.
    ''' </summary>
    <CLSCompliantAttribute(False)> Public Delegate Sub _DelegateSubscribeOnPosition(ByVal bSubscribe As Boolean, ByVal delCallback As DelegateOnPosition, ByVal nType As _enumPositionEventType)
    Public Delegate Sub DelegateOnPosition(ByVal oSymbol As SymbolObject, ByVal oPosition As PositionObject)

    ''' <summary>
    ''' Each value is set explicitly, so adding or reordering members does not change the Integer
    ''' numbers that the host receives for existing events.
    ''' </summary>
    <CLSCompliantAttribute(False)> _
    Public Enum _enumBrokerEventType As Integer
        _BrokerConnected = 0
        _BrokerDisconnected = 1
        _BrokerLogonSuccess = 2
        _BrokerLogonFailure = 3
    End Enum

    ''' <summary>
    ''' Order event kinds passed to the order subscriber; the numbers are fixed explicitly for the
    ''' same reason as the broker enum.
    ''' </summary>
    <CLSCompliantAttribute(False)> _
    Public Enum _enumOrderEventType As Integer
        _OrderSubmitted = 0
        _OrderAcknowledged = 1
        _OrderExecuted = 2
        _OrderRemoved = 3
        _OrderHistoryAdded = 4
        _ReplacePlaced = 5
        _ReplaceRejected = 6
    End Enum

    ''' <summary>
    ''' Position event kinds. The script routines map opened to _PositionAdded and closed to
    ''' _PositionRemoved.
    ''' </summary>
    <CLSCompliantAttribute(False)> _
    Public Enum _enumPositionEventType As Integer
        _PositionAdded = 0
        _PositionUpdated = 1
        _PositionRemoved = 2
        _PositionHistoryAdded = 3
        _PositionHistoryUpdated = 4
        _PositionHistoryRemoved = 5
    End Enum

End Class
