Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

Public Class DialogTests

    Shared Sub New()
        modOTError.InitError(IO.Path.GetTempPath(), "melveno_tests.log")
    End Sub

    ' New Strategy: a name with a character a strategy table cannot hold is refused with a message; the dialog
    ' stays open and, cancelled, gives no strategy.
    <Fact>
    Public Sub NewStrategyRefusesAnInvalidName()
        Dim oForm As New frmStrategyNew
        Dim sMessage As String = Nothing, bStillOpen As Boolean, nStep As Integer
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick,
            Sub()
                Dim oBox = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot oForm AndAlso f.Visible AndAlso f.Modal)
                If oBox IsNot Nothing Then
                    sMessage = oBox.Text
                    oBox.Close()
                ElseIf nStep = 0 AndAlso oForm.Visible Then
                    nStep = 1
                    oForm.Controls.Find("txtStrategyName", True)(0).Text = "Trend;Breakout"
                    oForm.BeginInvoke(Sub() CType(oForm.Controls.Find("cmdOK", True)(0), Button).PerformClick())
                ElseIf nStep = 1 AndAlso sMessage IsNot Nothing Then
                    nStep = 2
                    bStillOpen = oForm.Visible
                    oTimer.Stop()
                    oForm.Close()
                End If
            End Sub
        oTimer.Start()
        Dim sTemplate As String = Nothing, sName As String = Nothing
        Assert.False(oForm.GetNewStrategy(sTemplate, sName))
        Assert.True(bStillOpen)
        Assert.Equal("Invalid filename", sMessage)
        Assert.Equal("", sName)
    End Sub

    ' Sort: OK on the sort a query came with gives the whole query back with that ORDER BY, not the ORDER BY alone.
    <Fact>
    Public Sub SortKeepsTheQueryBeforeItsOrderBy()
        Dim oForm As New frmSort
        oForm.Initialize("SELECT [Symbol], [Close] FROM [Quotes] WHERE [Close] > 5 ORDER BY [Symbol] ASC", {"Symbol", "Close"}, enuPeriodicity.enuPeriodDaily, 1)
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick,
            Sub()
                If Not oForm.Visible Then Exit Sub
                oTimer.Stop()
                CType(oForm.Controls.Find("cmdOK", True)(0), Button).PerformClick()
            End Sub
        oTimer.Start()
        Assert.Equal(DialogResult.OK, oForm.ShowDialog())
        oTimer.Dispose()
        Assert.Equal("SELECT [Symbol], [Close] FROM [Quotes] WHERE [Close] > 5 ORDER BY [Symbol] ASC", oForm.SQL)
    End Sub

End Class
