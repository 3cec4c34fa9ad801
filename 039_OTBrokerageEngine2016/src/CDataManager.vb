Imports DrasaDex

' The engine's data manager (CTesting.Initialize): the signal watch gives the program's data. Members no job calls yet throw.
Public Class CDataManager
	Implements IDataManager

	Private ReadOnly moSignalWatch As IOTSignalWatch

	''' <summary>
	''' The second argument arrives from CBrokerManager.Initialize as the DP manager, typed Object
	''' here.
	''' </summary>
	Public Sub New(oSignalWatch As IOTSignalWatch, oOther As Object)
		moSignalWatch = oSignalWatch
	End Sub

	''' <summary>
	''' Nothing to release: the only thing held is the signal watch, which the caller of
	''' CBrokerManager.Initialize supplies.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
	End Sub

	''' <summary>
	''' The paper clients and the lab and game controls all receive this manager, so any of them
	''' registering for data ends in this NotSupportedException.
	''' </summary>
	Public Sub AddNotify(oDataNotify As IOTDataNotify) Implements IDataManager.AddNotify
		Throw New NotSupportedException()
	End Sub
	Public Sub AddNotifyTicks(oDataNotify As IOTDataNotifyTicks) Implements IDataManager.AddNotifyTicks
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' Removing a registration throws as well, so even cleanup code that unregisters listeners
	''' fails here.
	''' </summary>
	Public Sub RemoveNotify(oDataNotify As IOTDataNotify) Implements IDataManager.RemoveNotify
		Throw New NotSupportedException()
	End Sub
	Public Sub RemoveNotifyTicks(oDataNotify As IOTDataNotifyTicks) Implements IDataManager.RemoveNotifyTicks
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' The per-symbol subscription members (Notify, NotifyTicks and their UnNotify pairs) all throw
	''' before looking at their arguments.
	''' </summary>
	Public Sub Notify(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotify) Implements IDataManager.Notify
		Throw New NotSupportedException()
	End Sub
	Public Sub NotifyTicks(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotifyTicks) Implements IDataManager.NotifyTicks
		Throw New NotSupportedException()
	End Sub
	Public Sub UnNotify(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotify) Implements IDataManager.UnNotify
		Throw New NotSupportedException()
	End Sub
	Public Sub UnNotifyTicks(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, oDataNotify As IOTDataNotifyTicks) Implements IDataManager.UnNotifyTicks
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' Callers that need bars cannot get a data object from this manager; the call throws before
	''' any lookup.
	''' </summary>
	Public Function GetDP(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short) As CNSDPBase Implements IDataManager.GetDP
		Throw New NotSupportedException()
	End Function
	Public Function ContainsDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As Boolean Implements IDataManager.ContainsDataObject
		Throw New NotSupportedException()
	End Function
	''' <summary>
	''' Real-time data objects can be neither looked up, fetched nor freed; each of these members
	''' throws.
	''' </summary>
	Public Function GetDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) As IOTRTData Implements IDataManager.GetDataObject
		Throw New NotSupportedException()
	End Function
	Public Sub FreeDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) Implements IDataManager.FreeDataObject
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' dTimeStamp is passed ByRef but is left as the caller set it, since the method throws before
	''' any assignment.
	''' </summary>
	Public Function GetRTFieldValue(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nRTField As enuField, bRealTime As Boolean, ByRef dTimeStamp As Date) As Double Implements IDataManager.GetRTFieldValue
		Throw New NotSupportedException()
	End Function
	Public Function GetRTFieldValueEx(oRTData As IOTRTData, nRTField As enuField, bRealTime As Boolean, ByRef dTimeStamp As Date) As Double Implements IDataManager.GetRTFieldValueEx
		Throw New NotSupportedException()
	End Function
	''' <summary>
	''' None of the ByRef outputs (end record, end date, last close) is written before the throw.
	''' </summary>
	Public Sub GetLastBarInfo(oDP As CNSDPBase, bBroker As Boolean, ByRef nEndRec As Integer, ByRef dEndDate As DateTime, ByRef dLastClose As Double) Implements IDataManager.GetLastBarInfo
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' The three symbol structures stay exactly as the caller passed them.
	''' </summary>
	Public Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean Implements IDataManager.ResolveSymbol
		Throw New NotSupportedException()
	End Function
	Public Sub ObtainDataObject(sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType) Implements IDataManager.ObtainDataObject
		Throw New NotSupportedException()
	End Sub
	''' <summary>
	''' FreeDataObjects and ObtainDataObjects throw as well, so bulk cleanup through this manager
	''' fails.
	''' </summary>
	Public Sub FreeDataObjects() Implements IDataManager.FreeDataObjects
		Throw New NotSupportedException()
	End Sub
	Public Sub ObtainDataObjects() Implements IDataManager.ObtainDataObjects
		Throw New NotSupportedException()
	End Sub
End Class
