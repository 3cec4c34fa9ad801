''' <summary>
''' Carries out two kinds of command. General commands are identified by enuCommandId and carry an
''' untyped data payload. Symbol commands take a list, group and symbol key plus many Boolean flags
''' that select which processing steps run.
''' </summary>
<System.Runtime.InteropServices.Guid("61CE010E-4B9E-4AAF-B165-598F5EF328F2")> _
Public Interface ICommandProcessor
    Sub ProcessGeneralCommand(ByVal nCommand As enuCommandId, ByVal oData As Object)
    Sub PerformSymbolCommand(sList As String, sGroup As String, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nPeriodicity As enuPeriodicity, nCompression As Short, bCopyFields As Boolean, bDataOnDemandOnly As Boolean, bDataDownload As Boolean, bAnalyze As Boolean, bRTAnalyzeAsNeeded As Boolean, bRunStrategies As Boolean, bRunPatterns As Boolean, bForceBT As Boolean, bCalcGroupStats As Boolean, bCacheData As Boolean, bCalcIndicatorColumns As Boolean, bCalcEasyColumns As Boolean, dDownloadOptionChain As Boolean, bDownloadModeledData As Boolean, nTrainingPass As enuNeuralNetworkPass)
End Interface
