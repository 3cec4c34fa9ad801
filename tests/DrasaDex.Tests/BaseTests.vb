Imports DrasaDex
Imports Xunit

Public Class BaseTests

    ' Bars dated Mon..Fri of one week, closes 10, 11, 13, 12, 15.
    Private Shared Function MakeDP() As CNSDPBase
        ' Monday 5 January to Friday 9 January 2015 are indexes 0 to 4.
        Dim adDate() As Date = {#1/5/2015#, #1/6/2015#, #1/7/2015#, #1/8/2015#, #1/9/2015#}
        Dim afClose() As Single = {10, 11, 13, 12, 15}
        Dim afOpen() As Single = {9.5, 10.5, 12, 12.5, 13}
        Dim oDP As New CNSDPBase
        oDP.SetPriceArr(5, afOpen, afClose, afOpen, afClose, afClose, adDate, Nothing)
        Return oDP
    End Function

    <Fact>
    Public Sub BarSeries_LoadsBarsAndFindsByDate()
        Dim oDP As CNSDPBase = MakeDP()
        Assert.Equal(5, oDP.NumRec)
        ' An exact date gives its index (1/7 is 2); a later missing date gives the last bar on or
        ' before it (1/11 gives 4); a date before the first bar gives -1.
        Assert.Equal(2, oDP.FindRecordByDate(#1/7/2015#))
        Assert.Equal(4, oDP.FindRecordByDate(#1/11/2015#))
        Assert.Equal(-1, oDP.FindRecordByDate(#1/1/2015#))
        ' a bar of an existing date replaces it, an earlier missing date is inserted in order
        oDP.AddBarsToDP(2, New Single() {0, 0}, New Single() {20, 8}, New Single() {0, 0}, New Single() {20, 8}, Nothing, New Date() {#1/8/2015#, #1/2/2015#}, Nothing, False)
        Assert.Equal(6, oDP.NumRec)
        Assert.Equal(8.0F, oDP.Close(0))
        Assert.Equal(20.0F, oDP.Close(oDP.FindRecordByDate(#1/8/2015#)))
    End Sub

    ''' <summary>
    ''' This indicator gives Close(i) - Close(i - n) with a default of n = 2; the first n entries
    ''' stay at the zeros that ReDim leaves.
    ''' </summary>
    Private Class CMomentum
        Inherits CIndicatorBase
        Public Sub New()
            AddParameter("Periods", enuParamType.enuParamTypeInteger, 2)
        End Sub
        Public Overrides Sub Plot(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotExBase, oSignals As CVoteLineBase)
        End Sub
        Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
            ' Any period below 1 is refused with a message, which the base Calculate passes back.
            If mafParamValue(0) < 1 Then sErrorDescription = "Periods below 1" : Return False
            Return True
        End Function
        Public Overrides Function GetEntryFilterData(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
            Dim n As Integer = CInt(mafParamValue(0))
            ReDim afLongIndicator(oDP.NumRec - 1)
            For i As Integer = n To oDP.NumRec - 1
                afLongIndicator(i) = oDP.Close(i) - oDP.Close(i - n)
            Next
            Return True
        End Function
    End Class

    <Fact>
    Public Sub Indicator_ComputedThroughBase()
        Dim oInd As New CMomentum
        Dim afLong() As Single = Nothing, afShort() As Single = Nothing, sErr As String = ""
        Assert.True(oInd.Calculate(MakeDP(), New CIndicatorLibBase, afLong, afShort, sErr))
        ' With closes 10, 11, 13, 12, 15 and n = 2, the entries are 13-10=3, 12-11=1 and 15-13=2
        ' after two zeros; since only the long array is filled, Calculate hands back the same
        ' array as the short one.
        Assert.Equal(New Single() {0, 0, 3, 1, 2}, afLong)
        Assert.Same(afLong, afShort)
        oInd.ParameterValue(0) = 0
        ' Setting Periods to 0 makes ValidParameters fail, so Calculate returns False with that
        ' message.
        Assert.False(oInd.Calculate(MakeDP(), New CIndicatorLibBase, afLong, afShort, sErr))
        Assert.Equal("Periods below 1", sErr)
    End Sub

    ' Long when the close rises, short when it falls.
    Private Class CUpDown
        Inherits CSystemBase
        Public Overrides Sub CreatePlot(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase)
        End Sub
        Public Overrides Sub CreateSignals(nStartRec As Integer, nEndRec As Integer, oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase)
            ' Each bar compares its close with the one before, so the loop never starts below bar
            ' 1; the closes give long, long, short, long for bars 1 to 4.
            For i As Integer = Math.Max(1, nStartRec) To nEndRec
                If oDP.Close(i) > oDP.Close(i - 1) Then oSignals.AddSignal(enuSignals.enuSignalsLong, i) Else oSignals.AddSignal(enuSignals.enuSignalsShort, i)
            Next
        End Sub
        Public Overrides Function WarmupPeriod(ByRef afMaxParam() As Single) As Integer
            Return 1
        End Function
    End Class

    <Fact>
    Public Sub System_SignalsBecomeTrades()
        Dim oSignals As New CSignalsBase
        Assert.True(New CUpDown().RunSignals(MakeDP(), oSignals, New CIndicatorLibBase))
        Dim nEntryTrade, nExitTrade, nEntry, nExit As Integer, fPrice As Single, bLong As Boolean
        ' long at bar 1 (filled at bar 2's open 12), closed by the short at bar 3 (filled at bar 4)
        Assert.True(oSignals.GetNextTrade(0, nEntryTrade, nExitTrade, nEntry, nExit, fPrice, bLong))
        Assert.Equal({1, 2, 3, 4}, {nEntry, nEntryTrade, nExit, nExitTrade})
        Assert.Equal(12.0F, fPrice)
        Assert.True(bLong)
        ' the long at bar 2 adds to the open long; the next trade is the short at bar 3, to the last bar
        Assert.True(oSignals.GetNextTrade(1, nEntryTrade, nExitTrade, nEntry, nExit, fPrice, bLong))
        Assert.Equal({3, 4, 4, 4}, {nEntry, nEntryTrade, nExit, nExitTrade})
        Assert.False(bLong)
        ' Searching from bar 3 still finds a trade, but from the last bar, 4, none is left.
        Assert.True(oSignals.GetNextTrade(3, nEntryTrade, nExitTrade, nEntry, nExit, fPrice, bLong))
        Assert.False(oSignals.GetNextTrade(4, nEntryTrade, nExitTrade, nEntry, nExit, fPrice, bLong))
    End Sub

    Private Class CLineSettings
        Inherits CDrawSettingsLineBase
        Public Sub New(nType As enuGraphType)
            mnGraphType = nType
        End Sub
        ''' <summary>
        ''' Only line-type settings pass this check, which is what the refusal of a ray record below
        ''' depends on.
        ''' </summary>
        Protected Overrides Function CheckGraphType() As Boolean
            Return mnGraphType = enuGraphType.enuGraphTypeLine
        End Function
    End Class

    <Fact>
    Public Sub DrawSettings_RoundTripAndRefuseAnotherGraphType()
        Dim oSaved As New CLineSettings(enuGraphType.enuGraphTypeLine) With {.dX1 = #1/7/2015#, .fY2 = 12.5F, .lColor = &HFF00, .lLineWidth = 3}
        Dim oLoaded As New CLineSettings(enuGraphType.enuGraphTypeLine)
        ' A write then read of the same type brings back the date, price, color and width.
        oLoaded.LoadFromBinary(oSaved.WriteToBinary())
        Assert.Equal(#1/7/2015#, oLoaded.dX1)
        Assert.Equal(12.5F, oLoaded.fY2)
        Assert.Equal(&HFF00, oLoaded.lColor)
        Assert.Equal(3, oLoaded.lLineWidth)
        Dim abyRay() As Byte = New CLineSettings(enuGraphType.enuGraphTypeRay) With {.lColor = 1}.WriteToBinary()
        ' The ray record is refused with InvalidDataException, and oLoaded keeps its earlier graph
        ' type and color, so the failed load changes neither.
        Assert.Throws(Of IO.InvalidDataException)(Sub() oLoaded.LoadFromBinary(abyRay))
        Assert.Equal(enuGraphType.enuGraphTypeLine, oLoaded.GraphType)
        Assert.Equal(&HFF00, oLoaded.lColor)
    End Sub

End Class
