Option Explicit On
Option Strict On

Imports DrasaDex

' A company's fundamentals per bar, from the data manager of its series (the language's EPS, NETINC,
' GRMRG ... pass the field's number, enuFundamentalHistoricalField).
Public Class CFundamental
    Inherits CLibIndicator
    Public Sub New()
        Define("Fundamental", "FUND", False, New String() {"Field"}, New Single() {enuFundamentalHistoricalField.enuBasicEPS}, New String() {"Value"})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim oMgr As IOTDPMgr = o.GetDPMgr()
        If oMgr Is Nothing Then Return False
        Dim af() As Single = oMgr.GetFundamentalsSingle(o.Symbol, o.Country, o.Exchange, o.SymbolType, CType(P(0), enuFundamentalHistoricalField), o.ArrDate, o.NumRec)
        If af Is Nothing OrElse af.Length < o.NumRec Then Return False
        aLines = {af}
        Return True
    End Function
End Class

' Calendar days from each bar to the company's next earnings report date known at that bar (0 without one).
Public Class CDaysToEarnings
    Inherits CLibIndicator
    Public Sub New()
        Define("DaysToEarnings", "DTOE", False, New String() {}, New Single() {}, New String() {"Days"})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim oMgr As IOTDPMgr = o.GetDPMgr()
        If oMgr Is Nothing Then Return False
        Dim ad() As Date = oMgr.GetFundamentalsDate(o.Symbol, o.Country, o.Exchange, o.SymbolType, enuFundamentalHistoricalField.enuEarningsDate, o.ArrDate, o.NumRec)
        If ad Is Nothing OrElse ad.Length < o.NumRec Then Return False
        Dim afOut(o.NumRec - 1) As Single
        For i = 0 To o.NumRec - 1
            If ad(i) > Date.MinValue Then afOut(i) = CSng((ad(i).Date - o.Date(i).Date).TotalDays)
        Next
        aLines = {afOut}
        Return True
    End Function
End Class
