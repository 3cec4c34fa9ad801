' Declares the service that creates, edits, analyses, draws and deletes fulcrums. AnalyzeFulcrum
' takes a fulcrum, its data object, the activation and current record numbers and a strategy-block
' flag, returns an order action, and hands back a cushion level through ByRef. Armed,
' CalculateFulcrumLevels and EstablishFulcrumLevels test arming and set the levels from data and
' positions. Editing, deleting and load checks go by integer fulcrum ID, while edit sessions and
' state queries go by instrument, and inheriting IDisposable makes Dispose part of the contract.
Option Explicit On

<System.Runtime.InteropServices.Guid("ED2E7101-6C92-4BAD-8636-48D654B41CC5")>
    Public Interface IFulcrumManager
    Inherits IDisposable

    'UICOMPLETED
    Function ActiveFulcrumExists(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

    ''' <summary>
    ''' AddFulcrum needs the graph, symbol, data object, creation date and profile together;
    ''' EditFulcrum takes an existing ID with the symbol, data object and profile but no graph.
    ''' </summary>
    Sub AddFulcrum(ByVal oGraph As IOTGraph, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal dCreationDate As Date, ByVal sProfile As String)
    Sub BringEditorToFront()

    'UICOMPLETED
    Function UpdateFulcrum(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean

    'UICOMPLETED
    Function EditFulcrum(ByVal nFulcrumID As Integer, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal sProfile As String) As Boolean

    'UICOMPLETED
    Function EditStrategyFulcrum(ByRef oFulcrum As IFulcrum, ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByRef sPositionLong As String, ByRef sPositionShort As String, ByVal sPath As String, ByVal sUniqueID As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal bBlockReadOnly As Boolean) As Boolean

    Function InitializeFulcrum() As IFulcrum

    'UICOMPLETED
    Function AnalyzeFulcrum(ByVal oFulcrum As IFulcrum, ByVal oDP As CNSDPBase, ByVal nActivatedRec As Integer, ByVal nCurrentRec As Integer, ByVal bStrategyBlock As Boolean, ByRef fOrderCushionLevel As Single) As IOrder.enuOrderAction

    'UICOMPLETED
    Function Armed(ByVal oFulcrum As IFulcrum, ByVal fPrice As Single, ByVal fFulcrumLowerCushionLevel As Single, ByVal fFulcrumUpperCushionLevel As Single, ByVal bLong As Boolean) As Boolean

    'UICOMPLETED
    Function CalculateFulcrumLevels(ByVal oFulcrum As IFulcrum, ByVal oDP As CNSDPBase, ByVal dCalcDate As Date, ByVal nActivatedRec As Integer) As Boolean

    'UICOMPLETED
    Sub EstablishFulcrumLevels(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal fPositionLong As Single, ByVal fPositionShort As Single, ByRef oFulcrum As IFulcrum)

    'UICOMPLETED
    Function DeleteFulcrum(ByVal nFulcrumID As Integer) As Boolean

    'UICOMPLETED
    Function ClearFulcrums() As Boolean

    'UICOMPLETED
    Sub ShowFulcrumList()

    'UICOMPLETED
    Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    'UICOMPLETED
    Sub CloseAnyEditSession()

    'UICOMPLETED
    Sub FulcrumState(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tStateInfo As ITradePlan.TypeTradePlanState)

    'UICOMPLETED
    Function FulcrumLoaded(ByVal nFulcrumID As Integer) As Boolean

    'UICOMPLETED
    Function UpdateGraph(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean

    ''' <summary>
    ''' Fulcrums returns a non-generic SortedList, so its keys and values come out as Object and
    ''' have to be cast before use.
    ''' </summary>
    Function Fulcrums() As SortedList
End Interface
