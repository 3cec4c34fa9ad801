Option Explicit On

Imports System.Windows.Forms

' A right-click menu built from a CMenuItem tree: shown over a control, it reports the item clicked as
' (parent id, id), as CMenuItem does for one item.
<Microsoft.VisualBasic.ComClass(CContextMenuClassId, CContextMenuInterfaceId, CContextMenuEventID)>
Public Class CContextMenu
	Implements IDisposable

	Public Event Click(ByVal sParentId As String, ByVal sId As String)

	Private moMenu As CMenuItem
	Private moContextMenu As ContextMenu

	' Takes over the tree: its items move into the context menu.
	Public Sub Initialize(ByVal oMenu As CMenuItem)
		Dispose()
		moMenu = oMenu
		moContextMenu = New ContextMenu
		For Each oItem As MenuItem In oMenu.Menu.MenuItems.Cast(Of MenuItem).ToList()
			moContextMenu.MenuItems.Add(oItem)
		Next
		Listen(oMenu, True)
	End Sub

	Public ReadOnly Property Menu() As CMenuItem
		Get
			Return moMenu
		End Get
	End Property

	Public Sub Show(ByVal oControl As Control, ByVal nX As Integer, ByVal nY As Integer)
		If moContextMenu IsNot Nothing Then moContextMenu.Show(oControl, New Drawing.Point(nX, nY))
	End Sub

	Private Sub Listen(ByVal oMenu As CMenuItem, ByVal bOn As Boolean)
		For Each oItem As CMenuItem In oMenu.Items.Values
			If bOn Then AddHandler oItem.Click, AddressOf Item_Click Else RemoveHandler oItem.Click, AddressOf Item_Click
			Listen(oItem, bOn)
		Next
	End Sub

	Private Sub Item_Click(ByVal sParentId As String, ByVal sId As String)
		RaiseEvent Click(sParentId, sId)
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		If moMenu IsNot Nothing Then Listen(moMenu, False) : moMenu.Dispose() : moMenu = Nothing
		If moContextMenu IsNot Nothing Then moContextMenu.Dispose() : moContextMenu = Nothing
	End Sub

End Class
