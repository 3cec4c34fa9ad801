' Stand-in for DAO's database engine (the DAO COM library can't be had here): the engine type
' and its creatable class, as 050_VersionCheck names them (modGlobals.goDBEngine, SetDBEngine).
' The parts call no member of the engine yet.

Public Interface DBEngine
End Interface

Public Class DBEngineClass
    Implements DBEngine
End Class
