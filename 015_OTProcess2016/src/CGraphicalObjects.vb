Option Strict Off
Option Explicit On

' The store of the graphical objects drawn on the charts (goGraphicalObjects); no caller in the
' repository uses a member of it yet.
<ComClass(CGraphicalObjectsClassId, CGraphicalObjectsInterfaceId)>
Public Class CGraphicalObjects
End Class
