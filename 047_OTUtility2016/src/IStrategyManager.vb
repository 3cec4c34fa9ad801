Option Explicit On

Imports DrasaDex

' The voting engine (goVote): the periods the profile analyses and its strategies.
<System.Runtime.InteropServices.Guid(IStrategyManager_GUID)>
Public Interface IStrategyManager
    ''' <summary>
    ''' NumPeriods and the index overload of Period go together for walking the analysed periods;
    ''' ClearPeriods and AddPeriod change that same set.
    ''' </summary>
    ReadOnly Property NumPeriods() As Integer
    ''' <summary>
    ''' Both Period overloads are Default, so a caller can write goVote(n) to get a period by
    ''' position or goVote(nPeriodicity, nCompression) to get one by its timeframe.
    ''' </summary>
    Default ReadOnly Property Period(ByVal nIndex As Integer) As CPeriod
    Default ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod
    ReadOnly Property NumStrategies() As Integer
    ReadOnly Property Strategy(ByVal nIndex As Integer) As String
    Function IsServerStrategy(ByVal sStrategy As String) As Boolean
    Function IsTimeFrameEnabledForStrategy(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
    Property BestStrategy() As String
    ReadOnly Property SettingsDate() As Date
    ''' <summary>
    ''' asNames is passed ByRef, so the implementation may hand back a new array in place of the
    ''' caller's.
    ''' </summary>
    Function GetStrategyNames(ByRef asNames() As String) As Integer
    Function GetStrategyByUniqueId(ByVal sUniqueID As String) As CStrategyBlockBase
    ''' <summary>
    ''' Every parameter is optional, so LoadStrategies() on its own is a valid call; nProfileMode
    ''' then takes the enum's value 0.
    ''' </summary>
    Function LoadStrategies(Optional ByVal sProfilePath As String = "", Optional ByVal nProfileMode As enuProfileMode = 0, Optional ByVal oParent As Object = Nothing, Optional ByVal bShowErrors As Boolean = False) As Integer
    Sub Reset()
    Sub ClearPeriods()
    Sub AddPeriod(ByVal oPeriod As CPeriod)
    Function StrategyLoaded(ByVal sStrategy As String) As Boolean
    ''' <summary>
    ''' GetSignals has two overloads. This one works from a data provider and an indicator library.
    ''' The other reads from a BinaryReader over a given array of dates.
    ''' </summary>
    Function GetSignals(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase) As CSignalsBase
    Function GetResult(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bDSS As Boolean) As CVotingResultBase
    Function GetSignals(ByVal oReader As System.IO.BinaryReader, ByVal adDates() As Date, ByVal oConditions As CConditionManager) As CVotingSignalsBase
    Function EditSettingsEx(ByVal sProfileName As String, ByVal sPath As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal oParent As Object) As Boolean
    Sub DeleteSymbolOrders(ByVal sProfile As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bDSS As Boolean, ByVal bAllStrategies As Boolean)
    ''' <summary>
    ''' atStrategies is ByRef in the same way as asNames above, so the array may be replaced rather
    ''' than filled.
    ''' </summary>
    Function GetStrategiesInfo(ByRef atStrategies() As TypeStrategyRecord, ByVal bLoadedOnly As Boolean) As Integer
End Interface
