Option Explicit On

Imports DrasaDex

' The profit/loss curves of an option position (a series' enuDPCalculationOptionPLCurve calculation): for each level
' of the position's value - break-even (its value at entry) and, when drawn, the fixed profit and loss - the price of
' the underlying at which the position is worth that much, a price a day from the start date to the end date (when
' none is set, the first expiration, or 30 days for stock alone). Array n is curve n and OptionCurveValue(n) its
' level. Options are valued by the series' option data, at their intrinsic value when it has none.
<System.Runtime.InteropServices.Guid(CCalc_OptionPLCurvesClassId)>
Public Class CCalc_OptionPLCurves
    Inherits CCalculationsBase

    Private mtSettings As TypeOptionCurvesInfo
    Private mafLevels() As Single = {}

    Public Sub New(nType As enuDPCalculationType, nTerm As enuTerm, afParams() As Single)
        MyBase.New(nType, nTerm, afParams)
    End Sub

    Public Property OptionCurveSettings As TypeOptionCurvesInfo
        Get
            Return mtSettings
        End Get
        Set(value As TypeOptionCurvesInfo)
            mtSettings = value
        End Set
    End Property

    Public ReadOnly Property NumArrays As Integer
        Get
            Return mafLevels.Length
        End Get
    End Property

    Public ReadOnly Property OptionCurveValue(nArray As Integer) As Single
        Get
            Return mafLevels(nArray)
        End Get
    End Property

    ' The curves of the settings' positions over oDP; without a start date in the settings they start at bar nStartRec.
    Public Overloads Sub Calculate(oDP As CNSDPBase, nStartRec As Integer)
        If mtSettings.colPositions Is Nothing OrElse mtSettings.colPositions.Count = 0 Then mafLevels = New Single() {} : Exit Sub
        Dim dStart As Date = If(mtSettings.dStartDate = Date.MinValue, oDP.Date(nStartRec), mtSettings.dStartDate)
        Dim dEnd As Date = mtSettings.dEndDate
        If dEnd <= dStart Then
            dEnd = Date.MaxValue
            For Each oPos As CPositionInfo In mtSettings.colPositions
                If oPos.SymbolType = enuSymbolType.enuSymbolTypeOption AndAlso oPos.ExpirationDate > dStart AndAlso oPos.ExpirationDate < dEnd Then dEnd = oPos.ExpirationDate
            Next
            If dEnd = Date.MaxValue Then dEnd = dStart.AddDays(30)
        End If
        mtSettings.fPositionValueAtEntry = CSng(PositionValue(oDP, dStart, mtSettings.fStockPrice))
        Dim colLevels As New List(Of Single) From {mtSettings.fPositionValueAtEntry}
        If mtSettings.bDrawFixedProfit Then colLevels.Add(mtSettings.fPositionValueAtEntry + mtSettings.fFixedProfit)
        If mtSettings.bDrawFixedLoss Then colLevels.Add(mtSettings.fPositionValueAtEntry - mtSettings.fFixedLoss)
        mafLevels = colLevels.ToArray
        Dim nDays As Integer = CInt((dEnd - dStart).TotalDays)
        For nCurve As Integer = 0 To mafLevels.Length - 1
            Dim afCurve(nDays) As Single
            Dim fNear As Single = mtSettings.fStockPrice
            For nDay As Integer = 0 To nDays
                afCurve(nDay) = PriceAtValue(oDP, dStart.AddDays(nDay), mafLevels(nCurve), fNear)
                If Not Single.IsNaN(afCurve(nDay)) Then fNear = afCurve(nDay)
            Next
            SetArraySingleData(CShort(nCurve), afCurve)
        Next
        mtSettings.bDirty = False
    End Sub

    ' The position's worth on dDate with the underlying at fPrice.
    Private Function PositionValue(oDP As CNSDPBase, dDate As Date, fPrice As Single) As Double
        Dim dValue As Double
        For Each oPos As CPositionInfo In mtSettings.colPositions
            Dim fValue As Single = fPrice
            If oPos.SymbolType = enuSymbolType.enuSymbolTypeOption Then
                If oDP.OptionData Is Nothing OrElse dDate >= oPos.ExpirationDate Then
                    fValue = Math.Max(0, If(oPos.Call, fPrice - oPos.StrikePrice, oPos.StrikePrice - fPrice))
                Else
                    fValue = oDP.OptionData.OptionPrice(dDate, oPos.Call, oPos.StrikePrice, oPos.ExpirationDate, fPrice)
                End If
            End If
            dValue += CDbl(fValue) * oPos.Quantity
        Next
        Return dValue
    End Function

    ' The underlying's price (within half and one and a half times the entry price) at which the position is worth
    ' fLevel on dDate: of several, the one nearest fNear; NaN when there is none.
    Private Function PriceAtValue(oDP As CNSDPBase, dDate As Date, fLevel As Single, fNear As Single) As Single
        Const nSTEPS As Integer = 200
        Dim dLow As Double = mtSettings.fStockPrice * 0.5, dStep As Double = mtSettings.fStockPrice / nSTEPS
        Dim fBest As Single = Single.NaN
        Dim dPrev As Double = PositionValue(oDP, dDate, CSng(dLow)) - fLevel
        For nStep As Integer = 1 To nSTEPS
            Dim dA As Double = dLow + (nStep - 1) * dStep, dB As Double = dA + dStep
            Dim dFA As Double = dPrev, dFB As Double = PositionValue(oDP, dDate, CSng(dB)) - fLevel
            dPrev = dFB
            If dFA * dFB > 0 OrElse (dFA = 0 And dFB = 0) Then Continue For
            For nHalf As Integer = 1 To 60
                Dim dMid As Double = (dA + dB) / 2
                Dim dFM As Double = PositionValue(oDP, dDate, CSng(dMid)) - fLevel
                If dFM = 0 Then dA = dMid : dB = dMid : Exit For
                If dFA * dFM < 0 Then dB = dMid Else dA = dMid : dFA = dFM
            Next
            Dim fRoot As Single = CSng((dA + dB) / 2)
            If Single.IsNaN(fBest) OrElse Math.Abs(fRoot - fNear) < Math.Abs(fBest - fNear) Then fBest = fRoot
        Next
        Return fBest
    End Function

End Class
