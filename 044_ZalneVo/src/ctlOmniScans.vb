Option Explicit On

' The tree of the lists' folders and lists (gctlOmniScans), read again from goSymbolListManager by Reload.
Public Class ctlOmniScans
    Inherits UserControl

    Private ReadOnly tvwLists As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}

    Public Sub New()
        Controls.Add(tvwLists)
    End Sub

    Public Sub Reload()
        ' BeginUpdate is paired with EndUpdate in Finally, so drawing resumes after the early Exit
        ' Sub or an exception. The tree is cleared first, so it is left empty when there is no
        ' list manager.
        tvwLists.BeginUpdate()
        Try
            tvwLists.Nodes.Clear()
            If goSymbolListManager Is Nothing Then Exit Sub
            For Each oFolder As CSymbolListFolder In goSymbolListManager.Folders
                ' Folder nodes carry the folder ID in Tag and list nodes carry the list ID, so
                ' handlers can tell them apart only by level.
                Dim oFolderNode As New CNSTreeNodeSymbolList With {.SetText = oFolder.FolderName, .Tag = oFolder.FolderID}
                For Each oList As CSymbolList In oFolder.Lists
                    oFolderNode.Nodes.Add(New CNSTreeNodeSymbolList With {.SetText = oList.ListName, .Tag = oList.ListID})
                Next
                tvwLists.Nodes.Add(oFolderNode)
            Next
        Finally
            tvwLists.EndUpdate()
        End Try
    End Sub

End Class
