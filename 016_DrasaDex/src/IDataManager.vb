''' <summary>
''' Repsonsible for obtaining data from the data server.
''' </summary>
<System.Runtime.InteropServices.Guid("521E4E3F-FA9F-42B4-9FAA-76F5D26CBE48")> _
Public Interface IDataManager
    Inherits IDisposable

#Region "Notify"

    ''' <summary>
    ''' Plain listeners and tick listeners each have their own add/remove pair and their own
    ''' per-symbol Notify/UnNotify pair. A tick listener must therefore be removed with the Ticks
    ''' variants.
    ''' </summary>
    Sub AddNotify(oDataNotify As IOTDataNotify)
    Sub AddNotifyTicks(oDataNotify As IOTDataNotifyTicks)
    Sub RemoveNotify(oDataNotify As IOTDataNotify)
    Sub RemoveNotifyTicks(oDataNotify As IOTDataNotifyTicks)
    ''' <summary>
    ''' A per-symbol subscription is given by symbol, country, exchange and symbol type together,
    ''' and UnNotify takes the same four values.
    ''' </summary>
    Sub Notify(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotify)
    Sub NotifyTicks(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotifyTicks)
    Sub UnNotify(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotify)
    Sub UnNotifyTicks(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotifyTicks)

#End Region

#Region "Obtain DP"

    Function GetDP(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short) As CNSDPBase

#End Region

#Region "Circular Buffers and Real-Time Data"

    Function ContainsDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As Boolean
    Function GetDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As IOTRTData
    Sub FreeDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType)
    ''' <summary>
    ''' GetRTFieldValue takes the symbol key, while GetRTFieldValueEx takes an IOTRTData already
    ''' obtained, for example from GetDataObject. Both pass the value's timestamp back through ByRef
    ''' dTimeStamp.
    ''' </summary>
    Function GetRTFieldValue(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nRTField As enuField, bRealTime As Boolean, ByRef dTimeStamp As Date) As Double
    Function GetRTFieldValueEx(oRTData As IOTRTData, nRTField As enuField, bRealTime As Boolean, ByRef dTimeStamp As Date) As Double

#End Region

#Region "DP Info (Delegated From DPMgr)"

    ''' <summary>
    ''' Returns the last bar's record number, date and close through ByRef parameters rather than as
    ''' a result value.
    ''' </summary>
    Sub GetLastBarInfo(oDP As CNSDPBase, bBroker As Boolean, ByRef nEndRec As Integer, ByRef dEndDate As DateTime, ByRef dLastClose As Double)

#End Region

#Region "Symbol Resolution"

    ''' <summary>
    ''' All three symbols are passed ByRef. The resolved symbol comes back in tSymbolResolved, and
    ''' the Boolean reports whether resolution succeeded.
    ''' </summary>
    Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean

#End Region

#Region "Data Objects"

    Sub ObtainDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType)
    Sub FreeDataObjects()
    Sub ObtainDataObjects()

#End Region

End Interface
