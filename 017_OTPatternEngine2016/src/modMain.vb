' Holds shared project state: namespace and name constants, plus module-wide globals for the
' pattern manager, pattern tool, security object and a sorted pattern list. The globals start as
' Nothing, and nothing here creates them.
Option Strict Off
Option Explicit On

Public Module modMain

    '********************************************************************************
    'Declarations
    '********************************************************************************
    Friend Const PATTERNS_NAMESPACE As String = "VallaLor"
    Friend Const PATTERNS3_NAMESPACE As String = "OTPatternsThree2016"
    Friend Const PATTERNS4_NAMESPACE As String = "OTPatternsFour2016"
    Friend Const CUSTOM_PATTERNS As String = "CustomPatterns"
    Public goPatternMgr As CPatternManager
    Public goPatternTool As CPatternTool
    Friend goSecurity As CSecurity
    ''' <summary>
    ''' A SortedList keeps its entries ordered by key, and Add throws on a duplicate key.
    ''' </summary>
    Friend gcolPatterns As Collections.SortedList

    'Project constants
    Friend Const PROJECT_NAME As String = "Pattern Engine"
    Friend Const PROJECT_NAME_SHORT As String = "PatternEngine"
    Friend Const PROJECT_NAMESPACE As String = "OTPatternEngine2016"
    Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\PatternEngine.snk"


End Module
