' Works out the on-screen layout of a chart: how big the title bar, toolbar, date band, price
' scale, Fibonacci columns, chevron column, indicator plots, volume and signal strips should be,
' and where each one sits. CalculateAreas first sizes elements by calling the Draw routines with
' False and using the sizes they return. It then records a device rectangle for every area through
' SetChartScale, and after that a user-coordinate range for each. CalculateControlArea places the
' window buttons. CreatePictureScales must run after the layout is stored in matScales, because it
' turns that stored geometry into drawing scales on moPicture.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports ZalneVo
Imports OTToolBars2016
Imports OTUIControls2016
Imports OTUtility2016
Imports OTIndicators2016
Imports OTPatternEngine2016
Imports OTVotingEngine2016
Imports OTOmniVestAPI2016

Imports System.Windows.Forms
Imports System.Web
Imports System.Drawing
Imports System.Runtime.InteropServices.Marshal
Imports System.Object

Imports System.ServiceModel

Partial Public Class CChart
    Implements DrasaDex.INSChart
    Implements DrasaDex.IOTGraph
    Implements DrasaDex.IOTDataNotify
    Implements DrasaDex.IOTAnalyzeNotify
    Implements DrasaDex.IOTPicture
    Implements DrasaDex.IOTGraphManager
    Implements DrasaDex.IOTGraphNotify
    Implements System.IDisposable

#Region " Properties "

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#End Region

#Region " Methods "

    Private Sub CalculateAreas(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal fMinPrice As Single, ByVal fMaxPrice As Single, ByVal fClosePrice As Single, ByVal fMaxVolume As Single, ByVal lStartTBO As Integer, ByVal lEndTBO As Integer, ByVal bForceLongButtons As Boolean)
        Dim bShortButtons As Boolean
        Dim fBidAskWidth As Single
        Dim fRight As Single
        Dim fPlotY As Single
        Dim nPlot As Integer
        Dim nLastLock As enuChartArea
        ' Horizontal padding added to most toolbar button widths: 17 pixels scaled by the
        ' horizontal pixel size.
        Dim nButtonPadding As Integer = CInt(17 * mfOnePixelSizeX)

        ' Every text measurement below goes through moPicture, so without it no layout is computed
        ' and the stored areas keep their previous values.
        If moPicture Is Nothing Then
            Return
        End If

        Dim nDateHeight As Integer
        Dim nToolbarHeight As Integer
        Dim nTitleHeight As Integer
        Dim nSignalsHeight As Integer
        Dim nChevronWidth As Integer
        Dim nMinScaleWidth As Integer
        Dim nFibLTWidth As Integer
        Dim nFibMTWidth As Integer
        Dim nFibSTWidth As Integer

        Dim nScaleWidth As Integer
        ' DrawVolumeScale is called with False and only its returned width is used. It feeds the
        ' shared scale-column width below.
        Dim nVolumeScaleWidth As Integer = CInt(DrawVolumeScale(False, fMaxVolume))

        nTitleHeight = CInt(DrawTitle(False))
        ' Clamps the title height to at least 14 scaled pixels, even when the measured title is
        ' shorter.
        nTitleHeight = CInt(TIIf(nTitleHeight < 14 * mfOnePixelSizeY, 14 * mfOnePixelSizeY, CSng(nTitleHeight)))
        ' The toolbar row is two scaled pixels taller than the title. In OmniVest mode it is zero,
        ' so every area positioned with nToolbarHeight moves up into its place.
        nToolbarHeight = nTitleHeight + CInt(2 * mfOnePixelSizeY)
        If modUtilityMain.goGlobals.Mode = DrasaDex.enuMode.enuModeOmniVest Then
            nToolbarHeight = 0
        End If

        nDateHeight = CInt(DrawDateScale(lStartTBO, lEndTBO, False, False, fWidth))
        ' The date band gets at least 30 scaled pixels.
        nDateHeight = CInt(TIIf(nDateHeight < 30 * mfOnePixelSizeY, 30 * mfOnePixelSizeY, CSng(nDateHeight)))

        ' The price scale is measured against the height left after the title, the date band and
        ' the matPlotInfo(3) share of the total height. The price and volume scales share one
        ' column, so the wider of the two wins.
        nScaleWidth = CInt(DrawPriceScale(False, True, fHeight - nTitleHeight - nDateHeight - fHeight * matPlotInfo(3).fHeightPercent, fMinPrice, fMaxPrice, fClosePrice, True))
        nScaleWidth = TIIf(nVolumeScaleWidth > nScaleWidth, nVolumeScaleWidth, nScaleWidth)

        ' Floor for the scale column, derived from the title height. For example, a title of 14
        ' gives 3 * 12 + 1 = 37.
        nMinScaleWidth = 3 * (nTitleHeight - 2) + 1
        nScaleWidth = TIIf(nScaleWidth > nMinScaleWidth, nScaleWidth, nMinScaleWidth)

        ' The signals strip is a fixed 14 units high and is not scaled by mfOnePixelSizeY.
        nSignalsHeight = TIIf(mbSignalsVisible, 14, 0)

        ' Each enabled Fibonacci term (short, medium, long) adds a 12-pixel column. A disabled
        ' term contributes 0.
        nFibSTWidth = CInt(TIIf(OTPatternEngine2016.modMain.goPatternMgr.FibonacciEnabled(DrasaDex.enuTerm.enuTermShort), 12 * mfOnePixelSizeX, 0.0F))
        nFibMTWidth = CInt(TIIf(OTPatternEngine2016.modMain.goPatternMgr.FibonacciEnabled(DrasaDex.enuTerm.enuTermMedium), 12 * mfOnePixelSizeX, 0.0F))
        nFibLTWidth = CInt(TIIf(OTPatternEngine2016.modMain.goPatternMgr.FibonacciEnabled(DrasaDex.enuTerm.enuTermLong), 12 * mfOnePixelSizeX, 0.0F))

        If moDP Is Nothing Then
            nChevronWidth = 0
        Else
            nChevronWidth = modUtilityMain.goBrokerManager.ChevronAreaWidth(msChartID, Me, moDP)
        End If

        ' With the scale on the right, the reserved offset covers the wider of the scale and
        ' chevron columns plus all Fibonacci columns. For example, scale 50, chevron 60 and two
        ' enabled terms give 60 + 24 = 84. With the scale on the left, only the scale width
        ' counts. A larger user offset overrides this.
        mnMinPriceAreaPixelOffset = TIIf(mbScaleAtLeft, nScaleWidth, Math.Max(nScaleWidth, nChevronWidth)) + TIIf(mbScaleAtLeft, 0, nFibSTWidth + nFibMTWidth + nFibLTWidth)
        If mnUserPriceAreaPixelOffset > mnMinPriceAreaPixelOffset Then
            mnMinPriceAreaPixelOffset = mnUserPriceAreaPixelOffset
        End If

        Dim nWidth As Integer
        Dim nPeriodWidth As Integer
        Dim oPeriod As OTUtility2016.CPeriod
        Dim sTemplate As String

        ' Listeners are notified when the price-area offset or the total Fibonacci width differs
        ' from its last value. Only the Fibonacci width is stored here.
        If Not (MinPriceAreaPixelOffset = mnPriceAreaPixelOffset) Or Not (mnFibAreaPixelWidth = nFibSTWidth + nFibMTWidth + nFibLTWidth) Then
            mnFibAreaPixelWidth = nFibSTWidth + nFibMTWidth + nFibLTWidth
            RaiseEvent ScaleWidthChanged()
        End If

        ' If the current price-area offset exceeds the measured scale, the scale column is widened
        ' to fill it, excluding the Fibonacci columns when the scale is on the right.
        If mnPriceAreaPixelOffset > nScaleWidth Then
            nScaleWidth = mnPriceAreaPixelOffset - TIIf(mbScaleAtLeft, 0, nFibSTWidth + nFibMTWidth + nFibLTWidth)
        End If

        ' Unless forced, the method first lays everything out with long button labels by calling
        ' itself with True; that call does not recurse further. ShortButtons is then consulted
        ' against that stored layout, and the layout is redone with the chosen labels.
        If bForceLongButtons Then
            bShortButtons = False
        Else
            CalculateAreas(fX, fY, fWidth, fHeight, fMinPrice, fMaxPrice, fClosePrice, fMaxVolume, lStartTBO, lEndTBO, True)
            bShortButtons = ShortButtons()
        End If

        If Not mbTitlebarVisible Then
            ' A hidden title becomes -1 rather than 0. Every later area anchored at fY +
            ' nTitleHeight therefore starts one unit above fY.
            nTitleHeight = -1
        End If

        ' Areas are given by their bottom edge and a negative height. The title band runs from fY
        ' + nTitleHeight upward by nTitleHeight.
        SetChartScale(enuChartArea.enuChartAreaTitle, False, False, fX, fY + nTitleHeight, fWidth, -nTitleHeight)
        SetChartScale(enuChartArea.enuChartAreaTitlePure, False, False, fX, fY + nTitleHeight, fWidth - nScaleWidth - 2, -nTitleHeight)

        ' Toolbar buttons are packed right to left. fRight starts at the right edge, and each
        ' visible button moves it left by its width plus a 3-unit gap. A hidden button gets width
        ' 0 at the current fRight.
        fRight = fX + fWidth
        If moPicture Is Nothing Then
            Return
        End If

        nWidth = CInt(moPicture.TextWidth(TIIf(bShortButtons, " S ", " Scale ")) + nButtonPadding)
        If mbLockAutoScaleVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockAutoScale, False, False, fRight, fY + nTitleHeight + nToolbarHeight, nWidth, -nToolbarHeight)

        nWidth = CInt(moPicture.TextWidth(TIIf(bShortButtons, TL(" G "), TL(" Group "))) + nButtonPadding)
        If mbLockGroupVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        ' This and several following buttons take their vertical origin from entries already
        ' stored in matScales, not from fY.
        SetChartScale(enuChartArea.enuChartAreaLockGroup, False, False, fRight, matScales(61).tDevScale.fOriginY, nWidth, -nToolbarHeight)

        nWidth = CInt(moPicture.TextWidth(" 0 "))
        If mbLockSynchVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockSynchronization, False, False, fRight, matScales(60).tDevScale.fOriginY, nWidth, -nToolbarHeight)

        nWidth = CInt(moPicture.TextWidth(" " & LockSymbolText(bShortButtons) & " ") + nButtonPadding)
        If mbLockSymbolVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockSymbol, False, False, fRight, matScales(59).tDevScale.fOriginY, nWidth, -nToolbarHeight)

        nWidth = CInt(moPicture.TextWidth(If(mbLockLeftDate, " L ", " N ")))
        If mbLockLeftDateVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockLeftDate, False, False, fRight, matScales(60).tDevScale.fOriginY, nWidth, -nToolbarHeight)

        ' The period text comes from the data provider's period when one exists, otherwise from
        ' the stored periodicity and compression.
        If moDP IsNot Nothing Then
            oPeriod = New OTUtility2016.CPeriod(CType(moDP.Period, OTUtility2016.CPeriod))
        Else
            oPeriod = OTUtility2016.CProfile.GetPeriod(mnPeriodicity, mnCompression)
        End If
        If oPeriod IsNot Nothing Then
            nWidth = CInt(moPicture.TextWidth("  " & oPeriod.ShortDescriptionTL & " "))
        End If
        nPeriodWidth = CInt(moPicture.TextWidth(TIIf(bShortButtons, " P ", " Period ")))
        ' The period button shows the generic " P "/" Period " label while the timeframe is
        ' unlocked. When it is locked, it is sized to the period's short description.
        nWidth = TIIf(Not mbLockTimeFrame, nPeriodWidth, nWidth) + nButtonPadding
        If mbLockTimeframeVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockTimeFrame, False, False, fRight, matScales(60).tDevScale.fOriginY, nWidth, -nToolbarHeight)

        nWidth = CInt(moPicture.TextWidth(TIIf(bShortButtons, " Z ", " Zoom ")))
        If mbLockZoomVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockZoom, False, False, fRight, fY + nTitleHeight + nToolbarHeight, nWidth, -nToolbarHeight)

        nWidth = CInt(moPicture.TextWidth(TIIf(bShortButtons, " T ", " Trade "))) + nButtonPadding
        If mbLockTradeVisible Then
            fRight = fRight - nWidth - 3
        Else
            nWidth = 0
        End If
        SetChartScale(enuChartArea.enuChartAreaLockTrade, False, False, fRight, fY + nTitleHeight + nToolbarHeight, nWidth, -nToolbarHeight)

        ' The template label is anchored at the left edge, fX, rather than packed with the lock
        ' buttons. Custom and strategy templates show a fixed label, and any other template shows
        ' its name.
        If moTemplate.Custom Then
            sTemplate = TIIf(bShortButtons, TL(" T: (custom) "), TL(" Template: (custom) "))
        ElseIf moTemplate.StrategyTemplate Then
            sTemplate = TIIf(bShortButtons, TL(" T: (strategy) "), TL(" Template: (strategy) "))
        Else
            sTemplate = TIIf(bShortButtons, TL(" T: %1 ", moTemplate.Name), TL(" Template: %1 ", moTemplate.Name))
        End If
        nWidth = CInt(moPicture.TextWidth(sTemplate)) + nButtonPadding
        SetChartScale(enuChartArea.enuChartAreaTemplate, False, False, fX, fY + nTitleHeight + nToolbarHeight, nWidth + 3, -nToolbarHeight)

        ' The visible lock flags are checked in placement order, so the last visible one is the
        ' leftmost button. If none is visible, the auto-scale lock position is used.
        nLastLock = enuChartArea.enuChartAreaLockAutoScale
        If mbLockGroupVisible Then
            nLastLock = enuChartArea.enuChartAreaLockGroup
        End If
        If mbLockSynchVisible Then
            nLastLock = enuChartArea.enuChartAreaLockSynchronization
        End If
        If mbLockSymbolVisible Then
            nLastLock = enuChartArea.enuChartAreaLockSymbol
        End If
        If mbLockLeftDateVisible Then
            nLastLock = enuChartArea.enuChartAreaLockLeftDate
        End If
        If mbLockTimeframeVisible Then
            nLastLock = enuChartArea.enuChartAreaLockTimeFrame
        End If
        If mbLockZoomVisible Then
            nLastLock = enuChartArea.enuChartAreaLockZoom
        End If
        If mbLockTradeVisible Then
            nLastLock = enuChartArea.enuChartAreaLockTrade
        End If

        ' The bid/ask strip fills the gap between the template label (nWidth still holds its
        ' width) and the leftmost lock button. For example, fX = 0, lock at 400 and template 120
        ' give 400 - 15 - 120 = 265. Any result below 1 becomes -1.
        fBidAskWidth = matScales(nLastLock).tDevScale.fOriginX - fX - 15 - nWidth
        If fBidAskWidth < 1 Then
            fBidAskWidth = -1
        End If
        SetChartScale(enuChartArea.enuChartAreaBidAsk, False, False, fX + nWidth + 3 - 4, fY + nTitleHeight + nToolbarHeight, fBidAskWidth, -nToolbarHeight)

        ' The height left for the price, plot and volume panes is passed to FixFullPlotSize before
        ' the matPlotInfo heights are read below.
        mfTotalUsableHeight = fHeight - nTitleHeight - nToolbarHeight - nDateHeight - nSignalsHeight
        FixFullPlotSize(mfTotalUsableHeight)

        ' The price pane sits directly under the date band. Its width subtracts the scale column,
        ' the chevron column (left-scale case only), all Fibonacci columns and both margins.
        SetChartScale(enuChartArea.enuChartAreaPrice, False, False, fX + mfLeftMargin + TIIf(mbScaleAtLeft, nScaleWidth, 0), fY + nTitleHeight + nToolbarHeight + nDateHeight + matPlotInfo(1).nHeight, fWidth - nScaleWidth - TIIf(mbScaleAtLeft, nChevronWidth, 0) - nFibSTWidth - nFibMTWidth - nFibLTWidth - mfLeftMargin - mfRightMargin, -1 * matPlotInfo(1).nHeight)
        ' The Fibonacci columns sit in short, medium, long order, ending at the scale or chevron
        ' column. In the left-scale case with the default Fibonacci width, they shift right by
        ' mfRightMargin - 12 when that margin is at least 12. Their vertical extent is copied from
        ' matScales(1).
        SetChartScale(enuChartArea.enuChartAreaFibST, False, False, fX + fWidth - TIIf(mbScaleAtLeft, nChevronWidth, nScaleWidth) - nFibLTWidth - nFibMTWidth - nFibSTWidth + TIIf(mbScaleAtLeft And FibonacciWidth = mnFIBAREAWIDTHPX, TIIf(12 > mfRightMargin, 0.0F, mfRightMargin - 12), 0.0F), matScales(1).tDevScale.fOriginY, nFibSTWidth, matScales(1).tDevScale.fHeight)
        SetChartScale(enuChartArea.enuChartAreaFibMT, False, False, fX + fWidth - TIIf(mbScaleAtLeft, nChevronWidth, nScaleWidth) - nFibLTWidth - nFibMTWidth + TIIf(mbScaleAtLeft And FibonacciWidth = mnFIBAREAWIDTHPX, TIIf(12 > mfRightMargin, 0.0F, mfRightMargin - 12), 0.0F), matScales(1).tDevScale.fOriginY, nFibMTWidth, matScales(1).tDevScale.fHeight)
        SetChartScale(enuChartArea.enuChartAreaFibLT, False, False, fX + fWidth - TIIf(mbScaleAtLeft, nChevronWidth, nScaleWidth) - nFibLTWidth + TIIf(mbScaleAtLeft And FibonacciWidth = mnFIBAREAWIDTHPX, TIIf(12 > mfRightMargin, 0.0F, mfRightMargin - 12), 0.0F), matScales(1).tDevScale.fOriginY, nFibLTWidth, matScales(1).tDevScale.fHeight)
        ' The price-scale column sits at the left edge or the right edge, depending on
        ' mbScaleAtLeft.
        SetChartScale(enuChartArea.enuChartAreaPriceScale, False, False, fX + TIIf(mbScaleAtLeft, 0.0F, fWidth - nScaleWidth), matScales(1).tDevScale.fOriginY, nScaleWidth, matScales(1).tDevScale.fHeight)
        SetChartScale(enuChartArea.enuChartAreaChevron, False, False, fX + fWidth - TIIf(mbScaleAtLeft, nChevronWidth, nScaleWidth), matScales(1).tDevScale.fOriginY, nChevronWidth, matScales(1).tDevScale.fHeight)
        SetChartScale(enuChartArea.enuChartAreaInformationLink, False, False, fX + fWidth - TIIf(mbScaleAtLeft, nChevronWidth, nScaleWidth) + 4, fY + nTitleHeight + nToolbarHeight + 2, 12, 12)

        ' The full-plot stack rests just above the volume and signal strips at the bottom of the
        ' chart.
        SetChartScale(enuChartArea.enuChartAreaFullPlot, False, False, matScales(1).tDevScale.fOriginX, fY + fHeight - matPlotInfo(3).nHeight - nSignalsHeight, matScales(1).tDevScale.fWidth, -matPlotInfo(6).nHeight)
        SetChartScale(enuChartArea.enuChartAreaFullPlotScale, False, False, matScales(2).tDevScale.fOriginX, matScales(6).tDevScale.fOriginY, nScaleWidth, matScales(6).tDevScale.fHeight)

        If mnNumFullPlots > 0 Then
            fPlotY = fY + fHeight - matPlotInfo(3).nHeight - nSignalsHeight
            ' Visible plots 17 to 32 are stacked upward, each starting where the previous one
            ' ended. Each plot's scale area is plot + 16, so plot 20 pairs with area 36.
            For nPlot = 17 To 32
                If matPlotInfo(nPlot).bVisible Then
                    SetChartScale(CType(nPlot, enuChartArea), False, False, matScales(1).tDevScale.fOriginX, fPlotY, matScales(1).tDevScale.fWidth, -matPlotInfo(nPlot).nHeight)
                    SetChartScale(CType(33 + nPlot - 17, enuChartArea), False, False, matScales(2).tDevScale.fOriginX, matScales(nPlot).tDevScale.fOriginY, nScaleWidth, matScales(nPlot).tDevScale.fHeight)
                    fPlotY -= matPlotInfo(nPlot).nHeight
                End If
            Next
        End If

        ' The volume strip ends 1 unit above the signals (2 when signals show), and its height is
        ' two units less than the matPlotInfo(3) height.
        SetChartScale(enuChartArea.enuChartAreaVolume, False, False, matScales(1).tDevScale.fOriginX, fY + fHeight - TIIf(mbSignalsVisible, 2, 1) - nSignalsHeight, matScales(1).tDevScale.fWidth, -matPlotInfo(3).nHeight + 2)
        SetChartScale(enuChartArea.enuChartAreaVolumeScale, False, False, matScales(2).tDevScale.fOriginX, matScales(3).tDevScale.fOriginY, nScaleWidth, matScales(3).tDevScale.fHeight)
        SetChartScale(enuChartArea.enuChartAreaDates, False, False, matScales(1).tDevScale.fOriginX, fY + nTitleHeight + nToolbarHeight + nDateHeight, matScales(1).tDevScale.fWidth, -nDateHeight)
        SetChartScale(enuChartArea.enuChartAreaSignals, False, False, matScales(1).tDevScale.fOriginX, fY + fHeight - 1, matScales(1).tDevScale.fWidth, -nSignalsHeight)

        ' Window buttons are placed using the possibly -1 title height.
        CalculateControlArea(fX, fY, fWidth, fHeight, nTitleHeight)

        ' From here on, user-coordinate ranges are assigned to the areas whose device rectangles
        ' were set above. Areas without real data get a unit range of 0 to 1.
        SetChartScale(enuChartArea.enuChartAreaZMin, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaTitle, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaTitlePure, True, False, 0, 0, 1, 1)
        ' Bar indices are centred in unit slots. For start 100 and end 149, the range begins at
        ' 99.5 with width 50, so bar 100 spans 99.5 to 100.5.
        SetChartScale(enuChartArea.enuChartAreaDates, True, False, lStartTBO - 0.5F, 0, lEndTBO - lStartTBO + 1, 1)
        ' Price-aligned areas map fMinPrice to fMaxPrice vertically and honour the log setting.
        ' The volume areas below stay linear.
        SetChartScale(enuChartArea.enuChartAreaPrice, True, mbLogScale, lStartTBO - 0.5F, fMinPrice, lEndTBO - lStartTBO + 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaFibST, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaFibMT, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaFibLT, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaPriceScale, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaChevron, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaInformationLink, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        SetChartScale(enuChartArea.enuChartAreaStops, True, mbLogScale, 0, fMinPrice, 1, fMaxPrice - fMinPrice)
        ' Volume runs from 0 to the maximum volume times mfVOLUMESLACK, leaving headroom above the
        ' tallest bar.
        SetChartScale(enuChartArea.enuChartAreaVolume, True, False, lStartTBO - 0.5F, 0, lEndTBO - lStartTBO + 1, fMaxVolume * mfVOLUMESLACK)
        SetChartScale(enuChartArea.enuChartAreaVolumeScale, True, False, 0, 0, 1, fMaxVolume * mfVOLUMESLACK)
        SetChartScale(enuChartArea.enuChartAreaSignals, True, False, lStartTBO - 0.5F, 0, lEndTBO - lStartTBO + 1, 1)
        ' Full plots share a fixed vertical range from -1 to +1 (origin -1, height 2).
        SetChartScale(enuChartArea.enuChartAreaFullPlot, True, False, lStartTBO - 0.5F, -1, lEndTBO - lStartTBO + 1, 2)
        SetChartScale(enuChartArea.enuChartAreaFullPlotScale, True, False, 0, -1, 1, 2)
        SetChartScale(enuChartArea.enuChartAreaControlsMinimize, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaControlsRestore, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaControlsMaximize, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaControlsClose, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaTemplate, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaBidAsk, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockZoom, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockSymbol, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockSynchronization, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockLeftDate, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockTimeFrame, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockAutoScale, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockGroup, True, False, 0, 0, 1, 1)
        SetChartScale(enuChartArea.enuChartAreaLockTrade, True, False, 0, 0, 1, 1)
    End Sub

    ''' <summary>
    ''' Places the close, maximize, restore and minimize buttons right to left inside the title
    ''' band. Each step is title height - 2, and each button is title height - 3 wide. Buttons
    ''' skipped for the current window state are not written here and keep earlier geometry.
    ''' </summary>
    Private Sub CalculateControlArea(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nPixelHeightTitleArea As Integer)
        Dim nButton As Integer = 1

        ' Close is always placed first, at the far right.
        SetChartScale(enuChartArea.enuChartAreaControlsClose, False, False, fX + fWidth - nButton * (nPixelHeightTitleArea - 2), fY + nPixelHeightTitleArea, nPixelHeightTitleArea - 3, -nPixelHeightTitleArea)

        ' Maximize is dropped when already maximized, restore when normal, and minimize when
        ' minimized. In the Normal state, close, maximize and minimize occupy slots 1 to 3.
        If mnWindowState <> FormWindowState.Maximized Then
            nButton = nButton + 1
            SetChartScale(enuChartArea.enuChartAreaControlsMaximize, False, False, fX + fWidth - nButton * (nPixelHeightTitleArea - 2), fY + nPixelHeightTitleArea, nPixelHeightTitleArea - 3, -nPixelHeightTitleArea)
        End If

        If mnWindowState <> FormWindowState.Normal Then
            nButton = nButton + 1
            SetChartScale(enuChartArea.enuChartAreaControlsRestore, False, False, fX + fWidth - nButton * (nPixelHeightTitleArea - 2), fY + nPixelHeightTitleArea, nPixelHeightTitleArea - 3, -nPixelHeightTitleArea)
        End If

        If mnWindowState <> FormWindowState.Minimized Then
            nButton = nButton + 1
            SetChartScale(enuChartArea.enuChartAreaControlsMinimize, False, False, fX + fWidth - nButton * (nPixelHeightTitleArea - 2), fY + nPixelHeightTitleArea, nPixelHeightTitleArea - 3, -nPixelHeightTitleArea)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds moPicture's drawing scales from the geometry stored in matScales, so it must follow
    ''' CalculateAreas.
    ''' </summary>
    Private Sub CreatePictureScales()
        If moPicture Is Nothing Then
            Return
        End If

        ' A zero handle means no scale exists. Each handle is reset to 0 after destruction so a
        ' later call cannot destroy it twice.
        If mlBarScale <> 0 Then
            moPicture.DestroyScale(mlBarScale)
            mlBarScale = 0
        End If
        If mlVolumeScale <> 0 Then
            moPicture.DestroyScale(mlVolumeScale)
            mlVolumeScale = 0
        End If
        If mlPriceScale <> 0 Then
            moPicture.DestroyScale(mlPriceScale)
            mlPriceScale = 0
        End If
        If mlPriceGridScale <> 0 Then
            moPicture.DestroyScale(mlPriceGridScale)
            mlPriceGridScale = 0
        End If
        If mlSignalsScale <> 0 Then
            moPicture.DestroyScale(mlSignalsScale)
            mlSignalsScale = 0
        End If
        If mlPlotScale <> 0 Then
            moPicture.DestroyScale(mlPlotScale)
            mlPlotScale = 0
        End If

        ' Each scale receives origin plus height and the negated height, which flips the vertical
        ' direction of the stored rectangle for moPicture.
        mlBarScale = moPicture.CreateUserDevScaleEx(mbLogScale, matScales(1).tDevScale.fOriginX, matScales(1).tDevScale.fOriginY + matScales(1).tDevScale.fHeight, matScales(1).tDevScale.fWidth, -matScales(1).tDevScale.fHeight, matScales(1).tUserScale.fOriginX, matScales(1).tUserScale.fOriginY, matScales(1).tUserScale.fWidth, matScales(1).tUserScale.fHeight)
        mlVolumeScale = moPicture.CreateUserDevScale(matScales(3).tDevScale.fOriginX, matScales(3).tDevScale.fOriginY + matScales(3).tDevScale.fHeight, matScales(3).tDevScale.fWidth, -matScales(3).tDevScale.fHeight, matScales(3).tUserScale.fOriginX, matScales(3).tUserScale.fOriginY, matScales(3).tUserScale.fWidth, matScales(3).tUserScale.fHeight)
        ' The grid scale is inset by one unit on each side horizontally and uses a 0 to 1
        ' horizontal range, while keeping the price range vertically.
        mlPriceGridScale = moPicture.CreateUserDevScaleEx(mbLogScale, matScales(1).tDevScale.fOriginX + 1, matScales(1).tDevScale.fOriginY + matScales(1).tDevScale.fHeight, matScales(1).tDevScale.fWidth - 2, -matScales(1).tDevScale.fHeight, 0, matScales(1).tUserScale.fOriginY, 1, matScales(1).tUserScale.fHeight)
        mlPriceScale = moPicture.CreateUserDevScaleEx(mbLogScale, matScales(2).tDevScale.fOriginX, matScales(2).tDevScale.fOriginY + matScales(2).tDevScale.fHeight, matScales(2).tDevScale.fWidth, -matScales(2).tDevScale.fHeight, matScales(2).tUserScale.fOriginX, matScales(2).tUserScale.fOriginY, matScales(2).tUserScale.fWidth, matScales(2).tUserScale.fHeight)

        ' The signals and plot scales are created only when those panes exist. Otherwise their
        ' handles stay 0 after the cleanup above.
        If mbSignalsVisible Then
            mlSignalsScale = moPicture.CreateUserDevScale(matScales(53).tDevScale.fOriginX, matScales(53).tDevScale.fOriginY + matScales(53).tDevScale.fHeight, matScales(53).tDevScale.fWidth, -matScales(53).tDevScale.fHeight, matScales(53).tUserScale.fOriginX, matScales(53).tUserScale.fOriginY, matScales(53).tUserScale.fWidth, matScales(53).tUserScale.fHeight)
        End If

        If mnNumFullPlots > 0 Then
            mlPlotScale = moPicture.CreateUserDevScale(matScales(6).tDevScale.fOriginX, matScales(6).tDevScale.fOriginY + matScales(6).tDevScale.fHeight, matScales(6).tDevScale.fWidth, -matScales(6).tDevScale.fHeight, matScales(6).tUserScale.fOriginX, matScales(6).tUserScale.fOriginY, matScales(6).tUserScale.fWidth, matScales(6).tUserScale.fHeight)
        End If
    End Sub

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#End Region

End Class
