Option Explicit On

Imports System.Data.Common
Imports System.Text.RegularExpressions

' A connection to one of the program's databases by its connection string ("...;Data Source=path"): the file is
' an SQLite database opened through the DAO stand-in, which also translates the Jet SQL the callers write.
' Readers are handed out as DbDataReader over the rows read.
Public Class CADOConnection
    Implements IDisposable

    Private msPath As String
    Private moDB As dao.Database

    Public Sub New(ByVal sConnection As String)
        ' Takes the value after Data Source= up to a semicolon or quote, e.g. Data
        ' Source="a.db";x=1 gives a.db; a string without Data Source is taken whole as the path.
        Dim m As Match = Regex.Match(sConnection, "Data Source\s*=\s*""?([^;""]+)", RegexOptions.IgnoreCase)
        msPath = If(m.Success, m.Groups(1).Value.Trim(), sConnection)
    End Sub

    ' The connection string of a Jet database file.
    Public Shared Function FormatDSNJET(ByVal sPath As String) As String
        ' The path is not quoted, so the constructor cuts it at any semicolon it contains.
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath
    End Function

    ' A copy of dt whose rows are all new, so Update inserts them.
    Public Shared Function CopyAdd(ByVal dt As DataTable) As DataTable
        Dim dtNew As DataTable = dt.Clone()
        For Each oRow As DataRow In dt.Rows
            ' Deleted rows are skipped because their values can no longer be read; the others are
            ' re-added, so they all carry the Added state that Update looks for.
            If oRow.RowState <> DataRowState.Deleted Then dtNew.Rows.Add(oRow.ItemArray)
        Next
        Return dtNew
    End Function

    Public ReadOnly Property Path() As String
        Get
            Return msPath
        End Get
    End Property

    Public Sub Open()
        ' Repeated calls do nothing while a database is open; every query method below calls this
        ' first.
        If moDB Is Nothing Then moDB = New dao.DBEngineClass().OpenDatabase(msPath)
    End Sub

    Public Sub Close()
        If Not moDB Is Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

    Public Function GetDataReader(ByVal sSQL As String) As DbDataReader
        Return GetDataTable(sSQL, "Table").CreateDataReader()
    End Function

    Public Function GetDataReaderEx(ByVal sSQL As String) As DbDataReader
        Return GetDataReader(sSQL)
    End Function

    Public Function GetDataTable(ByVal sSQL As String, ByVal sTableName As String) As DataTable
        Dim dt As New DataTable(sTableName)
        Dim aValues() As Object
        Dim i As Integer
        Open()
        ' A read-only snapshot; each column's type comes from FieldType, and the rows are copied
        ' one array at a time before the recordset is closed.
        Dim rs As dao.Recordset = moDB.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenSnapshot, dao.RecordsetOptionEnum.dbReadOnly)
        For i = 0 To rs.Fields.Count - 1
            dt.Columns.Add(rs.Fields(i).Name, FieldType(rs.Fields(i).Type))
        Next
        Do Until rs.EOF
            ReDim aValues(rs.Fields.Count - 1)
            For i = 0 To rs.Fields.Count - 1
                aValues(i) = rs.Fields(i).Value
            Next
            dt.Rows.Add(aValues)
            rs.MoveNext()
        Loop
        rs.Close()
        Return dt
    End Function

    Public Function ExecuteNonQuery(ByVal sSQL As String) As Integer
        Open()
        moDB.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)
        Return moDB.RecordsAffected
    End Function

    ' An action query whose PARAMETERS take the values in their order.
    Public Sub Execute(ByVal sSQL As String, ByVal ParamArray aoValues() As Object)
        Open()
        Dim oQuery As dao.QueryDef = moDB.CreateQueryDef("", sSQL)
        For i As Integer = 0 To aoValues.Length - 1
            ' Values go to the query's parameters by position, the first value to the first
            ' declared parameter.
            oQuery.Parameters(i).Value = aoValues(i)
        Next
        oQuery.Execute(dao.RecordsetOptionEnum.dbFailOnError)
    End Sub

    Public Function ExecuteScalar(ByVal sSQL As String) As Object
        Dim dt As DataTable = GetDataTable(sSQL, "Table")
        If dt.Rows.Count = 0 OrElse dt.Columns.Count = 0 Then Return Nothing
        Return dt.Rows(0)(0)
    End Function

    Public Function TableExists(ByVal sTable As String) As Boolean
        Open()
        ' Refreshed so that tables created since the database was opened are seen; names are
        ' compared without case.
        moDB.TableDefs.Refresh()
        For Each oTable As dao.TableDef In moDB.TableDefs
            If String.Compare(oTable.Name, sTable, True) = 0 Then Return True
        Next
        Return False
    End Function

    Public Function GetDataSet(ByVal sSQL As String, ByVal sTableName As String) As DataSet
        Dim ds As New DataSet()
        ds.Tables.Add(GetDataTable(sSQL, sTableName))
        Return ds
    End Function

    ' Adds the table's added rows to the base table of the SELECT, by column name.
    Public Sub Update(ByVal dt As DataTable, ByVal sSQL As String)
        ' The base table is the name after FROM, bracketed or a single word: SELECT * FROM [Daily
        ' Data] WHERE ... gives [Daily Data].
        Dim m As Match = Regex.Match(sSQL, "FROM\s+(\[[^\]]+\]|\w+)", RegexOptions.IgnoreCase)
        Open()
        Dim rs As dao.Recordset = moDB.OpenRecordset(m.Groups(1).Value, dao.RecordsetTypeEnum.dbOpenTable)
        For Each oRow As DataRow In dt.Rows
            ' Only Added rows are written; changed and deleted rows are left alone, and each
            ' column goes to the field of the same name.
            If oRow.RowState = DataRowState.Added Then
                rs.AddNew()
                For Each oCol As DataColumn In dt.Columns
                    rs.Fields(oCol.ColumnName).Value = oRow(oCol)
                Next
                rs.Update()
            End If
        Next
        rs.Close()
        ' Marks every row Unchanged, so calling Update again with the same table adds nothing.
        dt.AcceptChanges()
    End Sub

    ' Column checks of a table's design: PRAGMA table_info gives name, type and primary-key position.
    Private Function Columns(ByVal sTable As String) As DataTable
        Return GetDataTable("PRAGMA table_info([" & sTable & "])", "Columns")
    End Function

    Public Function FieldTypeCheck(ByVal sTable As String, ByVal sField As String, ByVal nType As System.Data.OleDb.OleDbType, Optional ByVal nSize As Integer = 0) As Boolean
        For Each oRow As DataRow In Columns(sTable).Rows
            If String.Compare(CStr(oRow("name")), sField, True) = 0 Then
                Dim sType As String = CStr(oRow("type")).ToUpperInvariant()
                Select Case nType
                    Case System.Data.OleDb.OleDbType.Integer : Return sType.StartsWith("INT") OrElse sType = "LONG" OrElse sType = "COUNTER"
                    Case System.Data.OleDb.OleDbType.SmallInt : Return sType = "SHORT" OrElse sType = "SMALLINT"
                    Case System.Data.OleDb.OleDbType.Double : Return sType = "DOUBLE" OrElse sType = "FLOAT" OrElse sType = "FLOAT8"
                    Case System.Data.OleDb.OleDbType.Single : Return sType = "SINGLE" OrElse sType = "REAL"
                    Case System.Data.OleDb.OleDbType.Date : Return sType = "DATE" OrElse sType = "DATETIME"
                    Case System.Data.OleDb.OleDbType.WChar, System.Data.OleDb.OleDbType.VarWChar
                        ' A size is checked only when one is given and the type has one:
                        ' VARCHAR(50) passes for nSize 50 and fails for 20, while TEXT passes for
                        ' any size.
                        Return (sType.StartsWith("TEXT") OrElse sType.StartsWith("VARCHAR") OrElse sType.StartsWith("CHAR")) AndAlso (nSize = 0 OrElse Not sType.Contains("(") OrElse sType.Contains("(" & nSize & ")"))
                    Case Else : Return True
                End Select
            End If
        Next
        Return False
    End Function

    Public Function PrimaryKeyCheck(ByVal sTable As String, ByVal asFields() As String) As Boolean
        Dim colKey As New List(Of String)
        For Each oRow As DataRow In Columns(sTable).Rows
            If CInt(oRow("pk")) > 0 Then colKey.Add(CStr(oRow("name")).ToUpperInvariant())
        Next
        ' The key columns must be exactly asFields, in any order and case: a key of (Symbol, Date)
        ' passes for {"date","SYMBOL"} but not for {"Symbol"}.
        If colKey.Count <> asFields.Length Then Return False
        For Each sField As String In asFields
            If Not colKey.Contains(sField.ToUpperInvariant()) Then Return False
        Next
        Return True
    End Function

    Public Function NumFieldCheck(ByVal sTable As String, ByVal nFields As Integer) As Boolean
        Return Columns(sTable).Rows.Count = nFields
    End Function

    Private Shared Function FieldType(ByVal nType As dao.DataTypeEnum) As Type
        Select Case nType
            Case dao.DataTypeEnum.dbBoolean : Return GetType(Boolean)
            Case dao.DataTypeEnum.dbByte : Return GetType(Byte)
            Case dao.DataTypeEnum.dbInteger : Return GetType(Short)
            Case dao.DataTypeEnum.dbLong : Return GetType(Integer)
            Case dao.DataTypeEnum.dbBigInt : Return GetType(Long)
            Case dao.DataTypeEnum.dbCurrency : Return GetType(Decimal)
            Case dao.DataTypeEnum.dbSingle : Return GetType(Single)
            Case dao.DataTypeEnum.dbDouble : Return GetType(Double)
            Case dao.DataTypeEnum.dbDate : Return GetType(Date)
            Case dao.DataTypeEnum.dbBinary, dao.DataTypeEnum.dbLongBinary : Return GetType(Byte())
            ' Types not listed, text among them, become String columns; dbInteger is 16-bit, hence
            ' Short, and dbLong is 32-bit, hence Integer.
            Case Else : Return GetType(String)
        End Select
    End Function

End Class
