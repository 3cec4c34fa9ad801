Option Explicit On
Option Strict On

Imports DrasaDex

' Indicators that compare the chart's closes with those of a reference symbol (a string parameter),
' fetched on the chart's bars through modMain.GetClose.
Public MustInherit Class CRefIndicator
    Inherits CLibIndicator

    ''' <summary>
    ''' Position of the Symbol parameter as returned by AddParameter; RefClose reads the reference
    ''' symbol's string value from this slot.
    ''' </summary>
    Protected mnRefParam As Integer

    ''' <summary>
    ''' Defines a one-line indicator from the given numeric parameters, then appends the Symbol
    ''' string parameter (default "$SPX") after them. Any parameter a subclass adds later comes
    ''' after Symbol.
    ''' </summary>
    Protected Sub DefineRef(sName As String, sShortName As String, asParams() As String, afDefaults() As Single, sLine As String)
        Define(sName, sShortName, False, asParams, afDefaults, New String() {sLine})
        mnRefParam = AddParameter("Symbol", enuParamType.enuParamTypeString, 0, "$SPX")
    End Sub

    ''' <summary>
    ''' The symbol text comes from the string parameter values at mnRefParam, and the other two
    ''' GetClose arguments are passed as empty strings.
    ''' </summary>
    Protected Function RefClose(o As CNSDPBase) As Single()
        Return GetClose(o, masParamValueString(mnRefParam), "", "")
    End Function

End Class

Public Class CBeta
    Inherits CRefIndicator
    Public Sub New()
        DefineRef("Beta", "BETA", New String() {"Periods"}, New Single() {20}, "Beta")
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' indBeta takes the period before the two close series, while indCorrelationNormalized
        ' takes it after them, so keep each call's own argument order.
        Compute = x.indBeta(0, o.NumRec, P(0), o.ArrClose, RefClose(o), a0)
        aLines = {a0}
    End Function
End Class

Public Class CCorrelationNormalized
    Inherits CRefIndicator
    Public Sub New()
        DefineRef("Correlation Normalized", "CORRNORM", New String() {"Periods"}, New Single() {20}, "Correlation")
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        Compute = x.indCorrelationNormalized(0, o.NumRec, o.ArrClose, RefClose(o), P(0), a0)
        aLines = {a0}
    End Function
End Class

' Rate of change of the chart less that of the reference symbol over Periods bars.
Public Class CIndRelativeMomentum
    Inherits CRefIndicator
    Public Sub New()
        DefineRef("Relative Momentum", "RelMom", New String() {"Periods"}, New Single() {20}, "Relative Momentum")
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0(), a1() As Single
        ' AndAlso skips the reference rate of change when the chart's own one fails, and a1 is
        ' then left unset.
        Compute = x.indPriceRateOfChange(0, o.NumRec, o.ArrClose, P(0), a0) AndAlso x.indPriceRateOfChange(0, o.NumRec, RefClose(o), P(0), a1)
        ' On failure the chart's rate of change is handed back unchanged, because Diff needs both
        ' series.
        aLines = {If(Compute, Diff(a0, a1), a0)}
    End Function
End Class

Public Class CRelativeStrength
    Inherits CRefIndicator
    Public Sub New()
        DefineRef("Relative Strength", "RS", New String() {"Periods"}, New Single() {20}, "Relative Strength")
        AddParameter("Units", enuParamType.enuParamTypeEnum, enuUnitType.enuUnitPrice)
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Periods is P(0) and Symbol comes next, so the Units parameter added after DefineRef is
        ' read as P(2).
        Compute = x.indRelativeStrength(0, o.NumRec, P(0), CType(P(2), enuUnitType), o.ArrClose, RefClose(o), a0)
        aLines = {a0}
    End Function
End Class

' Needs the symbol's margin and big point value (its profit data).
Public Class CCommoditySelectionIndex
    Inherits CLibIndicator
    Public Sub New()
        Define("Commodity Selection Index", "CSI", False, New String() {"Periods", "Commission"}, New Single() {14, 0}, New String() {"CSI"})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim a0() As Single
        ' Without profit data there is no margin or price factor, so the indicator reports failure
        ' and aLines is left untouched.
        If o.ProfitData Is Nothing Then Return False
        Compute = x.indCommoditySelectionIndex(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, o.ProfitData.DefaultMargin, o.ProfitData.PriceFactor, P(0), F(1), a0)
        aLines = {a0}
    End Function
End Class

' Raw money flow: typical price times volume, counted up on bars whose typical price rose and down
' on bars where it fell, summed over Periods bars.
Public Class CIndMoneyFlow
    Inherits CLibIndicator
    Public Sub New()
        Define("Money Flow", "MF", False, New String() {"Periods"}, New Single() {14}, New String() {"Money Flow"}, New Single() {0})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim afTP() As Single
        If Not x.indTypicalPrice(0, o.NumRec, o.ArrHigh, o.ArrLow, o.ArrClose, afTP) Then Return False
        Dim afFlow = NewArr(afTP)
        ' Bar 0 keeps a flow of 0 because it has no previous bar. Math.Sign makes an unchanged
        ' typical price count 0. For example, a typical price going from 10 to 11 on 1000 shares
        ' adds +11000.
        For i = 1 To afTP.Length - 1 : afFlow(i) = Math.Sign(afTP(i) - afTP(i - 1)) * afTP(i) * o.Volume(i) : Next
        ' With a start of 0, the first Periods-1 bars sum only the bars available so far.
        aLines = {Total(afFlow, P(0), 0)}
        Return True
    End Function
End Class

' Floor trader pivots from the bar before (CFloorPivotDaily: from the day before): the pivot
' P = (high + low + close) / 3, R1 = 2P - low, S1 = 2P - high, R2 = P + range, S2 = P - range,
' R3 = high + 2 (P - low). The Level parameter picks the line handed to the entry filters.
Public Class CFloorPivot
    Inherits CLibIndicator
    ''' <summary>
    ''' When True (set by CFloorPivotDaily), levels change only on the first bar of a new calendar
    ''' date. They use that day's accumulated high and low with the close of the bar before.
    ''' </summary>
    Protected mbDaily As Boolean
    Public Sub New()
        Define("Floor Pivot", "FP", True, New String() {"Level", "Offset"}, New Single() {0, -1}, New String() {"Pivot", "R1", "S1", "R2", "S2", "R3"})
    End Sub
    Protected Overrides Function Compute(o As CNSDPBase, x As CIndicatorLibBase, ByRef aLines()() As Single) As Boolean
        Dim n = o.NumRec, aLevels(5)() As Single
        For k = 0 To 5 : aLevels(k) = New Single(n - 1) {} : Next
        ' bHave stays False until the first completed bar or day, so bar 0, and in daily mode the
        ' whole first day, keeps all levels at 0.
        Dim fH, fL, fC As Single, bHave As Boolean
        Dim fDayH = o.High(0), fDayL = o.Low(0)
        For i = 0 To n - 1
            If i > 0 AndAlso (Not mbDaily OrElse o.Date(i).Date <> o.Date(i - 1).Date) Then
                fH = If(mbDaily, fDayH, o.High(i - 1)) : fL = If(mbDaily, fDayL, o.Low(i - 1)) : fC = o.Close(i - 1) : bHave = True
                ' A new day begins, so its running range restarts from the current bar.
                fDayH = o.High(i) : fDayL = o.Low(i)
            Else
                ' Within the same day the running high and low widen. In non-daily mode only bar 0
                ' reaches this branch.
                fDayH = Math.Max(fDayH, o.High(i)) : fDayL = Math.Min(fDayL, o.Low(i))
            End If
            If Not bHave Then Continue For
            ' With H=110, L=100 and C=105, this gives P=105, R1=110, S1=100, R2=115, S2=95 and
            ' R3=120.
            Dim fP = (fH + fL + fC) / 3
            aLevels(0)(i) = fP : aLevels(1)(i) = 2 * fP - fL : aLevels(2)(i) = 2 * fP - fH
            aLevels(3)(i) = fP + fH - fL : aLevels(4)(i) = fP - fH + fL : aLevels(5)(i) = fH + 2 * (fP - fL)
        Next
        aLines = aLevels
        Return True
    End Function
    Public Overrides Function GetEntryFilterData(oDP As CNSDPBase, oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
        Dim aLevels()() As Single = Nothing
        If oDP Is Nothing OrElse oDP.NumRec = 0 OrElse Not Compute(oDP, oIndicators, aLevels) Then Return False
        ' Level is clamped to 0..5, so out-of-range values select Pivot or R3.
        afLongIndicator = aLevels(Math.Max(0, Math.Min(5, P(0))))
        ' Both entry filters share one array, which is why bSeperateArrays is False.
        afShortIndicator = afLongIndicator : bSeperateArrays = False
        Return True
    End Function
End Class

Public Class CFloorPivotDaily
    Inherits CFloorPivot
    Public Sub New()
        ' This runs after the base constructor's Define. Compute reads mbDaily each time it runs,
        ' so the daily mode applies to every computation.
        mbDaily = True : Name = "Floor Pivot Daily" : ShortName = "FPD"
    End Sub
End Class
