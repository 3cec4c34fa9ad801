' Gathers the project-wide constants and the global library objects that the rest of the assembly
' reads through this module. Unlike modGUIDs, this file compiles under Option Strict On.
Option Strict On
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports DrasaDex


Module modMain

    'Database
    Friend Const INI_TABLE As String = "INI"
    ''' <summary>
    ''' Starts with a backslash, as the DLL paths below do, so it is meant to be appended to a
    ''' folder path that has no trailing separator.
    ''' </summary>
    Friend Const INI_DB As String = "\OT.otd"

    'Project
    Friend Const PROJECT_NAME As String = "Voting Engine"
    Friend Const PROJECT_NAME_SHORT As String = "VotingEngine"
    ''' <summary>
    ''' VOTING_ENG_NAMESPACE is defined as this constant, so changing it changes both.
    ''' </summary>
    Friend Const PROJECT_NAMESPACE As String = "OTVotingEngine2016"
    ''' <summary>
    ''' This is an absolute drive path, unlike the relative paths around it.
    ''' </summary>
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\VotingEngine.snk"

    'External modules
    Friend Const INDIDLL As String = "\Dlls\OTIndicators2016.dll"
    Friend Const STOPSDLL As String = "\Dlls\OTStops2016.dll"
    Friend Const SYSTEMSSDLL As String = "\Dlls\OTSystems2016.dll"
    Friend Const STRATEGYBLOCKSDLL As String = "\Dlls\OTVotingEngine2016.dll"
    ' data constants -----------------------------------------
    Friend Const ATR_PERIOD As Integer = 14
    Friend Const MAX_STRATEGY_LEN As Integer = 34

    ' Language constants
    Friend ReadOnly msLanguageDll() As String = {"\Dlls\OTLanguage2016.dll"}


    'NameSpace for Voting Engine 2013 classes.
    Friend Const VOTING_ENG_NAMESPACE As String = PROJECT_NAMESPACE
    Friend Const VOTING_ENG_RES_NAMSPACE As String = "OTVotingEngineResource2016"

    ' public global references to indicator and trading libs.
    ' Indicator objects
    Public goIndiLib As CIndicatorLibBase
    ''' <summary>
    ''' These Public fields are process-wide shared state; each object field starts as Nothing until
    ''' other code assigns it, so it must be set before use.
    ''' </summary>
    Public goGeneticAlgorithmLib As OTGeneticAlgorithmSolver2016.CGeneticAlgorithmLib
    Public goNeuralNetworkLib As OTNeuralNetworkSolver2016.CNeuralNetworkLib
    Public goTradePlanManager As ITradePlanManager
    Public goFulcrumManager As IFulcrumManager
    Public goSecurity As CSecurity
    ''' <summary>
    ''' Starts True unless other code clears it.
    ''' </summary>
    Public gbCacheExits As Boolean = True                 ' test flag

    ' debugging switches
    Public gtsOptimize As New TraceSwitch("TraceOptimize", "Is optimization information dumped")

    ' constants.
    Friend Const DATE_INVALID As Date = Nothing



End Module
