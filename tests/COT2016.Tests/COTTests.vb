Imports C1.Win.C1TrueDBGrid
Imports COT2016
Imports Xunit

''' <summary>
''' xUnit builds a new instance for each Fact, so every test starts from a freshly created cot32.otd
''' holding symbol CL with two weekly reports.
''' </summary>
Public Class COTTests

    Private ReadOnly msDB As String

    Public Sub New()
        DrasaDex.modOTError.InitError(IO.Path.GetTempPath(), "COT2016.Tests.log")
        Dim sFolder As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database")
        ' The COT subfolder is where UpdateAddsOnlyTheNewReports drops CL.csv for CCOT.Update to
        ' read.
        IO.Directory.CreateDirectory(IO.Path.Combine(sFolder, "COT"))
        msDB = IO.Path.Combine(sFolder, "cot32.otd")
        ' The old database is removed first; otherwise CREATE TABLE would meet tables left by an
        ' earlier test.
        If IO.File.Exists(msDB) Then IO.File.Delete(msDB)
        Using cn As New OTUtility2016.CADOConnection("Data Source=" & msDB)
            cn.ExecuteNonQuery("CREATE TABLE Symbols (Symbol TEXT, Name TEXT, Exchange TEXT)")
            cn.ExecuteNonQuery("INSERT INTO Symbols VALUES ('CL', 'Crude Oil', 'NYMEX')")
            cn.ExecuteNonQuery("CREATE TABLE CL ([Date] DATETIME, CommercialLong DOUBLE, CommercialShort DOUBLE, NonCommercialLong DOUBLE, NonCommercialShort DOUBLE, NonReportableLong DOUBLE, NonReportableShort DOUBLE)")
            cn.ExecuteNonQuery("INSERT INTO CL VALUES (#01/05/2021#, 10, 20, 30, 40, 5, 6)")
            cn.ExecuteNonQuery("INSERT INTO CL VALUES (#01/12/2021#, 11, 21, 31, 41, 7, 8)")
        End Using
    End Sub

    <Fact>
    Public Sub TheSelectedSymbolsReportsShowNewestFirst()
        Using frm As New frmMain
            frm.Show()
            Dim dbgCOT As C1TrueDBGrid = CType(frm.Controls("dbgCOT"), C1TrueDBGrid)
            Assert.Equal(2, dbgCOT.RowCount)
            ' The rows come newest first: row 0 is the 1/12/2021 report, and column 4
            ' (NonCommercialShort) holds 41, not the older 40.
            Assert.Equal(#1/12/2021#, CDate(dbgCOT(0, 0)))
            Assert.Equal(41.0, CDbl(dbgCOT(0, 4)))
            Assert.Equal("COT Data for symbol: CL - Crude Oil", dbgCOT.Caption)
            frm.Close()
        End Using
    End Sub

    <Fact>
    Public Sub UpdateAddsOnlyTheNewReports()
        ' The 1/12 line repeats a stored report and the 1/19 line is new, so after Update the
        ' table has 3 rows, not 4, and the newest shows 42.
        IO.File.WriteAllLines(IO.Path.Combine(IO.Path.GetDirectoryName(msDB), "COT", "CL.csv"), {"2021-01-12,11,21,31,41,7,8", "2021-01-19,12,22,32,42,9,10"})
        Dim oCot As New CCOT
        Assert.True(oCot.Initialize(msDB))
        oCot.Update()
        Dim dt As DataTable = modMain.gcnnADO.GetDataTable("SELECT * FROM [CL] ORDER BY [Date] DESC", "CL")
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal(42.0, CDbl(dt.Rows(0)(4)))
        oCot.Dispose()
    End Sub

End Class
