Option Explicit On

Imports C1.Win.C1TrueDBGrid

' Chooses which columns of a results grid are shown: one tick box a column, in the grid's order
' (sorted by caption when asked for). GetValue tells whether a column was left ticked.
Friend Class frmConfigureGrid
    Inherits DrasaDex.frmBase

    Private ReadOnly lstColumns As New CheckedListBox With {.Left = 8, .Top = 8, .Width = 260, .Height = 300, .CheckOnClick = True, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    Private ReadOnly cmdOK As New Button With {.Text = "OK", .Left = 112, .Top = 316, .Width = 75, .DialogResult = DialogResult.OK, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Private ReadOnly cmdCancel As New Button With {.Text = "Cancel", .Left = 193, .Top = 316, .Width = 75, .DialogResult = DialogResult.Cancel, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Private ReadOnly mcolNames As New List(Of String)

    Public Sub New()
        Text = "Configure Grid"
        ClientSize = New Size(276, 348)
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False : MaximizeBox = False
        Controls.AddRange(New Control() {lstColumns, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public Sub Initialize(ByVal oGrid As C1TrueDBGrid, ByVal bSorted As Boolean)
        Dim aoColumns As New List(Of C1DisplayColumn)
        For Each oCol As C1DisplayColumn In oGrid.Splits(0).DisplayColumns
            aoColumns.Add(oCol)
        Next
        If bSorted Then aoColumns.Sort(Function(a, b) String.Compare(a.DataColumn.Caption, b.DataColumn.Caption, StringComparison.CurrentCultureIgnoreCase))
        lstColumns.Items.Clear() : mcolNames.Clear()
        For Each oCol As C1DisplayColumn In aoColumns
            lstColumns.Items.Add(oCol.DataColumn.Caption, oCol.Visible)
            mcolNames.Add(oCol.Name)
        Next
    End Sub

    ' Whether the column named sName is ticked; a column not listed stays shown.
    Public Function GetValue(ByVal sName As String) As Boolean
        Dim n As Integer = mcolNames.IndexOf(sName)
        Return n < 0 OrElse lstColumns.GetItemChecked(n)
    End Function

End Class
