Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices


''' <summary>
''' The GUID fixes this interface's COM identity. Keep the member layout stable while this GUID is
''' kept.
''' </summary>
<GuidAttribute("84BCC535-8FEB-4D8D-A1BA-8DFDBFAAF641")> _
Public Interface IWorld

  Property Name() As String

  ReadOnly Property MinPeriodicity() As enuPeriodicity
  ReadOnly Property MinCompression() As Short
  Function GetAnalyzeSettings( _
    ByVal oTP As INSTradePeriodPC _
    , ByVal nMinPeriodicity As enuPeriodicity _
    , ByVal nMinCompression As Short _
    , ByRef tSettings As TypeAnalyzeSettings _
    ) As Boolean

  Function GetRTDataGroup(ByVal sGroup As String) As IOTRTData
  Function GroupExists(ByVal sGroup As String) As Boolean

  ReadOnly Property ProfileMode() As enuProfileMode
  ReadOnly Property IsEODProfile() As Boolean
  ReadOnly Property IsRTProfile() As Boolean
  ReadOnly Property IsTestProfile() As Boolean

  ' period analysis...
  Function PCAnalyzed(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
  ReadOnly Property NumPCS() As Integer
  ''' <summary>
  ''' The only input is nIndex; all five values for that entry come back through the ByRef
  ''' arguments.
  ''' </summary>
  Sub PCByIndex(ByVal nIndex As Integer, ByRef nPeriodicity As enuPeriodicity, ByRef nCompression As Short, ByRef bAnalyzeStrategies As Boolean, ByRef bAnalyzePatterns As Boolean)
  Sub Transform()
  Sub UpdateWorld(ByVal bForced As Boolean)
  Sub UpdatePlots()
  Sub ResetDataLoadStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
  ''' <summary>
  ''' Only sSymbol is an input. The six ByRef arguments carry the results back, so each must be a
  ''' variable.
  ''' </summary>
  Function FindSymbolEx(ByVal sSymbol As String, ByRef sBaseSymbol As String, ByRef sName As String, ByRef sCountry As String, ByRef sExchange As String, ByRef sGroup As String, ByRef nSymbolType As enuSymbolType) As Boolean
  Sub ClickVote(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal nRec As Integer, ByVal oDP As IOTDP, ByVal oAnalyze As IAnalyze, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

  ' profile stuff
  Function AddIndicatorColumnToConfigDatabase(ByVal sDatabaseField As String, ByVal sColumnName As String, ByVal sDescription As String, ByVal nPosition As Integer, ByVal sSettings As String, ByVal bProfile As Boolean, ByVal bGlobal As Boolean, ByVal bEasyView As Boolean) As Boolean
  Function RemoveColumnFromConfigDatabase(ByVal sColumnName As String, ByVal bProfile As Boolean, ByVal bGlobal As Boolean, ByVal bEasyView As Boolean) As Boolean
  Function GetIndicatorColumns(ByRef asFields() As String, ByRef asSettings() As String) As Integer
  Function GetProfileSymbols(ByVal bCurrentListOnly As Boolean, ByRef atSymbols() As tSymbol) As Integer
  Function GetProfileListSymbols(ByVal sList As String, ByRef atSymbols() As tSymbol) As Integer
  ''' <summary>
  ''' tSettings is ByRef in both Load and Save, so both calls must pass a variable.
  ''' </summary>
  Sub LoadGroupTraderSettings(ByVal bETF As Boolean, ByRef tSettings As TypeGroupTraderSettings)
  Sub SaveGroupTraderSettings(ByVal bETF As Boolean, ByRef tSettings As TypeGroupTraderSettings)
  Function GetAllSymbols(ByRef atSymbols() As tSymbol) As Integer
  Function IsSymbolsListEditable() As Boolean
  Function GetMySymbols(ByRef atSymbols() As tSymbol) As Integer
  Sub ChartGroup(ByVal sGroup As String)
  Sub SaveNTBPeriodsSettings()
End Interface
