' Exposes a Windows Forms PictureBox to COM callers as an INSToolPad, so they can read and set its
' position, size and visibility through the interface. Initialize must supply the PictureBox
' before any property is used; until then every getter and setter dereferences Nothing. Getters
' send failures through the native-exception filter and logger from modOTError. Setters pass
' values straight to the control.
Option Strict On
Option Explicit On

Imports OTToolbars2016
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError

''' <summary>
''' The two GUIDs fix the COM class and interface identities that COM clients bind to.
''' </summary>
<ComClass("073092D8-2CA2-4859-B14C-0434EC22A23A", "2537282C-7CFE-46EA-9434-AB81B5BA6D77")>
Public Class CToolPadMDI
	Implements INSToolPad

	Private mpicToolpad As PictureBox

	''' <summary>
	''' Friend, so only code in this assembly can attach the control. Calling it again replaces the
	''' PictureBox that every property reads and writes.
	''' </summary>
	Friend Sub Initialize(ByVal PicToolPad As PictureBox)
		mpicToolpad = PicToolPad
	End Sub

	Public Property Left() As Single Implements OTToolbars2016.INSToolPad.Left
		Get
			Dim strTrace As String = String.Empty
			Try
				Left = mpicToolpad.Left
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strTrace)
				' Runs only when FilterNativeException returns True. The strTrace handed to the
				' filter is logged after the managed stack. The getter then returns its default, 0
				' or False.
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + strTrace, False)
			End Try
		End Get
		Set(ByVal fValue As Single)
			' CInt rounds ties to even, so 10.5 becomes 10 and 11.5 becomes 12. Setters have no
			' handler, so errors reach the caller.
			mpicToolpad.Left = CInt(fValue)
		End Set
	End Property

	Public Property Top() As Single Implements OTToolbars2016.INSToolPad.Top
		Get
			Dim strTrace As String = String.Empty
			Try
				Top = mpicToolpad.Top
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + strTrace, False)
			End Try
		End Get
		Set(ByVal fValue As Single)
			mpicToolpad.Top = CInt(fValue)
		End Set
	End Property

	Public Property Width() As Single Implements OTToolbars2016.INSToolPad.Width
		Get
			Dim strTrace As String = String.Empty
			Try
				Width = mpicToolpad.Width
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + strTrace, False)
			End Try
		End Get
		Set(ByVal fValue As Single)
			mpicToolpad.Width = CInt(fValue)
		End Set
	End Property

	Public Property Height() As Single Implements OTToolbars2016.INSToolPad.Height
		Get
			Dim strTrace As String = String.Empty
			Try
				Height = mpicToolpad.Height
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + strTrace, False)
			End Try
		End Get
		Set(ByVal fValue As Single)
			mpicToolpad.Height = CInt(fValue)
		End Set
	End Property

	Public Property Visible() As Boolean Implements OTToolbars2016.INSToolPad.Visible
		Get
			Dim strTrace As String = String.Empty
			Try
				Visible = mpicToolpad.Visible
			Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strTrace)
				LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + strTrace, False)
			End Try
		End Get
		Set(ByVal bValue As Boolean)
			mpicToolpad.Visible = bValue
		End Set
	End Property
End Class
