Option Explicit On

''' <summary>
''' The fixed Guid gives this interface a stable COM identity, so COM clients and implementations
''' keep matching across rebuilds as long as the Guid is left unchanged.
''' </summary>
<System.Runtime.InteropServices.Guid("ACFEB817-33E7-49D1-832C-B843848E3DFE")> _
Public Interface IAnalyze
    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property SymbolType() As enuSymbolType

    ReadOnly Property BacktestOutOfDate() As Boolean
    ''' <summary>
    ''' As the Default property, analyzer(strategy, periodicity, compression) reads setup data
    ''' directly. The same three keys also index DirtySetup.
    ''' </summary>
    Default ReadOnly Property SetupData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
    ''' <summary>
    ''' Unlike the read-only SetupData, DirtySetup can be set by callers, so the flag for one
    ''' strategy, periodicity and compression key can change without touching that key's setup
    ''' string.
    ''' </summary>
    Property DirtySetup(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
    ''' <summary>
    ''' The dynamic trend pair is keyed only by periodicity and compression, with no strategy,
    ''' unlike the setup pair above.
    ''' </summary>
    ReadOnly Property DynamicTrendData(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String
    Property DirtyDynamicTrend(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean

    ''' <summary>
    ''' The ByVal parameters are inputs. Every ByRef parameter, including sStrategy, is written back
    ''' to the caller.
    ''' </summary>
    Sub GetSignalInfo( _
        ByVal nPeriodicity As enuPeriodicity, _
        ByVal nCompression As Short, _
        ByVal bDSS As Boolean, _
        ByVal bHistorical As Boolean, _
        ByVal dHistoricalDate As DateTime, _
        ByRef lSignalCurrent As Integer, _
        ByRef nCurrentAdv As Short, _
        ByRef lBarsInTrade As Integer, _
        ByRef lSignalPreviousBar As Integer, _
        ByRef nPreviousAdv As Short, _
        ByRef nSignalCurrentUnMasked As Integer, _
        ByRef nSignalPreviousUnMasked As Integer, _
        ByRef sStrategy As String, _
        ByRef nEnumSignalCurrent As enuSignals, _
        ByRef nEnumSignalpreviousBar As enuSignals)

    ''' <summary>
    ''' ByRef allows the implementation to replace the caller's array.
    ''' </summary>
    Sub GetPatternInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oPatternInfo() As TypePatternInfo)
    ''' <summary>
    ''' Parameters without a modifier default to ByVal in Visual Basic, so CurrentSignal cannot
    ''' change the caller's values; PreviousSignal takes the same two keys.
    ''' </summary>
    Function CurrentSignal(nPeriodicity As enuPeriodicity, nCompression As Short) As Integer


    ' Implemented by 015 CAnalyze.
    Property MarketDate() As Date
    ReadOnly Property BacktestEndDate() As Date
    ''' <summary>
    ''' AddReference and FreeReference are the only members that take the notify object, and
    ''' ReferenceCount is read-only, so callers can change the count only through these two calls.
    ''' </summary>
    Sub AddReference(ByVal oNotify As IOTAnalyzeNotify)
    Sub FreeReference(ByVal oNotify As IOTAnalyzeNotify)
    ReadOnly Property ReferenceCount() As Integer
    Function DataObjectExists() As Boolean
    ''' <summary>
    ''' GetDataObject returns nothing, so a caller learns whether a data object is held only through
    ''' DataObjectExists.
    ''' </summary>
    Sub GetDataObject()
    Function ReleaseDataObject() As Boolean
    Function NeedToTest() As Boolean
    ''' <summary>
    ''' As with CurrentSignal, these unmarked parameters are passed ByVal.
    ''' </summary>
    Sub RunAnalysis(bForce As Boolean, bForceOptimize As Boolean, nTrainingPass As enuNeuralNetworkPass, bCalcGroupStats As Boolean)
    Sub UpdateDSSStatsData(ByVal nDSSRank As Integer, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Function PreviousSignal(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
    Sub Destroy()
    ''' <summary>
    ''' ByRef lets the implementation write back to, or replace, the caller's tSettings.
    ''' </summary>
    Sub SaveOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings)
    Function LoadSignals(ByVal oData As IOTRTData, ByVal bCheckOutdated As Boolean, ByVal bFromServer As Boolean, ByVal bDSS As Boolean) As Boolean
End Interface
