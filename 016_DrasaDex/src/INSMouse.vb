Option Explicit On

<System.Runtime.InteropServices.Guid(INSMouseGUID)>
Public Interface INSMouse
    Property DefaultMousePointer() As enuMousePointers
    Sub Reset()
    Sub Done()
    Sub Busy()
    Sub HourGlass()
    Property Pointer() As enuMousePointers
    Property MouseIcon() As System.Windows.Forms.Cursor
    Property Dragging() As Boolean
    Property DropSupported() As Boolean
    ''' <summary>
    ''' Each callback is stored under sKey, and RemoveNotify must be given the same key. frmBase is
    ''' one such callback: its UpdatePointer turns a code into the form's cursor.
    ''' </summary>
    Sub AddNotify(ByVal oMouseCB As INSMouseCB, ByVal sKey As String)
    Sub RemoveNotify(ByVal sKey As String)
    ' Lets go of the form and the callbacks (027 frmMain_Closed).
    Sub Dispose()
End Interface
