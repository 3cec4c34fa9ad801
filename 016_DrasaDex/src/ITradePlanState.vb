' Declares a state record for a plan. It holds scalar facts, such as periodicity, compression,
' step count, current step and condition, direction and the active, exists and edit flags. It also
' holds indexed entries for orders, stops and step records. Each argument of AddOrder and AddStop
' has a matching indexed ReadOnly property with a similar name, and AddStepRecord pairs with
' StepRecs.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices


<GuidAttribute("BE3B84D7-0F7C-4EC2-98C2-0463BF329C89")> _
Public Interface ITradePlanState

  Property Periodicity() As enuPeriodicity
  Property Compression() As Short
  Property LastEntryPrice() As Double
  ''' <summary>
  ''' Default lets callers write state(i) for OrderAbbrev(i).
  ''' </summary>
  Default ReadOnly Property OrderAbbrev (ByVal nIndex As Integer) As String
  Property LastOrderAbbrev() As String
  Property InitialError() As Boolean
  Property NumSteps() As Integer
  Property NumOrders() As Integer
  ReadOnly Property OrderIndexes (ByVal nIndex As Integer) As Integer
  ReadOnly Property OrderLevel (ByVal nIndex As Integer) As Double
  ReadOnly Property OrderLossType (ByVal nIndex As Integer) As Boolean
  ReadOnly Property OrderError (ByVal nIndex As Integer) As Boolean
  Property IsLong() As Boolean
  Property Active() As Boolean
  Property Exists() As Boolean
  Property EditMode() As Boolean

  Property CurrentStep() As Integer
  Property CurrentCondition() As Integer

  ' stops
  Property NumStops() As Integer
  ReadOnly Property StopAbbrev (ByVal nIndex As Integer) As String
  ReadOnly Property StopIndexes (ByVal nIndex As Integer) As Integer
  ReadOnly Property StopLevel (ByVal nIndex As Integer) As Double
  ReadOnly Property StopLossType (ByVal nIndex As Integer) As Boolean
  ReadOnly Property PriceBased (ByVal nIndex As Integer) As Boolean

  ReadOnly Property StepRecs (ByVal nIndex As Integer) As Integer
  ReadOnly Property OrderSteps (ByVal nIndex As Integer) As Integer
  ReadOnly Property StopSteps (ByVal nIndex As Integer) As Integer

  Sub AddStepRecord(ByVal nRec As Integer)
  ''' <summary>
  ''' fStopLevel is taken as a Single, but StopLevel returns a Double. The widening exposes the
  ''' binary rounding of Single: for example, 1.1F reads back as about 1.10000002384186.
  ''' </summary>
  Sub AddStop(ByVal nStopIndex As Integer, ByVal nStopStep As Integer, ByVal sStopAbbrev As String, ByVal fStopLevel As Single, ByVal bPriceBased As Boolean, ByVal bStopLossType As Boolean)
  Sub AddOrder(ByVal nOrderIndex As Integer, ByVal nOrderStep As Integer, ByVal sOrderAbbrev As String, ByVal dOrderLevel As Double, ByVal bOrderError As Boolean, ByVal bOrderLossType As Boolean)
  Sub Terminate()
End Interface
