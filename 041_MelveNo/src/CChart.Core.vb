Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016
Imports OTVotingEngine2016

' The chart's state, its life (constructor, data and template, Dispose), the interfaces it serves and its
' drawing on the ctlChart picture: areas and scales (see enuChartArea), title, dates, price and volume scales,
' the bars, the plots (indicators, systems ...) and the drawing tools. The drawing tools see the chart as their
' picture: the scale they name is a chart area, which the chart maps to the ctlChart scale of that area.
Partial Public Class CChart

  Public Event MouseWheelZoomReset()
  Public Event SetTimeframe(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
  ''' <summary>
  ''' CalculateAreas raises this only when the price-area offset or the total Fibonacci column width
  ''' differs from the stored one, so listeners hear of real layout changes rather than every
  ''' redraw.
  ''' </summary>
  Public Event ScaleWidthChanged()
  ''' <summary>
  ''' Raised with the value of Title after LoadSymbol, SetData and PeriodicityCompression, always
  ''' before the redraw that follows them.
  ''' </summary>
  Public Event TitleChanged(ByVal sTitle As String)

  Public Enum enuCrosshairsStates
    enuCrosshairsOff = 0
    enuCrosshairsOn = 1
    enuCrosshairsHold = 2
  End Enum

  Public Enum enuDataValuesWinPos
    enuTopLeftWin = 0
    enuTopRightWin = 1
    enuBottomLeftWin = 2
    enuBottomRightWin = 3
  End Enum

  Public Enum enuMTOnly
    enuNone = 0
    enuMTOnly = 1
    enuMTAll = 2
  End Enum

  ''' <summary>
  ''' DrawBars picks the shape from this: a close-price polyline, a filled body 0.6 bar wide between
  ''' open and close, or a high-low bar with an open tick on the left and a close tick on the right.
  ''' </summary>
  Public Enum enuBarType
    enuOHLC = 0
    enuCandle = 1
    enuLine = 2
  End Enum

  ' A pane's share of the usable height, its height in pixels, whether it shows and how many plots it holds
  ' (1 price, 3 volume, 6 all the plot panes together, 17-32 the plot panes).
  Public Structure TypePlotInfo
    Dim bVisible As Boolean
    Dim fHeightPercent As Single
    Dim nHeight As Integer
    ''' <summary>
    ''' Counted up by SetupSystemPlot and down by IOTPicture_ReleasePlotArea; when it reaches zero
    ''' the whole pane entry is reset, which hides the pane and clears its share.
    ''' </summary>
    Dim nNumPlots As Integer
  End Structure

  ''' <summary>
  ''' The volume range runs from 0 to the largest volume times this factor. For example, a peak of
  ''' 50,000 gives a top of 55,000, so the tallest bar fills about 91% of the pane.
  ''' </summary>
  Private Const mfVOLUMESLACK As Single = 1.1F
  ''' <summary>
  ''' IsValue rejects NaN, infinities and anything at or beyond these bounds, so such entries in
  ''' plot arrays are left out of every range and line.
  ''' </summary>
  Private Const FLT_CEIL As Single = 3.4E+38F
  Private Const FLT_FLOOR As Single = -3.4E+38F
  ''' <summary>
  ''' The unscaled column width. FibonacciWidth multiplies it by the X pixel size, and
  ''' CalculateAreas compares the two, so the right-margin shift of the Fibonacci columns applies
  ''' only when that product rounds back to 12.
  ''' </summary>
  Private Const mnFIBAREAWIDTHPX As Integer = 12
  Private Const mnMENUITEMSPERCOLUMN As Integer = 30

  ''' <summary>
  ''' Assigned in Initialize and cleared in Dispose. Layout, scale building and Draw all return
  ''' early while it is Nothing, so a chart without a picture does nothing visible.
  ''' </summary>
  Private moPicture As ctlChart
  ''' <summary>
  ''' The bars on screen. LoadSymbol, SetData, PeriodicityCompression and IOTDataNotify_NotifyChange
  ''' replace it, and the mouse handlers return False while it is Nothing.
  ''' </summary>
  Private moDP As CNSDPBase
  Private moRTData As Object                 ' the symbol's data (015 CRTData); the pair-trader members are late-bound
  ''' <summary>
  ''' Taken from the analyze server in LoadSymbol with this chart as the notify target, and handed
  ''' back by FreeData.
  ''' </summary>
  Private moAnalyze As OTProcess2016.CAnalyze
  ''' <summary>
  ''' Never Nothing between the constructor and Dispose unless a caller assigns Nothing through
  ''' Template; SwitchToCustomIfApplicable may swap it for a private clone.
  ''' </summary>
  Private moTemplate As CChartTemplate
  Private moMenuEvent As INSChartMenuEvents
  Private moFont As System.Drawing.Font
  ''' <summary>
  ''' DrawPlots walks this list in order, so a later plot draws over an earlier one in the same
  ''' area.
  ''' </summary>
  Private mcolPlots As New List(Of IOTSystemPlotEx)
  ''' <summary>
  ''' The drawing tools that have been kept. A tool still being placed is held only in moActiveGraph
  ''' until MouseUp adds it, and DrawGraphs draws it as well.
  ''' </summary>
  Private mcolGraphs As New List(Of IOTGraph)
  Private moActiveGraph As IOTGraph
  ''' <summary>
  ''' Backing store for IOTGraph SetProperties and GetProperties: a repeated id overwrites the old
  ''' value, and an unknown id reads back as Nothing.
  ''' </summary>
  Private moGraphProperties As New Dictionary(Of Short, Object)
  Private moGraphSettings As Object, moTag As Object
  ''' <summary>
  ''' One ctlChart scale handle per plot pane, keyed by pane number 17 to 32. PaneScale destroys the
  ''' previous handle before storing a new one, so each pane holds at most one.
  ''' </summary>
  Private manPaneScales As New Dictionary(Of Integer, Integer)
  ''' <summary>
  ''' Indexed by enuChartArea, 64 entries. Each holds the device rectangle (tDevScale), the user
  ''' range (tUserScale) and a log flag; CalculateAreas fills them and CreatePictureScales and
  ''' PaneScale turn them into ctlChart scales.
  ''' </summary>
  Private matScales(63) As TypeUserScale
  ''' <summary>
  ''' Plot zone values index this array directly, so the pane for a plot is
  ''' matPlotInfo(plot.PlotArea) with no translation.
  ''' </summary>
  Private matPlotInfo(48) As TypePlotInfo
  Private mtSymbolInfo As tSymbol, mtPureSymbolInfo As tSymbol
  Private msChartID As String = ""
  Private msPatterName As String = "", msPatternKey As String = ""
  Private mdPatterStartDate As Date, mdPatternBreakDate As Date
  Private mdRightDate As Date, mdBTStartDate As Date, mdBTEndDate As Date
  ''' <summary>
  ''' Defaults until SetData, PeriodicityCompression or a template changes them: daily bars,
  ''' compression 1, 60 bars shown.
  ''' </summary>
  Private mnPeriodicity As enuPeriodicity = enuPeriodicity.enuPeriodDaily
  Private mnCompression As Short = 1
  Private mnNumBarsDisplayed As Integer = 60
  ''' <summary>
  ''' Written by each DrawChart. An end of -1 means nothing was drawn, which is also what DrawChart
  ''' leaves after finding no bars.
  ''' </summary>
  Private mlStartRec As Integer, mlEndRec As Integer = -1
  Private mnBarType As enuBarType = enuBarType.enuOHLC
  ''' <summary>
  ''' Only stored by the WindowState setter; CalculateControlArea reads it on the next layout to
  ''' leave out the button for the state the window is already in.
  ''' </summary>
  Private mnWindowState As System.Windows.Forms.FormWindowState = System.Windows.Forms.FormWindowState.Normal
  Private mnLockType As enuLockType
  Private mnSynchronizationIndex As Integer
  Private mnMultiTimeframe As enuMTOnly
  Private mnCrosshairsState As enuCrosshairsStates
  Private mnUseDataValuesWinPos As enuDataValuesWinPos, mnOptionDataValuesWinPos As enuDataValuesWinPos = enuDataValuesWinPos.enuTopRightWin, mnDefaultDataValuesWinPos As enuDataValuesWinPos
  Private mnChartAreaDragStart As enuChartArea, mnMouseClickArea As enuChartArea
  ''' <summary>
  ''' One field serves two interfaces: IOTGraph.GraphScale and the drawing tools'
  ''' IOTPicture.DrawScale both read and write it, and it holds a chart area number, not a ctlChart
  ''' handle.
  ''' </summary>
  Private mlGraphScale As Integer
  ''' <summary>
  ''' ctlChart scale handles, with 0 meaning none. CreatePictureScales destroys and recreates them
  ''' on every draw from the current matScales entries.
  ''' </summary>
  Private mlBarScale As Integer, mlVolumeScale As Integer, mlPriceScale As Integer, mlPriceGridScale As Integer, mlSignalsScale As Integer, mlPlotScale As Integer
  Private mlColorDataValuesText As Integer, mlColorBTMarks As Integer = &HFF0000, mlColorCrossHairs As Integer = &H808080
  Private mlColorBackground As Integer = &HFFFFFF, mlColorText As Integer = &H0, mlColorGrid As Integer = &HE0E0E0
  Private mlColorBarUp As Integer = &H8000, mlColorBarDown As Integer = &HFF, mlColorVolume As Integer = &H808080
  ''' <summary>
  ''' The number of visible panes among 17 to 32. CountFullPlots recomputes it after each pane
  ''' change, and CalculateAreas and CreatePictureScales skip pane layout when it is 0.
  ''' </summary>
  Private mnNumFullPlots As Integer
  ''' <summary>
  ''' CalculateAreas computes the minimum offset from the scale, chevron and Fibonacci widths, then
  ''' raises it to the user offset when that is larger; the Fibonacci width is kept so a change can
  ''' be detected.
  ''' </summary>
  Private mnMinPriceAreaPixelOffset As Integer, mnUserPriceAreaPixelOffset As Integer, mnPriceAreaPixelOffset As Integer, mnFibAreaPixelWidth As Integer
  ''' <summary>
  ''' Set by CalculateAreas as the height left after the fixed strips, then passed to DrawPriceScale
  ''' when drawing.
  ''' </summary>
  Private mfTotalUsableHeight As Single
  ''' <summary>
  ''' Factors that turn layout constants into device units; at 1 every constant such as the 12-unit
  ''' Fibonacci column is a pixel count.
  ''' </summary>
  Private mfOnePixelSizeX As Single = 1, mfOnePixelSizeY As Single = 1
  ''' <summary>
  ''' CalculateAreas insets the price area by these amounts on each side, so bars do not touch the
  ''' scale or the window edge.
  ''' </summary>
  Private mfLeftMargin As Single = 2, mfRightMargin As Single = 4
  Private mfAdjustPriceScale As Single, mfAdjustPriceOffset As Single, mfAdjustDateScale As Single, mfAdjustDateOffset As Single
  Private mfMouseX As Single, mfMouseY As Single, mfMouseDownX As Single, mfMouseDownY As Single, mfCrosshairsX As Single, mfCrosshairsY As Single
  Private nRestorePeriodicity As enuPeriodicity, nRestoreCompression As Short, bRestoreLockedTimeframe As Boolean
  ''' <summary>
  ''' mbDirty is only ever set here, through SetDirty, and read back through IOTGraph.Dirty.
  ''' mbDisposed makes Dispose run once and stops Draw afterwards.
  ''' </summary>
  Private mbDirty As Boolean, mbDirtyGraphs As Boolean, mbDisposed As Boolean, mbVisible As Boolean = True, mbSelected As Boolean, mbDebug As Boolean
  Private mbShowBidAsk As Boolean, mbScaleAtLeft As Boolean, mbSignalsVisible As Boolean, mbTitlebarVisible As Boolean = True
  Private mbShowReinforcedSignals As Boolean, mbTemplateDropdownVisible As Boolean = True, mbVolumeVisible As Boolean = True, mbMarkEarnings As Boolean
  ''' <summary>
  ''' The *Visible flags decide whether CalculateAreas reserves room for a lock button; the plain
  ''' flags set its label (LockSymbolText, the L/N text) or its behaviour, as mbLockZoom does for
  ''' the mouse wheel.
  ''' </summary>
  Private mbLockZoomVisible As Boolean, mbLockTradeVisible As Boolean, mbLockTrade As Boolean, mbLockZoom As Boolean, mbLockSymbolVisible As Boolean = True
  Private mbLockTimeframeVisible As Boolean = True, mbLockSynchVisible As Boolean, mbLockGroupVisible As Boolean, mbLockAutoScaleVisible As Boolean
  Private mbLockSymbol As Boolean, mbLockTimeFrame As Boolean, mbLockAutoScale As Boolean, mbLockLeftDate As Boolean, mbLockLeftDateVisible As Boolean
  Private mbAutoScale As Boolean = True, mbExpandedTop As Boolean, mbExpandedSide As Boolean, mnSelectedTab As Integer
  Private mbLogScale As Boolean, mbCrosshairs As Boolean, mbEnable3StatesCrosshairs As Boolean
  ''' <summary>
  ''' mbMouseDown lasts from MouseDown until ResetFlagsMouseDown in MouseUp. mbAddNewGraphStart
  ''' marks a tool being placed, so that MouseUp adds it to mcolGraphs.
  ''' </summary>
  Private mbMouseDown As Boolean, mbHasFocus As Boolean, mbSizingPanes As Boolean, mbMouseDragging As Boolean, mbAddNewGraphStart As Boolean
  Private mbWasSelectedPlot As Boolean, mbWasSelectedGraph As Boolean, mbWasDeleteGraph As Boolean, mbWasRightClicked As Boolean, mbDeleteGraph As Boolean

  Public Sub New()
    ' The shared counter gives each chart its own ID, "Chart1", "Chart2" and so on. The ID doubles
    ' as the name the data and graph interfaces report, and it keys the chevron width query.
    glChartCounter += 1
    msChartID = "Chart" & glChartCounter
    For i As Integer = 0 To matScales.GetUpperBound(0)
      matScales(i).bUsed = True
    Next
    ' Volume starts with 20% of the usable height. For example, 400 units gives FixFullPlotSize 80
    ' for volume, and the price pane takes what remains.
    matPlotInfo(1).bVisible = True : matPlotInfo(1).fHeightPercent = 0.75F
    matPlotInfo(3).bVisible = True : matPlotInfo(3).fHeightPercent = 0.2F
    ' Date.MaxValue means follow the newest bar: DrawChart then ends at the last record instead of
    ' searching for a date.
    mdRightDate = Date.MaxValue
    ' A default template exists from the start, because CalculateAreas reads moTemplate.Custom and
    ' moTemplate.Name on every layout.
    moTemplate = New CChartTemplate
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Repeated calls return here. Once set, mbDisposed also makes Draw a no-op.
    If mbDisposed Then Exit Sub
    mbDisposed = True
    ' Server references go first, then every tool and plot is terminated, plots with True as when
    ' a plot is removed for good, and last the picture is dropped.
    FreeData()
    For Each oGraph As IOTGraph In mcolGraphs
      oGraph.Terminate()
    Next
    mcolGraphs.Clear()
    For Each oPlot As IOTSystemPlotEx In mcolPlots
      oPlot.Terminate(True)
    Next
    mcolPlots.Clear()
    moActiveGraph = Nothing
    moTemplate = Nothing
    moPicture = Nothing
  End Sub

  '=== the chart's own members callers use ===============================================================

  Public ReadOnly Property ChartID() As String
    Get
      Return msChartID
    End Get
  End Property

  Public ReadOnly Property Picture() As ctlChart
    Get
      Return moPicture
    End Get
  End Property

  ''' <summary>
  ''' The live list is returned. A caller that edits it directly bypasses CountFullPlots, pane
  ''' counting and SetDirty.
  ''' </summary>
  Public ReadOnly Property Plots() As List(Of IOTSystemPlotEx)
    Get
      Return mcolPlots
    End Get
  End Property

  Public ReadOnly Property Graphs() As List(Of IOTGraph)
    Get
      Return mcolGraphs
    End Get
  End Property

  Public Property SymbolInfo() As tSymbol
    Get
      Return mtSymbolInfo
    End Get
    Set(ByVal value As tSymbol)
      mtSymbolInfo = value
    End Set
  End Property

  ' The symbol the chart stands for when it draws the data of another (its sector or group): the chart's own
  ' symbol unless set.
  Public Property SymbolInfoPureSymbol() As tSymbol
    Get
      Return If(String.IsNullOrEmpty(mtPureSymbolInfo.sSymbol), mtSymbolInfo, mtPureSymbolInfo)
    End Get
    Set(ByVal value As tSymbol)
      mtPureSymbolInfo = value
    End Set
  End Property

  Public Property LockTimeFrame() As Boolean
    Get
      Return mbLockTimeFrame
    End Get
    Set(ByVal value As Boolean)
      mbLockTimeFrame = value
      ' Only marks the chart dirty; the new lock state shows on the next Draw.
      SetDirty("LockTimeFrame")
    End Set
  End Property

  Public Property SynchronizationIndex() As Integer
    Get
      Return mnSynchronizationIndex
    End Get
    Set(ByVal value As Integer)
      mnSynchronizationIndex = value
      SetDirty("SynchronizationIndex")
    End Set
  End Property

  Public Property WindowState() As System.Windows.Forms.FormWindowState
    Get
      Return mnWindowState
    End Get
    Set(ByVal value As System.Windows.Forms.FormWindowState)
      mnWindowState = value
    End Set
  End Property

  Public Property Visible() As Boolean
    Get
      Return mbVisible
    End Get
    Set(ByVal value As Boolean)
      mbVisible = value
      ' Hiding does not clear the picture. DrawChart simply returns while mbVisible is False, so
      ' the last drawing stays until the chart is shown again.
      If value Then Draw()
    End Set
  End Property

  Public Property NumBarsDisplayed() As Integer
    Get
      Return mnNumBarsDisplayed
    End Get
    Set(ByVal value As Integer)
      ' Fewer than two bars is raised to two. For example, 1 becomes 2, and when that equals the
      ' current value nothing is marked dirty or redrawn.
      If value < 2 Then value = 2
      If mnNumBarsDisplayed = value Then Exit Property
      mnNumBarsDisplayed = value
      SetDirty("NumBarsDisplayed")
      Draw()
    End Set
  End Property

  Public Property BarType() As enuBarType
    Get
      Return mnBarType
    End Get
    Set(ByVal value As enuBarType)
      mnBarType = value
      Draw()
    End Set
  End Property

  Public ReadOnly Property Periodicity() As enuPeriodicity
    Get
      Return mnPeriodicity
    End Get
  End Property

  Public ReadOnly Property Compression() As Short
    Get
      Return mnCompression
    End Get
  End Property

  ' The first and last records drawn.
  Public ReadOnly Property StartRec() As Integer
    Get
      ' Both values come from the most recent DrawChart and are clamped to the data, so StartRec
      ' is never greater than EndRec unless nothing was drawn.
      Return mlStartRec
    End Get
  End Property

  Public ReadOnly Property EndRec() As Integer
    Get
      Return mlEndRec
    End Get
  End Property

  Public ReadOnly Property SelectedPlot() As IOTSystemPlotEx
    Get
      ' Returns the first selected plot in list order, or Nothing when none is selected.
      For Each oPlot As IOTSystemPlotEx In mcolPlots
        If oPlot.Selected Then Return oPlot
      Next
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property Title() As String
    Get
      ' Without bars the title is just the symbol (or "" when that is Nothing). With bars it is
      ' the data's symbol plus " - " and the period's short description when there is a period.
      If moDP Is Nothing Then Return If(mtSymbolInfo.sSymbol, "")
      Dim oPeriod As IPeriod = moDP.Period
      Return moDP.Symbol & If(oPeriod Is Nothing, "", " - " & oPeriod.ShortDescription)
    End Get
  End Property

  Public ReadOnly Property MinPriceAreaPixelOffset() As Integer
    Get
      Return mnMinPriceAreaPixelOffset
    End Get
  End Property

  ' The width of one Fibonacci column beside the price scale.
  Public ReadOnly Property FibonacciWidth() As Integer
    Get
      ' For example, a pixel size of 1.5 gives CInt(18) = 18 units per column.
      Return CInt(mnFIBAREAWIDTHPX * mfOnePixelSizeX)
    End Get
  End Property

  ' Makes the chart show the symbol's data through the data server (and its analysis, when there is one).
  Public Sub LoadSymbol(ByRef tSymbolInfo As tSymbol)
    ' Old server references are released before new ones are taken, so the chart never stays
    ' registered for two symbols.
    FreeData()
    mtSymbolInfo = tSymbolInfo
    If goDataServer IsNot Nothing Then
      ' Passing Me registers this chart for NotifyTick, NotifyBars and NotifyChange callbacks
      ' about this symbol.
      moRTData = goDataServer.GetReference(tSymbolInfo.sSymbol, tSymbolInfo.sCountry, tSymbolInfo.sExchange, tSymbolInfo.nSymbolType, Me)
      ' The returned reference is cast to CRTData, so a data server that hands back another type
      ' makes this call throw.
      If moRTData IsNot Nothing Then moDP = CType(moRTData, OTProcess2016.CRTData).DP(mnPeriodicity, mnCompression) ' loaded from the data files when not yet
    End If
    If goAnalyzeServer IsNot Nothing Then moAnalyze = goAnalyzeServer.GetReference(tSymbolInfo.sSymbol, tSymbolInfo.sCountry, tSymbolInfo.sExchange, tSymbolInfo.nSymbolType, Me)
    ' Plots are recomputed against the new bars before the title event and before the redraw that
    ' uses them.
    ReplotAll()
    RaiseEvent TitleChanged(Title)
    Draw()
  End Sub

  ' Shows the bars given (no data server).
  Public Sub SetData(ByVal oDP As IOTDP)
    moDP = oDP
    If oDP IsNot Nothing Then
      mtSymbolInfo.sSymbol = oDP.Symbol
      ' A periodicity of 0 leaves the chart's own periodicity and compression as they were;
      ' otherwise both are taken from the bars.
      If oDP.Periodicity <> 0 Then mnPeriodicity = oDP.Periodicity : mnCompression = oDP.Compression
    End If
    ReplotAll()
    RaiseEvent TitleChanged(Title)
    Draw()
  End Sub

  Private Sub FreeData()
    ' Each reference is freed only when both it and its server exist, but both fields are cleared
    ' in any case.
    If moRTData IsNot Nothing AndAlso goDataServer IsNot Nothing Then goDataServer.FreeReference(moRTData, Me)
    If moAnalyze IsNot Nothing AndAlso goAnalyzeServer IsNot Nothing Then goAnalyzeServer.FreeReference(moAnalyze, Me)
    moRTData = Nothing : moAnalyze = Nothing
  End Sub

  ' Takes the template's colours, builds its enabled plots (bRecalc also re-plots) and draws.
  Public Sub ApplyTemplate(ByVal bRecalc As Boolean, ByVal bSave As Boolean, ByVal nUpdate As CChartTemplate.enuTemplateUpdate)
    If moTemplate Is Nothing Then Exit Sub
    ' Colours are read before the plots are rebuilt, so the plots drawn below already use the
    ' template's colours.
    mlColorBackground = moTemplate.ColorBackground : mlColorText = moTemplate.Setting("mnColorText") : mlColorGrid = moTemplate.ColorGrid
    mlColorBarUp = moTemplate.Setting("mnColorPriceBarEdgeUp") : mlColorBarDown = moTemplate.Setting("mnColorPriceBarEdgeDown") : mlColorVolume = moTemplate.Setting("mnColorVolumeUp")
    ' Every current plot is dropped and panes 17 to 32 are reset, so the panes the template needs
    ' are reopened from scratch by SetupSystemPlot.
    For Each oPlot As IOTSystemPlotEx In mcolPlots
      oPlot.Terminate(True)
    Next
    mcolPlots.Clear()
    For i As Integer = 17 To 32
      matPlotInfo(i) = New TypePlotInfo
    Next
    Dim colTemplates As New CPlotTemplateCollectionCore
    moTemplate.GetPlots(colTemplates)
    For i As Integer = 0 To colTemplates.Count - 1
      Dim oPT As CPlotTemplate = colTemplates(i)
      ' Only a CPlottableBase can be disabled; any other plottable, or none, is always set up.
      If TypeOf oPT.Plottable Is CPlottableBase AndAlso Not CType(oPT.Plottable, CPlottableBase).Enabled Then Continue For
      ' A template entry without a plottable is named after its plot type, so the plot still gets
      ' a caption.
      Dim sName As String = If(oPT.Plottable Is Nothing, oPT.Type.ToString, oPT.Plottable.Name)
      SetupSystemPlot(oPT.Plottable, oPT.ProgID, sName, oPT.Type, sName, oPT.PlotArea)
    Next
    colTemplates.Dispose()
    ReplotAll()
    ' The template is written only when the caller asks and it has changes.
    If bSave AndAlso moTemplate.Dirty Then moTemplate.Save()
    Draw()
  End Sub

  ' A new plot of the plottable in the zone (a plot zone that is not shown yet is opened); it is plotted when there are bars.
  Public Function SetupSystemPlot(ByVal oPlottable As Object, ByVal sProgID As String, ByVal sName As String, ByVal nPlotType As enuPlotType, ByVal sCaption As String, ByVal nZone As enuPCDChartZone) As IOTSystemPlotEx
    Dim oPlot As New OTGraphs2016.CSystemPlot
    ' Plots with no zone, or the system-plot zone, are drawn over the bars in the price pane.
    If nZone = enuPCDChartZone.enuChartZoneNone OrElse nZone = enuPCDChartZone.enuChartZoneSystemPlot Then nZone = enuPCDChartZone.enuChartZonePricePlot
    oPlot.Initialize(sName, sProgID, nPlotType, nZone, oPlottable)
    oPlot.GraphManager = Me
    If nZone >= enuPCDChartZone.enuChartZonePlot1 AndAlso nZone <= enuPCDChartZone.enuChartZonePlot16 Then
      ' A plot zone not yet shown is opened with 20% of the usable height; the count lets
      ' IOTPicture_ReleasePlotArea close the pane when its last plot leaves.
      If Not matPlotInfo(nZone).bVisible Then matPlotInfo(nZone).bVisible = True : matPlotInfo(nZone).fHeightPercent = 0.2F
      matPlotInfo(nZone).nNumPlots += 1
    End If
    mcolPlots.Add(oPlot)
    CountFullPlots()
    ' Without bars the plot is only registered; ReplotAll computes it once data arrives.
    If moDP IsNot Nothing AndAlso HasPlot(oPlot) Then PlotPlotObject(oPlot)
    Return oPlot
  End Function

  ' A plot of a plottable, or one the chart fills itself (patterns, stops, broker orders).
  Private Shared Function HasPlot(ByVal oPlot As IOTSystemPlotEx) As Boolean
    ' These three plot types are filled by the chart, so they count as plottable without a child;
    ' every other type needs one.
    Select Case oPlot.PlotType
      Case enuPlotType.enuPlotTypePatterns, enuPlotType.enuPlotTypeStops, enuPlotType.enuPlotTypeBroker : Return True
    End Select
    Return oPlot.GetChild() IsNot Nothing
  End Function

  Private Sub ReplotAll()
    For Each oPlot As IOTSystemPlotEx In mcolPlots
      ' Terminate(False) is used where the plot stays in the list; the callers that remove a plot
      ' for good use Terminate(True).
      oPlot.Terminate(False)
      If moDP IsNot Nothing AndAlso HasPlot(oPlot) Then PlotPlotObject(oPlot)
    Next
    CountFullPlots()
  End Sub

  Private Sub CountFullPlots()
    mnNumFullPlots = 0
    For i As Integer = 17 To 32
      If matPlotInfo(i).bVisible Then mnNumFullPlots += 1
    Next
  End Sub

  ' An error caught in a property: logged, and raised again when asked.
  Private Sub HandleError(ByVal bRaise As Boolean, ByVal sProc As String, ByVal nNumber As Integer, ByVal sSource As String, ByVal sDescription As String, ByVal sNative As String)
    modOTError.Log("CChart.{0}: {1} {2} {3}", sProc, nNumber, sDescription, sNative)
    ' The error is always logged, and is raised again with its original number, source and
    ' description only when asked.
    If bRaise Then Err.Raise(nNumber, sSource, sDescription)
  End Sub

  Private Sub SaveTemplate(ByVal bForce As Boolean)
    ' bForce writes the template even when it has no changes.
    If moTemplate IsNot Nothing AndAlso (bForce OrElse moTemplate.Dirty) Then moTemplate.Save()
  End Sub

  ' The chart's own changes go into its own copy of the template: custom and without a name, which the chart book
  ' saves with the chart (CPage.Save) instead of changing the named template the other charts share.
  Private Sub SwitchToCustomIfApplicable()
    ' The clone happens once: afterwards Custom is True, so later changes keep using the same
    ' private copy.
    If moTemplate IsNot Nothing AndAlso Not moTemplate.Custom Then moTemplate = moTemplate.Clone() : moTemplate.Custom = True : moTemplate.Name = ""
  End Sub

  '=== INSChart ==========================================================================================

  Public Property NumRec() As Integer Implements INSChart.NumRec
    Get
      ' Reading gives the number of records in the data; writing goes to NumBarsDisplayed, with
      ' its minimum of two and its redraw.
      Return If(moDP Is Nothing, 0, moDP.NumRec)
    End Get
    Set(ByVal value As Integer)
      NumBarsDisplayed = value
    End Set
  End Property

  ' The date of the last bar drawn; a date past the data shows the last bars.
  Public Property RightDate() As Date Implements INSChart.RightDate
    Get
      ' Once bars have been drawn this is the date of the actual last bar shown; before that, or
      ' with no data, it is the stored date.
      If moDP IsNot Nothing AndAlso mlEndRec >= 0 AndAlso mlEndRec < moDP.NumRec Then Return moDP.Date(mlEndRec)
      Return mdRightDate
    End Get
    Set(ByVal value As Date)
      mdRightDate = value
      Draw()
    End Set
  End Property

  Public Property BTStartDate() As Date Implements INSChart.BTStartDate
    Get
      Return mdBTStartDate
    End Get
    Set(ByVal value As Date)
      mdBTStartDate = value
    End Set
  End Property

  Public Property BTEndDate() As Date Implements INSChart.BTEndDate
    Get
      Return mdBTEndDate
    End Get
    Set(ByVal value As Date)
      mdBTEndDate = value
    End Set
  End Property

  Public ReadOnly Property DP() As IOTDP Implements INSChart.DP
    Get
      Return moDP
    End Get
  End Property

  Default Public ReadOnly Property DPEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements INSChart.DPEx
    Get
      ' The chart's own timeframe returns the bars on screen; any other pair comes from the data
      ' server's reference, or Nothing for a chart fed only through SetData.
      If nPeriodicity = mnPeriodicity AndAlso nCompression = mnCompression Then Return moDP
      If moRTData Is Nothing Then Return Nothing
      Return CType(moRTData, OTProcess2016.CRTData).DPObject(nPeriodicity, nCompression)
    End Get
  End Property

  Public Sub SetDirty(ByVal sReason As String) Implements INSChart.SetDirty
    ' The reason text is not stored; only the flag is set.
    mbDirty = True
  End Sub

  Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements INSChart.PeriodicityCompression
    ' A compression below 1 becomes 1, and asking for the current pair returns at once without
    ' marking the chart dirty or redrawing.
    If nCompression < 1 Then nCompression = 1
    If nPeriodicity = mnPeriodicity AndAlso nCompression = mnCompression Then Exit Sub
    mnPeriodicity = nPeriodicity : mnCompression = nCompression
    ' Only a chart loaded through the data server gets new bars here; a chart fed by SetData keeps
    ' its bars, and only the stored pair changes.
    If moRTData IsNot Nothing Then
      moDP = CType(moRTData, OTProcess2016.CRTData).DP(nPeriodicity, nCompression)
      ReplotAll()
    End If
    SetDirty("PeriodicityCompression")
    RaiseEvent TitleChanged(Title)
    Draw()
  End Sub

  Public Sub SetMenuEvent(ByVal oEvent As INSChartMenuEvents) Implements INSChart.SetMenuEvent
    moMenuEvent = oEvent
  End Sub

  Public Property AutoScale() As Boolean Implements INSChart.AutoScale
    Get
      Return mbAutoScale
    End Get
    Set(ByVal value As Boolean)
      mbAutoScale = value
      SetDirty("AutoScale")
    End Set
  End Property

  Public Property Template() As Object Implements INSChart.Template
    Get
      Return moTemplate
    End Get
    Set(ByVal value As Object)
      ' The value must be a CChartTemplate or Nothing, or the cast throws; it is then applied with
      ' a re-plot and without saving.
      moTemplate = CType(value, CChartTemplate)
      ApplyTemplate(True, False, CChartTemplate.enuTemplateUpdate.enuAll)
    End Set
  End Property

  Public ReadOnly Property ChartHandle() As Integer Implements INSChart.ChartHandle
    Get
      ' 0 stands for no picture.
      Return If(moPicture Is Nothing, 0, moPicture.hWnd)
    End Get
  End Property

  Public Property ExpandedTop() As Boolean Implements INSChart.ExpandedTop
    Get
      Return mbExpandedTop
    End Get
    Set(ByVal value As Boolean)
      mbExpandedTop = value
    End Set
  End Property

  Public Property ExpandedSide() As Boolean Implements INSChart.ExpandedSide
    Get
      Return mbExpandedSide
    End Get
    Set(ByVal value As Boolean)
      mbExpandedSide = value
    End Set
  End Property

  Public Property SelectedTab() As Integer Implements INSChart.SelectedTab
    Get
      Return mnSelectedTab
    End Get
    Set(ByVal value As Integer)
      mnSelectedTab = value
    End Set
  End Property

  '=== IOTDataNotify / IOTAnalyzeNotify: new data or analysis redraws ======================================

  Private ReadOnly Property IOTDataNotify_Name() As String Implements IOTDataNotify.Name
    Get
      Return msChartID
    End Get
  End Property

  Private ReadOnly Property IOTDataNotify_IsChart() As Boolean Implements IOTDataNotify.IsChart
    Get
      Return True
    End Get
  End Property

  Private Sub IOTDataNotify_NotifyTick(ByVal oData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick
    ' Ticks arrive in bursts, and only the last one redraws, so a burst costs one redraw.
    If bLastTick Then Draw()
  End Sub

  Private Sub IOTDataNotify_NotifyBars(ByVal oData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
    ' New bars for another timeframe are ignored; only the pair on screen re-plots.
    If nPeriodicity = mnPeriodicity AndAlso nCompression = mnCompression Then ReplotAll() : Draw()
  End Sub

  Private Sub IOTDataNotify_NotifyChange(ByVal oData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange
    ' The bars are fetched again for the chart's own pair, whichever pair the message is about.
    If oData IsNot Nothing Then moDP = oData.DPObject(mnPeriodicity, mnCompression)
    ReplotAll()
    Draw()
  End Sub

  Private Sub IOTAnalyzeNotify_NotifyChange(ByVal oAnalyze As IAnalyze, ByVal nChange As IOTAnalyzeNotify.enuAnalysisChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTAnalyzeNotify.NotifyChange
    ReplotAll()
    Draw()
    ' The signals strip below the chart lists the strategies and the best one's vote again.
    If moPicture IsNot Nothing AndAlso moPicture.oSID.Parent IsNot Nothing Then moPicture.oSID.ListStrategies(moDP, mnNumBarsDisplayed)
  End Sub

  Private Sub IOTAnalyzeNotify_NotifyChangeDSS(ByVal oAnalyze As IAnalyze, ByVal nChange As IOTAnalyzeNotify.enuAnalysisChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTAnalyzeNotify.NotifyChangeDSS
    ReplotAll()
    Draw()
  End Sub

  '=== IOTGraph: the chart as one graph on its picture =====================================================

  Private ReadOnly Property IOTGraph_Name() As String Implements IOTGraph.Name
    Get
      Return msChartID
    End Get
  End Property

  Private ReadOnly Property IOTGraph_Type() As enuGraphType Implements IOTGraph.Type
    Get
      Return enuGraphType.enuGraphTypeChart
    End Get
  End Property

  Private Sub IOTGraph_Move(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTGraph.Move
    ' The size given is ignored: Draw always uses the picture's full width and height.
    Draw()
  End Sub

  Public Sub Move(ByVal nWidth As Integer, ByVal nHeight As Integer)
    Draw()
  End Sub

  Private ReadOnly Property IOTGraph_PictureObject() As IOTPicture Implements IOTGraph.PictureObject
    Get
      Return moPicture
    End Get
  End Property

  Private Sub IOTGraph_Draw(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal lStartRec As Integer, ByVal lEndRec As Integer) Implements IOTGraph.Draw
    ' An explicit record range is passed through, and DrawChart clamps it to the data; -1 picks
    ' the range from the right date.
    DrawChart(fX, fY, fWidth, fHeight, lStartRec, lEndRec)
  End Sub

  Private Sub IOTGraph_Refresh() Implements IOTGraph.Refresh
    Draw()
  End Sub

  ' The chart's picture, and its bars when given.
  Public Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As IOTDP) Implements IOTGraph.Initialize
    ' The picture must be a ctlChart, or the cast throws.
    moPicture = CType(oPicture, ctlChart)
    If oDP IsNot Nothing Then SetData(oDP)
  End Sub

  Private ReadOnly Property IOTGraph_Dirty() As Boolean Implements IOTGraph.Dirty
    Get
      Return mbDirty
    End Get
  End Property

  Private Sub IOTGraph_Terminate() Implements IOTGraph.Terminate
    Dispose()
  End Sub

  Private Function IOTGraph_MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseDown
    ' The origin and size arguments are dropped, because the chart finds the area under the point
    ' itself.
    Return MouseDown(nButton, nShift, fX, fY)
  End Function

  Private Function IOTGraph_MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseMove
    Return MouseMove(nButton, nShift, fX, fY)
  End Function

  Private Function IOTGraph_MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseUp
    Return MouseUp(nButton, nShift, fX, fY)
  End Function

  ' The wheel shows fewer bars (up) or more (down), unless the zoom is locked; the signals strip and the chart toolbars follow.
  Public Function MouseScroll(ByVal bScrollUp As Boolean, ByVal nKey As Short, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single) As Boolean Implements IOTGraph.MouseScroll
    If mbLockZoom Then Return False
    ' Up shows 80% of the bars and down shows 125% plus one. For example, 60 gives 48 or 76, and 2
    ' down gives CInt(2.5) + 1 = 3, so small counts still grow. The setter clamps and redraws.
    NumBarsDisplayed = If(bScrollUp, CInt(mnNumBarsDisplayed * 0.8), CInt(mnNumBarsDisplayed * 1.25) + 1)
    If moPicture IsNot Nothing AndAlso moPicture.oSID.Parent IsNot Nothing Then moPicture.oSID.ListStrategies(moDP, mnNumBarsDisplayed)
    goOTProcessCallback.SetupChartControls()
    ' True is returned even when the count did not change.
    Return True
  End Function

  Private Function IOTGraph_DblClick(ByVal fX As Single, ByVal fY As Single, ByVal fOriX As Single, ByVal fOriY As Single, ByVal Width As Single, ByVal Height As Single) As Boolean Implements IOTGraph.DblClick
    If moActiveGraph Is Nothing Then Return False
    ' The tool receives the area under the pointer with a top-left origin and a positive height,
    ' the same form the mouse handlers give it.
    Dim tgScale As tScale = TopDown(GetScaleUnderMousePointer(fX, fY))
    If Not moActiveGraph.DblClick(fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight) Then Return False
    SetDirty("GraphProperties") : Draw()
    Return True
  End Function

  ' Delete removes the selected drawing tool.
  Public Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean Implements IOTGraph.KeyDown
    ' The active tool is removed either when its own KeyDown returns True or on the Delete key;
    ' with no active tool no key is handled, not even for a selected plot.
    If moActiveGraph IsNot Nothing AndAlso moActiveGraph.KeyDown(nKeyCode, nShift) Then DeleteGraph() : Return True
    If nKeyCode = System.Windows.Forms.Keys.Delete AndAlso moActiveGraph IsNot Nothing Then DeleteGraph() : Return True
    Return False
  End Function

  Private Function IOTGraph_Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.Delete
    If moActiveGraph Is Nothing Then Return False
    DeleteGraph()
    Return True
  End Function

  Private Property IOTGraph_DataObject() As IOTDP Implements IOTGraph.DataObject
    Get
      Return moDP
    End Get
    Set(ByVal value As IOTDP)
      SetData(value)
    End Set
  End Property

  Private Function IOTGraph_DoSettings(ByVal oParent As Object) As Boolean Implements IOTGraph.DoSettings
    Return False
  End Function

  Private ReadOnly Property IOTGraph_IsEmpty() As Boolean Implements IOTGraph.IsEmpty
    Get
      ' Empty means there are no bars or zero records.
      Return moDP Is Nothing OrElse moDP.NumRec = 0
    End Get
  End Property

  Private Sub IOTGraph_SetProperties(ByVal PropId As Short, ByVal vProp As Object) Implements IOTGraph.SetProperties
    moGraphProperties(PropId) = vProp
  End Sub

  Private Function IOTGraph_GetProperties(ByVal PropId As Short) As Object Implements IOTGraph.GetProperties
    Dim o As Object = Nothing
    moGraphProperties.TryGetValue(PropId, o)
    Return o
  End Function

  Private Property IOTGraph_GraphScale() As Integer Implements IOTGraph.GraphScale
    Get
      Return mlGraphScale
    End Get
    Set(ByVal value As Integer)
      mlGraphScale = value
    End Set
  End Property

  Private Property IOTGraph_Selected() As Boolean Implements IOTGraph.Selected
    Get
      Return mbSelected
    End Get
    Set(ByVal value As Boolean)
      mbSelected = value
    End Set
  End Property

  Private Sub IOTGraph_SetSettings(ByVal vSettings As Object) Implements IOTGraph.SetSettings
    moGraphSettings = vSettings
  End Sub

  Private Function IOTGraph_GetSettings() As Object Implements IOTGraph.GetSettings
    Return moGraphSettings
  End Function

  Private Sub IOTGraph_SetTag(ByVal VTag As Object) Implements IOTGraph.SetTag
    moTag = VTag
  End Sub

  Private Function IOTGraph_GetTag() As Object Implements IOTGraph.GetTag
    Return moTag
  End Function

  Private Function IOTGraph_IsOutdated(ByVal oDP As IOTDP, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fY1 As Single, ByVal fX1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean Implements IOTGraph.IsOutdated
    Return False
  End Function

  '=== IOTGraphManager: the drawing tools and the mouse ====================================================

  Public ReadOnly Property SelectedGraph() As IOTGraph Implements IOTGraphManager.SelectedGraph
    Get
      Return moActiveGraph
    End Get
  End Property

  ' A new drawing tool: it is placed by the next mouse press on a chart area and kept on release.
  Public Sub AddGraph(ByVal oGraph As IOTGraph) Implements IOTGraphManager.AddGraph
    If oGraph Is Nothing Then Exit Sub
    GraphDeActivate()
    ' The tool is placed in the price area before Initialize, so it starts on the bar scale.
    oGraph.GraphScale = enuChartArea.enuChartAreaPrice
    oGraph.Initialize(Me, Me, moDP)
    ' The tool is not yet in mcolGraphs; it is drawn as the active graph, and MouseUp keeps it
    ' when mbAddNewGraphStart is set.
    moActiveGraph = oGraph
  End Sub

  Public Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseDown
    If moDP Is Nothing Then Return False
    SaveMousePositions(fX, fY)
    Dim nArea As enuChartArea = AreaFromPoint(fX, fY)
    ' The pressed area is kept after this call, so later handlers know where the press started.
    mnMouseClickArea = nArea
    mbMouseDown = True
    ' The device rectangle of the pressed area is passed top-down to the handlers below.
    Dim tgScale As tScale = TopDown(matScales(nArea).tDevScale)
    mbWasRightClicked = (nButton = enuMouseButtons.enuRightButton)
    Dim bHandled As Boolean
    ' The order of the checks sets the precedence: a pending delete, then placing a new tool, then
    ' the active tool, then selecting a tool, and only when no tool ends up active, selecting a
    ' plot.
    If mbDeleteGraph Then
      ' Delete mode is cleared before it is handled, so it covers exactly one press.
      mbDeleteGraph = False
      bHandled = HandleDeleteGraph(nArea, nButton, nShift, fX, fY, tgScale)
    ElseIf HandleNewGraph(nArea, nButton, nShift, fX, fY, tgScale) Then
      bHandled = True
    ElseIf moActiveGraph IsNot Nothing AndAlso moActiveGraph.MouseDown(nButton, nShift, fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight) Then
      mbMouseDragging = True
      bHandled = True
    Else
      bHandled = HandleSelectGraph(nArea, nButton, nShift, fX, fY, tgScale)
      If moActiveGraph Is Nothing Then
        DeSelectPlots()
        If HandleSelectPlot(nArea, nButton, nShift, fX, fY, tgScale) Then mbWasSelectedPlot = True : bHandled = True
      End If
    End If
    ' The chart is redrawn only when something handled the press.
    If bHandled Then Draw()
    Return bHandled
  End Function

  Public Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseMove
    If moDP Is Nothing Then Return False
    mfMouseX = fX : mfMouseY = fY
    Dim bHandled As Boolean
    ' While the button is down with an active tool, the tool gets the move, for dragging or
    ' sizing; otherwise the crosshairs follow the pointer.
    If mbMouseDown AndAlso moActiveGraph IsNot Nothing Then
      Dim tgScale As tScale = TopDown(GetScaleUnderMousePointer(fX, fY))
      bHandled = moActiveGraph.MouseMove(nButton, nShift, fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight)
      If bHandled Then Draw()
    Else
      ProcessCrossHairsMouseMove(fX, fY)
    End If
    ' The pointer shape is updated on every move, handled or not.
    UpdateMousePointer(nButton, bHandled, fX, fY)
    Return bHandled
  End Function

  Public Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.MouseUp
    If moDP Is Nothing Then Return False
    Dim bHandled As Boolean
    ' The tool gets the release if it was pressed or is being placed; its result is then
    ' overridden, so the chart redraws either way.
    If moActiveGraph IsNot Nothing AndAlso (mbMouseDown OrElse mbAddNewGraphStart) Then
      Dim tgScale As tScale = TopDown(GetScaleUnderMousePointer(fX, fY))
      bHandled = moActiveGraph.MouseUp(nButton, nShift, fX, fY, tgScale.fOriginX, tgScale.fOriginY, tgScale.fWidth, tgScale.fHeight)
      If mbAddNewGraphStart Then
        mbAddNewGraphStart = False
        ' (a tool that left on its release, such as a text label given no text, is not kept)
        If moActiveGraph IsNot Nothing AndAlso Not mcolGraphs.Contains(moActiveGraph) Then mcolGraphs.Add(moActiveGraph)
        SetDirty("AddGraph")
      End If
      bHandled = True
    ElseIf mbMouseDown AndAlso nButton = enuMouseButtons.enuLeftButton Then
      ' With no active tool, a left release goes to the crosshairs.
      bHandled = ProcessCrosshairsMouseUp(fX, fY)
    End If
    ' The right-click menu opens after the release has been handled, and only when a press was
    ' recorded and a menu target was set.
    If mbMouseDown AndAlso nButton = enuMouseButtons.enuRightButton AndAlso moMenuEvent IsNot Nothing Then
      moMenuEvent.RightClick(INSChartMenuEvents.enuChartRightClick.enuChartRightClickMain, fX, fY)
    End If
    ' The press flags are cleared before the redraw, so the next move is not treated as a drag.
    ResetFlagsMouseDown()
    If bHandled Then Draw()
    Return bHandled
  End Function

  ' An area as the drawing tools take it in their mouse calls, as in Draw: top-left origin, positive height
  ' (the device scales run up from the area's bottom).
  Private Shared Function TopDown(ByVal t As tScale) As tScale
    ' For example, origin Y 300 with height -200 becomes origin Y 100 with height 200.
    If t.fHeight < 0 Then t.fOriginY += t.fHeight : t.fHeight = -t.fHeight
    Return t
  End Function

  ' The next press deletes the drawing tool it hits.
  Public Sub DeleteGraphMode()
    mbDeleteGraph = True
  End Sub

  Private Function IsDeleteGraph() As Boolean
    Return True
  End Function

  Private Function IsValidGraph(ByVal oGraph As IOTGraph) As Boolean
    ' A tool qualifies when it has no bars of its own or shares the chart's bars.
    Return oGraph IsNot Nothing AndAlso (oGraph.DataObject Is Nothing OrElse oGraph.DataObject Is moDP)
  End Function

  ' Removes the selected drawing tool, or the selected plot.
  Public Sub DeleteGraph()
    ' A selected tool takes priority over a selected plot, and only one of them is removed per
    ' call.
    If moActiveGraph IsNot Nothing Then
      Dim oGraph As IOTGraph = moActiveGraph
      GraphDeActivate()
      mcolGraphs.Remove(oGraph)
      oGraph.Terminate()
      mbWasDeleteGraph = True
      SetDirty("DeleteGraph")
    ElseIf SelectedPlot IsNot Nothing Then
      Dim oPlot As IOTSystemPlotEx = SelectedPlot
      ' Removing a plot changes the chart's layout, so the chart first moves to its own custom
      ' copy and leaves the shared named template alone.
      SwitchToCustomIfApplicable()
      mcolPlots.Remove(oPlot)
      ' Lowers the pane's plot count, which closes the pane when this was its last plot.
      IOTPicture_ReleasePlotArea(oPlot.PlotArea)
      oPlot.Terminate(True)
      SavePlotsToTemplate()
    End If
    Draw()
  End Sub

  Public Sub DeleteAllGraphs()
    GraphDeActivate()
    For Each oGraph As IOTGraph In mcolGraphs
      oGraph.Terminate()
    Next
    mcolGraphs.Clear()
    SetDirty("DeleteAllGraphs")
    Draw()
  End Sub

  Private Function IsMultiPlotsInChartArea(ByVal nChartArea As enuChartArea) As Boolean
    ' True only when more than one plot uses the area.
    Return mcolPlots.FindAll(Function(p) p.PlotArea = nChartArea).Count > 1
  End Function

  Private Function IsGraphInChartArea(ByVal nChartArea As enuChartArea) As Boolean
    Return mcolGraphs.Exists(Function(g) g.GraphScale = nChartArea)
  End Function

  ' A plot joins a zone that holds drawing tools; the tools keep their places.
  Private Function ProcessAddPlotWhenGraphExists(ByVal nChartArea As enuChartArea) As Boolean
    Return True
  End Function

  ' A plot left its zone: a plot pane with no plot left closes.
  Private Sub IOTPicture_ReleasePlotArea(ByVal nArea As enuPCDChartZone)
    ' Only panes 17 to 32 are counted. For example, a pane holding two plots keeps one and stays
    ' shown, while a pane holding one is reset to hidden with no share.
    If nArea < enuPCDChartZone.enuChartZonePlot1 OrElse nArea > enuPCDChartZone.enuChartZonePlot16 Then Exit Sub
    matPlotInfo(nArea).nNumPlots -= 1
    If matPlotInfo(nArea).nNumPlots <= 0 Then matPlotInfo(nArea) = New TypePlotInfo
    CountFullPlots()
  End Sub

  ' Closes the gaps between the shown plot panes (17 up), moving their plots along.
  Private Sub PanesResort()
    ' Visible panes are packed down from 17. For example, panes 17 and 19 become 17 and 18, and
    ' the plots in 19 move to 18 with it.
    Dim nTo As Integer = 17
    For nFrom As Integer = 17 To 32
      If Not matPlotInfo(nFrom).bVisible Then Continue For
      If nFrom <> nTo Then
        matPlotInfo(nTo) = matPlotInfo(nFrom) : matPlotInfo(nFrom) = New TypePlotInfo
        For Each oPlot As IOTSystemPlotEx In mcolPlots
          If oPlot.PlotArea = nFrom Then oPlot.PlotArea = CType(nTo, enuPCDChartZone)
        Next
      End If
      nTo += 1
    Next
    CountFullPlots()
  End Sub

  ' Splits the usable height: each shown plot pane and the volume its share, the price pane the rest.
  Private Sub FixFullPlotSize(ByVal fTotalUsableHeight As Single)
    Dim nPanes As Integer = 0
    ' For example, 400 usable units with volume at 0.2 and one pane at 0.2 gives volume 80 and the
    ' pane 80, leaving 240 for price. Hidden volume takes 0.
    matPlotInfo(3).nHeight = If(mbVolumeVisible, CInt(fTotalUsableHeight * matPlotInfo(3).fHeightPercent), 0)
    For i As Integer = 17 To 32
      matPlotInfo(i).nHeight = If(matPlotInfo(i).bVisible, CInt(fTotalUsableHeight * matPlotInfo(i).fHeightPercent), 0)
      nPanes += matPlotInfo(i).nHeight
    Next
    matPlotInfo(6).nHeight = nPanes
    ' The price pane always keeps at least 10 units, even when the other shares add up to the
    ' whole height or more.
    matPlotInfo(1).nHeight = Math.Max(10, CInt(fTotalUsableHeight) - nPanes - matPlotInfo(3).nHeight)
  End Sub

  '=== areas ===============================================================================================

  Private Sub SetChartScale(ByVal nArea As enuChartArea, ByVal bUser As Boolean, ByVal bLog As Boolean, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
    If bUser Then
      CUtility.SetScale(matScales(nArea).tUserScale, fX, fY, fWidth, fHeight)
      ' A log scale is kept only when the whole range is positive. For example, 0 to 50 falls back
      ' to linear, which is why DrawChart lifts a log minimum above zero.
      matScales(nArea).bLogScale = bLog AndAlso fY > 0 AndAlso fY + fHeight > 0
    Else
      CUtility.SetScale(matScales(nArea).tDevScale, fX, fY, fWidth, fHeight)
    End If
  End Sub

  Private Function AreaRect(ByVal nArea As enuChartArea) As System.Drawing.RectangleF
    With matScales(nArea).tDevScale
      ' Stored rectangles may run upward (negative height); this normalizes them. For example,
      ' origin Y 300 with height -200 gives top 100 and bottom 300.
      Return System.Drawing.RectangleF.FromLTRB(Math.Min(.fOriginX, .fOriginX + .fWidth), Math.Min(.fOriginY, .fOriginY + .fHeight), Math.Max(.fOriginX, .fOriginX + .fWidth), Math.Max(.fOriginY, .fOriginY + .fHeight))
    End With
  End Function

  Private Function WithinArea(ByVal nArea As enuChartArea, ByVal fX As Single, ByVal fY As Single, ByVal bInclusive As Boolean) As Boolean
    Dim r As System.Drawing.RectangleF = AreaRect(nArea)
    ' An area with zero or negative size never contains a point, so hidden buttons set to width 0
    ' or -1 cannot be hit.
    If r.Width <= 0 OrElse r.Height <= 0 Then Return False
    If bInclusive Then Return fX >= r.Left AndAlso fX <= r.Right AndAlso fY >= r.Top AndAlso fY <= r.Bottom
    Return fX > r.Left AndAlso fX < r.Right AndAlso fY > r.Top AndAlso fY < r.Bottom
  End Function

  ''' <summary>
  ''' The hit-test order: the first area that contains the point wins, so the window buttons and
  ''' lock buttons are found before the title and toolbar areas they sit on.
  ''' </summary>
  Private Shared ReadOnly manAreaOrder() As enuChartArea = {enuChartArea.enuChartAreaControlsClose, enuChartArea.enuChartAreaControlsMaximize, enuChartArea.enuChartAreaControlsRestore, enuChartArea.enuChartAreaControlsMinimize,
    enuChartArea.enuChartAreaLockTrade, enuChartArea.enuChartAreaLockZoom, enuChartArea.enuChartAreaLockTimeFrame, enuChartArea.enuChartAreaLockLeftDate, enuChartArea.enuChartAreaLockSymbol,
    enuChartArea.enuChartAreaLockSynchronization, enuChartArea.enuChartAreaLockGroup, enuChartArea.enuChartAreaLockAutoScale, enuChartArea.enuChartAreaTemplate, enuChartArea.enuChartAreaBidAsk,
    enuChartArea.enuChartAreaTitle, enuChartArea.enuChartAreaDates, enuChartArea.enuChartAreaInformationLink, enuChartArea.enuChartAreaFibST, enuChartArea.enuChartAreaFibMT, enuChartArea.enuChartAreaFibLT,
    enuChartArea.enuChartAreaPriceScale, enuChartArea.enuChartAreaPrice, enuChartArea.enuChartAreaVolumeScale, enuChartArea.enuChartAreaVolume, enuChartArea.enuChartAreaSignals}

  ' The area under a device point (plot panes before their scales).
  Private Function AreaFromPoint(ByVal fX As Single, ByVal fY As Single) As enuChartArea
    For Each nArea As enuChartArea In manAreaOrder
      If nArea = enuChartArea.enuChartAreaVolumeScale Then
        ' Plot panes are tested just before the volume scale, after the price pane; each pane's
        ' scale area is the pane number plus 16, that is 33 to 48.
        For nPane As Integer = 17 To 32
          If matPlotInfo(nPane).bVisible AndAlso WithinArea(CType(nPane, enuChartArea), fX, fY, True) Then Return CType(nPane, enuChartArea)
          If matPlotInfo(nPane).bVisible AndAlso WithinArea(CType(nPane + 16, enuChartArea), fX, fY, True) Then Return CType(nPane + 16, enuChartArea)
        Next
      End If
      If WithinArea(nArea, fX, fY, True) Then Return nArea
    Next
    Return enuChartArea.enuChartAreaNone
  End Function

  Private Sub ValidateCoordinates(ByVal nArea As enuChartArea, ByRef fX As Single, ByRef fY As Single)
    Dim r As System.Drawing.RectangleF = AreaRect(nArea)
    If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub
    ' Clamps the point into the area. For example, X 510 in an area from 100 to 500 becomes 500.
    ' An empty area leaves the point unchanged.
    fX = Math.Max(r.Left, Math.Min(r.Right, fX))
    fY = Math.Max(r.Top, Math.Min(r.Bottom, fY))
  End Sub

  ' On the border between the price pane and its scale.
  Private Function DetermineMarginToSize(ByVal bCheckOnly As Boolean, ByVal nArea As enuChartArea, ByVal fX As Single, ByVal fY As Single) As Boolean
    If nArea <> enuChartArea.enuChartAreaPrice AndAlso nArea <> enuChartArea.enuChartAreaPriceScale Then Return False
    Dim r As System.Drawing.RectangleF = AreaRect(enuChartArea.enuChartAreaPrice)
    ' True within two pixel units of the price area's edge on the scale side, which is the left
    ' edge when the scale is at left.
    Return Math.Abs(fX - If(mbScaleAtLeft, r.Left, r.Right)) <= 2 * mfOnePixelSizeX
  End Function

  ' On the border above the volume pane or a plot pane.
  Private Function DeterminePanesToSize(ByVal bCheckOnly As Boolean, ByVal nArea As enuChartArea, ByVal fX As Single, ByVal fY As Single) As Boolean
    Dim r As System.Drawing.RectangleF
    If mbVolumeVisible Then
      r = AreaRect(enuChartArea.enuChartAreaVolume)
      ' The border is the area's top edge, within two pixel units; the volume top is tested before
      ' the pane tops.
      If r.Height > 0 AndAlso Math.Abs(fY - r.Top) <= 2 * mfOnePixelSizeY Then Return True
    End If
    For nPane As Integer = 17 To 32
      If Not matPlotInfo(nPane).bVisible Then Continue For
      r = AreaRect(CType(nPane, enuChartArea))
      If Math.Abs(fY - r.Top) <= 2 * mfOnePixelSizeY Then Return True
    Next
    Return False
  End Function

  ' The short labels ("S", "P" ...) when the long ones do not fit beside the template button.
  Private Function ShortButtons() As Boolean
    Dim fLeft As Single = Single.MaxValue
    ' Takes the leftmost of the lock buttons that have width. This relies on the lock areas being
    ' numbered consecutively from LockTrade to LockAutoScale. With none visible, fLeft stays at
    ' MaxValue and the result is False.
    For nArea As Integer = enuChartArea.enuChartAreaLockTrade To enuChartArea.enuChartAreaLockAutoScale
      If matScales(nArea).tDevScale.fWidth > 0 Then fLeft = Math.Min(fLeft, matScales(nArea).tDevScale.fOriginX)
    Next
    With matScales(enuChartArea.enuChartAreaTemplate).tDevScale
      ' CalculateAreas calls this after its long-label pass, so an overlap here means the long
      ' labels did not fit.
      Return .fOriginX + .fWidth > fLeft
    End With
  End Function

  Private Function LockSymbolText(ByVal bShort As Boolean) As String
    ' "Locked" shows when the symbol is locked or the lock type is anything but the current
    ' symbol; the short form is the first letter, "L" or "S".
    Dim s As String = If(mbLockSymbol OrElse mnLockType <> enuLockType.enuLockSymbolCurrent, "Locked", "Symbol")
    Return If(bShort, s.Substring(0, 1), s)
  End Function

  Private Sub GetCurrentRecordHighlightedTBO(ByVal bLogScale As Boolean, ByVal fX As Single, ByVal fY As Single, ByRef lIndex As Integer, ByRef fTBO As Single, ByRef fPrice As Single)
    ' Converts the device point through the price area's scales, then rounds the bar coordinate to
    ' the nearest bar. For example, 12.4 finds the record at TBO 12, and without bars the index is
    ' -1.
    CUtility.ScaleCoordinates(matScales(1).tDevScale, False, matScales(1).tUserScale, bLogScale, fX, fY, fTBO, fPrice)
    lIndex = If(moDP Is Nothing, -1, moDP.FindRecordByTBO(CInt(Math.Round(fTBO))))
  End Sub

  ' The width of the data values text (the widest of the last date and the prices).
  Private Function GetTextWidthDataWindow(ByVal nNumRec As Integer, ByVal adDates() As Date, ByVal bAll As Boolean) As Single
    ' Returns 0 when there is no picture, no records or no date array.
    If moPicture Is Nothing OrElse nNumRec = 0 OrElse adDates Is Nothing Then Return 0
    Dim f As Single = moPicture.TextWidth(Format(adDates(nNumRec - 1), "g"))
    Return Math.Max(f, moPicture.TextWidth(Format(moDP.High(nNumRec - 1), "0.00####")))
  End Function

  ' The TradeScope value of the bar shown in its colour band at the right of the title.
  Private Sub DrawTradeScope(ByVal oTradeScope As Object, ByVal sSymbol As String, ByVal nLowColor As Integer, ByVal nMiddleColor As Integer, ByVal nHighColor As Integer, ByVal fLowValue As Single, ByVal fMiddleValue As Single, ByVal fHighValue As Single, ByVal lIndex As Integer)
    If moPicture Is Nothing OrElse moDP Is Nothing OrElse lIndex < 0 OrElse lIndex >= moDP.NumRec Then Exit Sub
    Dim fValue As Single = moDP.Close(lIndex)
    ' The colour is picked from the bar's close. For example, with thresholds 30 and 70, a close
    ' of 50 gets the middle colour and 75 the high one.
    Dim nColor As Integer = If(fValue >= fHighValue, nHighColor, If(fValue >= fMiddleValue, nMiddleColor, nLowColor))
    ' Scale 0 draws in device units, so the box sits at the right end of the title area whatever
    ' the price range.
    moPicture.DrawScale = 0
    With matScales(enuChartArea.enuChartAreaTitle).tDevScale
      moPicture.Line(enuLineFlags.BF, .fOriginX + .fWidth - 8, .fOriginY + .fHeight + 2, .fOriginX + .fWidth - 2, .fOriginY - 2, nColor)
    End With
  End Sub

  '=== drawing =============================================================================================

  Public Sub Draw()
    If moPicture Is Nothing OrElse mbDisposed Then Exit Sub
    ' -1 for both records lets DrawChart pick the range from the right date and the number of bars
    ' shown.
    DrawChart(0, 0, moPicture.Width, moPicture.Height, -1, -1)
  End Sub

  ' Draws the chart into the box; lStartRec/lEndRec -1 take the bars from the right date and the bars shown.
  Private Sub DrawChart(ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal lStartRec As Integer, ByVal lEndRec As Integer)
    ' Boxes smaller than 20 units on either side are not drawn.
    If moPicture Is Nothing OrElse fWidth < 20 OrElse fHeight < 20 OrElse Not mbVisible Then Exit Sub
    ' Buffering is turned off again at both exits below.
    moPicture.BufferDrawing = True
    CType(moPicture, IOTPicture).BackColor = mlColorBackground
    moPicture.Cls()
    ' Without bars only the symbol text is shown, and the drawn range is reset to empty.
    If moDP Is Nothing OrElse moDP.NumRec = 0 Then
      mlStartRec = 0 : mlEndRec = -1
      moPicture.DrawScale = 0
      moPicture.TextOut(If(mtSymbolInfo.sSymbol, ""), fX + 4, fY + 4, 0, 0, mlColorText)
      moPicture.BufferDrawing = False
      Exit Sub
    End If
    If lEndRec < 0 Then
      ' A right date that finds no record falls back to the last bar.
      lEndRec = If(mdRightDate = Date.MaxValue, moDP.NumRec - 1, moDP.FindRecordByDate(mdRightDate))
      If lEndRec < 0 Then lEndRec = moDP.NumRec - 1
      ' For example, end 499 with 60 bars gives a start of 440.
      lStartRec = Math.Max(0, lEndRec - mnNumBarsDisplayed + 1)
    End If
    ' Explicit ranges from IOTGraph.Draw are clamped here to the data, and the start is kept at or
    ' before the end.
    lEndRec = Math.Min(lEndRec, moDP.NumRec - 1) : lStartRec = Math.Max(0, Math.Min(lStartRec, lEndRec))
    mlStartRec = lStartRec : mlEndRec = lEndRec

    Dim fMin As Single = Single.MaxValue, fMax As Single = Single.MinValue, fMaxVolume As Single = 0
    For i As Integer = lStartRec To lEndRec
      fMin = Math.Min(fMin, moDP.Low(i)) : fMax = Math.Max(fMax, moDP.High(i))
      fMaxVolume = Math.Max(fMaxVolume, moDP.Volume(i))
    Next
    ' Indicator values plotted over the bars widen the price range, so overlays stay on screen.
    For Each oPlot As IOTSystemPlotEx In mcolPlots
      If oPlot.PlotArea <> enuPCDChartZone.enuChartZonePricePlot OrElse Not TypeOf oPlot Is CSystemPlotBase Then Continue For
      For Each oItem As CSystemPlotBase.CPlotItem In CType(oPlot, CSystemPlotBase).Items
        If oItem.nKind = CSystemPlotBase.enuPlotItemKind.PriceIndicator AndAlso oItem.afValues IsNot Nothing Then
          For i As Integer = Math.Max(lStartRec, oItem.nStartRec) To Math.Min(lEndRec, Math.Min(oItem.nEndRec, oItem.afValues.Length - 1))
            If IsValue(oItem.afValues(i)) Then fMin = Math.Min(fMin, oItem.afValues(i)) : fMax = Math.Max(fMax, oItem.afValues(i))
          Next
        End If
      Next
    Next
    ' A flat range is widened to one unit. For example, all prices 10 give 10 to 11.
    If fMax <= fMin Then fMax = fMin + 1
    ' 5% padding on each side. For example, 100 to 120 gives a pad of 1 and a range of 99 to 121.
    Dim fPad As Single = (fMax - fMin) * 0.05F
    fMin -= fPad : fMax += fPad
    ' A log scale cannot start at or below zero, so the minimum is lifted to the pad, which keeps
    ' SetChartScale from falling back to linear.
    If mbLogScale AndAlso fMin <= 0 Then fMin = fPad
    ' A volume range of zero height is avoided by using 1 when no bar has volume.
    If fMaxVolume <= 0 Then fMaxVolume = 1

    ' Order matters: CalculateAreas fills matScales, CreatePictureScales turns them into handles,
    ' and every draw call below depends on both.
    CalculateAreas(fX, fY, fWidth, fHeight, fMin, fMax, moDP.Close(lEndRec), fMaxVolume, moDP.TBO(lStartRec), moDP.TBO(lEndRec), False)
    CreatePictureScales()
    moPicture.LineWidth = 1 : moPicture.LineStyle = enuLineStyle.enuLineStyleSolid : moPicture.DrawMode = enuPCDDrawMode.enuDrawCopyPen
    DrawTitle(True)
    DrawDateScale(moDP.TBO(lStartRec), moDP.TBO(lEndRec), True, False, fWidth)
    DrawPriceScale(True, False, mfTotalUsableHeight, fMin, fMax, moDP.Close(lEndRec), True)
    If mbVolumeVisible Then DrawVolumeScale(True, fMaxVolume) : DrawVolume(lStartRec, lEndRec)
    DrawBars(lStartRec, lEndRec)
    DrawPlots(lStartRec, lEndRec)
    ' Drawing tools come last, so they sit above bars and plots.
    DrawGraphs(lStartRec, lEndRec)
    moPicture.DrawScale = 0
    moPicture.BufferDrawing = False
  End Sub

  Private Shared Function IsValue(ByVal f As Single) As Boolean
    Return Not Single.IsNaN(f) AndAlso Not Single.IsInfinity(f) AndAlso f > FLT_FLOOR AndAlso f < FLT_CEIL
  End Function

  ' The symbol and period at the left of the title row; returns the row's height.
  Private Function DrawTitle(ByVal bDraw As Boolean) As Single
    If moPicture Is Nothing Then Return 0
    ' The text height plus 2; CalculateAreas raises it to at least 14 pixel units.
    Dim fHeight As Single = moPicture.TextHeight("Ag") + 2
    If bDraw AndAlso mbTitlebarVisible Then
      moPicture.DrawScale = 0
      With matScales(enuChartArea.enuChartAreaTitlePure).tDevScale
        moPicture.TextOut(Title, .fOriginX + 2, .fOriginY + .fHeight + 1, 0, 0, mlColorText)
      End With
    End If
    Return fHeight
  End Function

  ' The date labels along the top of the price pane; returns the row's height.
  Private Function DrawDateScale(ByVal lStartTBO As Integer, ByVal lEndTBO As Integer, ByVal bDraw As Boolean, ByVal bPrint As Boolean, ByVal fWidth As Single) As Single
    If moPicture Is Nothing Then Return 0
    ' Two text rows plus 2 units; CalculateAreas raises this to at least 30 pixel units.
    Dim fHeight As Single = 2 * moPicture.TextHeight("0") + 2
    If Not bDraw OrElse moDP Is Nothing Then Return fHeight
    Dim fLabel As Single = moPicture.TextWidth("00/00/0000") + 8
    Dim r As System.Drawing.RectangleF = AreaRect(enuChartArea.enuChartAreaDates)
    Dim nBars As Integer = Math.Max(1, lEndTBO - lStartTBO + 1)
    ' Labels are spaced by label width over bar width, rounded up. For example, a label of 80 on a
    ' strip 600 wide with 60 bars (10 per bar) gives every 8th bar.
    Dim nStep As Integer = Math.Max(1, CInt(Math.Ceiling(fLabel / Math.Max(1, r.Width / nBars))))
    ' Periodicities below daily show date and time; daily and above show the date alone. This
    ' relies on the order of the enum values.
    Dim sFormat As String = If(mnPeriodicity < enuPeriodicity.enuPeriodDaily, "g", "d")
    For lTBO As Integer = lStartTBO To lEndTBO Step nStep
      ' The +0.5 puts the tick at the bar's centre, matching the user origin of start - 0.5 that
      ' CalculateAreas sets.
      Dim fDevX As Single = r.Left + (lTBO - lStartTBO + 0.5F) * r.Width / nBars
      moPicture.DrawScale = 0
      moPicture.Line(0, fDevX, r.Bottom - 3, fDevX, r.Bottom, mlColorText)
      moPicture.TextOut(Format(moDP.Date(moDP.FindRecordByTBO(lTBO)), sFormat), fDevX, r.Top + 1, 0, 0, mlColorText, Nothing, enuTextFormat.enuTextFormatHCenter)
    Next
    Return fHeight
  End Function

  ' Round steps for a scale of fMin..fMax in about nTicks parts.
  Private Shared Function NiceStep(ByVal fRange As Double, ByVal nTicks As Integer) As Double
    ' For example, a range of 37 in 5 parts gives a raw step of 7.4 with magnitude 1, and the
    ' first of 1, 2, 2.5, 5 and 10 that reaches 7.4 is 10. A range of zero or less gives 1.
    If fRange <= 0 Then Return 1
    Dim fRaw As Double = fRange / Math.Max(1, nTicks)
    Dim fMag As Double = Math.Pow(10, Math.Floor(Math.Log10(fRaw)))
    For Each f As Double In {1, 2, 2.5, 5, 10}
      If f * fMag >= fRaw Then Return f * fMag
    Next
    Return 10 * fMag
  End Function

  Private Function PriceText(ByVal f As Double) As String
    ' 1000 and above get thousand separators and no decimals, 1 and above get two decimals, and
    ' smaller values get four.
    Return Format(f, If(Math.Abs(f) >= 1000, "#,##0", If(Math.Abs(f) >= 1, "0.00", "0.0000")))
  End Function

  ' The price labels and grid; returns the scale's width.
  Private Function DrawPriceScale(ByVal bDraw As Boolean, ByVal bWidthOnly As Boolean, ByVal fHeight As Single, ByVal fMinPrice As Single, ByVal fMaxPrice As Single, ByVal fClosePrice As Single, ByVal bShowClose As Boolean) As Single
    If moPicture Is Nothing Then Return 0
    ' The wider of the top and bottom price labels plus 10; CalculateAreas calls this with bDraw
    ' False before any area exists.
    Dim fWidth As Single = Math.Max(moPicture.TextWidth(PriceText(fMaxPrice)), moPicture.TextWidth(PriceText(fMinPrice))) + 10
    If Not bDraw Then Return fWidth
    Dim rScale As System.Drawing.RectangleF = AreaRect(enuChartArea.enuChartAreaPriceScale)
    ' About one label per 40 units of price pane height, with at least 2. For example, a height of
    ' 400 asks for 10.
    Dim fStep As Double = NiceStep(fMaxPrice - fMinPrice, Math.Max(2, CInt(AreaRect(enuChartArea.enuChartAreaPrice).Height / 40)))
    ' The first label is the first step multiple at or above the minimum. For example, a minimum
    ' of 99 with step 5 starts at 100.
    For f As Double = Math.Ceiling(fMinPrice / fStep) * fStep To fMaxPrice Step fStep
      moPicture.DrawScale = mlPriceGridScale
      ' The grid scale's X runs from 0 to 1, so this line spans the inset price area at price f.
      moPicture.Line(0, 0, CSng(f), 1, CSng(f), mlColorGrid)
      moPicture.DrawScale = mlPriceScale
      Dim fDevY As Single = moPicture.YUserToDev(CSng(f), mlPriceScale)
      moPicture.DrawScale = 0
      moPicture.TextOut(PriceText(f), rScale.Left + 4, fDevY, 0, 0, mlColorText, Nothing, enuTextFormat.enuTextFormatVCenter)
    Next
    If bShowClose Then
      Dim fDevY As Single = moPicture.YUserToDev(fClosePrice, mlPriceScale)
      moPicture.DrawScale = 0
      ' The last close is labelled in the up-bar colour, after and over the regular labels.
      moPicture.TextOut(PriceText(fClosePrice), rScale.Left + 4, fDevY, 0, 0, mlColorBarUp, Nothing, enuTextFormat.enuTextFormatVCenter)
    End If
    Return fWidth
  End Function

  ' The largest volume at the top of the volume scale; returns the scale's width.
  Private Function DrawVolumeScale(ByVal bDraw As Boolean, ByVal fMaxVolume As Single) As Single
    If moPicture Is Nothing Then Return 0
    ' The width is measured whether or not volume is shown, so the scale column stays wide enough
    ' for the volume label.
    Dim s As String = Format(fMaxVolume, "#,##0")
    If bDraw AndAlso mbVolumeVisible Then
      Dim r As System.Drawing.RectangleF = AreaRect(enuChartArea.enuChartAreaVolumeScale)
      moPicture.DrawScale = 0
      moPicture.TextOut(s, r.Left + 4, r.Top, 0, 0, mlColorText)
    End If
    Return moPicture.TextWidth(s) + 10
  End Function

  ' The bars (open/high/low/close or candles or a close line) on the price pane.
  Private Sub DrawBars(ByVal lStartRec As Integer, ByVal lEndRec As Integer)
    ' Bars are drawn in user units on the bar scale: X is the bar's TBO and Y is the price.
    moPicture.DrawScale = mlBarScale
    moPicture.UseClip = True
    moPicture.LineStyle = enuLineStyle.enuLineStyleSolid
    moPicture.LineWidth = 1
    If mnBarType = enuBarType.enuLine Then
      Dim afX(lEndRec - lStartRec) As Single, afY(lEndRec - lStartRec) As Single
      For i As Integer = lStartRec To lEndRec
        afX(i - lStartRec) = moDP.TBO(i) : afY(i - lStartRec) = moDP.Close(i)
      Next
      moPicture.PolyLine(afX, afY, afX.Length, mlColorText)
      Exit Sub
    End If
    For i As Integer = lStartRec To lEndRec
      Dim fX As Single = moDP.TBO(i)
      ' Close equal to open counts as up.
      Dim nColor As Integer = If(moDP.Close(i) >= moDP.Open(i), mlColorBarUp, mlColorBarDown)
      moPicture.Line(0, fX, moDP.Low(i), fX, moDP.High(i), nColor)
      If mnBarType = enuBarType.enuCandle Then
        moPicture.Line(enuLineFlags.BF, fX - 0.3F, moDP.Open(i), fX + 0.3F, moDP.Close(i), nColor)
      Else
        moPicture.Line(0, fX - 0.35F, moDP.Open(i), fX, moDP.Open(i), nColor)
        moPicture.Line(0, fX, moDP.Close(i), fX + 0.35F, moDP.Close(i), nColor)
      End If
    Next
  End Sub

  Private Sub DrawVolume(ByVal lStartRec As Integer, ByVal lEndRec As Integer)
    moPicture.DrawScale = mlVolumeScale
    moPicture.UseClip = True
    For i As Integer = lStartRec To lEndRec
      ' Bars with no volume draw nothing.
      If moDP.Volume(i) > 0 Then moPicture.Line(enuLineFlags.BF, moDP.TBO(i) - 0.3F, 0, moDP.TBO(i) + 0.3F, moDP.Volume(i), mlColorVolume)
    Next
  End Sub

  ' The picture scale of a plot pane for its values (made anew each drawing).
  Private Function PaneScale(ByVal nPane As Integer, ByVal fMin As Single, ByVal fMax As Single) As Integer
    Dim n As Integer
    ' The pane's previous handle is destroyed before the new one is made, so redraws do not pile
    ' up scales.
    If manPaneScales.TryGetValue(nPane, n) Then moPicture.DestroyScale(n)
    If fMax <= fMin Then fMax = fMin + 1
    ' The pane reuses the price area's X range so its points line up with the bars; only Y follows
    ' the pane's values.
    SetChartScale(CType(nPane, enuChartArea), True, False, matScales(1).tUserScale.fOriginX, fMin, matScales(1).tUserScale.fWidth, fMax - fMin)
    With matScales(nPane)
      n = moPicture.CreateUserDevScale(.tDevScale.fOriginX, .tDevScale.fOriginY + .tDevScale.fHeight, .tDevScale.fWidth, -.tDevScale.fHeight, .tUserScale.fOriginX, .tUserScale.fOriginY, .tUserScale.fWidth, .tUserScale.fHeight)
    End With
    manPaneScales(nPane) = n
    Return n
  End Function

  ' What each plot drew: lines over the bars on the price pane, lines in its own pane for a plot pane
  ' (scaled to the pane's values), heatmap rows, and the pane's name.
  Private Sub DrawPlots(ByVal lStartRec As Integer, ByVal lEndRec As Integer)
    For Each oPlot As IOTSystemPlotEx In mcolPlots
      Dim oBase As CSystemPlotBase = TryCast(oPlot, CSystemPlotBase)
      If oBase Is Nothing Then Continue For
      Dim oSys As OTGraphs2016.CSystemPlot = TryCast(oPlot, OTGraphs2016.CSystemPlot)
      ' Paths recorded on the last draw are cleared, so AddPath in DrawPlotLine stores only this
      ' drawing's lines.
      If oSys IsNot Nothing Then oSys.ClearPaths()
      Dim nScale As Integer = mlBarScale
      If oPlot.PlotArea >= enuPCDChartZone.enuChartZonePlot1 AndAlso oPlot.PlotArea <= enuPCDChartZone.enuChartZonePlot16 Then
        If Not matPlotInfo(oPlot.PlotArea).bVisible Then Continue For
        Dim fMin As Single = Single.MaxValue, fMax As Single = Single.MinValue
        For Each oItem As CSystemPlotBase.CPlotItem In oBase.Items
          ' A pane's range covers each item's values and its min and max arrays within the visible
          ' records; full-scale custom items are left out.
          For Each af As Single() In {oItem.afValues, oItem.afMin, oItem.afMax}
            If af Is Nothing OrElse oItem.nKind = CSystemPlotBase.enuPlotItemKind.FullScaleCustom Then Continue For
            For i As Integer = Math.Max(0, lStartRec) To Math.Min(lEndRec, af.Length - 1)
              If IsValue(af(i)) Then fMin = Math.Min(fMin, af(i)) : fMax = Math.Max(fMax, af(i))
            Next
          Next
          If oItem.nKind = CSystemPlotBase.enuPlotItemKind.FullHeatmap AndAlso oItem.afMin IsNot Nothing Then fMin = Math.Min(fMin, oItem.afMin(0)) : fMax = Math.Max(fMax, oItem.afMax(0))
        Next
        ' No valid value at all gives a 0 to 1 range.
        If fMin > fMax Then fMin = 0 : fMax = 1
        nScale = PaneScale(oPlot.PlotArea, fMin, fMax)
        Dim r As System.Drawing.RectangleF = AreaRect(CType(oPlot.PlotArea, enuChartArea))
        moPicture.DrawScale = 0
        moPicture.Line(0, r.Left, r.Top, r.Right, r.Top, mlColorGrid)
        moPicture.TextOut(oPlot.Name, r.Left + 2, r.Top + 1, 0, 0, mlColorText)
      ElseIf oPlot.PlotArea <> enuPCDChartZone.enuChartZonePricePlot Then
        Continue For
      End If
      moPicture.DrawScale = nScale
      moPicture.UseClip = True
      For Each oItem As CSystemPlotBase.CPlotItem In oBase.Items
        Select Case oItem.nKind
          Case CSystemPlotBase.enuPlotItemKind.FullIndicator, CSystemPlotBase.enuPlotItemKind.PriceIndicator
            DrawPlotLine(oSys, nScale, oItem, lStartRec, lEndRec, oPlot.Selected)
          Case CSystemPlotBase.enuPlotItemKind.PriceLine
            moPicture.LineWidth = Math.Max(CShort(1), oItem.nWidth) : moPicture.LineStyle = oItem.nStyle
            ' The record indices are clamped to the data, so a line that reaches past the bars
            ' ends at the first or last bar.
            moPicture.Line(0, moDP.TBO(Math.Max(0, Math.Min(oItem.nStartRec, moDP.NumRec - 1))), oItem.fY1, moDP.TBO(Math.Max(0, Math.Min(oItem.nEndRec, moDP.NumRec - 1))), oItem.fY2, oItem.nColor)
          Case CSystemPlotBase.enuPlotItemKind.FullHeatmap
            If oItem.anColors Is Nothing Then Continue For
            ' The half height of a heatmap row. For example, a range of 0 to 100 over 11 rows
            ' gives a step of 10, so each row spans fY1 plus or minus 5.
            Dim fRow As Single = If(oItem.nWidth > 1, (oItem.afMax(0) - oItem.afMin(0)) / (oItem.nWidth - 1), 1) / 2
            For i As Integer = Math.Max(lStartRec, oItem.nStartRec) To Math.Min(Math.Min(lEndRec, oItem.nEndRec), oItem.anColors.Length - 1)
              moPicture.Line(enuLineFlags.BF, moDP.TBO(i) - 0.5F, oItem.fY1 - fRow, moDP.TBO(i) + 0.5F, oItem.fY1 + fRow, oItem.anColors(i))
            Next
        End Select
      Next
      ' The graphs the plottable added (a note in its pane), over the plot's area.
      If oSys IsNot Nothing Then
        Dim rArea As System.Drawing.RectangleF = AreaRect(CType(oPlot.PlotArea, enuChartArea))
        For Each oGraph As IOTGraph In oSys.Graphs
          ' A graph the plottable added is attached to this chart on first use, so it draws
          ' through the chart's area mapping.
          If oGraph.PictureObject Is Nothing Then oGraph.Initialize(Me, Me, moDP)
          oGraph.Draw(rArea.Left, rArea.Top, rArea.Width, rArea.Height, lStartRec, lEndRec)
        Next
      End If
      ' The pen is reset after each plot so one plot's width and style do not carry over to the
      ' next.
      moPicture.LineWidth = 1 : moPicture.LineStyle = enuLineStyle.enuLineStyleSolid
    Next
  End Sub

  Private Sub DrawPlotLine(ByVal oSys As OTGraphs2016.CSystemPlot, ByVal nScale As Integer, ByVal oItem As CSystemPlotBase.CPlotItem, ByVal lStartRec As Integer, ByVal lEndRec As Integer, ByVal bSelected As Boolean)
    If oItem.afValues Is Nothing Then Exit Sub
    Dim afX As New List(Of Single), afY As New List(Of Single)
    ' Invalid values are skipped, and the line joins the points on either side of a gap.
    For i As Integer = Math.Max(lStartRec, oItem.nStartRec) To Math.Min(Math.Min(lEndRec, oItem.nEndRec), oItem.afValues.Length - 1)
      If IsValue(oItem.afValues(i)) Then afX.Add(moDP.TBO(i)) : afY.Add(oItem.afValues(i))
    Next
    ' A single point cannot form a line, so nothing is drawn or recorded.
    If afX.Count < 2 Then Exit Sub
    ' A selected plot draws one unit thicker.
    moPicture.LineWidth = CShort(Math.Max(1, oItem.nWidth) + If(bSelected, 1, 0))
    moPicture.LineStyle = oItem.nStyle
    moPicture.PolyLine(afX.ToArray, afY.ToArray, afX.Count, oItem.nColor)
    If oSys IsNot Nothing Then
      ' The same points, converted to device units, are stored on the plot.
      Dim ap(afX.Count - 1) As System.Drawing.PointF
      For i As Integer = 0 To afX.Count - 1
        ap(i) = New System.Drawing.PointF(moPicture.XUserToDev(afX(i), nScale), moPicture.YUserToDev(afY(i), nScale))
      Next
      oSys.AddPath(ap)
    End If
  End Sub

  ' The drawing tools, each on the scale of the area it was placed in (the one being placed too).
  Private Sub DrawGraphs(ByVal lStartRec As Integer, ByVal lEndRec As Integer)
    ' The loop runs over a copy, so a tool that adds or removes graphs while drawing does not
    ' change it.
    Dim colGraphs As New List(Of IOTGraph)(mcolGraphs)
    If moActiveGraph IsNot Nothing AndAlso Not colGraphs.Contains(moActiveGraph) Then colGraphs.Add(moActiveGraph)
    For Each oGraph As IOTGraph In colGraphs
      ' The area number is clamped to 0..63 for the rectangle lookup only; PictureScale gets the
      ' unclamped value.
      Dim r As System.Drawing.RectangleF = AreaRect(CType(Math.Max(0, Math.Min(63, oGraph.GraphScale)), enuChartArea))
      moPicture.DrawScale = PictureScale(oGraph.GraphScale)
      moPicture.UseClip = True
      oGraph.Draw(r.Left, r.Top, r.Width, r.Height, lStartRec, lEndRec)
    Next
    moPicture.UseClip = False
  End Sub

  '=== IOTPicture: the drawing tools' picture; their scale is a chart area ==================================

  ' The ctlChart scale of a chart area (the price scale for the price zone, the pane's own for a plot pane).
  Private Function PictureScale(ByVal nArea As Integer) As Integer
    Select Case nArea
      ' Price and stops share the bar scale; a pane without its own handle falls back to the
      ' shared plot scale, and anything unknown gets 0, device units.
      Case enuChartArea.enuChartAreaPrice, enuChartArea.enuChartAreaStops : Return mlBarScale
      Case enuChartArea.enuChartAreaPriceScale : Return mlPriceScale
      Case enuChartArea.enuChartAreaVolume, enuChartArea.enuChartAreaVolumeScale : Return mlVolumeScale
      Case enuChartArea.enuChartAreaSignals : Return mlSignalsScale
      Case enuChartArea.enuChartAreaFullPlot : Return mlPlotScale
    End Select
    Dim n As Integer
    If nArea >= 17 AndAlso nArea <= 32 AndAlso manPaneScales.TryGetValue(nArea, n) Then Return n
    If nArea >= 17 AndAlso nArea <= 32 Then Return mlPlotScale
    Return 0
  End Function

  Private Property IOTPicture_hDC() As Integer Implements IOTPicture.hDC
    Get
      Return moPicture.hDC
    End Get
    Set(ByVal value As Integer)
      moPicture.hDC = value
    End Set
  End Property

  Private Property IOTPicture_ForeColor() As Integer Implements IOTPicture.ForeColor
    Get
      Return CType(moPicture, IOTPicture).ForeColor
    End Get
    Set(ByVal value As Integer)
      CType(moPicture, IOTPicture).ForeColor = value
    End Set
  End Property

  Private Property IOTPicture_BackColor() As Integer Implements IOTPicture.BackColor
    Get
      Return CType(moPicture, IOTPicture).BackColor
    End Get
    Set(ByVal value As Integer)
      CType(moPicture, IOTPicture).BackColor = value
    End Set
  End Property

  Private Property IOTPicture_DrawMode() As enuPCDDrawMode Implements IOTPicture.DrawMode
    Get
      Return moPicture.DrawMode
    End Get
    Set(ByVal value As enuPCDDrawMode)
      moPicture.DrawMode = value
    End Set
  End Property

  Private Property IOTPicture_DrawScale() As Integer Implements IOTPicture.DrawScale
    Get
      ' This returns the chart area number the tool set, not the ctlChart handle; the setter
      ' translates the number through PictureScale.
      Return mlGraphScale
    End Get
    Set(ByVal value As Integer)
      mlGraphScale = value
      moPicture.DrawScale = PictureScale(value)
    End Set
  End Property

  Private Property IOTPicture_LineStyle() As enuLineStyle Implements IOTPicture.LineStyle
    Get
      Return moPicture.LineStyle
    End Get
    Set(ByVal value As enuLineStyle)
      moPicture.LineStyle = value
    End Set
  End Property

  Private Property IOTPicture_LineWidth() As Short Implements IOTPicture.LineWidth
    Get
      Return moPicture.LineWidth
    End Get
    Set(ByVal value As Short)
      moPicture.LineWidth = value
    End Set
  End Property

  Private Property IOTPicture_UseClip() As Boolean Implements IOTPicture.UseClip
    Get
      Return moPicture.UseClip
    End Get
    Set(ByVal value As Boolean)
      moPicture.UseClip = value
    End Set
  End Property

  Private Property IOTPicture_BufferDrawing() As Boolean Implements IOTPicture.BufferDrawing
    Get
      Return moPicture.BufferDrawing
    End Get
    Set(ByVal value As Boolean)
      moPicture.BufferDrawing = value
    End Set
  End Property

  Private ReadOnly Property IOTPicture_PriceMagnet() As Boolean Implements IOTPicture.PriceMagnet
    Get
      Return moPicture.PriceMagnet
    End Get
  End Property

  Private Function IOTPicture_CreateUserDevScale(ByVal fDevOriginX As Single, ByVal fDevOriginY As Single, ByVal fDevWidth As Single, ByVal fDevHeight As Single, ByVal fUserOriginX As Single, ByVal fUserOriginY As Single, ByVal fUserWidth As Single, ByVal fUserHeight As Single) As Integer Implements IOTPicture.CreateUserDevScale
    Return moPicture.CreateUserDevScale(fDevOriginX, fDevOriginY, fDevWidth, fDevHeight, fUserOriginX, fUserOriginY, fUserWidth, fUserHeight)
  End Function

  Private Sub IOTPicture_DestroyScale(ByVal nScale As Integer) Implements IOTPicture.DestroyScale
    moPicture.DestroyScale(nScale)
  End Sub

  Private Function IOTPicture_GetScale(ByVal nZone As enuPCDChartZone) As Integer Implements IOTPicture.GetScale
    ' The zone number itself serves as the scale id, and every call that takes a scale maps it
    ' back through PictureScale.
    Return nZone
  End Function

  Private Sub IOTPicture_GetScaleInfo(ByVal nZone As enuPCDChartZone, ByVal bDevice As Boolean, ByRef fMinX As Single, ByRef fMinY As Single, ByRef fMaxX As Single, ByRef fMaxY As Single) Implements IOTPicture.GetScaleInfo
    ' Ids outside the chart's 64 areas go to the control; areas are reported as normalized minimum
    ' and maximum corners.
    If nZone < 0 OrElse nZone > 63 Then moPicture.GetScaleInfo(nZone, bDevice, fMinX, fMinY, fMaxX, fMaxY) : Exit Sub
    Dim t As tScale = If(bDevice, matScales(nZone).tDevScale, matScales(nZone).tUserScale)
    fMinX = Math.Min(t.fOriginX, t.fOriginX + t.fWidth) : fMaxX = Math.Max(t.fOriginX, t.fOriginX + t.fWidth)
    fMinY = Math.Min(t.fOriginY, t.fOriginY + t.fHeight) : fMaxY = Math.Max(t.fOriginY, t.fOriginY + t.fHeight)
  End Sub

  Private Function IOTPicture_XUserToDev(ByVal fX As Single, ByVal nScale As Integer) As Single Implements IOTPicture.XUserToDev
    Return moPicture.XUserToDev(fX, PictureScale(nScale))
  End Function

  Private Function IOTPicture_YUserToDev(ByVal fY As Single, ByVal nScale As Integer) As Single Implements IOTPicture.YUserToDev
    Return moPicture.YUserToDev(fY, PictureScale(nScale))
  End Function

  Private Function IOTPicture_XDevToUser(ByVal fX As Single, ByVal nScale As Integer) As Single Implements IOTPicture.XDevToUser
    Return moPicture.XDevToUser(fX, PictureScale(nScale))
  End Function

  Private Function IOTPicture_YDevToUser(ByVal fY As Single, ByVal nScale As Integer) As Single Implements IOTPicture.YDevToUser
    Return moPicture.YDevToUser(fY, PictureScale(nScale))
  End Function

  ' With the magnet on the price pane, a point snaps to the nearest price (open, high, low, close) of its bar.
  Private Sub IOTPicture_PointUserToDev(ByVal fX As Single, ByVal fY As Single, ByRef fDevX As Single, ByRef fDevY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer) Implements IOTPicture.PointUserToDev
    ' The snap happens in user units before conversion here, and after conversion in
    ' PointDevToUser, so both directions land on the same price.
    If bPriceMagnet AndAlso PictureScale(nScale) = mlBarScale Then fY = Magnet(fX, fY)
    moPicture.PointUserToDev(fX, fY, fDevX, fDevY, False, PictureScale(nScale))
  End Sub

  Private Sub IOTPicture_PointDevToUser(ByVal fX As Single, ByVal fY As Single, ByRef fUserX As Single, ByRef fUserY As Single, ByVal bPriceMagnet As Boolean, ByVal nScale As Integer) Implements IOTPicture.PointDevToUser
    moPicture.PointDevToUser(fX, fY, fUserX, fUserY, False, PictureScale(nScale))
    If bPriceMagnet AndAlso PictureScale(nScale) = mlBarScale Then fUserY = Magnet(fUserX, fUserY)
  End Sub

  Private Function Magnet(ByVal fX As Single, ByVal fY As Single) As Single
    If moDP Is Nothing OrElse moDP.NumRec = 0 Then Return fY
    Dim i As Integer = moDP.FindRecordByTBO(CInt(Math.Round(fX)))
    If i < 0 Then Return fY
    Dim fBest As Single = moDP.Close(i)
    ' The close wins ties. For example, open 10, high 12, low 9 and close 11 with Y at 11.8 snap
    ' to 12.
    For Each f As Single In {moDP.Open(i), moDP.High(i), moDP.Low(i)}
      If Math.Abs(f - fY) < Math.Abs(fBest - fY) Then fBest = f
    Next
    Return fBest
  End Function

  Private Function IOTPicture_PointVisible(ByVal fX As Single, ByVal fY As Single, ByVal nScale As Integer) As Boolean Implements IOTPicture.PointVisible
    Return moPicture.PointVisible(fX, fY, PictureScale(nScale))
  End Function

  Private Function IOTPicture_CreateBuffer(ByVal oOwner As Object, ByVal nOrder As Integer, ByVal sDescription As String) As Integer Implements IOTPicture.CreateBuffer
    Return moPicture.CreateBuffer(oOwner, nOrder, sDescription)
  End Function

  Private Sub IOTPicture_EnableBuffer(ByVal nBuffer As Integer, ByVal bEnable As Boolean, Optional ByVal nScale As Integer = 0) Implements IOTPicture.EnableBuffer
    moPicture.EnableBuffer(nBuffer, bEnable, PictureScale(nScale))
  End Sub

  Private Sub IOTPicture_ClearBuffer(ByVal nBuffer As Integer) Implements IOTPicture.ClearBuffer
    moPicture.ClearBuffer(nBuffer)
  End Sub

  Private Sub IOTPicture_DrawBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DrawBuffer
    moPicture.DrawBuffer(nBuffer)
  End Sub

  Private Sub IOTPicture_DestroyBuffer(ByVal nBuffer As Integer) Implements IOTPicture.DestroyBuffer
    moPicture.DestroyBuffer(nBuffer)
  End Sub

  Private Sub IOTPicture_Line(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.Line
    moPicture.Line(nLineType, fX1, fY1, fX2, fY2, nColor)
  End Sub

  Private Sub IOTPicture_LineIntoMargin(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.LineIntoMargin
    moPicture.LineIntoMargin(nLineType, fX1, fY1, fX2, fY2, nColor)
  End Sub

  Private Sub IOTPicture_VerticalMarker(ByVal nLineType As Short, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer) Implements IOTPicture.VerticalMarker
    moPicture.VerticalMarker(nLineType, fX1, fY1, fX2, fY2, nColor)
  End Sub

  Private Sub IOTPicture_PolyLine(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer) Implements IOTPicture.PolyLine
    moPicture.PolyLine(afX, afY, nPoints, nColor)
  End Sub

  Private Sub IOTPicture_Polygon(ByVal afX() As Single, ByVal afY() As Single, ByVal nPoints As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer) Implements IOTPicture.Polygon
    moPicture.Polygon(afX, afY, nPoints, nColor, nFillColor)
  End Sub

  Private Sub IOTPicture_Arc(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fStartAngle As Single, ByVal fEndAngle As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.Arc
    moPicture.Arc(fX1, fY1, fX2, fY2, fStartAngle, fEndAngle, nColor, nFillColor, nFillStyle, nIndex)
  End Sub

  Private Sub IOTPicture_Ellipse(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nLineStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.Ellipse
    moPicture.Ellipse(fX1, fY1, fX2, fY2, nColor, nFillColor, nFillStyle, nLineStyle, nIndex)
  End Sub

  Private Sub IOTPicture_SineWave(ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fAmplitude As Single, ByVal fFrequency As Single, ByVal nLineStyle As Integer, ByVal nColor As Integer, ByVal nFillColor As Integer, ByVal nFillStyle As Integer, ByVal nIndex As Integer) Implements IOTPicture.SineWave
    moPicture.SineWave(fX1, fY1, fX2, fY2, fAmplitude, fFrequency, nLineStyle, nColor, nFillColor, nFillStyle, nIndex)
  End Sub

  Private Sub IOTPicture_Text(ByVal sText As String, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal oColor As Object, Optional ByVal oFont As System.Drawing.Font = Nothing, Optional ByVal nFormat As enuTextFormat = enuTextFormat.enuTextFormatLeft) Implements IOTPicture.Text
    moPicture.TextOut(sText, fX, fY, fWidth, fHeight, oColor, oFont, nFormat)
  End Sub

  Private Function IOTPicture_TextWidth(ByVal sText As String, Optional ByVal oFont As System.Drawing.Font = Nothing) As Single Implements IOTPicture.TextWidth
    Return moPicture.TextWidth(sText, oFont)
  End Function

  Private Function IOTPicture_TextWidthEx(ByVal sText As String, ByVal oFont As System.Drawing.Font) As Single Implements IOTPicture.TextWidthEx
    Return moPicture.TextWidthEx(sText, oFont)
  End Function

  Private Function IOTPicture_TextHeight(ByVal sText As String) As Single Implements IOTPicture.TextHeight
    Return moPicture.TextHeight(sText)
  End Function

  Private Function IOTPicture_GetGraphFont() As System.Drawing.Font Implements IOTPicture.GetGraphFont
    Return If(moFont, moPicture.GetGraphFont)
  End Function

  Private Function IOTPicture_Palette(ByVal nIndex As enuPCDPalette) As Integer Implements IOTPicture.Palette
    Return moPicture.Palette(nIndex)
  End Function

  Private Function IOTPicture_LoadTexture(ByVal sPath As String, ByVal nSize As Integer, ByVal nTransparentColor As Integer) As Integer Implements IOTPicture.LoadTexture
    Return moPicture.LoadTexture(sPath, nSize, nTransparentColor)
  End Function

  Private Sub IOTPicture_Texture(ByVal nTexture As Integer, ByVal nColor As Integer, ByVal fU1 As Single, ByVal fV1 As Single, ByVal fU2 As Single, ByVal fV2 As Single, ByVal fOffsetX As Single, ByVal fOffsetY As Single, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTPicture.Texture
    moPicture.Texture(nTexture, nColor, fU1, fV1, fU2, fV2, fOffsetX, fOffsetY, fX, fY, fWidth, fHeight)
  End Sub

  Private Function IOTPicture_GetDefaultSettings(ByVal nType As enuGraphType, ByRef oSettings As Object) As Boolean Implements IOTPicture.GetDefaultSettings
    Return moPicture.GetDefaultSettings(nType, oSettings)
  End Function

  Private Sub IOTPicture_SetDefaultSettings(ByVal nType As enuGraphType, ByVal oSettings As Object) Implements IOTPicture.SetDefaultSettings
    moPicture.SetDefaultSettings(nType, oSettings)
  End Sub

  ' A drawing tool changed: the chart is redrawn.
  Private Sub IOTPicture_GraphChange(ByVal oGraph As IOTGraph) Implements IOTPicture.GraphChange
    SetDirty("GraphChange")
    Draw()
  End Sub

  Private Sub IOTPicture_RecalcChart(ByVal nRecalc As enuRecalcChart, ByVal oPlot As Object) Implements IOTPicture.RecalcChart
    ' Every plot is recomputed, whatever recalc kind or plot is given.
    ReplotAll()
    Draw()
  End Sub

  Private Sub IOTPicture_Refresh() Implements IOTPicture.Refresh
    Draw()
  End Sub

  ' A new plot pane (the first one not shown) for a plot that has none.
  Private Function IOTPicture_GetPlotArea(ByVal sName As String, ByVal nPlotType As enuPlotType) As Integer Implements IOTPicture.GetPlotArea
    ' The first hidden pane is opened with 20% of the usable height and one plot; -1 means all 16
    ' panes are in use.
    For nZone As Integer = enuPCDChartZone.enuChartZonePlot1 To 32
      If Not matPlotInfo(nZone).bVisible Then matPlotInfo(nZone).bVisible = True : matPlotInfo(nZone).fHeightPercent = 0.2F : matPlotInfo(nZone).nNumPlots = 1 : Return nZone
    Next
    Return -1
  End Function

  Private ReadOnly Property IOTGraphManager_OTPicture() As IOTPicture Implements IOTGraphManager.OTPicture
    Get
      ' Tools get the chart itself as their picture, so their scales are chart areas mapped by
      ' PictureScale.
      Return Me
    End Get
  End Property

  ' A graph drawn at once in a zone (the strategy finder's curve, a drawing kept with the chart book): kept with the
  ' drawing tools, in the chart area of that zone (the price area for none or the whole picture).
  Private Sub IOTGraphManager_AddGraph(ByVal oGraph As IOTGraph, ByVal nZone As enuPCDChartZone) Implements IOTGraphManager.AddGraph
    If oGraph Is Nothing Then Exit Sub
    ' A zone of 0 or less uses the price area; any other zone number is used directly as the chart
    ' area.
    oGraph.GraphScale = If(nZone > 0, CInt(nZone), enuChartArea.enuChartAreaPrice)
    oGraph.Initialize(Me, Me, moDP)
    ' The graph is kept but not made active, and adding the same graph twice keeps one entry.
    If Not mcolGraphs.Contains(oGraph) Then mcolGraphs.Add(oGraph)
    SetDirty("AddGraph")
  End Sub

  Private Sub IOTGraphManager_DeleteGraph(ByVal oGraph As Object) Implements IOTGraphManager.DeleteGraph
    If moActiveGraph Is oGraph Then GraphDeActivate()
    ' The graph is terminated only if it was in the list, so a graph that was never added is left
    ' untouched.
    If TypeOf oGraph Is IOTGraph AndAlso mcolGraphs.Remove(CType(oGraph, IOTGraph)) Then CType(oGraph, IOTGraph).Terminate() : SetDirty("DeleteGraph")
  End Sub

  Private Function IOTGraphManager_DoubleClick(ByVal fX As Single, ByVal fY As Single) As Boolean Implements IOTGraphManager.DoubleClick
    ' The whole picture is passed as the area; without a picture the result is False.
    Return moPicture IsNot Nothing AndAlso CType(Me, IOTGraph).DblClick(fX, fY, 0, 0, moPicture.Width, moPicture.Height)
  End Function

End Class
