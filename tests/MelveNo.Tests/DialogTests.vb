Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports Xunit

Public Class DialogTests

    ''' <summary>
    ''' Runs once before the first test, pointing the error log at the temp folder.
    ''' </summary>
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
        ' The tick handler drives the dialog from inside GetNewStrategy's modal loop. Step 0 types
        ' a name with a semicolon and clicks OK. Any visible modal form other than oForm is the
        ' refusal message, whose title is kept before it is closed. Once the message is in, step 1
        ' records that oForm is still visible and closes it, ending the dialog without a strategy.
        AddHandler oTimer.Tick,
            Sub()
                Dim oBox = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot oForm AndAlso f.Visible AndAlso f.Modal)
                If oBox IsNot Nothing Then
                    sMessage = oBox.Text
                    oBox.Close()
                ElseIf nStep = 0 AndAlso oForm.Visible Then
                    nStep = 1
                    oForm.Controls.Find("txtStrategyName", True)(0).Text = "Trend;Breakout"
                    ' BeginInvoke lets this tick finish before OK runs, so a later tick finds the
                    ' message box that OK raises.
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
        ' The dialog was closed rather than confirmed, so GetNewStrategy returns False and leaves
        ' sName empty.
        Assert.False(oForm.GetNewStrategy(sTemplate, sName))
        Assert.True(bStillOpen)
        Assert.Equal("Invalid filename", sMessage)
        Assert.Equal("", sName)
    End Sub

    ' Sort: OK on the sort a query came with gives the whole query back with that ORDER BY, not the ORDER BY alone.
    <Fact>
    Public Sub SortKeepsTheQueryBeforeItsOrderBy()
        Dim oForm As New frmSort
        ' The query already carries ORDER BY [Symbol] ASC, so the dialog starts with that sort and
        ' OK changes nothing.
        oForm.Initialize("SELECT [Symbol], [Close] FROM [Quotes] WHERE [Close] > 5 ORDER BY [Symbol] ASC", {"Symbol", "Close"}, enuPeriodicity.enuPeriodDaily, 1)
        Dim nResult As DialogResult
        ' The answer given to the shown dialog only presses OK, so the result is the sort the
        ' query came with.
        EditMenuTests.Answering(New Dictionary(Of String, Action(Of Form)) From {{"", Sub(f) CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()}},
                                Sub() nResult = oForm.ShowDialog())
        Assert.Equal(DialogResult.OK, nResult)
        Assert.Equal("SELECT [Symbol], [Close] FROM [Quotes] WHERE [Close] > 5 ORDER BY [Symbol] ASC", oForm.SQL)
    End Sub

    ' Edit Split, confirmed unchanged: a 5-for-3 split (0.6) and a 4-for-1 split (0.25) keep their ratios.
    <Theory>
    <InlineData(0.6F, "5:3")>
    <InlineData(0.25F, "4:1")>
    Public Sub EditSplitKeepsItsRatio(ByVal fStored As Single, ByVal sShown As String)
        Dim ad(9) As Date, af(9) As Single
        For i As Integer = 0 To 9 : ad(i) = #3/2/2015#.AddDays(i) : af(i) = 100 : Next
        Dim oBars As New OTVotingEngine2016.CDP
        oBars.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1), Nothing, Nothing, Nothing, Nothing)
        oBars.SetPriceArr(10, af, af, af, af, af, ad, Nothing)
        Dim oForm As New frmSplitAdd
        ' The closes give 60/100 = 0.6, which is the first case's ratio. In the 0.25 case the text
        ' shown is 4:1, not a ratio taken from the closes, so the text comes from fRatio.
        Dim dSplit As Date = ad(5), fRatio As Single = fStored, fPrevClose As Single = 60, fClose As Single = 100, sText As String = Nothing
        Dim bSaved As Boolean
        EditMenuTests.Answering(New Dictionary(Of String, Action(Of Form)) From {{"Add Split", Sub(f)
                                                                                                   sText = f.Controls.Find("txtRatio", True)(0).Text
                                                                                                   CType(f.Controls.Find("cmdOK", True)(0), Button).PerformClick()
                                                                                               End Sub}},
                                Sub() bSaved = oForm.AddEditSplit(oBars, True, dSplit, fRatio, fPrevClose, fClose))
        Assert.True(bSaved)
        Assert.Equal(sShown, sText)
        ' fRatio is checked after the call, so a confirmation with no change must hand back the
        ' same single value.
        Assert.Equal(fStored, fRatio)
    End Sub

End Class
