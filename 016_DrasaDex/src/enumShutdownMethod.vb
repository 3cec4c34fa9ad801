' Shutdown methods numbered implicitly from 0, so enuPostMessageQuit is 8.
Imports System.Runtime.InteropServices

<Guid("E6714FC2-E5A6-4449-BFA1-15B1E2D3BCDD")>
Public Enum enumShutdownMethod
    enuFileExit = 0
    enuExitOT
    enuUnload
    enuEnd
    enuExitProcess
    enuWMCLOSE
    enuHang
    OTClosedByOmniPilot
    enuPostMessageQuit ' 009 CCTRLWalkForward.CloseOT: post WM_QUIT to the program
End Enum
