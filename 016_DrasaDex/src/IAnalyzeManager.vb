' Registers and unregisters INSAnalyzeNotify sinks through Notify and UnNotify, and is disposable.
Option Explicit On

<System.Runtime.InteropServices.Guid("54623512-3175-46F4-BF7D-9ECB4A168148")> _
Public Interface IAnalyzeManager
    Inherits IDisposable

#Region "Methods"

    Sub Notify(oNotify As INSAnalyzeNotify)
    Sub UnNotify(oNotify As INSAnalyzeNotify)

#End Region

End Interface
