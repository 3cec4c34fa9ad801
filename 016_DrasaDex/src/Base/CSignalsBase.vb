' Signals placed by a system, bar by bar, and the trades they make: a long or short entry opens a
' position on the next bar's open and the next opposite entry or exit closes it.
Public Class CSignalsBase

    Public Structure TypeSignal
        Dim nSignal As enuSignals
        Dim nRec As Integer
        Dim fPrice As Single
        Dim nZone As enuPCDChartZone
        Dim bPlot As Boolean
    End Structure

    Protected mcolSignals As New List(Of TypeSignal)

    Public Property DP As CNSDPBase

    Public Overridable Sub Clear()
        mcolSignals.Clear()
    End Sub

    Public Overridable Sub AddSignal(nSignal As enuSignals, nRec As Integer)
        Add(nSignal, nRec, Single.NaN, enuPCDChartZone.enuChartZoneNone, False)
    End Sub

    Public Overridable Sub AddSignalToPlot(nSignal As enuSignals, nRec As Integer, fPrice As Single, nZone As enuPCDChartZone)
        Add(nSignal, nRec, fPrice, nZone, True)
    End Sub

    Private Sub Add(nSignal As enuSignals, nRec As Integer, fPrice As Single, nZone As enuPCDChartZone, bPlot As Boolean)
        Dim t As New TypeSignal With {.nSignal = nSignal, .nRec = nRec, .fPrice = fPrice, .nZone = nZone, .bPlot = bPlot}
        Dim i As Integer = mcolSignals.Count
        Do While i > 0 AndAlso mcolSignals(i - 1).nRec > nRec : i -= 1 : Loop
        mcolSignals.Insert(i, t)
    End Sub

    Public ReadOnly Property NumSignals As Integer
        Get
            Return mcolSignals.Count
        End Get
    End Property
    Public ReadOnly Property Signal(nIndex As Integer) As TypeSignal
        Get
            Return mcolSignals(nIndex)
        End Get
    End Property

    Private Shared Function Direction(nSignal As enuSignals) As Integer
        If (nSignal And enuSignals.enuSignalsLong) <> 0 Then Return 1
        If (nSignal And enuSignals.enuSignalsShort) <> 0 Then Return -1
        Return 0
    End Function

    ' The first trade whose entry signal comes after bar nStartRec; an entry in the direction of the one
    ' before it adds to that position and opens no trade. Entry and exit are filled on the bar
    ' after their signal (the signal bar itself at the end of the series).
    Public Overridable Function GetNextTrade(nStartRec As Integer, ByRef nEntryTradeBar As Integer, ByRef nExitTradeBar As Integer, ByRef nEntryBar As Integer, ByRef nExitBar As Integer, ByRef fEntryPrice As Single, ByRef bLong As Boolean) As Boolean
        Dim nLast As Integer = If(DP Is Nothing, Integer.MaxValue, DP.NumRec - 1)
        For i As Integer = 0 To mcolSignals.Count - 1
            Dim tEntry As TypeSignal = mcolSignals(i)
            Dim nDir As Integer = Direction(tEntry.nSignal)
            If tEntry.nRec <= nStartRec OrElse nDir = 0 Then Continue For
            Dim nPrev As Integer = i - 1
            Do While nPrev >= 0 AndAlso Direction(mcolSignals(nPrev).nSignal) = 0 AndAlso (mcolSignals(nPrev).nSignal And enuSignals.enuSignalsExit) = 0 : nPrev -= 1 : Loop
            If nPrev >= 0 AndAlso Direction(mcolSignals(nPrev).nSignal) = nDir Then Continue For
            nEntryBar = tEntry.nRec
            bLong = nDir > 0
            nEntryTradeBar = Math.Min(nEntryBar + 1, nLast)
            nExitBar = If(DP Is Nothing, nEntryBar, nLast)
            For j As Integer = i + 1 To mcolSignals.Count - 1
                Dim tExit As TypeSignal = mcolSignals(j)
                If tExit.nRec > nEntryBar AndAlso (Direction(tExit.nSignal) = -nDir OrElse (tExit.nSignal And enuSignals.enuSignalsExit) <> 0) Then
                    nExitBar = tExit.nRec : Exit For
                End If
            Next
            nExitTradeBar = Math.Min(nExitBar + 1, nLast)
            If Not Single.IsNaN(tEntry.fPrice) AndAlso DP Is Nothing Then
                fEntryPrice = tEntry.fPrice
            ElseIf DP IsNot Nothing Then
                fEntryPrice = If(nEntryTradeBar > nEntryBar, DP.Open(nEntryTradeBar), DP.Close(nEntryBar))
            End If
            Return True
        Next
        Return False
    End Function

End Class
