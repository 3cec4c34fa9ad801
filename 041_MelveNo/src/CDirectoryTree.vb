Option Explicit On

' A folder read as a tree (the chart templates menu): its sub-folders first, then its files (names without
' the extension), each in name order.
Public Class CDirectoryTree

    Private ReadOnly moItems As New List(Of CDirectoryTree)

    Public ReadOnly Property Name As String
    Public ReadOnly Property IsDirectory As Boolean

    ' Reads sPath and its sub-folders; sPattern picks the files (e.g. "*.otd").
    Public Sub New(ByVal sPath As String, ByVal sPattern As String)
        Me.New(IO.Path.GetFileName(sPath.TrimEnd("\"c, "/"c)), True)
        If Not IO.Directory.Exists(sPath) Then Exit Sub
        For Each sDir As String In IO.Directory.GetDirectories(sPath).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase)
            moItems.Add(New CDirectoryTree(sDir, sPattern))
        Next
        For Each sFile As String In IO.Directory.GetFiles(sPath, sPattern).OrderBy(Function(s) s, StringComparer.OrdinalIgnoreCase)
            moItems.Add(New CDirectoryTree(IO.Path.GetFileNameWithoutExtension(sFile), False))
        Next
    End Sub

    Private Sub New(ByVal sName As String, ByVal bDirectory As Boolean)
        Name = sName : IsDirectory = bDirectory
    End Sub

    Public ReadOnly Property NumItems As Integer
        Get
            Return moItems.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As CDirectoryTree
        Get
            Return moItems(nIndex)
        End Get
    End Property

End Class
