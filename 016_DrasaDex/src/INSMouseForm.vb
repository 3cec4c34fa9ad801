Option Explicit On

<System.Runtime.InteropServices.Guid(INSMouseFormGUID)>
Public Interface INSMouseForm
    ''' <summary>
    ''' frmBase maps a non-standard cursor back only as enuCustom, so MouseIcon carries the actual
    ''' cursor.
    ''' </summary>
    Property MousePointer() As enuMousePointers
    Property MouseIcon() As System.Windows.Forms.Cursor
End Interface
