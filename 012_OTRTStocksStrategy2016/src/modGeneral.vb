#Region "Option Statements"

Option Explicit On 
Option Strict On

#End Region

#Region "Imports Statements"

Imports OpenTK.TAAuxTools
#End Region

Friend Module modGeneral

    ''' <summary>
    ''' Trace output file, kept separate from the general log, LOGFILE.
    ''' </summary>
    Public Const VBTRACETXTFILE As String = "RtStocksStrategy.txt" ' log file for VB trace statements

End Module
