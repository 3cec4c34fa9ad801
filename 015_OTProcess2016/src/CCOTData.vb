Option Strict Off
Option Explicit On

Imports DrasaDex

' The commitments-of-traders database (AppPath\Database\cot32.otd): one CCOTCommodityData a commodity.
<ComClass(CCOTDataClassID, CCOTDataInterfaceID)>
Public Class CCOTData
    Implements IDisposable

    ''' <summary>
    ''' Nothing when the file is missing. Every commodity then gets empty data.
    ''' </summary>
    Private moDB As DAO.Database
    Private ReadOnly mcolItems As New Dictionary(Of String, CCOTCommodityData)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sDatabase As String, ByVal bReadOnly As Boolean)
        ' DAO OpenDatabase(name, exclusive False, read-only flag); only an existing file is
        ' opened.
        If IO.File.Exists(sDatabase) Then moDB = New DAO.DBEngineClass().OpenDatabase(sDatabase, False, bReadOnly)
    End Sub

    ' The commodity's data, made on first request when bCreate.
    Default Public ReadOnly Property Item(ByVal sCommodity As String, ByVal bCreate As Boolean) As IOTCOTCommodityData
        Get
            Dim oItem As CCOTCommodityData = Nothing
            SyncLock mcolItems
                ' Without bCreate, an unknown commodity gives Nothing. Made items are cached for
                ' this object's life and never reread.
                If Not mcolItems.TryGetValue(sCommodity, oItem) AndAlso bCreate Then
                    oItem = New CCOTCommodityData(sCommodity, moDB)
                    mcolItems.Add(sCommodity, oItem)
                End If
            End SyncLock
            Return oItem
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Items already made keep working, as their reports were copied into arrays when they were
        ' made.
        If moDB IsNot Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

End Class

<ComClass(CCOTCommodityDataClassId, CCOTCommodityDataInterfaceId)>
Public Class CCOTCommodityData
    Implements IOTCOTCommodityData

    Private ReadOnly msCommodity As String

    ''' <summary>
    ''' Parallel arrays of equal length, dates ascending.
    ''' </summary>
    Private ReadOnly madDate() As Date, mafNetLong() As Single

    ' The commodity's weekly reports, oldest first, from its table in the database (as 027 COT2016 keeps it).
    Friend Sub New(ByVal sCommodity As String, ByVal oDB As DAO.Database)
        Dim colDate As New List(Of Date), colNetLong As New List(Of Single)
        msCommodity = sCommodity
        If oDB IsNot Nothing Then
            For Each oTable As DAO.TableDef In oDB.TableDefs
                ' Table names are matched ignoring case, and the table's own spelling is used in
                ' the query.
                If String.Equals(oTable.Name, sCommodity, StringComparison.OrdinalIgnoreCase) Then
                    Dim rs As DAO.Recordset = oDB.OpenRecordset("SELECT * FROM [" & oTable.Name & "] ORDER BY [Date]", DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    Do Until rs.EOF
                        ' Net long is commercial long minus commercial short, for example 1200 -
                        ' 800 = 400.
                        colDate.Add(rs.Fields("Date").Value) : colNetLong.Add(rs.Fields("CommercialLong").Value - rs.Fields("CommercialShort").Value)
                        rs.MoveNext()
                    Loop
                    rs.Close()
                End If
            Next
        End If
        madDate = colDate.ToArray : mafNetLong = colNetLong.ToArray
    End Sub

    ' At each date, the position of the last report on or before it (0 before the first); Nothing without reports.
    Public Function NetLongs(ByVal adDate() As Date, ByVal nNumRec As Integer) As Single() Implements IOTCOTCommodityData.NetLongs
        If madDate.Length = 0 Then Return Nothing
        ' j is the last report on or before the current date. It only moves forward, so adDate
        ' must be ascending and hold at least nNumRec dates.
        Dim afNetLong(nNumRec - 1) As Single, j As Integer = -1
        For i As Integer = 0 To nNumRec - 1
            ' For example, reports 1/5 = 400 and 1/12 = -100 with dates 1/3, 1/5, 1/10, 1/13 give
            ' 0, 400, 400, -100.
            Do While j + 1 < madDate.Length AndAlso madDate(j + 1) <= adDate(i)
                j += 1
            Loop
            If j >= 0 Then afNetLong(i) = mafNetLong(j)
        Next
        Return afNetLong
    End Function

    Public ReadOnly Property Commodity() As String Implements IOTCOTCommodityData.Commodity
        Get
            Return msCommodity
        End Get
    End Property

End Class
