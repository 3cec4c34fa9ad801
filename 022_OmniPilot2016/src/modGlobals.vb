''' <summary>
''' Holds shared log-file names, the settings store and table names, and program-wide script-queue,
''' shutdown-detection and IDE objects used by other modules.
''' </summary>
Friend Module modGlobals

    Friend gsLOGNAME As String = "OmniPilot.log"
    Friend gsACTIONLOGNAME As String = "OmniPilotAction_"

    Friend INI_DB As String = "\OT.otd"
    Friend INI_TABLE As String = "INI"


    Friend goScriptQueueControl As CScriptQueue
    Friend goShutdownDetection As COTShutdownDection

    Friend goScriptQueueOTEvents As CScriptQueue

    Friend goIDE As CIDEOuterloop

End Module
