' Keeps the project's full name, short name, namespace and log file name as Friend constants
' visible throughout the assembly.
#Region "Option Statements"

Option Explicit On 
Option Strict On

#End Region

#Region "Imports Statements"

Imports OpenTK.TAAuxTools
#End Region

Module modMain
    ' ==========================================================================
    '    Project name constants.
    ' ==========================================================================
    Friend Const PROJECT_NAME As String = "RT Stocks Strategy Library"
    Friend Const PROJECT_NAME_SHORT As String = "RTStocksStrategy"
    Friend Const PROJECT_NAMESPACE As String = "OTRTStocksStrategy2016"

    ''' <summary>
    ''' This log file is distinct from the trace file named in modGeneral.
    ''' </summary>
    Friend Const LOGFILE As String = "OT.log"

End Module
