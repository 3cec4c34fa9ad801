''' <summary>
''' Holds friend-scoped string constants naming the library, its namespace and a log file.
''' </summary>
Friend Module modMain

    ' Library Constants
    Friend Const PROJECT_NAME As String = "Money Zone Three Library"
    ''' <summary>
    ''' Matches the base name of the trace text file constant in modGeneral.
    ''' </summary>
    Friend Const PROJECT_NAME_SHORT As String = "MoneyZone3"
    Friend Const PROJECT_NAMESPACE As String = "OTMoneyZone32016"
    Friend Const LOGFILE As String = "PELTAVIK.log"

End Module
