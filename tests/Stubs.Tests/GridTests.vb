Imports System.Data
Imports System.Windows.Forms
Imports C1.Win.C1TrueDBGrid
Imports Xunit

Public Class GridTests

    ' The settings grids: a DataTable is bound, the "Use" cell of a row is written through the
    ' current row as the test driver does (Bookmark, EditActive, Columns().Value), and the grid
    ' raises AfterColUpdate with that column, the value landing in the bound row.
    <Fact>
    Public Sub BoundRowsShowAndAnEditRaisesAfterColUpdate()
        Dim dt As New DataTable()
        dt.Columns.Add("Name", GetType(String))
        dt.Columns.Add("Use", GetType(Boolean))
        dt.Rows.Add("Trend", False)
        dt.Rows.Add("Volume", False)

        Using frm As New Form()
            Dim tdb As New C1TrueDBGrid()
            frm.Controls.Add(tdb)
            frm.Show()
            tdb.SetDataBinding(dt, "", True)
            tdb.Splits(0).DisplayColumns("Use").Locked = False

            Dim sField As String = Nothing
            AddHandler tdb.AfterColUpdate, Sub(sender As Object, e As ColEventArgs) sField = e.Column.DataColumn.DataField

            Assert.Equal(2, tdb.RowCount)
            Assert.Equal("Volume", tdb.Columns("Name").CellText(1))
            tdb.Bookmark = 1
            tdb.EditActive = True
            tdb.Columns("Use").Value = True
            tdb.EditActive = False
            tdb.UpdateData()

            Assert.Equal("Use", sField)
            Assert.True(CBool(dt.Rows(1)("Use")))
            Assert.False(CBool(dt.Rows(0)("Use")))
        End Using
    End Sub

End Class
