' Declares a keyed collection whose items are reached by position or by key; Key reads the key at
' an index and IndexOfKey maps a key to its index. Item and Remove are overloaded on Integer and
' Object, so Item(5) with an Integer picks the index overload, and a key that is an Integer has to
' be passed as an Object, for example CObj(5).
Option Explicit On
Imports System.Collections.Generic

<System.Runtime.InteropServices.Guid("A9A43D67-43AF-4064-867A-652EB4944101")>
Public Interface INSCollection

    'UICOMPLETED
    ReadOnly Property Count() As Integer

    'UICOMPLETED
    Sub Add(ByVal oKey As Object, ByVal oValue As Object)

    'UICOMPLETED
    Sub Clear()

    'UICOMPLETED
    Function Contains(ByVal oValue As Object) As Boolean


    'UICOMPLETED
    Default Property Item(ByVal nIndex As Integer) As Object

    'UICOMPLETED
    Default Property Item(ByVal oKey As Object) As Object

    'UICOMPLETED
    ReadOnly Property Key(ByVal nIndex As Integer) As Object


    'UICOMPLETED
    Sub Remove(ByVal nIndex As Integer)

    'UICOMPLETED
    Sub Remove(ByVal oKey As Object)


    'UICOMPLETED
    Function IndexOfKey(ByVal oKey As Object) As Integer


    'UICOMPLETED
    ReadOnly Property Values() As System.Collections.ICollection

    'UICOMPLETED
    ReadOnly Property Keys() As System.Collections.ICollection

End Interface
