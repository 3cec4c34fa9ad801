Option Explicit On

Imports System.Data.Common
Imports System.IO
Imports DrasaDex
Imports OTUtility2016

' A symbols database file of one country and symbol type (gsRootPath\<Country>\<Type>.otd): the table Symbols
' (Symbol, Country, Exchange, Type, Class, Sector, Group, SubGroup, Status and the fundamental fields), the
' fundamentals history FundamentalsHistory (Symbol, Date and one column a field) and its settings table Ini.
Public Class CFileDatabase

    ''' <summary>
    ''' Builds the path as root\country\ followed by the name SymbolTypeToList gives the type and
    ''' ".otd". Create, IsDatabaseInstalled and CClientDatabaseDirectory all locate a database
    ''' through this path.
    ''' </summary>
    Public Shared Function DatabaseName(ByVal sRootPath As String, ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As String
        Return sRootPath & "\" & sCountry & "\" & SymbolTypeToList(nSymbolType) & ".otd"
    End Function

    ' A symbols database with no symbols yet, for a machine none was installed on: the tables the lists, scans
    ' and fundamentals read, and the version of the scans it is made for. Not entitled to the scans.
    Public Shared Sub Create(ByVal sPath As String)
        ' Creates the country folder, including any missing parents, and does nothing if it
        ' already exists. The folder has to exist before the connection below opens a file inside
        ' it.
        Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sPath))
        ' The connection is disposed at End Using, before CIni opens the same path below.
        Using oDB As New CADOConnection("Data Source=" & sPath)
            ' No fundamental columns are created. On a fresh database, GetFieldDouble therefore
            ' returns False for any field other than these.
            oDB.ExecuteNonQuery("CREATE TABLE [Symbols] ([Symbol] TEXT(20), [Name] TEXT(50), [Country] TEXT(10), [Exchange] TEXT(20), [Type] SHORT, [Class] TEXT(10), [Sector] TEXT(50), [Group] TEXT(50), [SubGroup] TEXT(50), [Status] TEXT(1))")
            ' Has one column per fundamental field next to Symbol and Date. HistoryValues reads a
            ' field by this column name and orders the rows by Date.
            oDB.ExecuteNonQuery("CREATE TABLE [FundamentalsHistory] ([Symbol] TEXT(20), [Date] DATETIME, [EPS] DOUBLE, [NETINC] DOUBLE, [OPINC] DOUBLE, [CASHEQ] DOUBLE, [CASHFLW] DOUBLE, [CASHOP] DOUBLE, [DEBTEQ] DOUBLE, [EBIT] DOUBLE, [EBITDA] DOUBLE, [GMRG] DOUBLE, [LTMPMRG] DOUBLE, [EarningsDate] DATETIME, [EarningsEstimate] DOUBLE)")
        End Using
        ' The settings are kept in the same file, under the table name "Ini". Only the version is
        ' written here, so IsEntitledForOmniScan reads False and IsOriginalDatabase reads False
        ' until they are set.
        Using oIni As New CIni(sPath, "Ini")
            oIni.SaveData("OmniScan", "Version", OMNISCAN_VERSION.ToString)
        End Using
    End Sub

    Public Shared Function IsDatabaseInstalled(ByVal sRootPath As String, ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bCheckSymbols As Boolean) As Boolean
        Dim sPath As String = DatabaseName(sRootPath, sCountry, nSymbolType)
        ' A missing file always means not installed, whatever bCheckSymbols says.
        If Not File.Exists(sPath) Then Return False
        If Not bCheckSymbols Then Return True
        ' Only with bCheckSymbols is the file opened, to require the Symbols table as well.
        Using oDB As New CADOConnection("Data Source=" & sPath)
            Return oDB.TableExists("Symbols")
        End Using
    End Function

End Class

Public Class CClientDatabase
    Inherits CFileDatabase

    ''' <summary>
    ''' Returned for unset date settings and for missing history dates. CClientDatabaseDirectory
    ''' uses the same literal when a database is missing, so callers can test one value.
    ''' </summary>
    Private Const EMPTY_DATE As Date = #12/30/1899#
    ''' <summary>
    ''' One connection serves every query of this instance for its lifetime.
    ''' </summary>
    Private ReadOnly moDB As CADOConnection
    Private moSettings As CIni
    ''' <summary>
    ''' Filled on the first lookup by Symbols. Nothing in this class resets it.
    ''' </summary>
    Private mcolSymbols As Dictionary(Of String, TypeHistoryInfo)
    ''' <summary>
    ''' Set to Nothing by the FundamentalsHistoryLastUpdated setter and by CopyTableFromExternalDB,
    ''' so the next History call re-reads the table.
    ''' </summary>
    Private mcolHistory As Dictionary(Of String, DataTable)

    Public ReadOnly Path As String
    Public ReadOnly Country As String
    Public ReadOnly SymbolType As enuSymbolType

    ''' <summary>
    ''' Only the connection is made here; the settings and both caches load on first use.
    ''' </summary>
    Public Sub New(ByVal sPath As String, ByVal sCountry As String, ByVal nSymbolType As enuSymbolType)
        Path = sPath
        Country = sCountry
        SymbolType = nSymbolType
        moDB = New CADOConnection("Data Source=" & sPath)
    End Sub

    Public Function Settings() As CIni
        ' Created lazily, then the same CIni is reused by every setting property.
        If moSettings Is Nothing Then moSettings = New CIni(Path, "Ini")
        Return moSettings
    End Function

    Private Property SettingDate(ByVal sSection As String, ByVal sItem As String) As Date
        Get
            ' A missing item returns EMPTY_DATE, which CDate passes through unchanged.
            Return CDate(Settings.LoadData(sSection, sItem, EMPTY_DATE))
        End Get
        Set(ByVal Value As Date)
            Settings.SaveData(sSection, sItem, Value)
        End Set
    End Property

    ' A database as the installer or the download left it, before the user chose the entitlements.
    Public Function IsOriginalDatabase() As Boolean
        ' Reads False when the item was never written.
        Return CBool(Settings.LoadData("DBInfo", "Original", False))
    End Function

    ''' <summary>
    ''' Keyed by product in the Entitlements section; a product never set reads False.
    ''' </summary>
    Public Property IsEntitledForOmniScan(ByVal sProduct As String) As Boolean
        Get
            Return CBool(Settings.LoadData("Entitlements", sProduct, False))
        End Get
        Set(ByVal Value As Boolean)
            Settings.SaveData("Entitlements", sProduct, Value)
            ' Any write, even False, marks the database as no longer original.
            Settings.SaveData("DBInfo", "Original", False)
        End Set
    End Property

    Public Property OmniScansListsRestored() As Boolean
        Get
            Return CBool(Settings.LoadData("DBInfo", "OmniScansListsRestored", False))
        End Get
        Set(ByVal Value As Boolean)
            Settings.SaveData("DBInfo", "OmniScansListsRestored", Value)
        End Set
    End Property

    Public Property FundamentalsHistoryLastUpdated() As Date
        Get
            Return SettingDate("DBInfo", "FundamentalsHistoryLastUpdated")
        End Get
        Set(ByVal Value As Date)
            SettingDate("DBInfo", "FundamentalsHistoryLastUpdated") = Value
            ' The history cache is dropped so the next read reloads the updated table.
            mcolHistory = Nothing
        End Set
    End Property

    Public Property FundamentalsDate() As Date
        Get
            Return SettingDate("DBInfo", "FundamentalsDate")
        End Get
        Set(ByVal Value As Date)
            SettingDate("DBInfo", "FundamentalsDate") = Value
        End Set
    End Property

    Public Property LastHistDate() As Date
        Get
            Return SettingDate("DBInfo", "LastHistDate")
        End Get
        Set(ByVal Value As Date)
            SettingDate("DBInfo", "LastHistDate") = Value
        End Set
    End Property

    Public Property LastOmniScanEntitledDate() As Date
        Get
            Return SettingDate("OmniScan", "LastEntitledDate")
        End Get
        Set(ByVal Value As Date)
            SettingDate("OmniScan", "LastEntitledDate") = Value
        End Set
    End Property

    Public Property SubscriptionsLastUpdatedLocalTime() As Date
        Get
            Return SettingDate("DBInfo", "SubscriptionsLastUpdated")
        End Get
        Set(ByVal Value As Date)
            SettingDate("DBInfo", "SubscriptionsLastUpdated") = Value
        End Set
    End Property

    Public Function GetDataReaderEx(ByVal sSQL As String) As DbDataReader
        Return moDB.GetDataReaderEx(sSQL)
    End Function

    Public Function GetDataTable(ByVal sSQL As String) As DataTable
        Return moDB.GetDataTable(sSQL, "Table")
    End Function

    Public Function TableExists(ByVal sTable As String) As Boolean
        Return moDB.TableExists(sTable)
    End Function

    ' Replaces the rows of sTable by those of the same table of the database file sSourcePath.
    Public Sub CopyTableFromExternalDB(ByVal sTable As String, ByVal sSourcePath As String)
        ' The whole source table is read into memory and the source connection is closed before
        ' the target is changed.
        Dim dtSource As DataTable
        Using oSource As New CADOConnection("Data Source=" & sSourcePath)
            dtSource = oSource.GetDataTable("SELECT * FROM [" & sTable & "]", sTable)
        End Using
        ' The target is dropped and rebuilt, so its old columns and rows are gone even when the
        ' source has no rows.
        If moDB.TableExists(sTable) Then moDB.ExecuteNonQuery("DROP TABLE [" & sTable & "]")
        ' Column types come from the .NET types of the read columns through JetType. For example,
        ' Symbol (String) and EPS (Double) give "([Symbol] MEMO, [EPS] DOUBLE)".
        moDB.ExecuteNonQuery("CREATE TABLE [" & sTable & "] (" & String.Join(", ", dtSource.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName & "] " & JetType(c.DataType))) & ")")
        Dim sColumns As String = String.Join(", ", dtSource.Columns.Cast(Of DataColumn).Select(Function(c) "[" & c.ColumnName & "]"))
        ' Declares one typed parameter per column in column order. For the example above this is
        ' "p0 MEMO, p1 DOUBLE", with values "p0, p1".
        Dim sParams As String = String.Join(", ", dtSource.Columns.Cast(Of DataColumn).Select(Function(c, i) "p" & i & " " & JetType(c.DataType)))
        Dim sValues As String = String.Join(", ", dtSource.Columns.Cast(Of DataColumn).Select(Function(c, i) "p" & i))
        For Each dr As DataRow In dtSource.Rows
            ' Each row is inserted separately, with its ItemArray bound to p0, p1 and so on in
            ' column order.
            moDB.Execute("PARAMETERS " & sParams & "; INSERT INTO [" & sTable & "] (" & sColumns & ") VALUES (" & sValues & ")", dr.ItemArray)
        Next
        ' The copied table may be FundamentalsHistory, so the history cache is dropped.
        mcolHistory = Nothing
    End Sub

    Private Shared Function JetType(ByVal oType As Type) As String
        Select Case Type.GetTypeCode(oType)
            Case TypeCode.Boolean : Return "BIT"
            Case TypeCode.Int16, TypeCode.Byte : Return "SHORT"
            Case TypeCode.Int32, TypeCode.Int64 : Return "LONG"
            Case TypeCode.Single : Return "SINGLE"
            Case TypeCode.Double, TypeCode.Decimal : Return "DOUBLE"
            Case TypeCode.DateTime : Return "DATETIME"
            ' Strings and every type not listed above become MEMO.
            Case Else : Return "MEMO"
        End Select
    End Function

    ' The Symbols table read once, by symbol.
    Private Function Symbols() As Dictionary(Of String, TypeHistoryInfo)
        If mcolSymbols IsNot Nothing Then Return mcolSymbols
        ' Keys ignore case, so "ibm" finds "IBM". When a symbol appears twice, the later row
        ' overwrites the earlier one.
        mcolSymbols = New Dictionary(Of String, TypeHistoryInfo)(StringComparer.OrdinalIgnoreCase)
        Using rs As DbDataReader = moDB.GetDataReader("SELECT * FROM [Symbols]")
            Do While rs.Read
                Dim tInfo As TypeHistoryInfo
                ' Symbol and Type are converted directly, so a null in either raises instead of
                ' being skipped.
                tInfo.tSymbol.sSymbol = CStr(rs("Symbol"))
                ' The database's own Country is passed as the fallback for this column.
                tInfo.tSymbol.sCountry = StringScreenForNull(rs, "Country", Country)
                tInfo.tSymbol.sExchange = StringScreenForNull(rs, "Exchange", "")
                tInfo.tSymbol.nType = CType(CInt(rs("Type")), enuSymbolType)
                ' The class text, or "" when the column is absent or null, is mapped by
                ' TypeSymbol.SymbolClassEnum.
                tInfo.tSymbol.nClass = TypeSymbol.SymbolClassEnum(Column(rs, "Class"))
                tInfo.tSymbol.sSector = Column(rs, "Sector")
                tInfo.tSymbol.sGroup = Column(rs, "Group")
                tInfo.tSymbol.sSubGroup = Column(rs, "SubGroup")
                mcolSymbols(tInfo.tSymbol.sSymbol) = tInfo
            Loop
        End Using
        Return mcolSymbols
    End Function

    ''' <summary>
    ''' Matches the column name ignoring case. Returns "" both when the column is absent and when
    ''' the value is null, so older files without Sector or Group columns still load.
    ''' </summary>
    Private Shared Function Column(ByVal rs As DbDataReader, ByVal sName As String) As String
        For i As Integer = 0 To rs.FieldCount - 1
            If String.Compare(rs.GetName(i), sName, True) = 0 Then Return If(rs.IsDBNull(i), "", CStr(rs(i)))
        Next
        Return ""
    End Function

    Public Function GetSymbolInfo(ByVal sSymbol As String, ByRef tInfo As TypeHistoryInfo) As Boolean
        ' Served from the cached dictionary, so the lookup ignores case and the table is read only
        ' once.
        Return Symbols.TryGetValue(sSymbol, tInfo)
    End Function

    ' A symbol's value of a column of the Symbols table; False when the symbol or the value is missing.
    Public Function GetFieldDouble(ByVal sSymbol As String, ByVal sField As String, ByRef dValue As Double) As Boolean
        ' Reads the whole table on every call instead of the cache, because the cache keeps only
        ' the fixed fields and not the fundamental columns.
        Dim dt As DataTable = moDB.GetDataTable("SELECT * FROM [Symbols]", "Symbols")
        If Not dt.Columns.Contains(sField) Then Return False
        For Each dr As DataRow In dt.Rows
            ' The first row whose symbol matches, ignoring case, decides the result; later
            ' duplicates are never reached.
            If String.Compare(CStr(dr("Symbol")), sSymbol, True) <> 0 Then Continue For
            ' A null or non-numeric value returns False and leaves dValue unchanged.
            If IsDBNull(dr(sField)) OrElse Not IsNumeric(dr(sField)) Then Return False
            dValue = CDbl(dr(sField))
            Return True
        Next
        Return False
    End Function

    ' The fundamentals history of a symbol, by date.
    Private Function History(ByVal sSymbol As String) As DataTable
        ' The first call loads every symbol's history in one query.
        If mcolHistory Is Nothing Then
            mcolHistory = New Dictionary(Of String, DataTable)(StringComparer.OrdinalIgnoreCase)
            If moDB.TableExists("FundamentalsHistory") Then
                ' The ORDER BY puts each symbol's rows in date order. HistoryValues depends on
                ' this order.
                Dim dt As DataTable = moDB.GetDataTable("SELECT * FROM [FundamentalsHistory] ORDER BY [Symbol], [Date]", "FundamentalsHistory")
                For Each dr As DataRow In dt.Rows
                    Dim dtSymbol As DataTable = Nothing
                    If Not mcolHistory.TryGetValue(CStr(dr("Symbol")), dtSymbol) Then
                        ' Each symbol gets an empty copy of the table's columns, which its rows
                        ' are then imported into.
                        dtSymbol = dt.Clone
                        mcolHistory.Add(CStr(dr("Symbol")), dtSymbol)
                    End If
                    dtSymbol.ImportRow(dr)
                Next
            End If
        End If
        Dim dtResult As DataTable = Nothing
        ' Nothing for a symbol with no rows, or when the table does not exist.
        mcolHistory.TryGetValue(sSymbol, dtResult)
        Return dtResult
    End Function

    ' For each date asked, the field's value of the last history row on or before it (Nothing before the first).
    Private Function HistoryValues(ByVal sSymbol As String, ByVal sField As String, ByVal adDates() As Date) As Object()
        Dim aoValues(adDates.Length - 1) As Object
        Dim dt As DataTable = History(sSymbol)
        ' A missing symbol or field gives an array of Nothing with one entry per asked date.
        If dt Is Nothing OrElse Not dt.Columns.Contains(sField) Then Return aoValues
        ' nRow only moves forward, so adDates must be ascending. For example, with rows on Jan 31
        ' and Apr 30, asking Jan 1, Feb 15 and May 1 gives Nothing, the Jan 31 value and the Apr
        ' 30 value.
        Dim nRow As Integer = -1
        For i As Integer = 0 To adDates.Length - 1
            Do While nRow + 1 < dt.Rows.Count AndAlso CDate(dt.Rows(nRow + 1)("Date")) <= adDates(i)
                nRow += 1
            Loop
            ' A null in the reached row leaves Nothing; the loop does not fall back to an earlier
            ' row.
            If nRow >= 0 AndAlso Not IsDBNull(dt.Rows(nRow)(sField)) Then aoValues(i) = dt.Rows(nRow)(sField)
        Next
        Return aoValues
    End Function

    Public Function GetFundamentalsTypeSingle(ByVal sSymbol As String, ByVal sField As String, ByVal adDates() As Date) As Single()
        ' Dates with no value give 0.
        Return HistoryValues(sSymbol, sField, adDates).Select(Function(v) If(v Is Nothing, 0.0F, CSng(v))).ToArray()
    End Function

    Public Function GetFundamentalsTypeDate(ByVal sSymbol As String, ByVal sField As String, ByVal adDates() As Date) As Date()
        ' Dates with no value give EMPTY_DATE.
        Return HistoryValues(sSymbol, sField, adDates).Select(Function(v) If(v Is Nothing, EMPTY_DATE, CDate(v))).ToArray()
    End Function

End Class

' The symbols databases of the countries and symbol types (goDBCD), opened on first use.
Public Class CClientDatabaseDirectory

    ''' <summary>
    ''' Keyed by full file path, ignoring case. Each opened database is kept for the directory's
    ''' lifetime.
    ''' </summary>
    Private ReadOnly mcolDatabases As New Dictionary(Of String, CClientDatabase)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly msRootPath As String

    Public Sub New(ByVal sRootPath As String)
        msRootPath = sRootPath
    End Sub

    Public Function GetSymbolsDatabaseName(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As String
        Return CFileDatabase.DatabaseName(msRootPath, sCountry, nSymbolType)
    End Function

    Public Function IsDatabaseInstalled(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bCheckSymbols As Boolean) As Boolean
        Return CFileDatabase.IsDatabaseInstalled(msRootPath, sCountry, nSymbolType, bCheckSymbols)
    End Function

    ' Nothing when the country has no database of the type.
    Public Function GetSymbolsDatabase(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As CClientDatabase
        Dim sPath As String = GetSymbolsDatabaseName(sCountry, nSymbolType)
        Dim oDB As CClientDatabase = Nothing
        If mcolDatabases.TryGetValue(sPath, oDB) Then Return oDB
        ' A missing file is not cached, so a database installed later is found on the next call.
        If Not File.Exists(sPath) Then Return Nothing
        oDB = New CClientDatabase(sPath, sCountry, nSymbolType)
        mcolDatabases.Add(sPath, oDB)
        Return oDB
    End Function

    Public Property FundamentalsDate(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
        Get
            Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
            ' The same date as EMPTY_DATE, returned when the database does not exist.
            Return If(oDB Is Nothing, #12/30/1899#, oDB.FundamentalsDate)
        End Get
        Set(ByVal Value As Date)
            Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
            ' Setting a value for a missing database is ignored.
            If oDB IsNot Nothing Then oDB.FundamentalsDate = Value
        End Set
    End Property

    Public ReadOnly Property FundamentalsHistoryLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
        Get
            Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
            Return If(oDB Is Nothing, #12/30/1899#, oDB.FundamentalsHistoryLastUpdated)
        End Get
    End Property

    Public Function LastUpdatedDate(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
        Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
        Return If(oDB Is Nothing, #12/30/1899#, oDB.LastHistDate)
    End Function

    Public Function LastOmniScanEntitledDate(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
        Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
        Return If(oDB Is Nothing, #12/30/1899#, oDB.LastOmniScanEntitledDate)
    End Function

    Public Property SubscriptionsLastUpdatedLocalTime(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
        Get
            Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
            Return If(oDB Is Nothing, #12/30/1899#, oDB.SubscriptionsLastUpdatedLocalTime)
        End Get
        Set(ByVal Value As Date)
            Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nSymbolType)
            If oDB IsNot Nothing Then oDB.SubscriptionsLastUpdatedLocalTime = Value
        End Set
    End Property

    ' Looks the symbol up in the country's stock database, then in its other databases.
    Public Function GetSymbolInfo(ByVal sCountry As String, ByVal sSymbol As String, ByRef tInfo As TypeHistoryInfo) As Boolean
        ' Types are tried in this order and the first database holding the symbol wins. Databases
        ' that don't exist are skipped.
        For Each nType As enuSymbolType In {enuSymbolType.enuSymbolTypeStock, enuSymbolType.enuSymbolTypeGroup, enuSymbolType.enuSymbolTypeIndex, enuSymbolType.enuSymbolTypeFund, enuSymbolType.enuSymbolTypeFuture, enuSymbolType.enuSymbolTypeForex}
            Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nType)
            If oDB IsNot Nothing AndAlso oDB.GetSymbolInfo(sSymbol, tInfo) Then Return True
        Next
        Return False
    End Function

    Public Function GetFieldDouble(ByVal tSymbol As TypeSymbol, ByVal sField As String, ByRef dValue As Double) As Boolean
        ' Only the database of the symbol's own country and type is searched; there is no fallback
        ' to other types.
        Dim oDB As CClientDatabase = GetSymbolsDatabase(tSymbol.sCountry, tSymbol.nType)
        If oDB Is Nothing Then Return False
        Return oDB.GetFieldDouble(tSymbol.sSymbol, sField, dValue)
    End Function

End Class
