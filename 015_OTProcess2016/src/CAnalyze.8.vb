Option Explicit On

Imports DrasaDex
Imports OTPatternEngine2016

' CAnalyze's state: the symbol it analyzes, its data object, and one record a periodicity/compression of the vote line.
Partial Public Class CAnalyze

    ' The analysis of one periodicity and compression.
    Private Structure TypePCS
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        Dim stats As TSTATS
        Dim colStats As SortedList(Of String, TSTATS)
        Dim colSetupData As SortedList(Of String, CSetupData)
        Dim colDynamicTrendData As SortedList(Of String, CDynamicTrendData)
        Dim oSignals As INSVotingSignals
        Dim oSignalsDSS As INSVotingSignals
        Dim oSignalsServer As INSVotingSignals
        Dim nCurrentSignal As Integer
        Dim nPreviousSignal As Integer
        Dim lOffset As Integer
        Dim dForwardTestStart As Date
        Dim dForwardTestEnd As Date
        Dim oPatternInfo As CPatternInfo
        Dim aoPatternsInfo() As CPatternInfo
    End Structure

    Private matPCS() As TypePCS
    Private mnPCCount As Integer
    Private mnMinPeriodicity As enuPeriodicity
    Private mnMinCompression As Short

    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymbolType As enuSymbolType
    Private moData As CRTData
    Private moSymbol As INSSymbol
    Private mcolNotify As New Collection
    Private moIndicatorColObjects As New Dictionary(Of String, Single())

    Private mdBackTestDate As Date
    Private mdUpdatedBackTest As Date
    Private mdDateBTEnd As Date
    Private mdMarketDate As Date
    Private mdUpdatedData As Date
    Private mdUpdatedSignals As Date
    Private mbInitialized As Boolean
    Private mbBacktestOutOfDate As Boolean
    ' Initialize's re-entry flag
    Private b As Boolean

    Public Sub New()
        ReDim matPCS(0)
        moSymbol = New CSymbol
    End Sub

    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Me.New()
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        Initialize()
    End Sub

End Class
