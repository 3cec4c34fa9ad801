Imports OTOmniPilotLanguage2016

' Watches the main program while it is in use: when its process is gone, its objects are dropped and the
' action log says so. Disabled while OmniPilot closes the main program itself (CWorker.ThreadStop).
Friend Class COTShutdownDection

    Private ReadOnly moTimer As New System.Threading.Timer(AddressOf Check, Nothing, 1000, 1000)

    Friend Property Enabled As Boolean = True

    Private Sub Check(ByVal state As Object)
        If Not Enabled OrElse OTOmniPilotLanguage2016.modMain.goWalkForward Is Nothing Then Exit Sub
        If OTUtility2016.CUtility.ProcessID(_OTPROCESSNAME) <> 0 Then Exit Sub
        OTOmniPilotLanguage2016.modMain.goWalkForward = Nothing
        OTOmniPilotLanguage2016.modMain.goSignalWatch = Nothing
        OTUtility2016.CUtil.LogActionOP(DrasaDex.modLocalize.TL("OT has been closed."), _CMisc.enuLogImportance.enuCritical)
    End Sub

End Class
