' The host's link to the main program's notifications: dropped when the main program closes.
<CLSCompliant(False)>
Public Module _modOTInteraction

    ' The script's subscriptions end; their On... calls return silently until the host subscribes again.
    Public Sub _UnsubscribeNotifications()
        OmniPilot._TerminateOTSubscribe()
    End Sub

End Module
