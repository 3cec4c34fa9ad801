Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports System.Drawing.Printing
Imports C1.Win.C1Chart
Imports C1.Win.C1Chart3D
Imports System.Math
Imports OTVotingEngine2016

Module modMain
	
	Friend Const PROJECT_NAME As String = "Strategy Wizard"
	Friend Const PROJECT_NAME_SHORT As String = "StrategyWizard"
	Friend Const PROJECT_NAMESPACE As String = "OTStrategyWizard2016"
	Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\StrategyFinder.snk"

    Friend Const WIZARD As String = "Strategy Wizard"
    Friend Const MAKER As String = "Strategy Maker"

    Friend goSecurity As New CSecurity

    Public Const AUTHOR_ADDRESS As String = "Jane Sample, PO Box 100, Exampletown, CA 00000"
    Public Const AUTHOR_ADDRESS_FULL As String = AUTHOR_ADDRESS & " , Phone #555-0100, author@mail.example"
End Module

''' <summary>
''' Values are explicit, so stored or compared numbers keep their meaning if members are reordered.
''' </summary>
Public Enum enuOptimizationMethod
    enuLinear = 0
    enuCustom = 1
    enuFixedValue = 2
End Enum
