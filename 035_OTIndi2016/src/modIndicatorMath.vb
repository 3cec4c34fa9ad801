Option Explicit On
Option Strict On

' The series math CIndicatorLib is built from. Every function returns an array as long as its input;
' s is the first bar computed (bars before it stay 0) and a window of n bars is shortened at the
' start of the series to the bars there are.
Friend Module modIndicatorMath

    Friend Function NewArr(a() As Single) As Single()
        Dim r(a.Length - 1) As Single
        Return r
    End Function

    Friend Function WinStart(i As Integer, n As Integer, s As Integer) As Integer
        Return Math.Max(s, i - n + 1)
    End Function

    Friend Function Sma(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a), fSum As Double
        For i = s To a.Length - 1
            fSum += a(i)
            If i - n >= s Then fSum -= a(i - n)
            r(i) = CSng(fSum / (i - WinStart(i, n, s) + 1))
        Next
        Return r
    End Function

    Friend Function Total(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a)
        For i = s To a.Length - 1
            Dim f As Double = 0
            For j = WinStart(i, n, s) To i : f += a(j) : Next
            r(i) = CSng(f)
        Next
        Return r
    End Function

    ' Mean of the bars so far for the first n bars, then r += k * (value - r).
    Friend Function Smooth(a() As Single, n As Integer, s As Integer, k As Double) As Single()
        Dim r = NewArr(a), f As Double
        For i = s To a.Length - 1
            If i - s < n Then f = (f * (i - s) + a(i)) / (i - s + 1) Else f += k * (a(i) - f)
            r(i) = CSng(f)
        Next
        Return r
    End Function

    Friend Function Ema(a() As Single, n As Integer, s As Integer) As Single()
        Return Smooth(a, n, s, 2.0 / (n + 1))
    End Function

    Friend Function Wilder(a() As Single, n As Integer, s As Integer) As Single()
        Return Smooth(a, n, s, 1.0 / n)
    End Function

    Friend Function Wma(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a)
        For i = s To a.Length - 1
            Dim f As Double = 0, w As Double = 0, k As Integer = 0
            For j = WinStart(i, n, s) To i : k += 1 : f += k * a(j) : w += k : Next
            r(i) = CSng(f / w)
        Next
        Return r
    End Function

    Friend Function StdDev(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a), m = Sma(a, n, s)
        For i = s To a.Length - 1
            Dim f As Double = 0, j0 = WinStart(i, n, s)
            For j = j0 To i : f += (a(j) - m(i)) ^ 2 : Next
            r(i) = CSng(Math.Sqrt(f / (i - j0 + 1)))
        Next
        Return r
    End Function

    Friend Function Highest(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a)
        For i = s To a.Length - 1
            r(i) = a(i)
            For j = WinStart(i, n, s) To i : r(i) = Math.Max(r(i), a(j)) : Next
        Next
        Return r
    End Function

    Friend Function Lowest(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a)
        For i = s To a.Length - 1
            r(i) = a(i)
            For j = WinStart(i, n, s) To i : r(i) = Math.Min(r(i), a(j)) : Next
        Next
        Return r
    End Function

    ' Value of a(i) minus a(i - n) (0 until there is such a bar); bPercent gives the change in percent.
    Friend Function Change(a() As Single, n As Integer, s As Integer, bPercent As Boolean) As Single()
        Dim r = NewArr(a)
        For i = s + n To a.Length - 1
            If Not bPercent Then
                r(i) = a(i) - a(i - n)
            ElseIf a(i - n) <> 0 Then
                r(i) = 100 * (a(i) - a(i - n)) / a(i - n)
            End If
        Next
        Return r
    End Function

    Friend Function Diff(a() As Single, b() As Single) As Single()
        Dim r = NewArr(a)
        For i = 0 To r.Length - 1 : r(i) = a(i) - b(i) : Next
        Return r
    End Function

    Friend Function Ratio(a() As Single, b() As Single, fScale As Single) As Single()
        Dim r = NewArr(a)
        For i = 0 To r.Length - 1
            If b(i) <> 0 Then r(i) = fScale * a(i) / b(i)
        Next
        Return r
    End Function

    ' Least-squares line through the window ending at i: fSlope per bar and its value at bar i.
    Friend Sub LinReg(a() As Single, i As Integer, n As Integer, s As Integer, ByRef fSlope As Double, ByRef fEnd As Double)
        Dim j0 = WinStart(i, n, s), m = i - j0 + 1
        Dim sx, sy, sxy, sxx As Double
        For j = j0 To i
            Dim x = j - j0
            sx += x : sy += a(j) : sxy += x * a(j) : sxx += x * x
        Next
        Dim d = m * sxx - sx * sx
        fSlope = If(d = 0, 0, (m * sxy - sx * sy) / d)
        fEnd = (sy - fSlope * sx) / m + fSlope * (m - 1)
    End Sub

    ' Bar's true range: the high or the previous close, whichever is higher, less the lower of low and previous close.
    Friend Function TrueRange(h() As Single, l() As Single, c() As Single, s As Integer) As Single()
        Dim r = NewArr(c)
        For i = s To c.Length - 1
            If i = s Then r(i) = h(i) - l(i) Else r(i) = Math.Max(h(i), c(i - 1)) - Math.Min(l(i), c(i - 1))
        Next
        Return r
    End Function

    Friend Function Atr(h() As Single, l() As Single, c() As Single, n As Integer, s As Integer) As Single()
        Return Wilder(TrueRange(h, l, c, s), n, s)
    End Function

    Friend Function Apply(a() As Single, s As Integer, f As Func(Of Double, Double)) As Single()
        Dim r = NewArr(a)
        For i = s To a.Length - 1 : r(i) = CSng(f(a(i))) : Next
        Return r
    End Function

    Friend Function Combine(h() As Single, l() As Single, c() As Single, s As Integer, f As Func(Of Single, Single, Single, Single)) As Single()
        Dim r = NewArr(h)
        For i = s To h.Length - 1 : r(i) = f(h(i), l(i), If(c Is Nothing, 0, c(i))) : Next
        Return r
    End Function

    ' Close location value: where the close sits in the bar's range, -1 (low) to 1 (high).
    Friend Function Clv(h() As Single, l() As Single, c() As Single, s As Integer) As Single()
        Return Combine(h, l, c, s, Function(fh, fl, fc) If(fh = fl, 0, ((fc - fl) - (fh - fc)) / (fh - fl)))
    End Function

    Friend Function Times(a() As Single, b() As Single) As Single()
        Dim r = NewArr(a)
        For i = 0 To r.Length - 1 : r(i) = a(i) * b(i) : Next
        Return r
    End Function

    Friend Function Cumulate(a() As Single, s As Integer) As Single()
        Dim r = NewArr(a), f As Double
        For i = s To a.Length - 1 : f += a(i) : r(i) = CSng(f) : Next
        Return r
    End Function

    ' The series moved n bars later (the first n bars take the first value).
    Friend Function Shift(a() As Single, n As Integer, s As Integer) As Single()
        Dim r = NewArr(a)
        For i = s To a.Length - 1 : r(i) = a(Math.Max(s, i - n)) : Next
        Return r
    End Function

    ' Correlation (bCovariance False) or covariance of a and b over the window ending at each bar.
    Friend Function CoMoment(a() As Single, b() As Single, n As Integer, s As Integer, bCovariance As Boolean) As Single()
        Dim r = NewArr(a)
        For i = s To Math.Min(a.Length, b.Length) - 1
            Dim j0 = WinStart(i, n, s), m = i - j0 + 1
            Dim sa As Double = 0, sb As Double = 0, sab As Double = 0, saa As Double = 0, sbb As Double = 0
            For j = j0 To i
                sa += a(j) : sb += b(j) : sab += a(j) * b(j) : saa += a(j) * a(j) : sbb += b(j) * b(j)
            Next
            Dim cov = sab / m - sa * sb / m / m
            If bCovariance Then
                r(i) = CSng(cov)
            Else
                Dim d = Math.Sqrt(Math.Max(0, saa / m - sa * sa / m / m) * Math.Max(0, sbb / m - sb * sb / m / m))
                If d > 0 Then r(i) = CSng(cov / d)
            End If
        Next
        Return r
    End Function

    Friend Function Rsi(a() As Single, n As Integer, s As Integer) As Single()
        Dim up = NewArr(a), dn = NewArr(a), r = NewArr(a)
        For i = s + 1 To a.Length - 1
            up(i) = Math.Max(0, a(i) - a(i - 1)) : dn(i) = Math.Max(0, a(i - 1) - a(i))
        Next
        Return UpDownIndex(up, dn, n, s, r)
    End Function

    ' 100 * up / (up + down), both smoothed Wilder's way from the bar after s; 50 where neither moved.
    Friend Function UpDownIndex(up() As Single, dn() As Single, n As Integer, s As Integer, r() As Single) As Single()
        If r.Length = 0 Then Return r
        Dim su = Wilder(up, n, s + 1), sd = Wilder(dn, n, s + 1)
        r(s) = 50
        For i = s + 1 To r.Length - 1
            r(i) = If(su(i) + sd(i) = 0, 50, CSng(100 * su(i) / (su(i) + sd(i))))
        Next
        Return r
    End Function

End Module
