Option Explicit On
Option Strict On

Imports DrasaDex

' The indicator library handed to every plottable: each ind* function computes its indicator over
' the bars from lStart to the end of the input and returns one value per input bar.
Public Class CIndicatorLib
    Inherits CIndicatorLibBase

    ' Replaces values that are not numbers (NaN, infinity) by 0; False when there is no array or a
    ' value had to be replaced.
    Public Shared Function CleanData(afData() As Single) As Boolean
        ' Returns False without touching anything when there is no array.
        If afData Is Nothing Then Return False
        Dim bClean As Boolean = True
        For i = 0 To afData.Length - 1
            ' Replacement happens in place, so the caller's array changes. For example, {1, NaN,
            ' 2} becomes {1, 0, 2} and the function returns False.
            If Single.IsNaN(afData(i)) OrElse Single.IsInfinity(afData(i)) Then afData(i) = 0 : bClean = False
        Next
        Return bClean
    End Function

    ' The closes of oDP2 on the bars of oDP1 (each bar takes oDP2's last close on or before its date);
    ' nStart is the first bar of oDP1 that oDP2 covers and nRecCount the bars from there on.
    Public Shared Function GetCloseArrays(oDP1 As COTDPBase, oDP2 As COTDPBase, ByRef afClose() As Single, ByRef nStart As Integer, ByRef nRecCount As Integer) As Boolean
        ' Either series missing or empty fails before any alignment is attempted.
        If oDP1 Is Nothing OrElse oDP2 Is Nothing OrElse oDP1.NumRec = 0 OrElse oDP2.NumRec = 0 Then Return False
        ' AlignCloses fills nStart with the first bar of oDP1 that found a record in oDP2, or -1
        ' when none did.
        afClose = AlignCloses(oDP1, oDP2, nStart)
        If nStart < 0 Then Return False
        ' Example: oDP1 has 200 bars and oDP2 is first matched at bar 50, giving nStart 50 and
        ' nRecCount 150.
        nRecCount = oDP1.NumRec - nStart
        Return True
    End Function

    ''' <summary>
    ''' The result has one slot per bar of oMain. Bars for which FindRecordByDate gives a negative
    ''' index keep 0, including any such bars after nFirst.
    ''' </summary>
    Friend Shared Function AlignCloses(oMain As CNSDPBase, oOther As CNSDPBase, ByRef nFirst As Integer) As Single()
        Dim af(oMain.NumRec - 1) As Single
        nFirst = -1
        For i = 0 To oMain.NumRec - 1
            Dim n = oOther.FindRecordByDate(oMain.Date(i))
            If n >= 0 Then
                af(i) = oOther.Close(n)
                ' Only the first matched bar is recorded, so unmatched bars after it are not
                ' reported.
                If nFirst < 0 Then nFirst = i
            End If
        Next
        Return af
    End Function

    ''' <summary>
    ''' Clamps a negative start to 0; for example, lStart -5 gives 0. Every ind* method that takes
    ''' lStart starts its loops here.
    ''' </summary>
    Private Shared Function St(lStart As Integer) As Integer
        Return Math.Max(0, lStart)
    End Function

    ' True when every series is there and lStart falls inside the first.
    Private Shared Function Ok(lStart As Integer, ParamArray aSeries()() As Single) As Boolean
        ' Each series must be at least as long as the first. Longer ones pass, so a first series
        ' of 100 bars with a second of 120 is accepted.
        For Each af In aSeries
            If af Is Nothing OrElse af.Length < aSeries(0).Length Then Return False
        Next
        ' Also requires a non-empty first series and a clamped start inside it: a 100-bar series
        ' with lStart 100 fails. lNumRec is not part of this check.
        Return aSeries(0).Length > 0 AndAlso St(lStart) < aSeries(0).Length
    End Function

    ''' <summary>
    ''' Maps a public method name to the function it applies. Any name not listed, indTanH included,
    ''' falls to the Case Else and gets Math.Tanh.
    ''' </summary>
    Private Shared Function MathFunction(sName As String) As Func(Of Double, Double)
        Select Case sName
            Case "indACoSine" : Return AddressOf Math.Acos
            Case "indASine" : Return AddressOf Math.Asin
            Case "indATan" : Return AddressOf Math.Atan
            Case "indAbsoluteValue" : Return Function(x) Math.Abs(x)
            Case "indCoSine" : Return AddressOf Math.Cos
            Case "indCoSineH" : Return AddressOf Math.Cosh
            Case "indExponential" : Return AddressOf Math.Exp
            ' Keeps the sign: -2.7 gives -0.7 and 2.7 gives 0.7.
            Case "indFracPortion" : Return Function(x) x - Math.Truncate(x)
            Case "indLog" : Return Function(x) Math.Log(x)
            Case "indLog10" : Return AddressOf Math.Log10
            ' Math.Round with no mode rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
            Case "indRoundTheArray" : Return Function(x) Math.Round(x)
            Case "indSine" : Return AddressOf Math.Sin
            Case "indSineH" : Return AddressOf Math.Sinh
            Case "indSquareRoot" : Return AddressOf Math.Sqrt
            Case "indTan" : Return AddressOf Math.Tan
            Case Else : Return AddressOf Math.Tanh
        End Select
    End Function

    ' +DI and -DI: the directional moves and the true range, each smoothed Wilder's way over nPeriods.
    Private Shared Sub DirectionalIndex(s As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afPlus() As Single, ByRef afMinus() As Single)
        ' Directional moves start at bar s + 1 because each compares a bar with the one before.
        ' Bars where neither move qualifies keep 0.
        Dim dmP = NewArr(afClose), dmM = NewArr(afClose)
        For i = s + 1 To afClose.Length - 1
            ' Example: high 10 to 12 and low 9 to 8.5 give an up move of 2 and a down move of 0.5,
            ' so dmP is 2 and dmM is 0. Equal moves leave both at 0.
            Dim fUp = afHigh(i) - afHigh(i - 1), fDown = afLow(i - 1) - afLow(i)
            If fUp > fDown AndAlso fUp > 0 Then dmP(i) = fUp
            If fDown > fUp AndAlso fDown > 0 Then dmM(i) = fDown
        Next
        ' Both DI lines are taken against the same Wilder-smoothed true range, through Ratio with
        ' factor 100.
        Dim afTR = Wilder(TrueRange(afHigh, afLow, afClose, s), nPeriods, s)
        afPlus = Ratio(Wilder(dmP, nPeriods, s), afTR, 100)
        afMinus = Ratio(Wilder(dmM, nPeriods, s), afTR, 100)
    End Sub

    ' Starts at 1000 and follows the close's percentage change on the bars whose volume fell
    ' (nDirection -1) or rose (1) from the bar before.
    Private Shared Function VolumeIndex(lStart As Integer, afClose() As Single, afVolume() As Single, nDirection As Integer, ByRef afOut() As Single) As Boolean
        ' Shared by indNegVolumeIndex (nDirection -1) and indPosVolumeIndex (nDirection 1).
        If Not Ok(lStart, afClose, afVolume) Then Return False
        Dim s = St(lStart), f As Double = 1000
        ' f carries the running index from bar s onward.
        afOut = NewArr(afClose) : afOut(s) = 1000
        For i = s + 1 To afClose.Length - 1
            ' Only bars whose volume sign matches nDirection move the index, so bars with
            ' unchanged volume (sign 0) never count. Example: close 50 to 51 on a matching bar
            ' turns 1000 into 1020. A previous close of 0 skips that bar.
            If Math.Sign(afVolume(i) - afVolume(i - 1)) = nDirection AndAlso afClose(i - 1) <> 0 Then f *= afClose(i) / afClose(i - 1)
            ' Bars that do not move the index repeat the last value, so the line is flat across
            ' them.
            afOut(i) = CSng(f)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Math.Acos of a value outside -1 to 1 gives NaN, which is written to the output as is.
    ''' </summary>
    Public Overrides Function indACoSine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indACoSine"))
        Return True
    End Function

    ''' <summary>
    ''' Math.Asin is likewise NaN outside -1 to 1.
    ''' </summary>
    Public Overrides Function indASine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indASine"))
        Return True
    End Function

    ''' <summary>
    ''' Math.Atan gives radians between -π/2 and π/2 for any input.
    ''' </summary>
    Public Overrides Function indATan(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indATan"))
        Return True
    End Function

    ''' <summary>
    ''' Absolute value of each bar from the clamped start onward.
    ''' </summary>
    Public Overrides Function indAbsoluteValue(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indAbsoluteValue"))
        Return True
    End Function

    ''' <summary>
    ''' Inputs are taken as radians.
    ''' </summary>
    Public Overrides Function indCoSine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indCoSine"))
        Return True
    End Function

    ''' <summary>
    ''' Math.Cosh grows quickly, so large inputs can overflow what a Single output can hold.
    ''' </summary>
    Public Overrides Function indCoSineH(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indCoSineH"))
        Return True
    End Function

    ''' <summary>
    ''' A running total from the clamped start, through Cumulate.
    ''' </summary>
    Public Overrides Function indCumulativeSum(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Cumulate(afData, St(lStart))
        Return True
    End Function

    ''' <summary>
    ''' Math.Exp grows quickly, so inputs beyond about 88 exceed the Single range of the output.
    ''' </summary>
    Public Overrides Function indExponential(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indExponential"))
        Return True
    End Function

    ''' <summary>
    ''' The fractional part keeps the input's sign; see MathFunction.
    ''' </summary>
    Public Overrides Function indFracPortion(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indFracPortion"))
        Return True
    End Function

    ''' <summary>
    ''' Math.Log of 0 gives negative infinity and of a negative value gives NaN. Both reach the
    ''' output unchanged.
    ''' </summary>
    Public Overrides Function indLog(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indLog"))
        Return True
    End Function

    ''' <summary>
    ''' Math.Log10 has the same edge cases as indLog: 0 gives negative infinity and negatives give
    ''' NaN.
    ''' </summary>
    Public Overrides Function indLog10(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indLog10"))
        Return True
    End Function

    ''' <summary>
    ''' Rounds halves to even; see MathFunction.
    ''' </summary>
    Public Overrides Function indRoundTheArray(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indRoundTheArray"))
        Return True
    End Function

    Public Overrides Function indSine(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indSine"))
        Return True
    End Function

    Public Overrides Function indSineH(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indSineH"))
        Return True
    End Function

    ''' <summary>
    ''' A negative input gives NaN.
    ''' </summary>
    Public Overrides Function indSquareRoot(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indSquareRoot"))
        Return True
    End Function

    ''' <summary>
    ''' Inputs are in radians. Near odd multiples of π/2 the result becomes very large.
    ''' </summary>
    Public Overrides Function indTan(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indTan"))
        Return True
    End Function

    ''' <summary>
    ''' Reaches Math.Tanh through MathFunction's Case Else.
    ''' </summary>
    Public Overrides Function indTanH(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        afOut = Apply(afData, St(lStart), MathFunction("indTanH"))
        Return True
    End Function

    ''' <summary>
    ''' Math.Floor rounds toward negative infinity, so -1.5 gives -2, not -1. ReDim zero-fills, so
    ''' bars before the start stay 0.
    ''' </summary>
    Public Overrides Function indInteger(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef anOut() As Integer) As Boolean
        If Not Ok(lStart, afData) Then Return False
        ReDim anOut(afData.Length - 1)
        For i = St(lStart) To afData.Length - 1 : anOut(i) = CInt(Math.Floor(afData(i))) : Next
        Return True
    End Function

    ''' <summary>
    ''' Math.Atan2 takes afData1 as y and afData2 as x and returns radians from -π to π. (0, 0)
    ''' gives 0.
    ''' </summary>
    Public Overrides Function indATan2(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData1, afData2) Then Return False
        afOut = NewArr(afData1)
        For i = St(lStart) To afData1.Length - 1 : afOut(i) = CSng(Math.Atan2(afData1(i), afData2(i))) : Next
        Return True
    End Function

    ''' <summary>
    ''' Computes +DI and -DI first, then DX, then ADX as the Wilder smoothing of DX over nPeriods.
    ''' All four outputs come back through the ByRef arrays.
    ''' </summary>
    Public Overrides Function indADX(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afADX() As Single, ByRef afADXR() As Single, ByRef afDIPlus() As Single, ByRef afDIMinus() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        DirectionalIndex(s, afHigh, afLow, afClose, nPeriods, afDIPlus, afDIMinus)
        Dim afDX = NewArr(afClose)
        For i = s To afClose.Length - 1
            ' DX = 100 × |+DI − -DI| / (+DI + -DI). For example, +DI 30 and -DI 10 give 50. A zero
            ' sum leaves DX at 0.
            If afDIPlus(i) + afDIMinus(i) > 0 Then afDX(i) = 100 * Math.Abs(afDIPlus(i) - afDIMinus(i)) / (afDIPlus(i) + afDIMinus(i))
        Next
        afADX = Wilder(afDX, nPeriods, s)
        afADXR = NewArr(afClose)
        ' ADXR averages today's ADX with the ADX nPeriods bars back. Near the start that index is
        ' clamped to s, so the earliest bars average with the first ADX value.
        For i = s To afClose.Length - 1 : afADXR(i) = (afADX(i) + afADX(Math.Max(s, i - nPeriods))) / 2 : Next
        Return True
    End Function

    Public Overrides Function indAccumDist(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose, afVolume) Then Return False
        ' The Clv of each bar, times its volume, accumulated from the clamped start.
        afOut = Cumulate(Times(Clv(afHigh, afLow, afClose, St(lStart)), afVolume), St(lStart))
        Return True
    End Function

    Public Overrides Function indAccumulationSwingIndex(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fLimitMove As Single, ByRef afOut() As Single) As Boolean
        ' fLimitMove divides every swing value, so it must be positive.
        If Not Ok(lStart, afOpen, afHigh, afLow, afClose) OrElse fLimitMove <= 0 Then Return False
        Dim s = St(lStart), afSI = NewArr(afClose)
        For i = s + 1 To afClose.Length - 1
            Dim fCp = afClose(i - 1), fOp = afOpen(i - 1)
            Dim fHC = Math.Abs(afHigh(i) - fCp), fLC = Math.Abs(afLow(i) - fCp), fCO = Math.Abs(fCp - fOp)
            Dim fR As Single
            ' R takes its form from the largest of |H − previous close|, |L − previous close| and
            ' the bar's range.
            If fHC >= fLC AndAlso fHC >= afHigh(i) - afLow(i) Then
                fR = fHC - fLC / 2 + fCO / 4
            ElseIf fLC >= fHC AndAlso fLC >= afHigh(i) - afLow(i) Then
                fR = fLC - fHC / 2 + fCO / 4
            Else
                fR = afHigh(i) - afLow(i) + fCO / 4
            End If
            ' Example: previous close 10, previous open 9.5, bar O 10, H 11, L 10, C 10.8, limit
            ' 1. Then |H − previous close| = 1 is largest, R = 1.125, and SI = 50 × 1.325 / 1.125
            ' × 1 / 1 ≈ 58.9. R = 0 leaves the bar at 0.
            If fR <> 0 Then afSI(i) = 50 * ((afClose(i) - fCp) + (afClose(i) - afOpen(i)) / 2 + (fCp - fOp) / 4) / fR * Math.Max(fHC, fLC) / fLimitMove
        Next
        ' The accumulation is the running sum of the swing values from s.
        afOut = Cumulate(afSI, s)
        Return True
    End Function

    ''' <summary>
    ''' Aroon Up and Down measure how many bars have passed since the highest and lowest value. Each
    ''' window spans nPeriods + 1 bars, clamped to s by WinStart.
    ''' </summary>
    Public Overrides Function indAroonOscillator(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afUp() As Single, ByRef afDown() As Single, ByRef afOsc() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        afUp = NewArr(afData) : afDown = NewArr(afData)
        For i = s To afData.Length - 1
            Dim nHi = i, nLo = i
            For j = WinStart(i, nPeriods + 1, s) To i
                ' The comparisons are >= and <=, so ties move to the later bar, which counts as
                ' the more recent extreme.
                If afData(j) >= afData(nHi) Then nHi = j
                If afData(j) <= afData(nLo) Then nLo = j
            Next
            ' Example: nPeriods 14 with the highest value 3 bars back gives 100 × (14 − 3) / 14 ≈
            ' 78.6. An extreme on the current bar gives 100.
            afUp(i) = CSng(100 * (nPeriods - (i - nHi)) / nPeriods) : afDown(i) = CSng(100 * (nPeriods - (i - nLo)) / nPeriods)
        Next
        ' The oscillator is Up minus Down, ranging from -100 to 100.
        afOsc = Diff(afUp, afDown)
        Return True
    End Function

    Public Overrides Function indBalanceOfPower(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afOpen, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afBop = NewArr(afClose)
        For i = s To afClose.Length - 1
            ' (close − open) / range for each bar. A flat bar with high equal to low stays 0
            ' before the averaging.
            If afHigh(i) <> afLow(i) Then afBop(i) = (afClose(i) - afOpen(i)) / (afHigh(i) - afLow(i))
        Next
        afOut = Sma(afBop, nPeriods, s)
        Return True
    End Function

    ''' <summary>
    ''' The low minus the EMA of closes over nPeriods. Negative values mean the low sits under the
    ''' average.
    ''' </summary>
    Public Overrides Function indBearPower(lStart As Integer, lNumRec As Integer, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afLow, afClose) OrElse nPeriods < 1 Then Return False
        afOut = Diff(afLow, Ema(afClose, nPeriods, St(lStart)))
        Return True
    End Function

    ''' <summary>
    ''' The high minus the EMA of closes, mirroring indBearPower.
    ''' </summary>
    Public Overrides Function indBullPower(lStart As Integer, lNumRec As Integer, afHigh() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afClose) OrElse nPeriods < 1 Then Return False
        afOut = Diff(afHigh, Ema(afClose, nPeriods, St(lStart)))
        Return True
    End Function

    Public Overrides Function indBeta(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, afRef() As Single, ByRef afOut() As Single) As Boolean
        ' Needs at least 2 periods, and a reference series at least as long as the data.
        If Not Ok(lStart, afData, afRef) OrElse nPeriods < 2 OrElse afRef.Length < afData.Length Then Return False
        Dim s = St(lStart), ra = Change(afData, 1, s, True), rb = Change(afRef, 1, s, True)
        ' The per-bar changes (Change with True, the form indPriceRateOfChange uses) begin at s +
        ' 1, so the co-moments start there. The output is the co-moment of data and reference
        ' changes over the reference's co-moment with itself.
        afOut = Ratio(CoMoment(ra, rb, nPeriods, s + 1, True), CoMoment(rb, rb, nPeriods, s + 1, True), 1)
        Return True
    End Function

    Public Overrides Function indBollingerBands(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, fDeviations As Single, ByRef afUpper() As Single, ByRef afWidth() As Single, ByRef afMiddle() As Single, ByRef afLower() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afDev = StdDev(afData, nPeriods, s)
        afMiddle = Sma(afData, nPeriods, s) : afUpper = NewArr(afData) : afLower = NewArr(afData) : afWidth = NewArr(afData)
        For i = s To afData.Length - 1
            ' Example: middle 100, deviation 2 and fDeviations 2 give an upper band of 104, a
            ' lower band of 96 and a width of 8.
            afUpper(i) = afMiddle(i) + fDeviations * afDev(i) : afLower(i) = afMiddle(i) - fDeviations * afDev(i) : afWidth(i) = afUpper(i) - afLower(i)
        Next
        Return True
    End Function

    Public Overrides Function indCCI(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        ' The typical price is (H + L + C) / 3, averaged over nPeriods.
        Dim s = St(lStart), afTP = Combine(afHigh, afLow, afClose, s, Function(h, l, c) (h + l + c) / 3), afAvg = Sma(afTP, nPeriods, s)
        afOut = NewArr(afClose)
        For i = s To afClose.Length - 1
            ' Mean absolute deviation from the current average. Near s the window is shorter, and
            ' the divisor is its real length i − j0 + 1.
            Dim fDev As Double = 0, j0 = WinStart(i, nPeriods, s)
            For j = j0 To i : fDev += Math.Abs(afTP(j) - afAvg(i)) : Next
            fDev /= (i - j0 + 1)
            ' Example: typical price 105, average 100 and mean deviation 2 give 5 / 0.03 ≈ 166.7.
            ' A flat window leaves 0.
            If fDev > 0 Then afOut(i) = CSng((afTP(i) - afAvg(i)) / (0.015 * fDev))
        Next
        Return True
    End Function

    Public Overrides Function indChaikinMoneyFlow(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose, afVolume) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        ' The window total of Clv × volume over the window total of volume, through Ratio with
        ' factor 1.
        afOut = Ratio(Total(Times(Clv(afHigh, afLow, afClose, s), afVolume), nPeriods, s), Total(afVolume, nPeriods, s), 1)
        Return True
    End Function

    Public Overrides Function indChaikinOsc(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Dim afAD() As Single = Nothing
        ' Builds on indAccumDist, so its validation also applies here.
        If Not indAccumDist(lStart, lNumRec, afHigh, afLow, afClose, afVolume, afAD) Then Return False
        ' The spans 3 and 10 are fixed; there are no parameters for them.
        afOut = Diff(Ema(afAD, 3, St(lStart)), Ema(afAD, 10, St(lStart)))
        Return True
    End Function

    Public Overrides Function indChaikinVolatility(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow) OrElse nPeriods < 1 Then Return False
        ' The EMA of the high-low range, then its Change with the True flag over nPeriods bars,
        ' the same form as indPriceRateOfChange.
        afOut = Change(Ema(Diff(afHigh, afLow), nPeriods, St(lStart)), nPeriods, St(lStart), True)
        Return True
    End Function

    Public Overrides Function indChandeMomentumOscillator(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), up = NewArr(afData), dn = NewArr(afData)
        ' Up and down moves between successive bars, each kept non-negative.
        For i = s + 1 To afData.Length - 1 : up(i) = Math.Max(0, afData(i) - afData(i - 1)) : dn(i) = Math.Max(0, afData(i - 1) - afData(i)) : Next
        Dim su = Total(up, nPeriods, s), sd = Total(dn, nPeriods, s)
        afOut = NewArr(afData)
        For i = s To afData.Length - 1
            ' Example: up total 30 and down total 10 give 100 × 20 / 40 = 50. With no moves at all
            ' the output stays 0.
            If su(i) + sd(i) > 0 Then afOut(i) = 100 * (su(i) - sd(i)) / (su(i) + sd(i))
        Next
        Return True
    End Function

    Public Overrides Function indChoppiness(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        ' nPeriods must be at least 2, because Log10(1) = 0 would divide by zero below.
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 2 Then Return False
        Dim s = St(lStart), afTR = Total(TrueRange(afHigh, afLow, afClose, s), nPeriods, s), hh = Highest(afHigh, nPeriods, s), ll = Lowest(afLow, nPeriods, s)
        afOut = NewArr(afClose)
        For i = s To afClose.Length - 1
            ' Example: summed true range 50, window range 10 and nPeriods 14 give 100 × log10(5) /
            ' log10(14) ≈ 61. Flat windows and zero true range stay 0.
            If hh(i) > ll(i) AndAlso afTR(i) > 0 Then afOut(i) = CSng(100 * Math.Log10(afTR(i) / (hh(i) - ll(i))) / Math.Log10(nPeriods))
        Next
        Return True
    End Function

    Public Overrides Function indCoVariance(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData1, afData2) OrElse nPeriods < 1 Then Return False
        ' The same CoMoment as indCorrelation, but with its flag True rather than False.
        afOut = CoMoment(afData1, afData2, nPeriods, St(lStart), True)
        Return True
    End Function

    Public Overrides Function indCorrelation(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        ' Needs at least 2 periods.
        If Not Ok(lStart, afData1, afData2) OrElse nPeriods < 2 Then Return False
        afOut = CoMoment(afData1, afData2, nPeriods, St(lStart), False)
        Return True
    End Function

    Public Overrides Function indCorrelationNormalized(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not indCorrelation(lStart, lNumRec, afData1, afData2, nPeriods, afOut) Then Return False
        ' Maps -1 to 1 onto 0 to 100, in place: 0.4 becomes 70 and -1 becomes 0.
        For i = St(lStart) To afOut.Length - 1 : afOut(i) = (afOut(i) + 1) * 50 : Next
        Return True
    End Function

    Public Overrides Function indCommoditySelectionIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, dMargin As Double, dPriceFactor As Double, nPeriods As Integer, fCommission As Single, ByRef afOut() As Single) As Boolean
        Dim afADX(), afADXR(), afP(), afM() As Single
        ' dMargin must be positive, since its square root divides below. The ADXR comes from
        ' indADX with the same periods.
        If dMargin <= 0 OrElse Not indADX(lStart, lNumRec, afHigh, afLow, afClose, nPeriods, afADX, afADXR, afP, afM) Then Return False
        Dim afATR = Atr(afHigh, afLow, afClose, nPeriods, St(lStart))
        afOut = NewArr(afClose)
        ' Example: ADXR 30, ATR 2, price factor 50, margin 2500 (square root 50) and commission 0
        ' give 30 × 2 × 50 / 50 / 150 × 100 = 40.
        For i = St(lStart) To afClose.Length - 1 : afOut(i) = CSng(afADXR(i) * afATR(i) * dPriceFactor / Math.Sqrt(dMargin) / (150 + fCommission) * 100) : Next
        Return True
    End Function

    Public Overrides Function indDetrendedPriceOscillator(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' The average is shifted by nPeriods \ 2 + 1 bars (11 for 20 periods) before being
        ' subtracted from the data.
        afOut = Diff(afData, Shift(Sma(afData, nPeriods, St(lStart)), nPeriods \ 2 + 1, St(lStart)))
        Return True
    End Function

    Public Overrides Function indDirectionalIndexMinus(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Dim afPlus() As Single = Nothing
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        ' Both lines are computed and the +DI half is discarded.
        DirectionalIndex(St(lStart), afHigh, afLow, afClose, nPeriods, afPlus, afOut)
        Return True
    End Function

    Public Overrides Function indDirectionalIndexPlus(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        Dim afMinus() As Single = Nothing
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        ' Both lines are computed and the -DI half is discarded.
        DirectionalIndex(St(lStart), afHigh, afLow, afClose, nPeriods, afOut, afMinus)
        Return True
    End Function

    Public Overrides Function indDonchianChannels(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, nOffset As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        ' A negative offset is refused. Both channels are shifted by the same nOffset bars.
        If Not Ok(lStart, afHigh, afLow) OrElse nPeriods < 1 OrElse nOffset < 0 Then Return False
        afUpper = Shift(Highest(afHigh, nPeriods, St(lStart)), nOffset, St(lStart))
        afLower = Shift(Lowest(afLow, nPeriods, St(lStart)), nOffset, St(lStart))
        Return True
    End Function

    Public Overrides Function indEaseOfMovement(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afVolume() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afVolume) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afEMV = NewArr(afHigh)
        For i = s + 1 To afHigh.Length - 1
            ' Midpoint move × bar range / (volume / 10000). Example: midpoint 10 to 10.5, range 1
            ' and volume 20000 give 0.5 × 1 / 2 = 0.25. Zero volume leaves the bar at 0.
            If afVolume(i) > 0 Then afEMV(i) = ((afHigh(i) + afLow(i)) / 2 - (afHigh(i - 1) + afLow(i - 1)) / 2) * (afHigh(i) - afLow(i)) / (afVolume(i) / 10000)
        Next
        ' The raw ease values are averaged over nPeriods.
        afOut = Sma(afEMV, nPeriods, s)
        Return True
    End Function

    Public Overrides Function indExpMovAvg(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = Ema(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indForceIndex(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afClose, afVolume) Then Return False
        ' The close change over one bar (Change with False, as in indMomentum) times the bar's
        ' volume.
        afOut = Times(Change(afClose, 1, St(lStart), False), afVolume)
        Return True
    End Function

    Public Overrides Function indForecastOscillator(lStart As Integer, lNumRec As Integer, nPeriods1 As Integer, nPeriods2 As Integer, afData() As Single, ByRef afOsc() As Single, ByRef afTrigger() As Single) As Boolean
        Dim afTSF() As Single = Nothing
        ' nPeriods2 is checked only after the forecast has been computed.
        If Not indTimeSeriesForecast(lStart, lNumRec, nPeriods1, afData, afTSF) OrElse nPeriods2 < 1 Then Return False
        afOsc = NewArr(afData)
        For i = St(lStart) + 1 To afData.Length - 1
            ' Each bar is compared with the forecast made one bar earlier. Example: close 102
            ' against forecast 100 gives 100 × 2 / 102 ≈ 1.96. A zero value leaves the bar at 0.
            If afData(i) <> 0 Then afOsc(i) = 100 * (afData(i) - afTSF(i - 1)) / afData(i)
        Next
        ' The trigger is the EMA of the oscillator over nPeriods2.
        afTrigger = Ema(afOsc, nPeriods2, St(lStart))
        Return True
    End Function

    Public Overrides Function indGapCounter(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fValue As Single, nUnits As enuPriceUnit, nATRPeriods As Integer, bUseCloseAsAverage As Boolean, bMergeUpDownGaps As Boolean, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afOpen, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afATR = Atr(afHigh, afLow, afClose, Math.Max(1, nATRPeriods), s), afGap = NewArr(afClose)
        For i = s + 1 To afClose.Length - 1
            ' An up gap is the low above the previous high, or above the previous close when
            ' bUseCloseAsAverage is set. A down gap mirrors it below the previous low or close.
            Dim fUp = afLow(i) - If(bUseCloseAsAverage, afClose(i - 1), afHigh(i - 1)), fDown = If(bUseCloseAsAverage, afClose(i - 1), afLow(i - 1)) - afHigh(i)
            Dim fMin As Single = fValue
            Select Case nUnits
                ' The minimum gap size depends on the units: in percent it is a share of the
                ' previous close (2 % of 50 is 1); in ATR it is a multiple of the previous bar's
                ' ATR; otherwise fValue is taken as a price.
                Case enuPriceUnit.enuPriceUnitPercent : fMin = fValue / 100 * afClose(i - 1)
                Case enuPriceUnit.enuPriceUnitATR : fMin = fValue * afATR(i - 1)
            End Select
            If fUp > 0 AndAlso fUp >= fMin Then afGap(i) = 1
            ' Down gaps count -1 unless merged. Over a window with 2 up gaps and 1 down gap, Total
            ' gives 1, or 3 when merged.
            If fDown > 0 AndAlso fDown >= fMin Then afGap(i) = If(bMergeUpDownGaps, 1, -1)
        Next
        afOut = Total(afGap, nPeriods, s)
        Return True
    End Function

    Public Overrides Function indHighestHigh(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = Highest(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indLowestLow(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = Lowest(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indInertia(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nRVIPeriods As Integer, nStdDevs As Integer, nMovAvgPeriods As Integer, ByRef afOut() As Single) As Boolean
        Dim afRH(), afRL() As Single
        ' nMovAvgPeriods of 1 passes this check, but indLinearRegressionCurve below still returns
        ' False for fewer than 2 periods.
        If Not indRelativeVolatilityIndex(lStart, lNumRec, afHigh, nRVIPeriods, nStdDevs, afRH) OrElse Not indRelativeVolatilityIndex(lStart, lNumRec, afLow, nRVIPeriods, nStdDevs, afRL) OrElse nMovAvgPeriods < 1 Then Return False
        ' The inertia input is the mean of the RVI of the highs and the RVI of the lows.
        Dim afRVI = Combine(afRH, afRL, Nothing, St(lStart), Function(a, b, c) (a + b) / 2)
        Return indLinearRegressionCurve(lStart, lNumRec, afRVI, nMovAvgPeriods, afOut)
    End Function

    Public Overrides Function indKeltnerChannel(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        ' The middle line is the average typical price and the band width is the average high-low
        ' range, both over nPeriods.
        Dim s = St(lStart), afMid = Sma(Combine(afHigh, afLow, afClose, s, Function(h, l, c) (h + l + c) / 3), nPeriods, s), afRange = Sma(Diff(afHigh, afLow), nPeriods, s)
        afUpper = Combine(afMid, afRange, Nothing, s, Function(m, r, c) m + r)
        afLower = Combine(afMid, afRange, Nothing, s, Function(m, r, c) m - r)
        Return True
    End Function

    Public Overrides Function indKlingerOscillator(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, ByRef afOsc() As Single, ByRef afTrigger() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose, afVolume) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afTP = Combine(afHigh, afLow, afClose, s, Function(h, l, c) h + l + c), afVF = NewArr(afClose)
        ' Volume is signed by whether the sum H + L + C rose. An unchanged sum counts as negative
        ' volume.
        For i = s + 1 To afClose.Length - 1 : afVF(i) = If(afTP(i) > afTP(i - 1), afVolume(i), -afVolume(i)) : Next
        ' The EMA spans 34 and 55 are fixed; nPeriods only sets the trigger's EMA.
        afOsc = Diff(Ema(afVF, 34, s), Ema(afVF, 55, s))
        afTrigger = Ema(afOsc, nPeriods, s)
        Return True
    End Function

    Public Overrides Function indLinearRegressionCurve(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 2 Then Return False
        afOut = NewArr(afData)
        For i = St(lStart) To afData.Length - 1
            ' LinReg gives b as the slope per bar and e as the fitted value at bar i, the window's
            ' last bar. The curve plots e.
            Dim b, e As Double : LinReg(afData, i, nPeriods, St(lStart), b, e) : afOut(i) = CSng(e)
        Next
        Return True
    End Function

    Public Overrides Function indLinearRegressionLine(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 2 Then Return False
        Dim n = afData.Length - 1, b, e As Double
        afOut = NewArr(afData)
        LinReg(afData, n, nPeriods, St(lStart), b, e)
        ' Only the last window, from WinStart(n, nPeriods, s) to n, gets values: each is the line
        ' traced back from the last bar. Earlier bars keep what NewArr holds.
        For i = WinStart(n, nPeriods, St(lStart)) To n : afOut(i) = CSng(e - b * (n - i)) : Next
        Return True
    End Function

    Public Overrides Function indLinearRegressionSlope(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afSlope() As Single, ByRef afIntercept() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 2 Then Return False
        afSlope = NewArr(afData) : afIntercept = NewArr(afData)
        For i = St(lStart) To afData.Length - 1
            Dim b, e As Double : LinReg(afData, i, nPeriods, St(lStart), b, e)
            ' The intercept is the fitted value at the window's first bar. Example: e 110, slope
            ' 0.5 and i − start 19 give 100.5.
            afSlope(i) = CSng(b) : afIntercept(i) = CSng(e - b * (i - WinStart(i, nPeriods, St(lStart))))
        Next
        Return True
    End Function

    Public Overrides Function indLinearRegressionSlopeHistogram(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, nMAPeriods1 As Integer, nMAPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        Dim afSlope(), afB() As Single
        If Not indLinearRegressionSlope(lStart, lNumRec, nPeriods, afData, afSlope, afB) OrElse nMAPeriods1 < 1 OrElse nMAPeriods2 < 1 Then Return False
        ' The difference of two EMAs of the slope line over nMAPeriods1 and nMAPeriods2.
        afOut = Diff(Ema(afSlope, nMAPeriods1, St(lStart)), Ema(afSlope, nMAPeriods2, St(lStart)))
        Return True
    End Function

    Public Overrides Function indMACD(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        ' A fast EMA minus a slow EMA. No signal line is produced here; indMACDHistogram subtracts
        ' one.
        afOut = Diff(Ema(afData, nPeriods1, St(lStart)), Ema(afData, nPeriods2, St(lStart)))
        Return True
    End Function

    Public Overrides Function indMACDHistogram(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, nPeriods3 As Integer, ByRef afOut() As Single) As Boolean
        Dim afMACD() As Single = Nothing
        If Not indMACD(lStart, lNumRec, afData, nPeriods1, nPeriods2, afMACD) OrElse nPeriods3 < 1 Then Return False
        ' The MACD minus its own EMA over nPeriods3.
        afOut = Diff(afMACD, Ema(afMACD, nPeriods3, St(lStart)))
        Return True
    End Function

    Public Overrides Function indMACrossOverCount(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, nLookBack As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 OrElse nLookBack < 1 Then Return False
        Dim s = St(lStart), afMA = Sma(afData, nPeriods, s), afX = NewArr(afData)
        For i = s + 1 To afData.Length - 1
            ' A cross is counted when the sign of data − average changes and the bar is not on the
            ' average. So above, then touching, then below counts once: on the bar after the
            ' touch.
            If Math.Sign(afData(i) - afMA(i)) <> Math.Sign(afData(i - 1) - afMA(i - 1)) AndAlso afData(i) <> afMA(i) Then afX(i) = 1
        Next
        ' Counts crossovers over the last nLookBack bars through Total.
        afOut = Total(afX, nLookBack, s)
        Return True
    End Function

    ' The breadth of the exchange's stocks on the chart's bars (CMarketBreadthData). The put/call
    ' ratios and the VIX need option quotes, which the options data doesn't keep: they stay False.
    Public Overrides Function indMarketBreadth(nIndicator As enuMarketBreadthIndicator, nExchange As enuMarketBreadthExchange, oDP As CNSDPBase, ByRef afOut() As Single, ByRef lStart As Integer, ByRef lNumRec As Integer) As Boolean
        ' Rests on the enum order: every indicator from enuPCRE on is refused.
        If oDP Is Nothing OrElse oDP.NumRec = 0 OrElse nIndicator >= enuMarketBreadthIndicator.enuPCRE Then Return False
        afOut = CMarketBreadthData.Series(nIndicator, nExchange, oDP)
        ' The breadth series always covers the whole chart, from bar 0.
        lStart = 0 : lNumRec = oDP.NumRec
        Return afOut IsNot Nothing
    End Function

    Public Overrides Function indMarketFacilitationIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afVolume) Then Return False
        ' The bar range over volume, through Ratio with factor 1.
        afOut = Ratio(Diff(afHigh, afLow), afVolume, 1)
        Return True
    End Function

    Public Overrides Function indMassIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        Dim s = St(lStart), e1 = Ema(Diff(afHigh, afLow), nPeriods1, s)
        ' The EMA of the range over an EMA of that EMA, both over nPeriods1, then summed over
        ' nPeriods2.
        afOut = Total(Ratio(e1, Ema(e1, nPeriods1, s), 1), nPeriods2, s)
        Return True
    End Function

    Public Overrides Function indMax(lStart As Integer, lNumRec As Integer, afData() As Single) As Single
        ' Returns 0 on bad input, which cannot be told apart from a real maximum of 0.
        If Not Ok(lStart, afData) Then Return 0
        Dim f = afData(St(lStart))
        ' Unlike the array functions, this scan stops at lNumRec, used as an end index. lStart 10
        ' with lNumRec 50 scans bars 10 to 49. When lNumRec is not past the start, the start bar's
        ' value is returned.
        For i = St(lStart) To Math.Min(lNumRec, afData.Length) - 1 : f = Math.Max(f, afData(i)) : Next
        Return f
    End Function

    Public Overrides Function indMin(lStart As Integer, lNumRec As Integer, afData() As Single) As Single
        ' Returns 0 on bad input and scans like indMax.
        If Not Ok(lStart, afData) Then Return 0
        Dim f = afData(St(lStart))
        For i = St(lStart) To Math.Min(lNumRec, afData.Length) - 1 : f = Math.Min(f, afData(i)) : Next
        Return f
    End Function

    Public Overrides Function indMaxArray(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single) As Single()
        ' Returns the array itself, or Nothing on bad input, instead of a Boolean.
        If Not Ok(lStart, afData1, afData2) Then Return Nothing
        Return Combine(afData1, afData2, Nothing, St(lStart), Function(a, b, c) Math.Max(a, b))
    End Function

    Public Overrides Function indMinArray(lStart As Integer, lNumRec As Integer, afData1() As Single, afData2() As Single) As Single()
        If Not Ok(lStart, afData1, afData2) Then Return Nothing
        Return Combine(afData1, afData2, Nothing, St(lStart), Function(a, b, c) Math.Min(a, b))
    End Function

    Public Overrides Function indMedianPrice(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow) Then Return False
        ' (H + L) / 2 for each bar.
        afOut = Combine(afHigh, afLow, Nothing, St(lStart), Function(h, l, c) (h + l) / 2)
        Return True
    End Function

    Public Overrides Function indMidPoint(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' The midpoint of the highest and lowest of the same series over nPeriods.
        afOut = Combine(Highest(afData, nPeriods, St(lStart)), Lowest(afData, nPeriods, St(lStart)), Nothing, St(lStart), Function(h, l, c) (h + l) / 2)
        Return True
    End Function

    Public Overrides Function indMode(lStart As Integer, lNumRec As Integer, nPeriods As Integer, nType As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = NewArr(afData)
        For i = St(lStart) To afData.Length - 1
            Dim oCount As New Dictionary(Of Double, Integer), fBest As Double = 0, nBest As Integer = 0
            For j = WinStart(i, nPeriods, St(lStart)) To i
                ' Values are rounded to nType decimals, clamped to 0 to 15, before counting, so
                ' nearby values pool together.
                Dim f = Math.Round(afData(j), Math.Max(0, Math.Min(15, nType)))
                oCount(f) = If(oCount.ContainsKey(f), oCount(f), 0) + 1
                ' Ties go to the larger value. Example: a window of 1.2, 1.2, 3.4, 3.4 with nType
                ' 0 rounds to 1, 1, 3, 3 and gives 3.
                If oCount(f) > nBest OrElse (oCount(f) = nBest AndAlso f > fBest) Then fBest = f : nBest = oCount(f)
            Next
            afOut(i) = CSng(fBest)
        Next
        Return True
    End Function

    Public Overrides Function indMomentum(lStart As Integer, lNumRec As Integer, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afClose) OrElse nPeriods < 1 Then Return False
        ' The close change over nPeriods bars (Change with False), a price difference rather than
        ' indPriceRateOfChange's form.
        afOut = Change(afClose, nPeriods, St(lStart), False)
        Return True
    End Function

    Public Overrides Function indMoneyFlowIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose, afVolume) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afTP = Combine(afHigh, afLow, afClose, s, Function(h, l, c) (h + l + c) / 3), up = NewArr(afClose), dn = NewArr(afClose)
        For i = s + 1 To afClose.Length - 1
            ' Money flow is typical price × volume, sent up or down by the typical price's
            ' direction. Unchanged bars add to neither side.
            If afTP(i) > afTP(i - 1) Then up(i) = afTP(i) * afVolume(i) Else If afTP(i) < afTP(i - 1) Then dn(i) = afTP(i) * afVolume(i)
        Next
        Dim su = Total(up, nPeriods, s), sd = Total(dn, nPeriods, s)
        afOut = NewArr(afClose)
        ' Example: up flow 300 and down flow 100 give 75. With no flow at all the output is 50.
        For i = s To afClose.Length - 1 : afOut(i) = If(su(i) + sd(i) = 0, 50, 100 * su(i) / (su(i) + sd(i))) : Next
        Return True
    End Function

    Public Overrides Function indMovingAverageAdaptive(lStart As Integer, lNumRec As Integer, afData() As Single, nFastPeriods As Integer, nSlowPeriods As Integer, nEffPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nFastPeriods < 1 OrElse nSlowPeriods < 1 OrElse nEffPeriods < 1 Then Return False
        ' fFast and fSlow are EMA constants: 2 periods give 0.667 and 30 give about 0.0645. The
        ' adaptive average starts at the data's value on bar s.
        Dim s = St(lStart), fFast = 2.0 / (nFastPeriods + 1), fSlow = 2.0 / (nSlowPeriods + 1), f As Double = afData(s)
        afOut = NewArr(afData) : afOut(s) = afData(s)
        For i = s + 1 To afData.Length - 1
            ' The efficiency window reaches back nEffPeriods bars, clamped at s.
            Dim j0 = Math.Max(s, i - nEffPeriods), fNoise As Double = 0
            For j = j0 + 1 To i : fNoise += Math.Abs(afData(j) - afData(j - 1)) : Next
            Dim fER = If(fNoise = 0, 0, Math.Abs(afData(i) - afData(j0)) / fNoise)
            ' The smoothing constant is (ER × (fast − slow) + slow)². With ER 1 that is about
            ' 0.444; with ER 0 about 0.0042, so choppy stretches barely move the average.
            f += (fER * (fFast - fSlow) + fSlow) ^ 2 * (afData(i) - f)
            afOut(i) = CSng(f)
        Next
        Return True
    End Function

    Public Overrides Function indMovingAverageEnvelope(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, nOffset As Integer, fPctAbove As Single, fPctBelow As Single, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow) OrElse nPeriods < 1 OrElse nOffset < 0 Then Return False
        Dim s = St(lStart)
        ' The upper band uses the average of the highs and the lower band the average of the lows,
        ' each shifted by nOffset. Example: an average of 100 with 5 % above gives 105.
        afUpper = Apply(Shift(Sma(afHigh, nPeriods, s), nOffset, s), s, Function(x) x * (1 + fPctAbove / 100))
        afLower = Apply(Shift(Sma(afLow, nPeriods, s), nOffset, s), s, Function(x) x * (1 - fPctBelow / 100))
        Return True
    End Function

    Public Overrides Function indMovingMaximum(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single) As Single()
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return Nothing
        ' Returns the array, or Nothing on bad input.
        Return Highest(afData, nPeriods, St(lStart))
    End Function

    Public Overrides Function indMovingMinimum(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single) As Single()
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return Nothing
        ' Returns the array, or Nothing on bad input.
        Return Lowest(afData, nPeriods, St(lStart))
    End Function

    Public Overrides Function indNegVolumeIndex(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        ' See VolumeIndex: only bars with falling volume move this index.
        Return VolumeIndex(lStart, afClose, afVolume, -1, afOut)
    End Function

    Public Overrides Function indOnBalanceVol(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afClose, afVolume) Then Return False
        Dim afSigned = NewArr(afClose)
        ' Volume signed by the close's direction. An unchanged close adds 0 to the running total.
        For i = St(lStart) + 1 To afClose.Length - 1 : afSigned(i) = Math.Sign(afClose(i) - afClose(i - 1)) * afVolume(i) : Next
        afOut = Cumulate(afSigned, St(lStart))
        Return True
    End Function

    Public Overrides Function indParabolicSAR(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, fStep As Single, fMax As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse fStep <= 0 OrElse fMax < fStep Then Return False
        ' Always starts long at bar s, with SAR at that bar's low and the extreme point at its
        ' high.
        Dim s = St(lStart), bLong = True, fAF = fStep, fEP = afHigh(s), fSAR As Single = afLow(s)
        afOut = NewArr(afClose) : afOut(s) = fSAR
        For i = s + 1 To afClose.Length - 1
            ' SAR moves toward the extreme point by the acceleration factor.
            fSAR += fAF * (fEP - fSAR)
            If bLong Then
                ' While long, SAR may not rise above the previous two lows, with the index clamped
                ' at s.
                fSAR = Math.Min(fSAR, Math.Min(afLow(i - 1), afLow(Math.Max(s, i - 2))))
                If afLow(i) < fSAR Then
                    ' On a reversal, SAR jumps to the old extreme point, the extreme resets to
                    ' this bar's low and the factor resets to fStep.
                    bLong = False : fSAR = fEP : fEP = afLow(i) : fAF = fStep
                ElseIf afHigh(i) > fEP Then
                    ' Each new high raises the factor by fStep up to fMax: 0.02, 0.04 and so on up
                    ' to 0.2.
                    fEP = afHigh(i) : fAF = Math.Min(fMax, fAF + fStep)
                End If
            Else
                ' While short, SAR may not fall below the previous two highs.
                fSAR = Math.Max(fSAR, Math.Max(afHigh(i - 1), afHigh(Math.Max(s, i - 2))))
                If afHigh(i) > fSAR Then
                    bLong = True : fSAR = fEP : fEP = afHigh(i) : fAF = fStep
                ElseIf afLow(i) < fEP Then
                    fEP = afLow(i) : fAF = Math.Min(fMax, fAF + fStep)
                End If
            End If
            afOut(i) = fSAR
        Next
        Return True
    End Function

    Public Overrides Function indPercentageVolumeOscillator(lStart As Integer, lNumRec As Integer, afVolume() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afVolume) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        Dim e2 = Ema(afVolume, nPeriods2, St(lStart))
        ' The fast volume EMA minus the slow one, over the slow one, with factor 100. Example:
        ' 1100 against 1000 gives 10.
        afOut = Ratio(Diff(Ema(afVolume, nPeriods1, St(lStart)), e2), e2, 100)
        Return True
    End Function

    Public Overrides Function indPosVolumeIndex(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, ByRef afOut() As Single) As Boolean
        Return VolumeIndex(lStart, afClose, afVolume, 1, afOut)
    End Function

    Public Overrides Function indPriceEnvelopes(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, nPeriods As Integer, fPercent As Single, ByRef afUpper() As Single, ByRef afLower() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow) OrElse nPeriods < 1 Then Return False
        ' The middle is the average of (H + L) / 2 over nPeriods. Both bands scale that same
        ' middle.
        Dim s = St(lStart), afMid = Sma(Combine(afHigh, afLow, Nothing, s, Function(h, l, c) (h + l) / 2), nPeriods, s)
        afUpper = Apply(afMid, s, Function(x) x * (1 + fPercent / 100))
        afLower = Apply(afMid, s, Function(x) x * (1 - fPercent / 100))
        Return True
    End Function

    Public Overrides Function indPriceOscillator(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        ' The difference of two simple averages, in price units rather than percent.
        afOut = Diff(Sma(afData, nPeriods1, St(lStart)), Sma(afData, nPeriods2, St(lStart)))
        Return True
    End Function

    Public Overrides Function indPriceRateOfChange(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' Change with the True flag over nPeriods bars; the same form feeds Beta, Trix and R2V.
        afOut = Change(afData, nPeriods, St(lStart), True)
        Return True
    End Function

    Public Overrides Function indR2VRatio(oDP As CNSDPBase, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If oDP Is Nothing OrElse oDP.NumRec = 0 OrElse nPeriods < 1 Then Return False
        ' Works on the whole series from bar 0; there is no lStart.
        Dim afRet = Change(oDP.ArrClose, nPeriods, 0, True), afATR = Atr(oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, nPeriods, 0)
        afOut = NewArr(oDP.ArrClose)
        For i = 0 To afOut.Length - 1
            ' Return over ATR as a percent of the close. Example: return 10, ATR 2 and close 100
            ' give 10 / 2 = 5. Bars with zero ATR or a non-positive close stay 0.
            If afATR(i) > 0 AndAlso oDP.Close(i) > 0 Then afOut(i) = afRet(i) / (100 * afATR(i) / oDP.Close(i))
        Next
        Return True
    End Function

    Public Overrides Function indRaiseToPower(lStart As Integer, lNumRec As Integer, dExponent As Double, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        ' A negative base with a fractional exponent gives NaN.
        afOut = Apply(afData, St(lStart), Function(x) x ^ dExponent)
        Return True
    End Function

    Public Overrides Function indRandomWalk(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nLBMin As Integer, nLBMax As Integer, ByRef afHighOut() As Single, ByRef afLowOut() As Single, ByRef afCum() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nLBMin < 1 OrElse nLBMax < nLBMin Then Return False
        Dim s = St(lStart), afTR = TrueRange(afHigh, afLow, afClose, s)
        afHighOut = NewArr(afClose) : afLowOut = NewArr(afClose) : afCum = NewArr(afClose)
        For i = s To afClose.Length - 1
            ' Lookbacks run from nLBMin to nLBMax but never further back than s. Bars closer to s
            ' than nLBMin get no lookback and stay 0.
            For k = nLBMin To Math.Min(nLBMax, i - s)
                Dim fATR As Double = 0
                For j = i - k + 1 To i : fATR += afTR(j) : Next
                ' The average true range over k bars, scaled by √k. Example: high 110, low k bars
                ' back 100, average range 2 and k 4 give 10 / 4 = 2.5.
                fATR = fATR / k * Math.Sqrt(k)
                If fATR > 0 Then
                    ' Each index keeps the largest value over all tried lookbacks.
                    afHighOut(i) = CSng(Math.Max(afHighOut(i), (afHigh(i) - afLow(i - k)) / fATR))
                    afLowOut(i) = CSng(Math.Max(afLowOut(i), (afHigh(i - k) - afLow(i)) / fATR))
                End If
            Next
            ' The difference between the high and low indexes for the bar.
            afCum(i) = afHighOut(i) - afLowOut(i)
        Next
        Return True
    End Function

    Public Overrides Function indRelStrengthIndex(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = Rsi(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indRelativeStrength(lStart As Integer, lNumRec As Integer, nPeriods As Integer, nUnit As enuUnitType, afData() As Single, afRef() As Single, ByRef afOut() As Single) As Boolean
        ' The reference must be at least as long as the data.
        If Not Ok(lStart, afData, afRef) OrElse afRef.Length < afData.Length OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        If nUnit = enuUnitType.enuUnitReturn Then
            ' The return unit gives the difference of the two rates of change over nPeriods. Any
            ' other unit gives data / reference × 100.
            afOut = Diff(Change(afData, nPeriods, s, True), Change(afRef, nPeriods, s, True))
        Else
            afOut = Ratio(afData, afRef, 100)
        End If
        Return True
    End Function

    Public Overrides Function indRelativeVolatilityIndex(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, nStdDevPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 OrElse nStdDevPeriods < 1 Then Return False
        Dim s = St(lStart), afDev = StdDev(afData, nStdDevPeriods, s), up = NewArr(afData), dn = NewArr(afData)
        For i = s + 1 To afData.Length - 1
            ' On up bars the standard deviation goes to the up side and on down bars to the down
            ' side. Unchanged bars add to neither.
            If afData(i) > afData(i - 1) Then up(i) = afDev(i) Else If afData(i) < afData(i - 1) Then dn(i) = afDev(i)
        Next
        afOut = UpDownIndex(up, dn, nPeriods, s, NewArr(afData))
        Return True
    End Function

    Public Overrides Function indRunningAveragePrice(lStart As Integer, lNumRec As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) Then Return False
        Dim s = St(lStart)
        afOut = Cumulate(afData, s)
        ' The running total divided by the bars counted since s: 2, 4, 6 give 2, 3, 4.
        For i = s To afOut.Length - 1 : afOut(i) /= (i - s + 1) : Next
        Return True
    End Function

    Public Overrides Function indSimpleMovAvg(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = Sma(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indStandardErrorBands(lStart As Integer, lNumRec As Integer, afData() As Single, nLRPeriods As Integer, nSmoothingPeriods As Integer, nOffset As Integer, ByRef afLower() As Single, ByRef afMiddle() As Single, ByRef afUpper() As Single) As Boolean
        Dim afLR() As Single = Nothing
        ' The middle line is built on the regression curve. nSmoothingPeriods must be at least 1.
        If Not indLinearRegressionCurve(lStart, lNumRec, afData, nLRPeriods, afLR) OrElse nSmoothingPeriods < 1 Then Return False
        Dim s = St(lStart), afSE = NewArr(afData)
        For i = s To afData.Length - 1
            Dim b, e As Double, f As Double = 0, j0 = WinStart(i, nLRPeriods, s)
            LinReg(afData, i, nLRPeriods, s, b, e)
            ' Sums the squared residuals of each window bar against the fitted line traced back
            ' from bar i.
            For j = j0 To i : f += (afData(j) - (e - b * (i - j))) ^ 2 : Next
            ' The standard error uses the window's bar count minus 2, so it needs at least 3 bars.
            ' Earlier bars stay 0.
            If i - j0 > 1 Then afSE(i) = CSng(Math.Sqrt(f / (i - j0 - 1)))
        Next
        ' The middle line and the standard error are smoothed and shifted alike, so the bands stay
        ' centred.
        afMiddle = Shift(Sma(afLR, nSmoothingPeriods, s), Math.Max(0, nOffset), s)
        afSE = Shift(Sma(afSE, nSmoothingPeriods, s), Math.Max(0, nOffset), s)
        ' The bands sit at two standard errors either side of the middle.
        afUpper = Combine(afMiddle, afSE, Nothing, s, Function(m, e, c) m + 2 * e)
        afLower = Combine(afMiddle, afSE, Nothing, s, Function(m, e, c) m - 2 * e)
        Return True
    End Function

    Public Overrides Function indStdDev(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        afOut = StdDev(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indStochastic(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriodK As Integer, nPeriodKSlow As Integer, nPeriodD As Integer, ByRef afK() As Single, ByRef afD() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriodK < 1 OrElse nPeriodKSlow < 1 OrElse nPeriodD < 1 Then Return False
        Dim s = St(lStart), hh = Highest(afHigh, nPeriodK, s), ll = Lowest(afLow, nPeriodK, s)
        ' Raw %K is 100 × (C − L) / (H − L): close 15 between 10 and 20 gives 50. A flat window
        ' gives 50.
        Dim afRaw = Combine(afClose, hh, ll, s, Function(c, h, l) If(h = l, 50, 100 * (c - l) / (h - l)))
        ' %K is the raw value averaged over nPeriodKSlow, so 1 leaves it raw. %D averages %K over
        ' nPeriodD.
        afK = Sma(afRaw, nPeriodKSlow, s)
        afD = Sma(afK, nPeriodD, s)
        Return True
    End Function

    Public Overrides Function indSummation(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' A moving sum over nPeriods, through Total.
        afOut = Total(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indTSA(oDP As CNSDPBase, afData() As Single, nSegmentPeriod As Integer, nPeriodsInSegment As Integer, nMethod As Integer, bAutoScale As Boolean, nAutomaticBars As Integer, fMinScale As Single, fMaxScale As Single, nSegmentsLookback As Integer, ByRef afOut() As Single) As Boolean
        ' Time segmented analysis: each bar gets the value of the segment of nPeriodsInSegment bars
        ' ending nSegmentsLookback segments back (its last value, change per bar, average or median),
        ' scaled 0 to 100 between the scale limits (automatic: the lowest and highest of the data, or
        ' of its bar-to-bar change for the change method, over the last nAutomaticBars bars).
        If Not Ok(0, afData) OrElse nPeriodsInSegment < 1 OrElse nSegmentsLookback < 0 Then Return False
        ' The scaling and segments are taken over the whole array from bar 0.
        Dim nLast = afData.Length - 1, nKind = CType(nMethod, enuDynamicTrendMethod)
        If bAutoScale Then
            If nAutomaticBars < 1 Then Return False
            Dim afScale = If(nKind = enuDynamicTrendMethod.dtrChange, Change(afData, 1, 0, False), afData)
            ' The limits come from the last bar's window only, so one scale applies to every bar.
            fMinScale = Lowest(afScale, nAutomaticBars, 0)(nLast) : fMaxScale = Highest(afScale, nAutomaticBars, 0)(nLast)
        End If
        ' Flat data, or manual limits that are equal or inverted, give False.
        If fMinScale >= fMaxScale Then Return False
        Dim afAverage = Sma(afData, nPeriodsInSegment, 0)
        afOut = NewArr(afData)
        For i = 0 To nLast
            ' e ends the segment and b starts it. Example: i 20, lookback 2 and 5 per segment give
            ' e 10 and b 6.
            Dim e = i - nSegmentsLookback * nPeriodsInSegment, b = Math.Max(0, e - nPeriodsInSegment + 1)
            ' Bars before the first complete lookback stay 0.
            If e < 0 Then Continue For
            Dim fValue As Double
            Select Case nKind
                Case enuDynamicTrendMethod.dtrRecent : fValue = afData(e)
                ' The change over the segment, divided by its bar count: 10 to 14 over 5 bars
                ' gives 0.8.
                Case enuDynamicTrendMethod.dtrChange : fValue = (afData(e) - afData(b)) / (e - b + 1)
                Case enuDynamicTrendMethod.dtrAverage : fValue = afAverage(e)
                Case Else
                    ' The median of the segment: the middle value for an odd count, the mean of
                    ' the two middle values for an even count.
                    Dim afSorted = afData.Skip(b).Take(e - b + 1).OrderBy(Function(x) x).ToArray(), m = afSorted.Length \ 2
                    fValue = If(afSorted.Length Mod 2 = 1, afSorted(m), (afSorted(m) + afSorted(m - 1)) / 2)
            End Select
            ' Example: limits 10 and 30 with value 25 give 75. Values outside the limits are
            ' clipped to 0 or 100.
            afOut(i) = CSng(Math.Max(0, Math.Min(100, 100 * (fValue - fMinScale) / (fMaxScale - fMinScale))))
        Next
        Return True
    End Function

    Public Overrides Function indTimeSeriesForecast(lStart As Integer, lNumRec As Integer, nPeriods As Integer, afData() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 2 Then Return False
        afOut = NewArr(afData)
        For i = St(lStart) To afData.Length - 1
            ' e + b extends the fitted line one bar past the window's end.
            Dim b, e As Double : LinReg(afData, i, nPeriods, St(lStart), b, e) : afOut(i) = CSng(e + b)
        Next
        Return True
    End Function

    Public Overrides Function indTradingChannelIndex(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        Dim s = St(lStart), hh = Highest(afHigh, nPeriods1, s), ll = Lowest(afLow, nPeriods1, s)
        ' The stochastic of the close against nPeriods1 highs and lows (50 when flat), smoothed by
        ' an EMA over nPeriods2.
        afOut = Ema(Combine(afClose, hh, ll, s, Function(c, h, l) If(h = l, 50, 100 * (c - l) / (h - l))), nPeriods2, s)
        Return True
    End Function

    Public Overrides Function indTradingRange(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow) Then Return False
        ' High minus low for each bar.
        afOut = Diff(afHigh, afLow)
        Return True
    End Function

    Public Overrides Function indTradingRangeToClose(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) Then Return False
        ' The close's place in the bar's range, from 0 to 1. A flat bar gives 0.
        afOut = Combine(afHigh, afLow, afClose, St(lStart), Function(h, l, c) If(h = l, 0, (c - l) / (h - l)))
        Return True
    End Function

    Public Overrides Function indTrendIntensityIndex(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        ' Deviations from the simple average over nPeriods1.
        Dim s = St(lStart), afDev = Diff(afData, Sma(afData, nPeriods1, s))
        Dim su = Total(Apply(afDev, s, Function(x) Math.Max(0, x)), nPeriods2, s), sd = Total(Apply(afDev, s, Function(x) Math.Max(0, -x)), nPeriods2, s)
        afOut = NewArr(afData)
        ' The share of positive deviation in the total over nPeriods2. With no deviation at all it
        ' is 50.
        For i = s To afData.Length - 1 : afOut(i) = If(su(i) + sd(i) = 0, 50, 100 * su(i) / (su(i) + sd(i))) : Next
        Return True
    End Function

    Public Overrides Function indTriangularMovingAverage(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' Two simple averages with spans (n + 1) \ 2 and n \ 2 + 1: 10 gives 5 and 6, and 9 gives
        ' 5 and 5.
        afOut = Sma(Sma(afData, (nPeriods + 1) \ 2, St(lStart)), nPeriods \ 2 + 1, St(lStart))
        Return True
    End Function

    Public Overrides Function indTrix(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        ' A triple EMA over nPeriods, then its one-bar Change with the True flag.
        afOut = Change(Ema(Ema(Ema(afData, nPeriods, s), nPeriods, s), nPeriods, s), 1, s, True)
        Return True
    End Function

    Public Overrides Function indTrixMomentum(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        Dim afTrix() As Single = Nothing
        If Not indTrix(lStart, lNumRec, afData, nPeriods, afTrix) Then Return False
        ' The one-bar difference of Trix.
        afOut = Change(afTrix, 1, St(lStart), False)
        Return True
    End Function

    Public Overrides Function indTypicalPrice(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) Then Return False
        ' (H + L + C) / 3.
        afOut = Combine(afHigh, afLow, afClose, St(lStart), Function(h, l, c) (h + l + c) / 3)
        Return True
    End Function

    Public Overrides Function indUltimateOscillator(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, nPeriods3 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 OrElse nPeriods3 < 1 Then Return False
        Dim s = St(lStart), afTR = TrueRange(afHigh, afLow, afClose, s), afBP = NewArr(afClose)
        ' Buying pressure is the close minus the lower of the low and the previous close. On bar s
        ' there is no previous bar, so only the low is used.
        For i = s To afClose.Length - 1 : afBP(i) = afClose(i) - If(i = s, afLow(i), Math.Min(afLow(i), afClose(i - 1))) : Next
        Dim a1 = Ratio(Total(afBP, nPeriods1, s), Total(afTR, nPeriods1, s), 4), a2 = Ratio(Total(afBP, nPeriods2, s), Total(afTR, nPeriods2, s), 2), a3 = Ratio(Total(afBP, nPeriods3, s), Total(afTR, nPeriods3, s), 1)
        ' The ratios are weighted 4, 2 and 1 over 7. Example: 0.6, 0.5 and 0.4 give 100 × 3.8 / 7
        ' ≈ 54.3.
        afOut = Combine(a1, a2, a3, s, Function(x, y, z) 100 * (x + y + z) / 7)
        Return True
    End Function

    Public Overrides Function indVerticalHorizontalFilter(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afMove = Apply(Change(afData, 1, s, False), s, Function(x) Math.Abs(x))
        ' The window's high-low span over the sum of absolute one-bar changes.
        afOut = Ratio(Diff(Highest(afData, nPeriods, s), Lowest(afData, nPeriods, s)), Total(afMove, nPeriods, s), 1)
        Return True
    End Function

    Public Overrides Function indVolAccumulation(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, afVolume() As Single, nPeriods As Integer, nMethod As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afOpen, afHigh, afLow, afClose, afVolume) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart), afVA = NewArr(afClose)
        For i = s To afClose.Length - 1
            ' (C − O) / range × volume. A flat bar stays 0.
            If afHigh(i) <> afLow(i) Then afVA(i) = (afClose(i) - afOpen(i)) / (afHigh(i) - afLow(i)) * afVolume(i)
        Next
        ' Uses Wilder smoothing when nMethod is CVolAccumulation's enuWilder, and an EMA
        ' otherwise.
        afOut = If(nMethod = CVolAccumulation.enuEMAMethods.enuWilder, Wilder(afVA, nPeriods, s), Ema(afVA, nPeriods, s))
        Return True
    End Function

    Public Overrides Function indVolOsc(lStart As Integer, lNumRec As Integer, afVolume() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afVolume) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        ' The difference of two volume averages, in volume units.
        afOut = Diff(Sma(afVolume, nPeriods1, St(lStart)), Sma(afVolume, nPeriods2, St(lStart)))
        Return True
    End Function

    Public Overrides Function indVolatilityBreakout(lStart As Integer, lNumRec As Integer, afOpen() As Single, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afOpen, afHigh, afLow, afClose) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        Dim s = St(lStart), afATR = Atr(afHigh, afLow, afClose, nPeriods1, s), afMove = NewArr(afClose)
        For i = s + 1 To afClose.Length - 1
            ' The bar's body measured in the previous bar's ATR. Bars after a zero ATR stay 0.
            If afATR(i - 1) > 0 Then afMove(i) = (afClose(i) - afOpen(i)) / afATR(i - 1)
        Next
        afOut = Sma(afMove, nPeriods2, s)
        Return True
    End Function

    Public Overrides Function indVolatilityBreakoutRange(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, fRange As Single, ByRef afUpper() As Single, ByRef afLower() As Single, ByRef afRange() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        ' Both the ATR and the close are shifted one bar, so every level is known before the bar
        ' opens.
        Dim s = St(lStart), afATR = Shift(Atr(afHigh, afLow, afClose, nPeriods, s), 1, s), afPrev = Shift(afClose, 1, s)
        afRange = Apply(afATR, s, Function(x) fRange * x)
        afUpper = Combine(afPrev, afRange, Nothing, s, Function(c, r, z) c + r)
        ' Example: previous close 100, ATR 2 and fRange 1.5 give 103 and 97.
        afLower = Combine(afPrev, afRange, Nothing, s, Function(c, r, z) c - r)
        Return True
    End Function

    Public Overrides Function indVolatilityPriceRatio(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods1 As Integer, nPeriods2 As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods1 < 1 OrElse nPeriods2 < 1 Then Return False
        ' ATR over the average close, with factor 100.
        afOut = Ratio(Atr(afHigh, afLow, afClose, nPeriods1, St(lStart)), Sma(afClose, nPeriods2, St(lStart)), 100)
        Return True
    End Function

    Public Overrides Function indVolatilityRatio(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        ' Today's true range against the previous bar's ATR.
        afOut = Ratio(TrueRange(afHigh, afLow, afClose, s), Shift(Atr(afHigh, afLow, afClose, nPeriods, s), 1, s), 1)
        Return True
    End Function

    Public Overrides Function indVolumePriceTrend(lStart As Integer, lNumRec As Integer, afClose() As Single, afVolume() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afClose, afVolume) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        ' Percent change × volume / 100, accumulated, then averaged over nPeriods.
        afOut = Sma(Cumulate(Combine(Change(afClose, 1, s, True), afVolume, Nothing, s, Function(p, v, z) p / 100 * v), s), nPeriods, s)
        Return True
    End Function

    Public Overrides Function indWeightedClose(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) Then Return False
        ' H, L and 2C over 4: 12, 8 and 11 give 10.5.
        afOut = Combine(afHigh, afLow, afClose, St(lStart), Function(h, l, c) (h + l + 2 * c) / 4)
        Return True
    End Function

    Public Overrides Function indWeightedMovAvg(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' The weighted average that CIndicatorHullMA calls three times.
        afOut = Wma(afData, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indWildersVolatility(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        ' The same Atr that the breakout and ratio methods use.
        afOut = Atr(afHigh, afLow, afClose, nPeriods, St(lStart))
        Return True
    End Function

    Public Overrides Function indWillR(lStart As Integer, lNumRec As Integer, afHigh() As Single, afLow() As Single, afClose() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afHigh, afLow, afClose) OrElse nPeriods < 1 Then Return False
        Dim s = St(lStart)
        ' -100 × (H − C) / (H − L): close 15 between 10 and 20 gives -50. A flat window also gives
        ' -50.
        afOut = Combine(afClose, Highest(afHigh, nPeriods, s), Lowest(afLow, nPeriods, s), s, Function(c, h, l) If(h = l, -50, -100 * (h - c) / (h - l)))
        Return True
    End Function

    Public Overrides Function indZeroLagExponentialMovingAverage(lStart As Integer, lNumRec As Integer, afData() As Single, nPeriods As Integer, ByRef afOut() As Single) As Boolean
        If Not Ok(lStart, afData) OrElse nPeriods < 1 Then Return False
        ' The lag is (n − 1) \ 2, so 20 periods give 9.
        Dim s = St(lStart), nLag = (nPeriods - 1) \ 2, afSrc = NewArr(afData)
        ' Removes the lag by taking 2 × value − the value lag bars back, clamped at s, before the
        ' EMA.
        For i = s To afData.Length - 1 : afSrc(i) = 2 * afData(i) - afData(Math.Max(s, i - nLag)) : Next
        afOut = Ema(afSrc, nPeriods, s)
        Return True
    End Function

End Class
