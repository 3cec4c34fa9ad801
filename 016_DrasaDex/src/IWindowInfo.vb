' Describes a window through read-only handle, position, size and scale values. The window can be
' changed through MoveIt, Refresh and Close and through the WindowState and WindowID properties.
' IsFormClosed reports whether the form has closed.
Option Strict Off
Option Explicit On


Imports System.Runtime.InteropServices


<GuidAttribute("0E0E7D50-688A-402B-9E33-2672F1D4BE49")> _
Public Interface IWindowInfo

  ReadOnly Property Handle() As Integer
  ReadOnly Property Left() As Integer
  ReadOnly Property Top() As Integer
  ReadOnly Property Width() As Integer
  ReadOnly Property Height() As Integer
  ReadOnly Property ScaleLeft() As Integer
  ReadOnly Property ScaleTop() As Integer
  ReadOnly Property ScaleWidth() As Integer
  ReadOnly Property ScaleHeight() As Integer

  Sub MoveIt(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
  Sub Refresh()
  Sub Close()
  Property WindowState() As Short

  Property WindowID() As Short
  ReadOnly Property IsFormClosed() As Boolean

End Interface
