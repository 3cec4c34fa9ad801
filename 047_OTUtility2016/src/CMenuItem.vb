' Wraps a Windows Forms MenuItem so that a tree of menu entries can be built and addressed by
' string ids, and reports clicks as a Click event carrying the parent id and the item's own id.
' Initialize must run first, because it creates the MenuItem that every property, AddItem and the
' click wiring use. AddItem either creates a child or adopts one, hangs its MenuItem under this
' one, and stores it in a Hashtable keyed by id; Item and Count read that table. The getters and
' methods catch exceptions through FilterNativeException and hand them to LogError instead of
' rethrowing, so a failure shows up as a default return value.
Imports System
Imports System.Collections
Imports System.Windows.Forms
Imports DrasaDex.modOTError

''' <summary>
''' ComClassAttribute exposes the class to COM, and its three fixed ids serve as the class,
''' interface and event ids.
''' </summary>
<Microsoft.VisualBasic.ComClassAttribute("9C2E83A1-8DAD-43EA-93EE-7A7256CAC0E4", "181F3DED-5088-487B-B73F-E74FCA873A24", "4C10B80C-BCD5-406F-BDEA-7AD0EE7ED551")> Public Class CMenuItem
	Implements IDisposable
	
	''' <summary>
	''' Raised from Menu_Click, so a single handler subscribed to many items can tell which entry
	''' fired from the two ids.
	''' </summary>
	Public Event Click(ByVal sParentId As String, ByVal sId As String)
	
	''' <summary>
	''' Nothing until Initialize runs, and Nothing again after Dispose.
	''' </summary>
	Private moMenu As System.Windows.Forms.MenuItem
	''' <summary>
	''' Empty after Initialize, and set to the owner's Id when the item is added to another item.
	''' </summary>
	Private msParentId As String
	Private msId As String
	''' <summary>
	''' Holds only the direct children, keyed by their Id.
	''' </summary>
	Private mcolItems As Hashtable
	
	Public Sub New()
		MyBase.New()
		' The table is created here rather than in Initialize, so Count and Items work even before
		' Initialize has run.
		mcolItems = New Hashtable
	End Sub
	
	Public Sub Initialize(ByVal sText As String, ByVal sId As String, Optional ByVal bBarBreak As Boolean = False)
		
		Dim sOldDescription As String = String.Empty
		
		Try
			
			' Initialize clears ParentId, so calling it again on an item that was already added
			' drops its parent link.
			msParentId = ""
			msId = sId
			moMenu = New System.Windows.Forms.MenuItem()
			moMenu.Text = sText
			moMenu.BarBreak = bBarBreak
			' Routes the native click through Menu_Click, which turns it into this class's Click
			' event.
			AddHandler moMenu.Click, AddressOf Menu_Click
			
		Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
			LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
		End Try
		
	End Sub
	
	''' <summary>
	''' Convenience overload: builds and initializes a child, then registers it through the other
	''' AddItem. It returns the new child so the caller can set its properties or add grandchildren
	''' to it, and returns Nothing if an exception was logged. For example, root.AddItem("Open",
	''' "open") returns a child whose ParentId equals root.Id.
	''' </summary>
	Public Function AddItem(ByVal sText As String, ByVal sId As String, Optional ByVal bBarBreak As Boolean = False) As CMenuItem
		
		Dim sOldDescription As String = String.Empty
		
		Try

			Dim oItem As New CMenuItem
			oItem.Initialize(sText, sId, bBarBreak)
			oItem.ParentId = msId
			AddItem(oItem)
			AddItem = oItem
			
		Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
			LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
		End Try
		
	End Function
	
	''' <summary>
	''' Ids must be unique among siblings. Hashtable.Add throws on a repeated or Nothing key, and
	''' the exception is only logged. That step runs after the child's MenuItem has already been
	''' attached on the line before. The child must also have been initialized, or oItem.Menu is
	''' Nothing.
	''' </summary>
	Public Sub AddItem(ByVal oItem As CMenuItem)
		Dim sOldDescription As String = String.Empty
		
		Try
			
			oItem.ParentId = msId
			moMenu.MenuItems.Add(oItem.Menu)
			mcolItems.Add(oItem.Id, oItem)
			
		Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
			LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
		End Try
	End Sub
	
	Public Property Text() As String
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Text = moMenu.Text
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As String)
			' The setters, unlike the getters, have no handler, so setting a property before
			' Initialize or after Dispose throws to the caller.
			moMenu.Text = Value
		End Set
	End Property
	
	Public ReadOnly Property Id() As String
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Id = msId
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
	End Property
	
	Public Property ParentId() As String
		Get

			Dim sOldDescription As String = String.Empty
			
			Try
				
				ParentId = msParentId
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As String)
			msParentId = Value
		End Set
	End Property
	
	''' <summary>
	''' Looks only at direct children, not grandchildren. The Hashtable indexer yields Nothing for
	''' an unknown id instead of failing.
	''' </summary>
	Public ReadOnly Property Item(ByVal sId As String) As CMenuItem
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Item = mcolItems.Item(sId)
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
	End Property
	
	''' <summary>
	''' Counts registered direct children only; nested items under them are not included.
	''' </summary>
	Public ReadOnly Property Count() As Integer
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Count = mcolItems.Count
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
	End Property
	
	''' <summary>
	''' Returns the live table, so changes made through it alter what Item and Count see.
	''' </summary>
	Friend ReadOnly Property Items() As Hashtable
		Get
			Return mcolItems
		End Get
	End Property
	
	Public Property Visible() As Boolean
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Visible = moMenu.Visible
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As Boolean)
			moMenu.Visible = Value
		End Set
	End Property
	
	Public Property Enabled() As Boolean
		Get

			Dim sOldDescription As String = String.Empty
			
			Try
				
				Enabled = moMenu.Enabled
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As Boolean)
			moMenu.Enabled = Value
		End Set
	End Property
	
	Public Property Checked() As Boolean
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Checked = moMenu.Checked
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As Boolean)
			moMenu.Checked = Value
		End Set
	End Property
	
	Public Property Shortcut() As System.Windows.Forms.Shortcut
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				Shortcut = moMenu.Shortcut
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As System.Windows.Forms.Shortcut)
			moMenu.Shortcut = Value
		End Set
	End Property
	
	Public Property ShowShortcut() As Boolean
		Get
			
			Dim sOldDescription As String = String.Empty
			
			Try
				
				ShowShortcut = moMenu.ShowShortcut
				
			Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
				LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
			End Try
			
		End Get
		Set(ByVal Value As Boolean)
			moMenu.ShowShortcut = Value
		End Set
	End Property
	
	''' <summary>
	''' Used when this item is added to a parent, so the parent can attach this MenuItem under its
	''' own.
	''' </summary>
	Friend ReadOnly Property Menu() As System.Windows.Forms.MenuItem
		Get
			Return moMenu
		End Get
	End Property
	
	''' <summary>
	''' The handler is removed before disposing so no Click can be raised afterwards. Setting moMenu
	''' to Nothing makes a second Dispose skip this block. Clear only drops the references to the
	''' children and does not dispose them.
	''' </summary>
	Public Sub Dispose() Implements System.IDisposable.Dispose
		
		Dim sOldDescription As String = String.Empty
		
		Try
			
			If moMenu IsNot Nothing Then
				RemoveHandler moMenu.Click, AddressOf Menu_Click
				moMenu.Dispose()
				moMenu = Nothing
			End If
			mcolItems.Clear()
			
		Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
			LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, False)
		End Try
	End Sub
	
	''' <summary>
	''' RaiseEvent runs the subscribers synchronously, so an exception thrown by a Click handler is
	''' caught and logged here.
	''' </summary>
	Private Sub Menu_Click(ByVal sender As Object, ByVal e As EventArgs)
		
		Dim sOldDescription As String = String.Empty
		
		Try
			
			RaiseEvent Click(msParentId, msId)
			
		Catch oEx As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sOldDescription)
			LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOldDescription, True)
		End Try
		
	End Sub
End Class
