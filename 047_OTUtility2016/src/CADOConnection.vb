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
        Dim m As Match = Regex.Match(sConnection, "Data Source\s*=\s*""?([^;""]+)", RegexOptions.IgnoreCase)
        msPath = If(m.Success, m.Groups(1).Value.Trim(), sConnection)
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return msPath
        End Get
    End Property

    Public Sub Open()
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
        moDB.TableDefs.Refresh()
        For Each oTable As dao.TableDef In moDB.TableDefs
            If String.Compare(oTable.Name, sTable, True) = 0 Then Return True
        Next
        Return False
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
            Case Else : Return GetType(String)
        End Select
    End Function

End Class
