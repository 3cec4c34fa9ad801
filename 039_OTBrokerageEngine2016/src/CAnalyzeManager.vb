Imports DrasaDex

' The engine's analyze manager (CTesting.Initialize): keeps the objects that asked for analyze notifications.
Public Class CAnalyzeManager
	Implements IAnalyzeManager

	Private ReadOnly moOTUtility As IOTUtility
	''' <summary>
	''' Kept in registration order; Notify adds each object at most once, but the list is public, so
	''' code that adds to it directly can still put in duplicates.
	''' </summary>
	Public ReadOnly Notifies As New List(Of INSAnalyzeNotify)

	Public Sub New(oOTUtility As IOTUtility)
		moOTUtility = oOTUtility
	End Sub

	Public Sub Notify(oNotify As INSAnalyzeNotify) Implements IAnalyzeManager.Notify
		' Contains compares with the object's Equals, so a second Notify for the same object
		' leaves one entry and a single UnNotify removes it.
		If Not Notifies.Contains(oNotify) Then Notifies.Add(oNotify)
	End Sub

	Public Sub UnNotify(oNotify As INSAnalyzeNotify) Implements IAnalyzeManager.UnNotify
		' An object that was never registered is ignored, because List.Remove just returns False.
		Notifies.Remove(oNotify)
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Notifies.Clear()
	End Sub
End Class
