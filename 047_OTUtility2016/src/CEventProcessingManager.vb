Option Explicit On

' The program's event-processing slot (goEventProcessingManager, CGlobals.EventProcessingManager).
<ComClass(CEventProcessingManagerClassId, CEventProcessingManagerInterfaceId)>
Public Class CEventProcessingManager
End Class
