' Declares the control surface of the host application. It covers opening, closing and reopening
' profiles, switching between real and lab modes, and looking up data processors and field values.
' It also covers running to-do batches, stepping bars, dumping trades and a start/finish handshake
' for publishing strategies.
Imports System.Runtime.InteropServices

<Guid("FD39F570-539F-4643-BE1C-37E202C5F527")> _
Public Interface IOTWalkForward

    ''' <summary>
    ''' Both results come back only through the ByRef Booleans. If a caller passes an expression
    ''' instead of a variable, the values are written to a temporary and lost.
    ''' </summary>
    Sub OTStatus(ByRef bInitialized As Boolean, ByRef bExisting As Boolean)

    Sub CloseOT(ByVal nMethod As enumShutdownMethod)

    Function OTPath() As String

    Sub ProcessCommands()

    Sub ChangeMode(ByVal nMode As enuMode)

    Sub CloseProfile()

    Function OpenProfile(ByVal sProfileName As String) As Boolean

    Sub CloseOpenProfileWindow()

    ReadOnly Property ProfileName(
    ) As String

    Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTDP

    ''' <summary>
    ''' Same lookup as GetDP plus an explicit periodicity and compression. Compression is Short here
    ''' but Integer in GetFLField, so a caller holding an Integer must narrow it.
    ''' </summary>
    Overloads Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP

    Sub CloseAllCharts()

    ''' <summary>
    ''' Thirteen Booleans passed by position. Because all share one type, swapping two arguments
    ''' still compiles, so named arguments make calls easier to check.
    ''' </summary>
    Sub RunToDo(ByVal bUpdateCOT As Boolean, ByVal bUpdatePortfolio As Boolean, ByVal bConfirmOrders As Boolean, ByVal bDownloadData As Boolean, ByVal bRunLists As Boolean, ByVal bRecalcAllOmniScanLists As Boolean, ByVal bAnalyze As Boolean, ByVal bForceALL As Boolean, ByVal bAnalyzeCurrentListOnly As Boolean, ByVal bTrain As Boolean, ByVal bIncludeGroupComponents As Boolean, ByVal bRunPortfolioSimulation As Boolean, ByVal bWaitForCompletion As Boolean)

    Sub RunToDoDefault(ByVal bWaitForCompletion As Boolean)

    ReadOnly Property ProfileDBPath() As String

    ReadOnly Property FloatingBackTestPeriod() As Boolean

    ReadOnly Property LimitDataToFTBTPeriod() As Boolean

    Sub FreeDataReference()

    Sub ReOpenProfile()

    Function GetDPMgr() As IOTDPMgr

    ''' <summary>
    ''' Returns Object, so the caller must convert the field value to the type it expects.
    ''' </summary>
    Function GetFLField(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Integer, ByVal sField As String, ByVal bSymbols32 As Boolean) As Object

    Sub ReloadAllData()

    Sub SetModeReal()

    ''' <summary>
    ''' Lab mode takes a starting market date and a starting balance. SetModeReal takes neither.
    ''' </summary>
    Sub SetModeLab(ByVal dMarketdate As Date, ByVal dStartBal As Double)

    Function AdvanceBar() As Date

    Sub DumpTrades(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dStartDate As Date, ByVal dEndDate As Date, ByVal sFile As String)

    Function PublishStrategyStarted(ByVal sStrategy As String, ByRef sErrors As String) As Boolean

    ''' <summary>
    ''' Client errors go in by value and server errors come back ByRef beside the Boolean result,
    ''' the same out-parameter style as PublishStrategyStarted.
    ''' </summary>
    Function PublishStrategyFinished(ByVal sStrategy As String, ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean
End Interface
