' The IDE object the script users share (CIDE.GetInstance makes it).
Public Module modGlobals
    Public goIDE As CIDE
End Module
