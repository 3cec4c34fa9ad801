' Shows a strength, tradability and snap-potential analysis for one symbol's price data inside a
' hosted tab control. SetSymbol passes the data provider to UpdateChart, which fills the two bar
' charts and then calls CalculateStats. CalculateStats sets the shared field mfCurrentSnap, fills
' the statistics labels and the snap chart, and sizes the two arrow boxes. The arrow Paint
' handlers and SnapColor later read mfCurrentSnap, so they draw the most recent result. Each
' public member and handler logs an exception only when FilterNativeException returns True for it;
' any other exception propagates to the caller.
Option Strict Off
Option Explicit On
<System.Security.SecuritySafeCritical()> _
<Microsoft.VisualBasic.ComClass("F17F110D-E94C-4CCC-81A2-580EE4C64232", "C6E8E79E-F591-4749-8E57-6626009BBD41", "5553B08E-62EF-4A4C-A16F-CC56F4962181")> _
<System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public Class ctlSnapAnalyzerTab
    Inherits DrasaDex.ctlVB6UserControlBase
    ''' <summary>
    ''' Passes through to the base Dispose inside the same filtered catch that every public entry
    ''' point here uses.
    ''' </summary>
    Public Overloads Sub Dispose()
        Dim sNativeError As String = ""
        Try
            Call MyBase.Dispose()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Passes hWndParent to the base Initialize unchanged, inside the same filtered catch.
    ''' </summary>
    Public Overloads Sub Initialize(ByVal hWndParent As System.IntPtr)
        Dim sNativeError As String = ""
        Try
            Call MyBase.Initialize(hWndParent)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub

    ''' <summary>
    ''' msSymbol is stored even when oDP is Nothing. In that case the method returns early and the
    ''' charts and labels keep the previous symbol's contents.
    ''' </summary>
    Public Sub SetSymbol(ByVal sSymbol As String, ByVal oDP As DrasaDex.CNSDPBase, ByVal sGroup As String)
        Dim sNativeError As String = ""
        Try
            msSymbol = sSymbol
            If oDP Is Nothing Then
                Exit Sub
            End If
            Call UpdateChart(oDP, sGroup)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub
    ''' <summary>
    ''' Left, width and height are divided by 15 before reaching the base, so a width of 4500
    ''' becomes 300. Top is always passed as 0 and nTop is ignored.
    ''' </summary>
    Public Overloads Sub SetPosition(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
        Dim sNativeError As String = ""
        Try
            Call MyBase.SetPosition(nLeft / 15, 0, nWidth / 15, nHeight / 15)
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub
    ''' <summary>
    ''' Holds the symbol from the last SetSymbol call.
    ''' </summary>
    Private msSymbol As String
    ''' <summary>
    ''' Builds three single-point bars in the strength chart (symbol, group index, market barometer)
    ''' and one tradability bar. It then hands the same provider and indicator library to
    ''' CalculateStats.
    ''' </summary>
    Private Sub UpdateChart(ByVal oDP As DrasaDex.CNSDPBase, ByVal sGroup As String)
        Dim oIndicators As New OTIndi2016.CIndicatorLib
        ' These arrays start empty with an upper bound of -1 and are resized with ReDim further
        ' down before any use.
        Dim fXVals(-1) As Single
        Dim fData1Vals(-1) As Single
        Dim fData1(-1) As Single
        Dim fData2(-1) As Single
        Dim fData3(-1) As Single
        Dim fData4(-1) As Single
        Dim oSeries1 As C1.Win.C1Chart.ChartDataSeries
        Dim oSeries2 As C1.Win.C1Chart.ChartDataSeries
        Dim oSeries3 As C1.Win.C1Chart.ChartDataSeries
        Dim oSeries4 As C1.Win.C1Chart.ChartDataSeries
        Dim fTrendIntensityIndex() As Single
        Dim fR2VRatio() As Single
        Dim oSymbolChart As DrasaDex.CNSDPBase
        Dim oIndexChart As DrasaDex.CNSDPBase
        Dim sBarrometerSymbol As String
        Dim fGapCount() As Single
        'Init strength chart
        c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList.Clear()
        c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList.Clear()
        ' The three series are added in a fixed order, so SeriesList(0), (1) and (2) below refer
        ' to the long-term, group and market bars.
        oSeries1 = c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        oSeries2 = c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        oSeries3 = c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        'Init Tradability chart
        c1cTradability.ChartGroups(0).ChartData.SeriesList.Clear()
        ' The Y axis is fixed at 0 to 100 to match the clamp applied to the tradability value
        ' further down.
        c1cTradability.ChartArea.AxisY.AutoMax = False
        c1cTradability.ChartArea.AxisY.AutoMin = False
        c1cTradability.ChartArea.AxisY.Min = 0
        c1cTradability.ChartArea.AxisY.Max = 100
        oSeries4 = c1cTradability.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        'GET DATA
        ReDim fXVals(2)
        ReDim fData2(2)
        ReDim fData1(2)
        ReDim fData3(2)
        fXVals(0) = 3
        fXVals(1) = 2
        fXVals(2) = 1
        'LONG TERM STRENGTH
        If oIndicators.indTrendIntensityIndex(0, oDP.NumRec, oDP.ArrClose, 30, 15, fTrendIntensityIndex) Then
            fData2(0) = fTrendIntensityIndex(oDP.NumRec - 1) - 50
        End If
        ' The colour bands are shared by all three strength bars: 25 or more is green, -25 or less
        ' is red, and anything between is yellow.
        If fData2(0) >= 25 Then
            c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(0).FillStyle.Color1 = System.Drawing.Color.Green
        ElseIf fData2(0) <= -25 Then
            c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(0).FillStyle.Color1 = System.Drawing.Color.Red
        Else : c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(0).FillStyle.Color1 = System.Drawing.Color.Yellow
        End If

        'GROUP STRENGTH
        If Not (sGroup Is Nothing) AndAlso sGroup.Length > 0 Then
            oIndexChart = oDP.GetDPEx(sGroup, "US", "", DrasaDex.enuSymbolType.enuSymbolTypeIndex, oDP.Periodicity, oDP.Compression)
            ' fTrendIntensityIndex is reused as the output array for each call, so each indicator
            ' call's result replaces the previous one.
            If oIndexChart IsNot Nothing AndAlso oIndicators.indTrendIntensityIndex(0, oIndexChart.NumRec, oIndexChart.ArrClose, 30, 15, fTrendIntensityIndex) Then
                fData1(1) = fTrendIntensityIndex(oIndexChart.NumRec - 1) - 50
            End If
        End If
        If fData1(1) >= 25 Then
            c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(1).FillStyle.Color1 = System.Drawing.Color.Green
        ElseIf fData1(1) <= -25 Then
            c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(1).FillStyle.Color1 = System.Drawing.Color.Red
        Else : c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(1).FillStyle.Color1 = System.Drawing.Color.Yellow
        End If

        'MARKET STRENGTH
        sBarrometerSymbol = OTUtility2016.modUtilityMain.goGlobals.goIni.LoadData("Options", "MarketSymbol", "$SPX")
        If sBarrometerSymbol.Length = 0 Then
            sBarrometerSymbol = "$SPX"
        End If
        oSymbolChart = oDP.GetDPEx(sBarrometerSymbol, oDP.Country, "", DrasaDex.enuSymbolType.enuSymbolTypeStock, oDP.Periodicity, oDP.Compression)
        DrasaDex.modMain.goProcess.ProcessMajor = ""
        ' The label is cleared first, so a message appears only when this run finds a problem.
        lblNotSupported.Text = ""
        If oSymbolChart Is Nothing Then
            lblNotSupported.Text = "Market Symbol data not available"
        Else
            If oIndicators.indTrendIntensityIndex(0, oSymbolChart.NumRec, oSymbolChart.ArrClose, 30, 15, fTrendIntensityIndex) Then
                fData3(2) = fTrendIntensityIndex(oSymbolChart.NumRec - 1) - 50
            ElseIf sGroup Is Nothing OrElse sGroup.Length = 0 Then
                lblNotSupported.Text = "Group and Market Strength not supported"
            End If
        End If
        If fData3(2) >= 25 Then
            c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(2).FillStyle.Color1 = System.Drawing.Color.Green
        ElseIf fData3(2) <= -25 Then
            c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(2).FillStyle.Color1 = System.Drawing.Color.Red
        Else : c1cStrengthAnalysis.ChartGroups(0).ChartData.SeriesList(2).FillStyle.Color1 = System.Drawing.Color.Yellow
        End If
        'Set charts
        oSeries1.X.CopyDataIn((fXVals))
        oSeries2.X.CopyDataIn((fXVals))
        oSeries3.X.CopyDataIn((fXVals))
        oSeries1.Y.CopyDataIn((fData2))
        oSeries2.Y.CopyDataIn((fData1))
        oSeries3.Y.CopyDataIn((fData3))
        ' Both arrays are reduced to one element each, so the tradability bar is a single point at
        ' X = 0 whose Y defaults to 0.
        ReDim fXVals(0)
        ReDim fData1Vals(0)
        ' Both the gap counter and the R2V ratio must succeed, otherwise the bar stays 0. The
        ' value is 10 × (R2V − gaps − 5), clamped to 0..100. For example, R2V 12 and 2 gaps give
        ' 50, while R2V 8 and 4 gaps give -10, which clamps to 0.
        If oIndicators.indGapCounter(0, oDP.NumRec, oDP.ArrOpen, oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, 60, 0.5, DrasaDex.enuPriceUnit.enuPriceUnitPercent, 60, True, True, fGapCount) AndAlso oIndicators.indR2VRatio(oDP, 120, fR2VRatio) Then
            fData1Vals(0) = Math.Min(100, Math.Max(0, (10 * (fR2VRatio(oDP.NumRec - 1) - fGapCount(oDP.NumRec - 1) - 5))))
        End If
        c1cTradability.ChartGroups(0).ChartData.SeriesList(0).FillStyle.Color1 = System.Drawing.Color.Blue
        oSeries4.X.CopyDataIn((fXVals))
        oSeries4.Y.CopyDataIn((fData1Vals))

        'Calculate stats
        Call CalculateStats(oDP, oIndicators)
    End Sub
    'Calculate statistics
    Private mfCurrentSnap As Single
    ''' <summary>
    ''' Treats past bars whose snap was at least as extreme as the current one as samples. It
    ''' measures the close five bars later and the worst move in between, then averages these into
    ''' the labels.
    ''' </summary>
    Private Sub CalculateStats(ByVal oDP As DrasaDex.CNSDPBase, ByVal oIndicators As OTIndi2016.CIndicatorLib)
        Dim fCCI(-1) As Single
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim fEndPrice As Single
        Dim bDownTrend As Boolean
        Dim nProfitable As Integer
        Dim nNumTrades As Integer
        Dim fAvgAPR As Single
        Dim fAvgProfitDollar As Single
        Dim fAvgProfitPercent As Single
        Dim fAdverseExcursionPercent As Single
        Dim fAdverseExcursionDollar As Single
        Dim fPercentProfitable As Single
        Dim fEndBar As Single

        ' The snap value for the latest bar is taken from a 5-period CCI before the loop
        ' overwrites the array with snap values in place.
        If oIndicators.indCCI(0, oDP.NumRec, oDP.ArrHigh, oDP.ArrLow, oDP.ArrClose, 5, fCCI) Then
            mfCurrentSnap = SnapPotential(fCCI(oDP.NumRec - 1))
            ' bDownTrend is the same on every pass. A positive current snap selects bars with snap
            ' greater than or equal to it; zero or negative selects bars with snap less than or
            ' equal to it. The bar limit keeps j = i + 5 inside the data: with 100 bars, i stops
            ' at 93 and j at 98.
            For i = 5 To oDP.NumRec - 1
                fCCI(i) = SnapPotential(fCCI(i))
                bDownTrend = mfCurrentSnap > 0
                If CBool(IIf(bDownTrend, fCCI(i) >= mfCurrentSnap, fCCI(i) <= mfCurrentSnap)) AndAlso i < oDP.NumRec - 1 - 5 Then
                    nNumTrades = nNumTrades + 1
                    j = i + 5
                    If bDownTrend Then
                        ' When the current snap is positive, a sample counts as profitable if the
                        ' close falls over the five bars, and the profit is the drop.
                        If oDP.Close(j) < oDP.Close(i) Then
                            nProfitable = nProfitable + 1
                        End If
                        fAvgProfitDollar = fAvgProfitDollar + (oDP.Close(i) - oDP.Close(j))
                        If oDP.Close(i) >= 0 Then
                            fAvgProfitPercent = fAvgProfitPercent + (oDP.Close(i) - oDP.Close(j)) / oDP.Close(i)
                            If j <> i Then
                                ' Per-bar return for one sample: the percent move divided by the
                                ' five-bar gap. It is annualised later with NumBarsPerYear.
                                fAvgAPR = fAvgAPR + ((oDP.Close(i) - oDP.Close(j)) / oDP.Close(i)) / (j - i)
                            End If

                        End If
                    Else
                        ' When the current snap is zero or negative, the sign is reversed: a rise
                        ' counts as profitable and is the profit.
                        If oDP.Close(j) > oDP.Close(i) Then
                            nProfitable = nProfitable + 1
                        End If
                        fAvgProfitDollar = fAvgProfitDollar + (oDP.Close(j) - oDP.Close(i))
                        If oDP.Close(i) >= 0 Then
                            fAvgProfitPercent = fAvgProfitPercent + (oDP.Close(j) - oDP.Close(i)) / oDP.Close(i)
                            If j <> i Then
                                fAvgAPR = fAvgAPR + ((oDP.Close(j) - oDP.Close(i)) / oDP.Close(i)) / (j - i)
                            End If

                        End If

                    End If
                    fEndPrice = 0
                    fEndBar = 0
                    ' For each of the five following bars, this takes the larger of the move from
                    ' the previous close to the bar's high or low and the bar's range. The percent
                    ' form divides by the previous close and by the low or high. Only the maximum
                    ' over the window is kept, and it is added once per sample.
                    For k = i + 1 To j
                        If bDownTrend Then
                            fEndPrice = Math.Max(Math.Max((oDP.Close(k - 1) - oDP.High(k)) / oDP.Close(k - 1), (oDP.High(k) - oDP.Low(k)) / oDP.Low(k)), fEndPrice)
                            fEndBar = Math.Max(Math.Max(oDP.Close(k - 1) - oDP.High(k), oDP.High(k) - oDP.Low(k)), fEndBar)
                        Else
                            fEndPrice = Math.Max(Math.Max((oDP.Close(k - 1) - oDP.Low(k)) / oDP.Close(k - 1), (oDP.High(k) - oDP.Low(k)) / oDP.High(k)), fEndPrice)
                            fEndBar = Math.Max(Math.Max(oDP.Close(k - 1) - oDP.Low(k), oDP.High(k) - oDP.Low(k)), fEndBar)
                        End If
                    Next k
                    fAdverseExcursionDollar = fAdverseExcursionDollar + fEndBar
                    fAdverseExcursionPercent = fAdverseExcursionPercent + fEndPrice
                End If
            Next i
        End If
        ' With no samples, every average stays 0 and is shown as 0. Percent figures are scaled by
        ' 100; for example, 7 profitable out of 10 gives 70.
        If nNumTrades > 0 Then
            fAvgProfitDollar = Math.Round(fAvgProfitDollar / nNumTrades, 2)
            fAvgProfitPercent = Math.Round((fAvgProfitPercent * 100) / nNumTrades, 2)
            fAdverseExcursionDollar = Math.Round(fAdverseExcursionDollar / nNumTrades, 2)
            fAdverseExcursionPercent = Math.Round((fAdverseExcursionPercent * 100) / nNumTrades, 2)
            fPercentProfitable = Math.Round((nProfitable * 100) / nNumTrades, 2)
            ' As an example, a summed per-bar return of 0.02 over 4 samples with 250 bars per year
            ' gives 0.02 × 100 × 250 / 4 = 125. If TradePeriod is Nothing, the raw sum is shown
            ' unscaled and unrounded.
            If (oDP.TradePeriod(oDP.Periodicity, oDP.Compression) IsNot Nothing) Then
                fAvgAPR = Math.Round(((fAvgAPR * 100 * oDP.TradePeriod(oDP.Periodicity, oDP.Compression).NumBarsPerYear) / nNumTrades), 2)
            End If

        End If
        ' Each label text goes through the localization helper TL, with the computed value passed
        ' as the %1 argument.
        lblNumTrades.Text = DrasaDex.modLocalize.TL("Number of Samples: %1", nNumTrades)
        lblProfTrades.Text = DrasaDex.modLocalize.TL("Profitable Samples: %1", nProfitable)
        lblPercentProf.Text = DrasaDex.modLocalize.TL("Percent Profitable: %1%", fPercentProfitable)
        lblCompAPR.Text = DrasaDex.modLocalize.TL("Composite APR: %1%", fAvgAPR)
        lblAvgProfitDollar.Text = DrasaDex.modLocalize.TL("Avg Profit ($) %1", fAvgProfitDollar)
        lblAvgProfitPercent.Text = DrasaDex.modLocalize.TL("Avg Profit (%): %1", fAvgProfitPercent)
        lblAdverseExcursionDollar.Text = DrasaDex.modLocalize.TL("Adverse Excursion ($): %1", fAdverseExcursionDollar)
        lblAdvExcursionPercent.Text = DrasaDex.modLocalize.TL("Adverse Excursion (%): %1", fAdverseExcursionPercent)


        'Set snap potential chart
        c1cSnapPotential.ChartGroups(0).ChartData.SeriesList.Clear()
        c1cSnapPotential.ChartGroups(0).ChartData.SeriesList.Clear()
        ' The snap chart is rebuilt as one bar at X = 1 whose height is mfCurrentSnap and whose
        ' colour comes from SnapColor.
        Dim oPSeries As C1.Win.C1Chart.ChartDataSeries = c1cSnapPotential.ChartGroups(0).ChartData.SeriesList.AddNewSeries
        c1cSnapPotential.ChartGroups(0).ChartData.SeriesList(0).FillStyle.Color1 = SnapColor()
        Dim fX(0) As Single
        Dim fY(0) As Single
        fX(0) = 1
        fY(0) = mfCurrentSnap
        oPSeries.X.CopyDataIn(fX)
        oPSeries.Y.CopyDataIn(fY)
        'Adjust arrows
        lblSummary.Text = ""
        lblDescription.Text = ""
        ' 50 or more reads as bearish and 80 or more as strong bearish. -50 or less reads as
        ' bullish and -80 or less as strong bullish. An empty summary after both checks means the
        ' value lies strictly between -50 and 50, which is neutral.
        If mfCurrentSnap >= 50 Then
            If mfCurrentSnap >= 80 Then
                lblSummary.Text = "Strong Bearish Snap Potential"
                lblDescription.Text = "This stock has moved significantly away" & vbCrLf & _
                                      "from its typical pricing." & vbCrLf & _
                                      "This is a strong indication of an imminent" & vbCrLf & _
                                      "bearish snap."
            Else
                lblSummary.Text = "Bearish Snap Potential"
                lblDescription.Text = "This stock is showing signs of an" & vbCrLf & _
                                      "overextension that could lead to a" & vbCrLf & _
                                      "bearish snap in the near future."
            End If
        End If
        If mfCurrentSnap <= -50 Then
            If mfCurrentSnap <= -80 Then
                lblSummary.Text = "Strong Bullish Snap Potential"
                lblDescription.Text = "This stock has moved significantly" & vbCrLf & _
                                      "away from its typical pricing." & vbCrLf & _
                                      "This is a strong indication of an" & vbCrLf & _
                                      "imminent bullish snap."
            Else
                lblSummary.Text = "Bullish Snap Potential"
                lblDescription.Text = "This stock is showing signs of a pullback" & vbCrLf & _
                                      "that could lead to a bullish snap in the" & vbCrLf & _
                                      "near future."
            End If
        End If
        If lblSummary.Text.Length = 0 Then
            lblSummary.Text = "Neutral"
            lblDescription.Text = "Buying and selling are currently balanced."
        End If
        ' Arrow size scales with |mfCurrentSnap| against half the chart height. With a chart
        ' height of 300 and a snap of 80, the down arrow is 80 × 117 / 100 ≈ 94 high and its top
        ' is 150 + 24 − 98 = 76. The up arrow's top is 174. Refresh forces the Paint handlers to
        ' run with the new sizes.
        Me.picDownArrow.Height = Math.Abs(mfCurrentSnap) * ((c1cSnapPotential.Height / 2) - 33) / 100
        Me.picDownArrow.Top = CInt(c1cSnapPotential.Height / 2) + 24 - CInt(Math.Abs(mfCurrentSnap) * ((c1cSnapPotential.Height / 2) - 28) / 100)
        Me.picUpArrow.Height = Math.Abs(mfCurrentSnap) * ((c1cSnapPotential.Height / 2) - 28) / 100
        Me.picUpArrow.Top = CInt(c1cSnapPotential.Height / 2) + 24
        Me.picUpArrow.Refresh()
        Me.picDownArrow.Refresh()
    End Sub
    ''' <summary>
    ''' Divides CCI by 1.5 and clamps the result to -100..100. A CCI of 120 gives 80; a CCI of -200
    ''' gives -133, which clamps to -100.
    ''' </summary>
    Private Function SnapPotential(ByVal fCCI As Single) As Single
        SnapPotential = Math.Min(100, Math.Max(-100, fCCI / 1.5))
    End Function
    ''' <summary>
    ''' Red stays 255 for positive values while green shrinks: 100 gives pure red and 40 gives (255,
    ''' 153, 0). For zero or negative values green stays 255 while red shrinks: 0 gives yellow and
    ''' -100 gives pure green. This follows the meter's red, yellow, green gradient.
    ''' </summary>
    Private Function SnapColor() As System.Drawing.Color
        If mfCurrentSnap > 0 Then
            SnapColor = System.Drawing.Color.FromArgb(255, 255 * (1 - (mfCurrentSnap / 100)), 0)
        Else
            SnapColor = System.Drawing.Color.FromArgb(255 * (1 + (mfCurrentSnap / 100)), 255, 0)
        End If

    End Function

    ''' <summary>
    ''' Below 50 the box collapses to height 0 and nothing is drawn. At 50 or more, a 10-pixel line
    ''' is drawn down the box at x = 20, with the arrow head at its bottom end.
    ''' </summary>
    Private Sub picDownArrow_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picDownArrow.Paint
        Dim sNativeError As String = ""
        Try
            Dim myPen As System.Drawing.Pen
            If mfCurrentSnap < 50 Then
                picDownArrow.Height = 0
                Exit Sub
            Else
                myPen = New System.Drawing.Pen(SnapColor(), 10)
                myPen.EndCap = Drawing2D.LineCap.ArrowAnchor
                e.Graphics.DrawLine(myPen, 20, 0, 20, picDownArrow.Height)
                myPen.Dispose()
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Above -50 the box collapses to height 0. At -50 or less, a line is drawn from the computed
    ''' start point up to y = 0, so the arrow head points upward.
    ''' </summary>
    Private Sub picUpArrow_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picUpArrow.Paint
        Dim sNativeError As String = ""
        Try
            Dim myPen As System.Drawing.Pen
            If mfCurrentSnap > -50 Then
                picUpArrow.Height = 0
                Exit Sub
            Else
                myPen = New System.Drawing.Pen(SnapColor(), 10)
                myPen.EndCap = Drawing2D.LineCap.ArrowAnchor
                e.Graphics.DrawLine(myPen, 20, CInt(picUpArrow.Bottom - ((c1cSnapPotential.Height / 2) - 16)), 20, 0)
                myPen.Dispose()
            End If
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' The line is centred on x = 0, so only about half of the 35-pixel pen width falls inside the
    ''' box. The top half fades from red to yellow and the bottom half from yellow to green.
    ''' </summary>
    Private Sub picMeter_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picMeter.Paint
        Dim sNativeError As String = ""
        Try
            Dim nWidth As Integer = 35
            Dim oBrush As Drawing2D.LinearGradientBrush
            Dim myPen As System.Drawing.Pen
            'Top half: red to yellow
            oBrush = New Drawing2D.LinearGradientBrush(New Point(0, 0), New Point(0, CInt(picMeter.Height / 2)), Color.Red, Color.Yellow)
            myPen = New System.Drawing.Pen(oBrush, nWidth)
            e.Graphics.DrawLine(myPen, New Point(0, 0), New Point(0, CInt(picMeter.Height / 2)))
            myPen.Dispose()
            oBrush.Dispose()

            'Bottom half: yellow to green
            oBrush = New Drawing2D.LinearGradientBrush(New Point(0, CInt(picMeter.Height / 2)), New Point(0, picMeter.Height), Color.Yellow, Color.Green)
            myPen = New System.Drawing.Pen(oBrush, nWidth)
            e.Graphics.DrawLine(myPen, New Point(0, CInt(picMeter.Height / 2)), New Point(0, picMeter.Height))
            myPen.Dispose()
            oBrush.Dispose()
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' The Try block is empty and the method has no Handles clause, so calling it does nothing.
    ''' </summary>
    Private Sub Me_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sNativeError As String = ""
        Try
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

End Class
