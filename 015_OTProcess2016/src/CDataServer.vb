Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' The data server (goDataServer): one CRTData a symbol, shared by reference count among the charts,
' analyses and data managers that ask for it. Bars come from the data files through the load/save
' object goRTLoadSave; the data of each period is what the files hold. The real-time start hands it
' the data vendor's feed (InitializeRT), connected while the feed is.
<ComClass(CDataServerClassID, CDataServerInterfaceID)>
Public Class CDataServer
    Implements IDataServer

    Private ReadOnly mcolData As New Dictionary(Of String, CRTData)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolRefs As New Dictionary(Of CRTData, Integer)
    Private ReadOnly mcolKept As New HashSet(Of CRTData)
    Private moLoadSave As INSLoadSave
    Private mbEnabled As Boolean = True
    Private mbEOD As Boolean = True
    Private mbPaused As Boolean
    Private mbUIDetector As Boolean
    Private mnNextHandle As Integer
    Private msGlobalSymbol As String = ""
    Private mnGlobalSymbolType As enuSymbolType

    Public Property MaxBarsSaved() As Integer = 2000

    ' The load/save object the bars are read from and saved through (goGlobals.goLSCSVData unless set).
    Public Property goRTLoadSave() As INSLoadSave
        Get
            If moLoadSave Is Nothing AndAlso goGlobals IsNot Nothing Then moLoadSave = goGlobals.goLSCSVData
            Return moLoadSave
        End Get
        Set(ByVal Value As INSLoadSave)
            moLoadSave = Value
        End Set
    End Property

    Private ReadOnly Property IDataServer_goRTLoadSave() As INSLoadSave Implements IDataServer.goRTLoadSave
        Get
            Return goRTLoadSave
        End Get
    End Property

    Private Shared Function Key(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        Return sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nSymbolType)
    End Function

    ' The symbol's data object, made on first request; each call holds one reference, given back by FreeReference.
    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oNotify As IOTDataNotify) As CRTData
        Dim oData As CRTData = Nothing
        SyncLock mcolData
            If Not mcolData.TryGetValue(Key(sSymbol, sCountry, sExchange, nSymbolType), oData) Then
                oData = New CRTData
                oData.Initialize(sSymbol, sCountry, sExchange, nSymbolType)
                mcolData.Add(Key(sSymbol, sCountry, sExchange, nSymbolType), oData)
                mcolRefs.Add(oData, 0)
            End If
            mcolRefs(oData) += 1
        End SyncLock
        If oNotify IsNot Nothing Then oData.AddNotify(oNotify)
        Return oData
    End Function

    ' As GetReference, and the data object stays in the server after its last reference is freed.
    Public Function KeepGetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As CRTData
        Dim oData As CRTData = GetReference(sSymbol, sCountry, sExchange, nSymbolType, Nothing)
        SyncLock mcolData
            mcolKept.Add(oData)
        End SyncLock
        Return oData
    End Function

    Public Sub FreeReference(ByVal oData As IOTRTData, ByVal oNotify As IOTDataNotify)
        Dim oRT As CRTData = TryCast(oData, CRTData)
        If oRT Is Nothing Then Exit Sub
        If oNotify IsNot Nothing Then oRT.RemoveNotify(oNotify)
        SyncLock mcolData
            If Not mcolRefs.ContainsKey(oRT) Then Exit Sub
            mcolRefs(oRT) -= 1
            If mcolRefs(oRT) > 0 OrElse mcolKept.Contains(oRT) Then Exit Sub
            mcolRefs.Remove(oRT)
            mcolData.Remove(Key(oRT.Symbol, oRT.Country, oRT.Exchange, oRT.SymbolType))
        End SyncLock
    End Sub

    Public Function ContainsData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IDataServer.ContainsData
        SyncLock mcolData
            Return mcolData.ContainsKey(Key(sSymbol, sCountry, sExchange, nSymbolType))
        End SyncLock
    End Function

    ' True when the server already holds the symbol (the list of symbols it serves).
    Public Function IsSymbolInListEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oData As Object) As Boolean
        Return ContainsData(sSymbol, sCountry, sExchange, nSymbolType)
    End Function

    Private Function IDataServer_GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks) As IOTRTData Implements IDataServer.GetDataReference
        Return GetReference(sSymbol, sCountry, sExchange, nSymbolType, oNotify)
    End Function

    Private Sub IDataServer_FreeDataReference(ByVal oData As IOTRTData, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks) Implements IDataServer.FreeDataReference
        FreeReference(oData, oNotify)
    End Sub

    ' The symbol the on-demand data requests are made for.
    Public Sub SetGlobalSymbol(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType)
        msGlobalSymbol = sSymbol
        mnGlobalSymbolType = nSymbolType
    End Sub

    ' ---- real-time side: the data vendor's feed the real-time start hands over ----

    Private moFeed As IOTDownload

    ' The feed logs on as the data service's user (the password is kept nowhere).
    Public Sub InitializeRT(ByVal oFeed As IOTDownload)
        moFeed = oFeed
        moFeed.Initialize(goGlobals.goIni.LoadData("Data Service", "UserName", ""), "", 0, 0, 0)
        moFeed.Connect()
    End Sub

    Public Function RTConnected(Optional ByVal nService As enuService = enuService.enuServiceAll) As Boolean
        Return moFeed IsNot Nothing AndAlso moFeed.Connected
    End Function

    Public ReadOnly Property RTInitialized() As Boolean
        Get
            Return moFeed IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Connected() As Boolean Implements IDataServer.Connected
        Get
            Return RTConnected()
        End Get
    End Property

    Public ReadOnly Property IntradayDataFeed() As Boolean Implements IDataServer.IntradayDataFeed
        Get
            Return False
        End Get
    End Property

    Public Sub OpenHandle(ByVal oData As CRTData, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sCaller As String)
        mnNextHandle += 1
        oData.Handle = mnNextHandle
    End Sub

    Public Sub CloseHandle(ByVal oData As CRTData, ByVal bFree As Boolean, ByVal sCaller As String)
        oData.Handle = 0
    End Sub

    Public Sub CheckTimeouts()
    End Sub

    Public Sub SetSymbolPriority(ByVal sSymbol As String, ByVal Country As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSource As String, ByVal nPriorityTo As enuEventPriority) Implements IDataServer.SetSymbolPriority
    End Sub

    Public Function GetIBSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String Implements IDataServer.GetIBSymbol
        Return sSymbol
    End Function

    ' ---- state ----

    Public Property Enabled() As Boolean Implements IDataServer.Enabled
        Get
            Return mbEnabled
        End Get
        Set(ByVal Value As Boolean)
            mbEnabled = Value
        End Set
    End Property

    Public Property EOD() As Boolean Implements IDataServer.EOD
        Get
            Return mbEOD
        End Get
        Set(ByVal Value As Boolean)
            mbEOD = Value
        End Set
    End Property

    Public Property UIDetectorFeatureEnabled() As Boolean Implements IDataServer.UIDetectorFeatureEnabled
        Get
            Return mbUIDetector
        End Get
        Set(ByVal Value As Boolean)
            mbUIDetector = Value
        End Set
    End Property

    Public ReadOnly Property Paused() As Boolean
        Get
            Return mbPaused
        End Get
    End Property

    Public Sub Pause(ByVal bPaused As Boolean) Implements IDataServer.Pause
        mbPaused = bPaused
    End Sub

    ' Ends a pause.
    Public Sub PauseDone()
        mbPaused = False
    End Sub

    Default Public ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IPeriod Implements IDataServer.Period
        Get
            Return CProfile.GetPeriod(nPeriodicity, nCompression)
        End Get
    End Property

    ' True when some symbol holds loaded bars of the period.
    Public Function PCLoadedEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean Implements IDataServer.PCLoadedEx
        For Each oData As CRTData In AllData()
            If oData.DataLoadDonePC(nPeriodicity, nCompression) Then Return True
        Next
        Return False
    End Function

    Private Function AllData() As List(Of CRTData)
        SyncLock mcolData
            Return New List(Of CRTData)(mcolData.Values)
        End SyncLock
    End Function

    ' Loads every held symbol's bars again from the data files.
    Public Sub ReloadAllData(ByVal bIntraday As Boolean, ByVal bNotify As Boolean)
        For Each oData As CRTData In AllData()
            oData.Reload()
        Next
    End Sub

    ' Charts reloading, symbols held, symbols loaded, and (no feed) ticks a second.
    Public Sub GetProcessingStatistics(ByRef nChartsReloading As Integer, ByRef nRecordTotalCount As Integer, ByRef nRecordCount As Integer, ByRef nRecordsPerSecond As Integer)
        Dim colData As List(Of CRTData) = AllData()
        nChartsReloading = colData.Where(Function(o) o.DataLoadIsPending).Count
        nRecordTotalCount = colData.Count
        nRecordCount = nRecordTotalCount - nChartsReloading
        nRecordsPerSecond = 0
    End Sub

End Class
