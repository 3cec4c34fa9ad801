Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

' The host's tool pad strip (041 CToolPadMDI over a PictureBox): CToolPad sizes and shows it.
<Guid(INSToolPad_GUID)>
Public Interface INSToolPad
    Property Left As Single
    Property Top As Single
    Property Width As Single
    Property Height As Single
    Property Visible As Boolean
End Interface

' A window that CToolBar places and docks: every toolbar form (frmTBBase) and the host's Focus List.
<Guid(INSfrmToolbar_GUID)>
Public Interface INSfrmToolbar
    Property Left As Single
    Property Top As Single
    Property Width As Single
    Property Height As Single
    Property Visible As Boolean
    Property Hidden As Boolean
    Sub ModeChange(ByVal nMode As DrasaDex.enuMode)
    Sub Refresh()
    ReadOnly Property Handle As IntPtr
    ReadOnly Property WindowState As Integer
End Interface
