Option Explicit On

' The voted signals of a strategy set on one symbol, one record set a period: the vote line (the
' signals and the bars they fall on), the voted statistics and the orders; a child set a strategy.
<System.Runtime.InteropServices.Guid(INSVotingSignalsGUID)>
Public Interface INSVotingSignals
    ReadOnly Property UniqueId() As String
    ReadOnly Property NumChildSignals() As Integer
    ReadOnly Property ChildSignals(ByVal nIndex As Integer) As INSVotingSignals
    Function GetSignals(ByVal sStrategy As String) As INSVotingSignals
    Function GetStrategySignals(ByVal sStrategy As String) As INSVotingSignals
    Sub VotedStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tStats As TSTATS)
    Sub SetVotedStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tStats As TSTATS)
    Function VotedSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef alSignal() As Integer, ByRef alIndex() As Integer) As Integer
    Sub SetVoteLine(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumRecs As Integer, ByVal nSignalCount As Integer, ByVal anSignals() As Integer, ByVal anRecs() As Short, ByVal anSignalIndexes() As Integer, ByVal anTimeFrames() As Short)
    Sub SignalStatistics(ByVal oDP As CNSDPBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dDate As Date, ByVal bAllStrategies As Boolean, ByRef tStats As TSTATS)
    Sub SaveOrders(ByVal oDP As CNSDPBase, ByVal sProfile As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings)
End Interface
