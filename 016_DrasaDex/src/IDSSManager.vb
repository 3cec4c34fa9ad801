' Offers Initialize, Terminate and RunAnalysis, whose flags limit the run to the current list or
' force it.
Option Explicit On

<System.Runtime.InteropServices.Guid("1D51BAA4-628C-4756-8A21-919AB531A71F")> _
Public Interface IDSSManager
    Sub Initialize()
    Sub Terminate()
    Sub RunAnalysis(bCurrentFLListOnly As Boolean, bForce As Boolean)

End Interface
