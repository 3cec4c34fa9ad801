Option Explicit On

Imports DrasaDex

' An ordered collection of values under keys: reached by index (0-based, in the order added) or by key
' (text keys match whatever their case).
Public Class CNSCollection
	Implements INSCollection

	''' <summary>
	''' Keys and values are parallel lists: index i of one belongs with index i of the other, so
	''' every change must touch both.
	''' </summary>
	Private ReadOnly moKeys As New ArrayList
	Private ReadOnly moValues As New ArrayList

	Public ReadOnly Property Count() As Integer Implements INSCollection.Count
		Get
			Return moValues.Count
		End Get
	End Property

	Public Sub Add(ByVal oKey As Object, ByVal oValue As Object) Implements INSCollection.Add
		' Duplicates are found through IndexOfKey, so "Abc" and "ABC" count as the same key and
		' the second Add throws.
		If IndexOfKey(oKey) >= 0 Then Throw New ArgumentException("Key already in the collection: " & CStr(oKey))
		moKeys.Add(oKey) : moValues.Add(oValue)
	End Sub

	Public Overridable Sub Clear() Implements INSCollection.Clear
		moKeys.Clear() : moValues.Clear()
	End Sub

	''' <summary>
	''' Searches the values, not the keys; IndexOfKey tests for a key.
	''' </summary>
	Public Function Contains(ByVal oValue As Object) As Boolean Implements INSCollection.Contains
		Return moValues.Contains(oValue)
	End Function

	Default Public Property Item(ByVal nIndex As Integer) As Object Implements INSCollection.Item
		Get
			Return moValues(nIndex)
		End Get
		Set(ByVal value As Object)
			moValues(nIndex) = value
		End Set
	End Property

	''' <summary>
	''' An Integer argument picks the index overload above, so an Integer key must be passed as
	''' Object. A missing key reads as Nothing, and assigning to one adds it at the end.
	''' </summary>
	Default Public Property Item(ByVal oKey As Object) As Object Implements INSCollection.Item
		Get
			Dim n As Integer = IndexOfKey(oKey)
			Return If(n < 0, Nothing, moValues(n))
		End Get
		Set(ByVal value As Object)
			Dim n As Integer = IndexOfKey(oKey)
			If n < 0 Then Add(oKey, value) Else moValues(n) = value
		End Set
	End Property

	Public ReadOnly Property Key(ByVal nIndex As Integer) As Object Implements INSCollection.Key
		Get
			Return moKeys(nIndex)
		End Get
	End Property

	Public Sub Remove(ByVal nIndex As Integer) Implements INSCollection.Remove
		moKeys.RemoveAt(nIndex) : moValues.RemoveAt(nIndex)
	End Sub

	''' <summary>
	''' A key that is not present is ignored without an error.
	''' </summary>
	Public Sub Remove(ByVal oKey As Object) Implements INSCollection.Remove
		Dim n As Integer = IndexOfKey(oKey)
		If n >= 0 Then Remove(n)
	End Sub

	Public Function IndexOfKey(ByVal oKey As Object) As Integer Implements INSCollection.IndexOfKey
		For i As Integer = 0 To moKeys.Count - 1
			' Two strings compare ordinally without case. Any other pair uses Object.Equals, so
			' the Integer 1, the Short 1 and the string "1" are three different keys.
			If TypeOf oKey Is String AndAlso TypeOf moKeys(i) Is String Then
				If String.Compare(CStr(oKey), CStr(moKeys(i)), StringComparison.OrdinalIgnoreCase) = 0 Then Return i
			ElseIf Object.Equals(oKey, moKeys(i)) Then
				Return i
			End If
		Next
		Return -1
	End Function

	Public ReadOnly Property Values() As ICollection Implements INSCollection.Values
		Get
			' Returns an array copy, so changing it leaves the collection unchanged.
			Return moValues.ToArray()
		End Get
	End Property

	Public ReadOnly Property Keys() As ICollection Implements INSCollection.Keys
		Get
			Return moKeys.ToArray()
		End Get
	End Property

End Class
