Imports System.IO
Imports DrasaDex
Imports OTProcess2016
Imports Xunit

' The COT database's reports reach a futures series and its COT index, as the program hands them on.
Public Class COTTests

    Public Sub New()
        modOTError.InitError(Path.GetTempPath(), "OTProcess2016.Tests.log")
    End Sub

    ' Weekly reports of CL (commercials' net longs 100 300 200 500 400) on the dates of five daily bars;
    ' COT index over 3 bars at bar 4: (400 - 200) / (500 - 200) = 66.7.
    <Fact>
    Public Sub COTIndex_OfAFuture_ComesFromTheCOTDatabase()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "cot-" & Guid.NewGuid().ToString("N") & ".otd")
        Dim oDB As DAO.Database = New DAO.DBEngineClass().OpenDatabase(sFile)
        oDB.Execute("CREATE TABLE [CL] ([Date] DATETIME PRIMARY KEY, [CommercialLong] DOUBLE, [CommercialShort] DOUBLE)")
        Dim afNet() As Single = {100, 300, 200, 500, 400}
        For i As Integer = 0 To 4
            oDB.Execute("INSERT INTO [CL] VALUES (#1/" & (5 + i) & "/2015#, " & (1000 + afNet(i)) & ", 1000)")
        Next
        oDB.Close()
        Dim oCOTData As New CCOTData(sFile, True)
        Dim oDP As New OTVotingEngine2016.CDP
        oDP.Initialize("CL", "US", "", enuSymbolType.enuSymbolTypeFuture, 0.01, Nothing, Nothing, Nothing, oCOTData.Item("CL", True), Nothing)
        Dim af() As Single = {10, 11, 13, 12, 15}
        oDP.SetPriceArr(5, af, af, af, af, af, New Date() {#1/5/2015#, #1/6/2015#, #1/7/2015#, #1/8/2015#, #1/9/2015#}, Nothing)
        Dim oCOT As New OTIndi2016.CCOTIndex, afLong(), afShort() As Single, bSeasonal As Boolean
        oCOT.ParameterValue(0) = 3
        Assert.True(oCOT.GetEntryFilterData(oDP, New OTIndi2016.CIndicatorLib, afLong, afShort, bSeasonal))
        Assert.Equal(100.0F, afLong(3), 3)
        Assert.Equal(66.667F, afLong(4), 2)
        oCOTData.Dispose()
    End Sub

End Class
