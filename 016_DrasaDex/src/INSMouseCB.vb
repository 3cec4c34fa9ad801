Option Explicit On

<System.Runtime.InteropServices.Guid(INSMouseCBGUID)>
Public Interface INSMouseCB
    ''' <summary>
    ''' frmBase implements this through ConvertMousePointerToCursor, where any code outside its
    ''' table falls back to the default cursor.
    ''' </summary>
    Sub UpdatePointer(ByVal nPointer As enuMousePointers)
End Interface
