Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports DrasaDex

''' <summary>
''' The three GUIDs below are the COM identities of the class, interface and event interface.
''' Changing any of them breaks COM clients built against the current values.
''' </summary>
<ComClass(CSymbolListFolderCollection.ClassId, CSymbolListFolderCollection.InterfaceId, CSymbolListFolderCollection.EventsId)> _
Public Class CSymbolListFolderCollection
    Inherits CollectionBase

    '================================================================================
    '= GUIDS
    '================================================================================
    Public Const ClassId As String = "F4535122-D9F5-45A9-94E0-71FECD8AB201"
    Public Const InterfaceId As String = "EE2881D7-9EF3-4715-819E-E059F6A67CF0"
    Public Const EventsId As String = "773CEA96-9725-4D95-B697-A45C319216E1"

    '================================================================================
    '= Properties
    '================================================================================
    Public Overloads Property Item(index As Integer) As CSymbolListFolder
        Get
            ' sNativeInfo starts empty and is read only after the When filter has run. The filter
            ' sees the exception before the stack unwinds, so Marshal.GetExceptionPointers still
            ' refers to the exception raised in the Try. If the filter returns False, the
            ' exception is not caught here and goes to the caller.
            Dim sNativeInfo As String = String.Empty
            Try
                ' An index outside 0 to Count - 1 raises here. Once that error is logged, the
                ' getter returns Nothing, so callers must be ready for Nothing.
                Item = DirectCast(List(index), CSymbolListFolder)
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' The Visual Basic runtime fills Err.Number and Err.Description from the caught
                ' exception on entry to the Catch block.
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(value As CSymbolListFolder)
            ' The setter has no handler, so an invalid index or a failing assignment goes to the
            ' caller.
            List(index) = value
        End Set
    End Property

    '================================================================================
    '= Methods
    '================================================================================
    Public Function AddFolder(oFolder As CSymbolListFolder) As CSymbolListFolder
        Dim sNativeInfo As String = String.Empty
        Try
            List.Add(oFolder)
            ' Returns the same instance that was passed in. If the Add fails and the error is
            ' logged, the result is Nothing.
            AddFolder = oFolder
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overloads Function IndexOf(oFolder As CSymbolListFolder) As Integer
        Dim sNativeInfo As String = String.Empty
        Try
            ' Gives -1 when the folder is not held. After a logged error the result is 0.
            IndexOf = List.IndexOf(oFolder)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first folder whose FolderID matches, or -1 if none does. If an error is caught
    ''' and logged, the result is 0, not -1, so it can look like a match at position zero.
    ''' </summary>
    Public Overloads Function IndexOf(sFolderID As String) As Integer
        Dim sNativeInfo As String = String.Empty
        Try
            Dim i As Integer

            ' The scan runs from the front, so the lowest position wins: with IDs "A", "B", "B",
            ' IndexOf("B") gives 1. On an empty list the loop is 0 To -1, runs zero times, and the
            ' result is -1.
            For i = 0 To List.Count - 1
                ' This file sets no Option Compare, so whether this string comparison ignores case
                ' follows the project setting.
                If DirectCast(List(i), CSymbolListFolder).FolderID = sFolderID Then
                    IndexOf = i
                    Exit Function
                End If
            Next i

            IndexOf = -1
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Sub Insert(index As Integer, oFolder As CSymbolListFolder)
        Dim sNativeInfo As String = String.Empty
        Try
            ' The index may range from 0 to Count, and passing Count appends: with 3 folders,
            ' Insert(3, f) puts f last. A negative or larger index raises here, is logged, and
            ' leaves the list unchanged.
            List.Insert(index, oFolder)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Overloads Function Remove(sFolderID As String) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' With duplicate IDs, only the first matching folder is removed.
            Dim lIndex As Integer = IndexOf(sFolderID)
            ' An absent ID makes IndexOf return -1, which fails the first test, so the result is
            ' False and the list is untouched. On an empty list, lIndex < List.Count is 0 < 0 and
            ' also fails.
            If lIndex >= 0 AndAlso lIndex < List.Count Then
                List.RemoveAt(lIndex)
                ' Exit Function keeps the True result from being overwritten by the False
                ' assignment below.
                Remove = True
                Exit Function
            End If
            Remove = False
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overloads Sub Remove(oFolder As CSymbolListFolder)
        Dim sNativeInfo As String = String.Empty
        Try
            ' CollectionBase raises an error when asked to remove an item it does not hold. The
            ' Contains check makes removing an absent folder do nothing.
            If List.Contains(oFolder) Then List.Remove(oFolder)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Function Contains(oFolder As CSymbolListFolder) As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' After a logged error the result is False, the same as for an absent folder.
            Contains = List.Contains(oFolder)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    '================================================================================
    '= Readonly Properties
    '================================================================================
    Public Shadows ReadOnly Property Count As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Shadows hides CollectionBase.Count for callers typed as this class. Both read
                ' the same inner list. After a logged error the result is 0.
                Count = List.Count
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
End Class
