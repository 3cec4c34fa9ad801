Option Explicit On

Imports C1.Win.C1TrueDBGrid

' The program's common handling of a True DBGrid: the standard look, column widths kept in the INI, the
' selection mode, one-row paging and a SelectionChanged event for the form.
Public Class CGrid

    Public Enum enuMultiSelect
        None
        Simple
        ctrlShift
        ' each clicked row is added to the selection (the spelling frmTimeframes uses)
        MultiJournal = Simple
    End Enum

    Private WithEvents moGrid As C1TrueDBGrid
    Private mbPageOneRow As Boolean

    Public Event SelectionChanged()

    Public Sub New(ByVal oGrid As C1TrueDBGrid, ByVal nMultiSelect As enuMultiSelect, ByVal bRowSelect As Boolean)
        moGrid = oGrid
        Select Case nMultiSelect
            Case enuMultiSelect.Simple : moGrid.MultiSelect = MultiSelectEnum.Simple
            Case enuMultiSelect.ctrlShift : moGrid.MultiSelect = MultiSelectEnum.Extended
            Case Else : moGrid.MultiSelect = MultiSelectEnum.None
        End Select
        If bRowSelect Then moGrid.MarqueeStyle = MarqueeEnum.HighlightRow
    End Sub

    Public Property PageOneRow() As Boolean
        Get
            Return mbPageOneRow
        End Get
        Set(ByVal Value As Boolean)
            mbPageOneRow = Value
        End Set
    End Property

    Public Sub SelectRow(ByVal nRow As Integer)
        moGrid.SelectedRows.Clear()
        If nRow < 0 OrElse nRow >= moGrid.RowCount Then Exit Sub
        moGrid.Bookmark = nRow
        moGrid.SelectedRows.Add(nRow)
        RaiseEvent SelectionChanged()
    End Sub

    Public Shared Sub InitGrid(ByVal oGrid As C1TrueDBGrid)
        oGrid.AllowAddNew = False
        oGrid.AllowDelete = False
        oGrid.AllowUpdate = False
        oGrid.RecordSelectors = False
        oGrid.AllowColMove = False
        oGrid.MarqueeStyle = MarqueeEnum.HighlightRow
    End Sub

    ' Column widths from the INI section of the grid, or the given ones; a width of 0 keeps the column's own.
    Public Shared Sub LoadGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid, ByVal anWidths() As Integer)
        Dim i As Integer
        Dim nWidth As Integer
        For i = 0 To Math.Min(anWidths.Length, oGrid.Splits(0).DisplayColumns.Count) - 1
            nWidth = anWidths(i)
            If Not oIni Is Nothing Then nWidth = CInt(oIni.LoadData("Grid_" & oGrid.Name, "Col" & i, nWidth))
            If nWidth > 0 Then oGrid.Splits(0).DisplayColumns(i).Width = nWidth
        Next
    End Sub

    ' The column widths to the INI section of the grid, as LoadGrid reads them.
    Public Shared Sub SaveGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid)
        For i As Integer = 0 To oGrid.Splits(0).DisplayColumns.Count - 1
            oIni.SaveData("Grid_" & oGrid.Name, "Col" & i, oGrid.Splits(0).DisplayColumns(i).Width)
        Next
    End Sub

    ' The column widths of every split, as SaveGridEx writes them, or else the defaults: anWidths for the first
    ' split's leading columns, anDefWidths for the columns of all splits in order; 0 keeps the column's own.
    Public Shared Sub LoadGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid, ByVal anWidths() As Integer, ByVal anDefWidths() As Integer)
        Dim n As Integer
        For s As Integer = 0 To oGrid.Splits.Count - 1
            For i As Integer = 0 To oGrid.Splits(s).DisplayColumns.Count - 1
                Dim nWidth As Integer = If(s = 0 AndAlso i < anWidths.Length, anWidths(i), If(n < anDefWidths.Length, anDefWidths(n), 0))
                n += 1
                If oIni IsNot Nothing Then nWidth = CInt(oIni.LoadData("Grid_" & oGrid.Name, "Split" & s & "Col" & i, nWidth))
                If nWidth > 0 Then oGrid.Splits(s).DisplayColumns(i).Width = nWidth
            Next
        Next
    End Sub

    ' The column widths of every split to the grid's INI section, as the four-argument LoadGrid reads them.
    Public Shared Sub SaveGridEx(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid)
        For s As Integer = 0 To oGrid.Splits.Count - 1
            For i As Integer = 0 To oGrid.Splits(s).DisplayColumns.Count - 1
                oIni.SaveData("Grid_" & oGrid.Name, "Split" & s & "Col" & i, oGrid.Splits(s).DisplayColumns(i).Width)
            Next
        Next
    End Sub

    Private Sub moGrid_SelChange(ByVal sender As Object, ByVal e As CancelEventArgs) Handles moGrid.SelChange
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub moGrid_RowColChange(ByVal sender As Object, ByVal e As RowColChangeEventArgs) Handles moGrid.RowColChange
        RaiseEvent SelectionChanged()
    End Sub

    Private Sub moGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moGrid.KeyDown
        If Not mbPageOneRow Then Exit Sub
        If e.KeyCode = Keys.PageDown AndAlso moGrid.Bookmark < moGrid.RowCount - 1 Then
            SelectRow(moGrid.Bookmark + 1) : e.Handled = True
        ElseIf e.KeyCode = Keys.PageUp AndAlso moGrid.Bookmark > 0 Then
            SelectRow(moGrid.Bookmark - 1) : e.Handled = True
        End If
    End Sub

End Class
