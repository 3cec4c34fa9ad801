' Adds two public GUID-format string constants to the partial mdiMain class, so other code can
' read these fixed identifiers through the type name without creating an instance.
Imports OmniTrader.Utilities
Imports MelveNo.Utilities
Imports DrasaDex
Imports OTUIControls2016
Imports OTLoadSave2016
Imports OTUtility2016
Imports OTGraphs2016
Imports OTVotingEngine2016
Imports OTProcess2016
Imports OTPrefs2016
Imports OTWebServices2016
Imports OTReportingEngine2016
Imports OTPatternEngine2016
Imports ZalneVo
Imports OTOmniVestAPI2016
Imports OTToolbars2016
Imports OTExchangeMgr2016

''' <summary>
''' This class is to control the app UI
''' </summary>
Partial Public Class mdiMain

    ''' <summary>
    ''' Because this is a Const, its value is copied into any compiled code that reads it, so
    ''' changing it means rebuilding that code too.
    ''' </summary>
    Public Const ClassId As String = "E8CFC054-7B9D-4FC6-BC26-5E8019A6AF61"
    ''' <summary>
    ''' This is a plain string in GUID format, not a System.Guid, so callers must parse it wherever
    ''' a Guid value is needed.
    ''' </summary>
    Public Const InterfaceId As String = "34DEF356-1F74-4803-BD42-7AFD6A25D7F2"

End Class
