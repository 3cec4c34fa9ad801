Option Explicit On

' Database helpers of the utility library: the one DAO engine of the process and small helpers
' for building SQL and reading table definitions.
Public Module modDBUtils

    Private moDBEngine As dao.DBEngine

    Public Function goDBEngine() As dao.DBEngine
        If moDBEngine Is Nothing Then moDBEngine = New dao.DBEngineClass
        Return moDBEngine
    End Function

    Public Function DAOFieldExists(ByVal oTable As dao.TableDef, ByVal sField As String) As Boolean
        For i As Integer = 0 To oTable.Fields.Count - 1
            If String.Compare(oTable.Fields(i).Name, sField, True) = 0 Then Return True
        Next
        Return False
    End Function

    ' Makes a string safe inside a quoted SQL literal: O'Neil becomes O' & Chr(39) & 'Neil.
    Public Function SQLFixup(ByVal sStr As String) As String
        Return Replace(Replace(sStr, "'", "' & Chr(39)  & '"), "|", "' & Chr(124)  & '")
    End Function

    ' vValue, or vDefault when it is Null or Nothing.
    Public Function ScreenForNull(ByVal vValue As Object, ByVal vDefault As Object) As Object
        Return If(vValue Is Nothing OrElse IsDBNull(vValue), vDefault, vValue)
    End Function

    ' A number as a Jet SQL literal: invariant culture, so the decimal point is always ".".
    Public Function NumericToUS(ByVal vValue As Object) As String
        Return Convert.ToString(vValue, Globalization.CultureInfo.InvariantCulture)
    End Function

    ' A date as a Jet #...# literal body: MM/dd/yyyy HH:mm:ss.
    Public Function DateFormatToUS(ByVal dDate As Date) As String
        Return dDate.ToString("MM\/dd\/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Sub SetDBEngine(ByVal oEngine As dao.DBEngine)
        moDBEngine = oEngine
    End Sub

    ' Releases the settings store's database engine at exit (the next use opens a new one).
    Public Sub DisposeIni()
        moDBEngine = Nothing
    End Sub

    Public Function DAOTableExists(ByVal oDB As dao.Database, ByVal sTable As String) As Boolean
        oDB.TableDefs.Refresh()
        For i As Integer = 0 To oDB.TableDefs.Count - 1
            If String.Compare(oDB.TableDefs(i).Name, sTable, True) = 0 Then Return True
        Next
        Return False
    End Function

    ' Drops the table when it exists.
    Public Sub DAODeleteTable(ByVal db As dao.Database, ByVal sTable As String)
        If DAOTableExists(db, sTable) Then db.TableDefs.Delete(sTable)
    End Sub

    ' A field of the table being defined, with its type, whether it must have a value, and its default.
    Public Sub CreateDBField(ByVal oTable As dao.TableDef, ByVal sName As String, ByVal nType As dao.DataTypeEnum, ByVal bRequired As Boolean, ByVal vDefault As Object)
        Dim oField As dao.Field = oTable.CreateField(sName, nType)
        oField.Required = bRequired
        oField.DefaultValue = vDefault
        oTable.Fields.Append(oField)
    End Sub

    Public Sub CreateDBFieldText(ByVal oTable As dao.TableDef, ByVal sName As String, ByVal nSize As Integer, ByVal bRequired As Boolean, ByVal sDefault As String)
        Dim oField As dao.Field = oTable.CreateField(sName, dao.DataTypeEnum.dbText, nSize)
        oField.Required = bRequired
        oField.DefaultValue = sDefault
        oTable.Fields.Append(oField)
    End Sub

    Public Sub SetDBFieldDescription(ByVal oField As dao.Field, ByVal sDescription As String)
        oField.Properties("Description").Value = sDescription
    End Sub

    ' Adds a column to a stored table (Jet DDL).
    Public Sub DAOCreateField(ByVal oDB As dao.Database, ByVal sTable As String, ByVal sField As String, ByVal nType As dao.DataTypeEnum, ByVal bRequired As Boolean, ByVal vDefault As Object)
        Dim sType As String
        Select Case nType
            Case dao.DataTypeEnum.dbBoolean : sType = "BIT"
            Case dao.DataTypeEnum.dbInteger : sType = "SHORT"
            Case dao.DataTypeEnum.dbLong : sType = "LONG"
            Case dao.DataTypeEnum.dbSingle : sType = "SINGLE"
            Case dao.DataTypeEnum.dbDouble : sType = "DOUBLE"
            Case dao.DataTypeEnum.dbDate : sType = "DATETIME"
            Case dao.DataTypeEnum.dbMemo : sType = "MEMO"
            Case Else : sType = "TEXT(255)"
        End Select
        If bRequired Then sType &= " NOT NULL"
        If vDefault IsNot Nothing Then sType &= " DEFAULT " & If(TypeOf vDefault Is String, "'" & Replace(CStr(vDefault), "'", "''") & "'", NumericToUS(vDefault))
        oDB.Execute("ALTER TABLE [" & sTable & "] ADD COLUMN [" & sField & "] " & sType)
        oDB.TableDefs.Refresh()
    End Sub

    ' Copies one field of the current record of rsFrom into the edited record of rsTo.
    Public Sub DAOCopyField(ByVal rsTo As dao.Recordset, ByVal rsFrom As dao.Recordset, ByVal sFieldTo As String, ByVal sFieldFrom As String)
        rsTo.Fields(sFieldTo).Value = rsFrom.Fields(sFieldFrom).Value
    End Sub

    ' A number written by NumericToUS read back: "" is 0.
    Public Function StringToNumericUS(ByVal sValue As String) As Double
        If String.IsNullOrEmpty(sValue) Then Return 0
        Return Double.Parse(sValue, Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function StringToIntegerUS(ByVal sValue As String) As Integer
        Return CInt(StringToNumericUS(sValue))
    End Function

    ' Compacts the database at sPath (its free pages given back).
    Public Sub DBCompact(ByVal sPath As String)
        Dim oDB As dao.Database = goDBEngine().OpenDatabase(sPath)
        oDB.Execute("VACUUM")
        oDB.Close()
    End Sub

End Module
