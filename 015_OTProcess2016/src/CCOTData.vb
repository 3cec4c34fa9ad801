Option Strict Off
Option Explicit On

Imports DrasaDex

' The commitments-of-traders database (AppPath\Database\cot32.otd): one CCOTCommodityData a commodity.
<ComClass(CCOTDataClassID, CCOTDataInterfaceID)>
Public Class CCOTData
    Implements IDisposable

    Private moDB As DAO.Database
    Private ReadOnly mcolItems As New Dictionary(Of String, CCOTCommodityData)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sDatabase As String, ByVal bReadOnly As Boolean)
        If IO.File.Exists(sDatabase) Then moDB = New DAO.DBEngineClass().OpenDatabase(sDatabase, False, bReadOnly)
    End Sub

    ' The commodity's data, made on first request when bCreate.
    Default Public ReadOnly Property Item(ByVal sCommodity As String, ByVal bCreate As Boolean) As IOTCOTCommodityData
        Get
            Dim oItem As CCOTCommodityData = Nothing
            SyncLock mcolItems
                If Not mcolItems.TryGetValue(sCommodity, oItem) AndAlso bCreate Then
                    oItem = New CCOTCommodityData(sCommodity)
                    mcolItems.Add(sCommodity, oItem)
                End If
            End SyncLock
            Return oItem
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If moDB IsNot Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

End Class

<ComClass(CCOTCommodityDataClassId, CCOTCommodityDataInterfaceId)>
Public Class CCOTCommodityData
    Implements IOTCOTCommodityData

    Private ReadOnly msCommodity As String

    Friend Sub New(ByVal sCommodity As String)
        msCommodity = sCommodity
    End Sub

    Public ReadOnly Property Commodity() As String Implements IOTCOTCommodityData.Commodity
        Get
            Return msCommodity
        End Get
    End Property

End Class
