' A stop: its subclass works out the exit of a trade and draws its levels.
Public MustInherit Class CStopBase
    Inherits CPlottableBase

    ''' <summary>
    ''' Backing fields of Unit, UseClosePrice and EntryCalcOption, readable directly by subclasses.
    ''' </summary>
    Protected mnUnit As enuPriceUnit
    Protected mbUseClosePrice As Boolean
    Protected mnEntryCalcOption As INSStops.enuEntryCalcOptions

    ''' <summary>
    ''' The subclass reports the exit it finds by filling tExitInfo, which is passed ByRef.
    ''' </summary>
    Public MustOverride Sub CalculateExit(bLong As Boolean, oDP As CNSDPBase, oIndicators As CIndicatorLibBase, lEntryRec As Integer, fEntryValue As Single, bCloseThruStop As Boolean, anLongAdvisor() As Short, anShortAdvisor() As Short, ByRef tExitInfo As INSStops.TypeExitInfo)
    Public MustOverride Sub Plot(oDP As CNSDPBase, oSignals As CSignalsBase, oIndicators As CIndicatorLibBase, oPlot As CSystemPlotBase, anLongAdvisor() As Short, anShortAdvisor() As Short)
    Public MustOverride ReadOnly Property Summary As String

    Public Property Unit As enuPriceUnit
        Get
            Return mnUnit
        End Get
        Set(value As enuPriceUnit)
            mnUnit = value
        End Set
    End Property
    Public Property UseClosePrice As Boolean
        Get
            Return mbUseClosePrice
        End Get
        Set(value As Boolean)
            mbUseClosePrice = value
        End Set
    End Property
    Public Property EntryCalcOption As INSStops.enuEntryCalcOptions
        Get
            Return mnEntryCalcOption
        End Get
        Set(value As INSStops.enuEntryCalcOptions)
            mnEntryCalcOption = value
        End Set
    End Property

    ' A price level rounded to the nearest multiple of the tick size.
    Public Shared Function RoundLevel(fLevel As Single, fTickSize As Single) As Single
        ' A zero or negative tick leaves the level as it is and avoids dividing by zero.
        If fTickSize <= 0 Then Return fLevel
        ' Example: level 10.37 with tick 0.05 gives 207.4, rounded to 207, times 0.05 is 10.35;
        ' exact halves go to the even multiple, Math.Round's default.
        Return CSng(Math.Round(fLevel / fTickSize) * fTickSize)
    End Function

    ' Appends the points of afValues from nStartRec to nEndRec as polyline number nNum of line type nType.
    Protected Sub PlotPolyLine(nStartRec As Integer, nEndRec As Integer, afValues() As Single, nType As Short, ByRef af2DX()() As Single, ByRef af2DY()() As Single, ByRef anPoints() As Integer, ByRef anType() As Short, ByRef nNum As Integer)
        ' An empty range adds no polyline and leaves nNum unchanged.
        If nEndRec < nStartRec Then Exit Sub
        ' The four arrays are parallel and grow together to hold polyline nNum.
        ReDim Preserve af2DX(nNum) : ReDim Preserve af2DY(nNum) : ReDim Preserve anPoints(nNum) : ReDim Preserve anType(nNum)
        ' Example: bars 10 to 14 give n = 5, X values 10..14 and Y values afValues(10..14).
        Dim n As Integer = nEndRec - nStartRec + 1
        Dim afX(n - 1) As Single, afY(n - 1) As Single
        For i As Integer = 0 To n - 1
            afX(i) = nStartRec + i : afY(i) = afValues(nStartRec + i)
        Next
        af2DX(nNum) = afX : af2DY(nNum) = afY : anPoints(nNum) = n : anType(nNum) = nType
        ' nNum ends as the number of polylines stored; the caller passes it on to
        ' PlotPriceMultiPolyLine.
        nNum += 1
    End Sub

    ' Draws the polylines gathered by PlotPolyLine that fall in nStartRec..nEndRec, each in the look of its line type.
    Protected Sub PlotPriceMultiPolyLine(oPlot As CSystemPlotBase, nStartRec As Integer, nEndRec As Integer, af2DX()() As Single, af2DY()() As Single, anPoints() As Integer, anType() As Short, nNum As Integer, anColor() As Integer, anStyle() As enuLineStyle, anWidth() As Short)
        For p As Integer = 0 To nNum - 1
            ' The line type indexes the colour, style and width arrays, such as those from
            ' ArrLineColor, ArrLineStyle and ArrLineWidth.
            Dim t As Integer = anType(p)
            For i As Integer = 1 To anPoints(p) - 1
                ' A segment is drawn only when both its ends lie in the range, so segments
                ' crossing either edge are left out, and a one-point polyline draws nothing.
                If af2DX(p)(i - 1) >= nStartRec AndAlso af2DX(p)(i) <= nEndRec Then
                    oPlot.PlotPriceLine(CInt(af2DX(p)(i - 1)), af2DY(p)(i - 1), CInt(af2DX(p)(i)), af2DY(p)(i), anColor(t), anStyle(t), anWidth(t))
                End If
            Next
        Next
    End Sub

End Class
