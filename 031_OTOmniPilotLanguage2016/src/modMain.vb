Imports DrasaDex
Imports OTUtility2016

' The language's link to the running main program: its walk-forward and signal-watch objects (StartOT) and the
' control on the host's UI thread that Broker calls run on (set by the host, OmniPilot's CIDEOuterloop).
Public Module modMain

    Public goUserControl As System.Windows.Forms.Control
    Public goWalkForward As IOTWalkForward
    Public goSignalWatch As IOTSignalWatch

    Public Function OTStarted() As Boolean
        If goWalkForward Is Nothing Then Return False
        Try
            Dim bInitialized As Boolean, bExisting As Boolean
            goWalkForward.OTStatus(bInitialized, bExisting)
            Return bExisting
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ProfileIsOpen() As Boolean
        If Not OTStarted() Then Return False
        Return Not String.IsNullOrEmpty(goWalkForward.ProfileName)
    End Function

    ' Script actions are written to the action log under the script's log level.
    <CLSCompliant(False)>
    Public Sub _LogActionOP(ByVal sText As String, ByVal nImportance As _CMisc.enuLogImportance)
        CUtil.LogActionOP(sText, nImportance, True)
    End Sub

End Module
