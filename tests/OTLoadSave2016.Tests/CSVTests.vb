Imports System.IO
Imports DrasaDex
Imports Xunit

Public Class CSVTests

    <Fact>
    Public Sub SaveData_ThenLoadData_GivesTheBarsBack()
        ' A GUID makes the folder unique for each run, so leftovers from other runs can't be
        ' loaded.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "lscsv" & Guid.NewGuid().ToString("N"))
        Dim adDate() As Date = {#1/2/2024#, #1/3/2024#, #1/4/2024#}
        ' Values such as 10.5, 12.25 and 10.75 are exact in binary, so the exact-equality checks
        ' after the text round trip can pass.
        Dim afOpen() As Single = {10.5F, 11, 12.25F}, afHigh() As Single = {11, 12, 13}, afLow() As Single = {10, 10.75F, 12}
        ' The open interest is 7 only on the last bar, so a lost or shifted column would show.
        Dim afClose() As Single = {10.75F, 11.5F, 12.5F}, afVol() As Single = {1000, 2500, 1800}, afOI() As Single = {0, 0, 7}
        Dim oCSV As New OTLoadSave2016.CLSCSV
        oCSV.Initialize(Nothing, Nothing, False)
        Assert.True(oCSV.SaveData("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, "ABC", sDir, enuProfileMode.enuEOD, enuPeriodicity.enuPeriodDaily, 1, False, 3, adDate, afOpen, afHigh, afLow, afClose, afVol, afOI, 3, adDate(0)))

        Dim adD() As Date = Nothing, afO() As Single = Nothing, afH() As Single = Nothing, afL() As Single = Nothing
        Dim afC() As Single = Nothing, afV() As Single = Nothing, afI() As Single = Nothing
        ' The loaded bars come back through the ByRef arrays, and the return value is the bar
        ' count.
        Dim n As Integer = oCSV.LoadData("ABC", "US", "", enuSymbolType.enuSymbolTypeStock, sDir, enuProfileMode.enuEOD, enuPeriodicity.enuPeriodDaily, Date.MaxValue, 1, 0, adD, afO, afH, afL, afC, afV, afI, Nothing, Nothing)

        Assert.Equal(3, n)
        Assert.Equal(adDate, adD)
        Assert.Equal(afOpen, afO) : Assert.Equal(afHigh, afH) : Assert.Equal(afLow, afL)
        Assert.Equal(afClose, afC) : Assert.Equal(afVol, afV) : Assert.Equal(afOI, afI)
        ' This line is reached only when every assertion passes, so a failure leaves the folder
        ' behind.
        Directory.Delete(sDir, True)
    End Sub

End Class
