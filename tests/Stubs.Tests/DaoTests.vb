Imports System.IO
Imports Xunit

Public Class DaoTests

    Private Shared Function NewDb() As DAO.Database
        Dim sPath As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".otd")
        Return New DAO.DBEngineClass().OpenDatabase(sPath)
    End Function

    ' The scan-symbol job: Jet SQL writes rows (US date text, a quote spliced in with & Chr(39) &),
    ' a Jet #date# query reads them back through a Recordset, and Edit/Update writes one field.
    <Fact>
    Public Sub JetSqlWritesAndRecordsetReadsBack()
        Dim db As DAO.Database = NewDb()
        db.Execute("CREATE TABLE [DynamicScanSymbols] ([List] TEXT(50), [Date] DATETIME, [Symbol] TEXT(20), [SymbolType] SHORT)")
        db.Execute("INSERT INTO [DynamicScanSymbols] ([List],[Date],[Symbol],[SymbolType]) VALUES ('O' & Chr(39)  & 'Neil','03/07/2015 00:00:00','IBM',1)", DAO.RecordsetOptionEnum.dbFailOnError)
        db.Execute("INSERT INTO [DynamicScanSymbols] ([List],[Date],[Symbol],[SymbolType]) VALUES ('O' & Chr(39)  & 'Neil','03/08/2015 00:00:00','MSFT',1)", DAO.RecordsetOptionEnum.dbFailOnError)

        Dim rs As DAO.Recordset = db.OpenRecordset("SELECT * FROM [DynamicScanSymbols] WHERE List='O' & Chr(39)  & 'Neil' AND [Date]=#03/08/2015 00:00:00#", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Assert.False(rs.EOF)
        Assert.Equal("MSFT", rs.Fields("Symbol").Value)
        Assert.Equal(#3/8/2015#, rs.Fields("Date").Value)
        Assert.Equal(DAO.DataTypeEnum.dbInteger, rs.Fields("SymbolType").Type)
        rs.Edit()
        rs.Fields("SymbolType").Value = 5
        rs.Update()
        rs.MoveNext()
        Assert.True(rs.EOF)

        rs = db.OpenRecordset("DynamicScanSymbols", DAO.RecordsetTypeEnum.dbOpenTable)
        Assert.Equal(2, rs.RecordCount)
        rs.MoveNext()
        Assert.Equal(5S, rs.Fields("SymbolType").Value)
        db.Close()
    End Sub

    ' The stored signal query: a PARAMETERS clause plus names Jet takes as parameters because no
    ' column has them, kept under its name and run again from QueryDefs.
    <Fact>
    Public Sub StoredParameterQueryUpdatesTheMatchingRow()
        Dim db As DAO.Database = NewDb()
        db.Execute("CREATE TABLE [FocusList] ([Symbol] TEXT(20), [Type] LONG, [Setup] TEXT(50))")
        db.Execute("INSERT INTO [FocusList] VALUES ('IBM', 1, ''), ('MSFT', 1, '')")
        db.CreateQueryDef("UpdateSetup", "PARAMETERS [parSetup] TEXT; UPDATE [FocusList] SET [FocusList].[Setup] = [parSetup] WHERE Symbol = [parSymbol] and Type=[parSymbolType]")

        db.QueryDefs.Refresh()
        Dim qdf As DAO.QueryDef = db.QueryDefs("UpdateSetup")
        Assert.Equal(3, qdf.Parameters.Count)
        qdf.Parameters("parSetup").Value = "Buy"
        qdf.Parameters("parSYMBOL").Value = "MSFT"
        qdf.Parameters("parSymbolType").Value = 1
        qdf.Execute(DAO.RecordsetOptionEnum.dbFailOnError)

        Dim rs As DAO.Recordset = db.OpenRecordset("SELECT [Symbol] FROM [FocusList] WHERE [Setup] = 'Buy'")
        Assert.Equal("MSFT", rs.Fields(0).Value)
        Assert.Equal(1, rs.RecordCount)
        db.Close()
    End Sub

End Class
