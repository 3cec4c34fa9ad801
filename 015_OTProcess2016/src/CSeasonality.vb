Option Strict Off
Option Explicit On

Imports DrasaDex

' The seasonality database (AppPath\Database\season32.otd): one CSeasonalityData a commodity.
<ComClass(CSeasonalityClassID, CSeasonalityInterfaceID)>
Public Class CSeasonality
    Implements IDisposable

    ''' <summary>
    ''' Opened only when the file exists. Otherwise it stays Nothing, and Dispose copes with that.
    ''' </summary>
    Private moDB As DAO.Database
    ''' <summary>
    ''' Keys ignore case, so "Corn" and "CORN" share one entry, and the stored name keeps the casing
    ''' of the first request.
    ''' </summary>
    Private ReadOnly mcolItems As New Dictionary(Of String, CSeasonalityData)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sDatabase As String, ByVal bReadOnly As Boolean)
        If IO.File.Exists(sDatabase) Then moDB = New DAO.DBEngineClass().OpenDatabase(sDatabase, False, bReadOnly)
    End Sub

    ' The commodity's data, made on first request when bCreate.
    Default Public ReadOnly Property Item(ByVal sCommodity As String, ByVal bCreate As Boolean) As IOTSeasonalityData
        Get
            ' When the commodity is absent and bCreate is False, this stays Nothing and Nothing is
            ' returned.
            Dim oItem As CSeasonalityData = Nothing
            ' The lock makes the lookup and the add one step, so two threads asking for the same
            ' new commodity get the same object.
            SyncLock mcolItems
                If Not mcolItems.TryGetValue(sCommodity, oItem) AndAlso bCreate Then
                    oItem = New CSeasonalityData(sCommodity)
                    mcolItems.Add(sCommodity, oItem)
                End If
            End SyncLock
            Return oItem
        End Get
    End Property

    ''' <summary>
    ''' Clearing moDB after Close makes a second Dispose do nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If moDB IsNot Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

End Class

<ComClass(CSeasonalityDataClassID, CSeasonalityDataInterfaceID)>
Public Class CSeasonalityData
    Implements IOTSeasonalityData

    Private ReadOnly msCommodity As String

    Friend Sub New(ByVal sCommodity As String)
        msCommodity = sCommodity
    End Sub

    Public ReadOnly Property Commodity() As String Implements IOTSeasonalityData.Commodity
        Get
            Return msCommodity
        End Get
    End Property

End Class
