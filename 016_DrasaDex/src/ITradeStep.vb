' Declares one step of a plan: start and completion flags with their dates, an underlyer close,
' and the list of ITradeCondition objects in the step. Its persistence, Clone and CompareTo
' members take the same stop collection, utility object and bInvertVBAFormulae flag as those of
' ITradeCondition.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices


<GuidAttribute("69DA5095-85C2-4CFB-AF44-965DAC500E17")> _
Public Interface ITradeStep

  Property Started() As Boolean
  Property StartDate() As Date
  Property Completed() As Boolean
  Property CompletedDate() As Date

  Property UnderlyerClose() As Single
  ''' <summary>
  ''' ReadOnly fixes the list reference only; callers can still add and remove conditions.
  ''' </summary>
  ReadOnly Property Conditions() As List(Of ITradeCondition)

  Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
  Sub FromBinary(ByVal oReader As System.IO.BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility)
  Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeStep
  Function CompareTo(ByVal oTradeStep As ITradeStep, ByVal bInvertVBAFormulae As Boolean) As Integer
  Sub Clean()
  Function HasFilledOrder() As Boolean
  Function HasSubmittedOrder() As Boolean
  ''' <summary>
  ''' The condition and order indexes are handed back through the ByRef parameters.
  ''' </summary>
  Function HasOneOrderCondition(ByRef nConditionIndex As Integer, ByRef nOrderIndex As Integer) As Boolean
  Function Validate(ByVal nCurrentStep As Integer, ByVal nTotalSteps As Integer, ByVal bStarted As Boolean, ByVal bCustom As Boolean, ByVal bPaperBased As Boolean, ByVal sSymbol As String, ByVal sExchange As String, ByRef sError As String) As Boolean

End Interface
