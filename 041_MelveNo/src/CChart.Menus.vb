' Builds the chart's context menu and runs the debug and TradeScope actions reached from it.
' CreateChartMenus assembles a tree of CMenuItem objects, gated by run mode, security flags and
' the debug flag. It then replaces the contents of the CContextMenu passed in, and sets Enabled
' and Text from the selected graph or plot and from the chart's symbol. Indicator and system
' submenus are grouped into categories through sorted lists, and the template submenu is built
' recursively from the template tree. Each public routine catches only exceptions for which
' FilterNativeException returns True and logs them; any other exception propagates to the caller.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports ZalneVo
Imports OTUIControls2016
Imports OTUtility2016
Imports OTVotingEngine2016
Imports OTIndi2016
Imports OTGraphs2016
Imports OTPatternEngine2016
Imports OTProcess2016
Imports System.runtime.InteropServices
Imports System.Reflection

''' <summary>
'''Partial class: Chart controller
''' </summary>
''' <remarks>This is a partial class, with several files defining its functionality.
''' This file has menu definitions.
''' </remarks>
Partial Public Class CChart
    Implements INSChart, IOTGraph, IOTDataNotify, IOTAnalyzeNotify, IOTPicture, IOTGraphManager, IOTGraphNotify, IDisposable


    ''' <summary>
    ''' Item ids given here are looked up again by string later in this method, so an id must stay
    ''' identical in both places or the lookup fails inside the Try.
    ''' </summary>
    Public Sub CreateChartMenus(ByRef oChartMenu As CContextMenu)
        Dim sError As String = String.Empty
        Try
            Dim oMenu As New CMenuItem
            Dim bHasGraph As Boolean
            Dim bHasPlot As Boolean
            Dim oGraph As IOTGraph

            oMenu.Initialize(TL("Main Menu"), "mnuChartMenu")

            ' Both option items appear only when gbDebug is set; they lead to the two routines in
            ' the Debug region below.
            If gbDebug Then
                oMenu.AddItem(TL("Option Contract"), "mnuOptionContract")
                oMenu.AddItem(TL("Option Tradeplan"), "mnuOptionTradePlan")
            End If

            oMenu.AddItem(TL("Add &Alert..."), "mnuAddAlert")
            ' Alerts are disabled in the URL-loader and analysis modes. The same mode test gates
            ' Set as Alert Line further down.
            oMenu.Item("mnuAddAlert").Enabled = goGlobals.Mode <> enuMode.enuModeOTChartUrlLoader AndAlso goGlobals.Mode <> enuMode.enuModeAnalysis
            oMenu.AddItem(TL("&Print"), "mnuPrint")
            oMenu.AddItem(TL("&Reload Data"), "mnuReloadData")
            ' AndAlso checks goWorld for Nothing before IsRTProfile is read. Both captions share
            ' the id mnuViewAllSessions, and the caption offers the view that is not currently
            ' active.
            If goGlobals.Mode = enuMode.REAL_MODE AndAlso ((goWorld IsNot Nothing) AndAlso goWorld.IsRTProfile) AndAlso moRTData IsNot Nothing Then
                If moRTData.AllSessions Then
                    oMenu.AddItem(TL("&View Floor Sessions"), "mnuViewAllSessions")
                Else
                    oMenu.AddItem(TL("&View All Sessions"), "mnuViewAllSessions")
                End If
            End If

            'Chart options
            oMenu.AddItem("-", "mnuSep1")

            'Heatmap
            oMenu.AddItem(TL("Add Color Chart"), "mnuColorChart")

            'Indicators
            oMenu.AddItem(TL("Add Quick Indicator"), "mnuAddQuickIndicator")
            ' False selects the normal indicator filter. The heatmap variant below passes True and
            ' adds the SupportsHeatmap and non-cloud test.
            oMenu.AddItem(CreateIndicatorsMenu(TL("Add Indicator"), "mnuAddIndicator", False))

            'Systems
            oMenu.AddItem(CreateSystemsMenu(TL("Add System"), "mnuAddSystem"))

            'Heatmap
            If goSecurity.AuthorizedAdvancedCycleTrader Then
                ' Uses the same builder as Add Indicator, so indicator items appear under both
                ' menus with the same ids. Only ParentId, set from sMenuId, tells them apart.
                oMenu.AddItem(CreateIndicatorsMenu(TL("Add Heatmap"), "mnuAddHeatmap", True))
            End If

            'TradeScope
            If goSecurity.AuthorizedTradeScope Then
                oMenu.AddItem(TL("Edit TradeScope"), "mnuTradeScope")
            End If

            Dim oMenuSub As New CMenuItem
            oMenuSub.Initialize(TL("Pane"), "mnuPane")
            oMenuSub.AddItem(TL("Insert"), "mnuPaneInsert")
            oMenuSub.AddItem(TL("Remove"), "mnuPaneRemove")
            oMenuSub.AddItem(TL("Size Equal"), "mnuPaneSizeEqual")
            oMenu.AddItem(oMenuSub)

            'Templates
            oMenuSub = New CMenuItem
            oMenuSub.Initialize(TL("Template"), "mnuTemplate")
            ' The Apply submenu marks the chart's current template with a check.
            oMenuSub.AddItem(CreateTemplateApplyMenu(Me, TL("Apply"), "mnuTemplateApply"))
            oMenuSub.AddItem(TL("Save As"), "mnuTemplateSaveAs")
            oMenuSub.AddItem("-", "mnuSep2")
            oMenuSub.AddItem(TL("Manage"), "mnuTemplateManage")
            oMenu.AddItem(oMenuSub)



            'Trendline menus
            oMenu.AddItem("-", "mnuSep3")
            oMenu.AddItem(TL("Draw Trendline with A&lert..."), "mnuAlert")
            oMenu.AddItem("-", "mnuSep4")
            oMenu.AddItem(TL("Draw &Support/Resistance Line"), "mnuSupport")
            oMenu.AddItem(TL("Draw Trendline Seg&ment"), "mnuSegment")
            oMenu.AddItem(TL("Draw &Trendline Ray"), "mnuRay")
            oMenu.AddItem(TL("Draw Trendline (&Full line)"), "mnuLine")

            oMenu.AddItem(TL("Draw ""Rule of &Eights"""), "mnuEights")
            oMenu.AddItem(TL("Draw Re&ward Risk"), "mnuRewardRisk")
            ' Either Fulcrum authorization is enough to show the item.
            If goSecurity.AuthorizedFulcrum = True Or goSecurity.AuthorizedFulcrumBlock = True Then
                oMenu.AddItem(TL("Draw &Fulcrum"), "mnuFulcrum")
            End If

            oMenu.AddItem(TL("Draw &Fibonacci Retracement"), "mnuFibonacciRetracement")

            oMenu.AddItem(TL("Add Te&xt"), "mnuTextLabel")

            'Signals
            oMenuSub = New CMenuItem
            oMenuSub.Initialize(TL("Add Si&gnal"), "mnuAddSignal")
            oMenuSub.AddItem(TL("&Long"), "mnuLongSignal")
            oMenuSub.AddItem(TL("&Short"), "mnuShortSignal")
            oMenuSub.AddItem(TL("&Reinforcing Long"), "mnuReinforcingLongSignal")
            oMenuSub.AddItem(TL("R&einforcing Short"), "mnuReinforcingShortSignal")
            oMenu.AddItem(oMenuSub)

            ' Line studies and drawings, including the Sine Wave item, are left out entirely when
            ' OTXpress is set.
            If goSecurity.OTXpress = False Then
                'Line studies
                oMenuSub = New CMenuItem
                oMenuSub.Initialize(TL("Add L&ine Study"), "mnuAddLineStudy")
                oMenuSub.AddItem(TL("Andrew's Pitchfork"), "mnuPitchfork")
                oMenuSub.AddItem(TL("Cycle Lines"), "mnuCyclelines")
                oMenuSub.AddItem(TL("Fibonacci Arcs"), "mnuFibArcs")
                oMenuSub.AddItem(TL("Fibonacci Exts"), "mnuFibExts")
                oMenuSub.AddItem(TL("Gann Fan"), "mnuGannFan")
                oMenuSub.AddItem(TL("Raff Regression"), "mnuRegressionChannel")
                oMenuSub.AddItem(TL("Tirone Levels"), "mnuTironeLevels")
                oMenu.AddItem(oMenuSub)


                'Drawings
                oMenuSub = New CMenuItem
                oMenuSub.Initialize(TL("Add Drawing"), "mnuAddDrawing")
                oMenuSub.AddItem(TL("Arc"), "mnuDrawArc")
                oMenuSub.AddItem(TL("Arrow"), "mnuDrawArrow")
                oMenuSub.AddItem(TL("Ellipse"), "mnuDrawEllipse")
                oMenuSub.AddItem(TL("Parallel Lines"), "mnuDrawParallellines")
                oMenuSub.AddItem(TL("Rectangle"), "mnuDrawRectangle")
                oMenuSub.AddItem(TL("V Line"), "mnuDrawVline")

                If goSecurity.AuthorizedAdvancedCycleTrader = True Then
                    oMenuSub.AddItem(TL("Draw Sine Wave"), "mnuSineWave")
                End If

                oMenu.AddItem(oMenuSub)
            End If

            'Actions
            oMenu.AddItem("-", "mnuSep5")
            oMenu.AddItem(TL("Set as Alert L&ine..."), "mnuSetAsAlertLine")
            oMenu.AddItem(TL("Pr&operties..."), "mnuGraphProperties")

            'Delete
            oMenu.AddItem("-", "")
            ' Delete is enabled later only when a graph or a plot is selected. Delete All is never
            ' disabled here.
            oMenu.AddItem(TL("&Delete"), "mnuDeleteGraph")
            oMenu.AddItem(TL("Delete All"), "mnuDeleteAllAnnotations")

            ' The old contents of the caller's menu are released first, and the menu is then
            ' rebuilt around oMenu. All later lookups go through oChartMenu.Menu.
            oChartMenu.Dispose()
            oChartMenu.Initialize(oMenu)


            ' The selection is read through the IOTGraphManager interface. SelectedPlot is checked
            ' separately because Delete applies to either kind of selection.
            oGraph = DirectCast(Me, IOTGraphManager).SelectedGraph
            bHasGraph = (oGraph IsNot Nothing)
            bHasPlot = (SelectedPlot IsNot Nothing)
            oChartMenu.Menu.Item("mnuDeleteGraph").Enabled = bHasGraph Or bHasPlot

            'Set alert line
            If bHasGraph Then
                ' Only indicator, system and line-study graphs can become alert lines. Every other
                ' case resets the caption and disables the item, so stale text from an earlier
                ' build is never shown.
                If (oGraph.Type = enuGraphType.enuGraphTypeIndicator Or oGraph.Type = enuGraphType.enuGraphTypeSystem Or oGraph.Type = enuGraphType.enuGraphTypeLineStudy) And bHasGraph Then
                    oChartMenu.Menu.Item("mnuSetAsAlertLine").Enabled = goGlobals.Mode <> enuMode.enuModeOTChartUrlLoader AndAlso goGlobals.Mode <> enuMode.enuModeAnalysis
                    ' When the graph's AlertLine property is set, the caption offers to reset the
                    ' alert line instead.
                    oChartMenu.Menu.Item("mnuSetAsAlertLine").Text = TIIf(oGraph.GetProperties(enuOTGraphPropertyTypes.enuAlertLine), TL("Reset Alert Line"), TL("Set as Alert Line"))
                Else
                    oChartMenu.Menu.Item("mnuSetAsAlertLine").Text = TL("Set as Alert Line")
                    oChartMenu.Menu.Item("mnuSetAsAlertLine").Enabled = False
                End If
            Else
                oChartMenu.Menu.Item("mnuSetAsAlertLine").Text = TL("Set as Alert Line")
                oChartMenu.Menu.Item("mnuSetAsAlertLine").Enabled = False
            End If

            'Disable Reload Data if In Memory
            Dim oSymbol As New CSymbol
            ' A symbol is parsed from the chart's symbol string. Reload is disabled only when
            ' PathIndex is above zero and Format equals "M", compared case-insensitively.
            oSymbol.SetSymbol(SymbolInfo.sSymbol, "CChart.CreateChartsMenu")
            Try
                If oSymbol.PathIndex > 0 Then
                    Dim sPath As String = oSymbol.Format
                    If StrComp(sPath, "M", CompareMethod.Text) = 0 Then
                        oChartMenu.Menu.Item("mnuReloadData").Enabled = False
                    End If
                End If
            Finally
                ' The Finally block disposes the symbol even if reading PathIndex or Format
                ' throws.
                oSymbol.Dispose()
            End Try

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
            ' The native exception details collected by the filter are appended to the managed
            ' stack trace before logging.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
        End Try
    End Sub

#Region "Debug"
    ''' <summary>
    ''' Lets the user enter option ask, bid and last series plus a price, then draws them as three
    ''' lines in one freehand plot on the price pane. Nothing is plotted if the dialog is cancelled.
    ''' </summary>
    Public Sub PlotOPtionContract()
        Dim sError As String = String.Empty
        Try

            Dim adblAsk() As Single
            Dim adblBid() As Single
            Dim adblLast() As Single
            Dim adblPlotLow() As Single
            Dim adblPlotHi() As Single
            Dim sngPrice As Single

            Dim frm As New frmTempOptionValidation
            frm.InitForm(moDP, False)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The plotting below indexes 0 to NumRec-1, so the three series from the dialog
                ' must cover every record of moDP.
                frm.GetValues(adblAsk, adblBid, adblLast, sngPrice)

                ' A fresh Single array is all zeros, and adblPlotLow is never filled. The scale
                ' range is therefore 0 up to the entered price on every bar. For NumRec 3 and a
                ' price of 12.5, the arrays become hi {12.5, 12.5, 12.5} and low {0, 0, 0}. With
                ' NumRec 0, ReDim to -1 gives empty arrays and the loop does not run.
                ReDim adblPlotLow(moDP.NumRec - 1)
                ReDim adblPlotHi(moDP.NumRec - 1)

                For i As Integer = 0 To moDP.NumRec - 1
                    adblPlotHi(i) = sngPrice
                Next i

                ' A single plot object receives all three series. Each PlotFullIndicator call adds
                ' one line with its own colour: red for ask, blue for bid, green for last.
                Dim oPlot As IOTSystemPlotEx = SetupSystemPlot(Nothing, "", "Option Contract", enuPlotType.enuPlotTypeFreehand, "Option Contract ", enuPCDChartZone.enuChartZonePricePlot)


                oPlot.PlotFullIndicator(0, moDP.NumRec - 1, adblAsk, Drawing.Color.Red.ToArgb, enuLineStyle.enuLineStyleSolid, 1, adblPlotLow, adblPlotHi)
                oPlot.PlotFullIndicator(0, moDP.NumRec - 1, adblBid, Drawing.Color.Blue.ToArgb, enuLineStyle.enuLineStyleSolid, 1, adblPlotLow, adblPlotHi)
                oPlot.PlotFullIndicator(0, moDP.NumRec - 1, adblLast, Drawing.Color.Green.ToArgb, enuLineStyle.enuLineStyleSolid, 1, adblPlotLow, adblPlotHi)

                ' The scale is set from the low and high arrays after all three lines have been
                ' added.
                oPlot.PlotFullScaleAuto(adblPlotLow, adblPlotHi)

            End If

            frm.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
        End Try
    End Sub

    ''' <summary>
    ''' Works like PlotOPtionContract, but the dialog is opened in trade-plan mode (True) and
    ''' returns no price. The scale envelope is instead derived from the three series themselves.
    ''' </summary>
    Public Sub PlotOptionTradePlan()
        Dim sError As String = String.Empty
        Try

            Dim adblAsk() As Single
            Dim adblBid() As Single
            Dim adblLast() As Single
            Dim adblPlotLow() As Single
            Dim adblPlotHi() As Single

            Dim frm As New frmTempOptionValidation
            Dim oIndiLib As New CIndicatorLib
            frm.InitForm(moDP, True)
            If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                frm.GetValues(adblAsk, adblBid, adblLast)

                ' These allocations are replaced by the arrays returned just below.
                ReDim adblPlotLow(moDP.NumRec - 1)
                ReDim adblPlotHi(moDP.NumRec - 1)

                ' The high envelope is chained: ask is combined with bid, and that result is
                ' combined with last. The low envelope is built the same way below, so both
                ' envelopes take all three series into account.
                adblPlotHi = oIndiLib.indMaxArray(0, moDP.NumRec, adblAsk, adblBid)
                adblPlotHi = oIndiLib.indMaxArray(0, moDP.NumRec, adblPlotHi, adblLast)

                adblPlotLow = oIndiLib.indMinArray(0, moDP.NumRec, adblAsk, adblBid)
                adblPlotLow = oIndiLib.indMinArray(0, moDP.NumRec, adblPlotLow, adblLast)

                Dim oPlot As IOTSystemPlotEx = SetupSystemPlot(Nothing, "", "Option Contract", enuPlotType.enuPlotTypeFreehand, "Option Contract ", enuPCDChartZone.enuChartZonePricePlot)


                ' These calls are the same three coloured plot calls as in PlotOPtionContract, but
                ' here they are scaled by the envelope computed from the series.
                oPlot.PlotFullIndicator(0, moDP.NumRec - 1, adblAsk, Drawing.Color.Red.ToArgb, enuLineStyle.enuLineStyleSolid, 1, adblPlotLow, adblPlotHi)
                oPlot.PlotFullIndicator(0, moDP.NumRec - 1, adblBid, Drawing.Color.Blue.ToArgb, enuLineStyle.enuLineStyleSolid, 1, adblPlotLow, adblPlotHi)
                oPlot.PlotFullIndicator(0, moDP.NumRec - 1, adblLast, Drawing.Color.Green.ToArgb, enuLineStyle.enuLineStyleSolid, 1, adblPlotLow, adblPlotHi)

                oPlot.PlotFullScaleAuto(adblPlotLow, adblPlotHi)

            End If

            frm.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
        End Try
    End Sub
#End Region

#Region "Indicators and Systems Menus"

    ''' <summary>
    ''' Builds one submenu per category, each holding the indicators from gcolAllIndicatorObjects
    ''' that pass the filters, in collection order. The categories are then appended to the result
    ''' in sorted key order. If the collection is Nothing, the menu is returned empty.
    ''' </summary>
    Private Function CreateIndicatorsMenu(sCaption As String, sMenuId As String, ByVal bHeatmap As Boolean) As CMenuItem
        'Get the categories
        Dim oResult As New CMenuItem
        Dim oCatMenus As New SortedList(Of String, CMenuItem)
        Dim oParentMenu As CMenuItem
        Dim oIndicatorMenu As CMenuItem
        Dim oIndicator As CIndicatorBase
        Dim sKey As String

        oResult.Initialize(sCaption, sMenuId)

        If gcolAllIndicatorObjects Is Nothing Then Return oResult

        For i As Integer = 0 To gcolAllIndicatorObjects.Count - 1
            oIndicator = gcolAllIndicatorObjects(gcolAllIndicatorObjects.Keys(i))
            ' Indicators whose name starts with PairTrader, and the one named Detrend, are listed
            ' only for users authorized for PairTrader. All other names pass this test.
            If goSecurity.AuthorizedPairTrader OrElse Not (oIndicator.Name.StartsWith("PairTrader", StringComparison.CurrentCultureIgnoreCase) OrElse StrComp(oIndicator.Name, "Detrend", CompareMethod.Text) = 0) Then
                ' Proprietary indicators are always excluded. In heatmap mode an indicator also
                ' needs SupportsHeatmap and must not be a cloud study. IIf evaluates both
                ' branches, but both are plain property reads.
                If Not oIndicator.Proprietary AndAlso IIf(bHeatmap, oIndicator.SupportsHeatmap And Not oIndicator.Cloud, True) Then
                    'Hide cloud studies in heatmap
                    Dim sCategory As String = oIndicator.MenuCategory
                    ' With no declared category, the indicator goes into an alphabetic bucket by
                    ' the first letter of its upper-cased name. For example, "RSI" goes to "Q-S",
                    ' and a name starting with a digit goes to "Other". Chars(0) requires a
                    ' non-empty name.
                    If sCategory.Length = 0 Then
                        Select Case oIndicator.Name.ToUpper.Chars(0)
                            Case "A", "B", "C" : sCategory = "A-C"
                            Case "D", "E", "F", "G", "H", "I", "J" : sCategory = "D-J"
                            Case "K", "L", "M" : sCategory = "K-M"
                            Case "N", "O", "P" : sCategory = "N-P"
                            Case "Q", "R", "S" : sCategory = "Q-S"
                            Case "T", "U" : sCategory = "T-U"
                            Case "V", "W", "X", "Y", "Z" : sCategory = "V-Z"
                            Case Else : sCategory = "Other"
                        End Select
                        sKey = sCategory
                    Else
                        ' Declared categories are keyed with a ZZZZ_ prefix so the sorted list
                        ' places them after all letter buckets. The submenu caption and id use the
                        ' bare category name.
                        sKey = ("ZZZZ_" & sCategory)
                    End If
                    ' Each category submenu is created once and reused for every later indicator
                    ' with the same key.
                    If oCatMenus.ContainsKey(sKey) Then
                        oParentMenu = oCatMenus(sKey)
                    Else
                        oParentMenu = New CMenuItem
                        oParentMenu.Initialize(sCategory, sCategory)
                        oCatMenus.Add(sKey, oParentMenu)
                    End If
                    ' The third argument is True when the category already holds a nonzero
                    ' multiple of mnMENUITEMSPERCOLUMN items, counted before this add; if that
                    ' value were 20, the 21st, 41st, ... items would get it.
                    oIndicatorMenu = oParentMenu.AddItem("&" & oIndicator.Name, oIndicator.Name, (oParentMenu.Count > 0) And (oParentMenu.Count Mod mnMENUITEMSPERCOLUMN) = 0)
                    oIndicatorMenu.ParentId = sMenuId
                End If
            End If
        Next i

        'Add a splitter between the category with names and the short name categories
        Dim sPrevKey As String = ""

        'Add the top level menus here
        For i As Integer = 0 To oCatMenus.Count - 1
            ' A single separator goes before the first prefixed key, because sPrevKey then no
            ' longer lacks the prefix. For keys A-C, K-M, ZZZZ_Trend and ZZZZ_Volume, it lands
            ' between K-M and ZZZZ_Trend. If every key is prefixed, the separator comes first.
            If oCatMenus.Keys(i).StartsWith("ZZZZ") AndAlso Not sPrevKey.StartsWith("ZZZZ") Then
                oResult.AddItem("-", "SplitterIndicators1")
            End If
            oParentMenu = oCatMenus(oCatMenus.Keys(i))
            oResult.AddItem(oParentMenu)
            sPrevKey = oCatMenus.Keys(i)
        Next i

        Return oResult

    End Function

    ''' <summary>
    ''' Same category grouping as the indicator menu, but for systems, keyed by ShortName. Items
    ''' within each category follow short-name order rather than collection order.
    ''' </summary>
    Private Function CreateSystemsMenu(sCaption As String, sMenuId As String) As CMenuItem
        'Get the categories
        Dim oResult As New CMenuItem
        Dim oCatMenus As New SortedList(Of String, CMenuItem)
        Dim oParentMenu As CMenuItem
        Dim oIndicatorMenu As CMenuItem
        Dim oIndicator As CSystemBase
        Dim sKey As String

        ' SortedList.Add throws on a duplicate key, so two systems with the same ShortName would
        ' raise an exception here. This method has no handler of its own.
        Dim oSortedSystemsByShortName As New SortedList(Of String, CSystemBase)

        oResult.Initialize(sCaption, sMenuId)

        If gcolAllSystemObjects Is Nothing Then Return oResult

        For i As Integer = 0 To gcolAllSystemObjects.Count - 1
            oIndicator = gcolAllSystemObjects(gcolAllSystemObjects.Keys(i))
            oSortedSystemsByShortName.Add(oIndicator.ShortName, oIndicator)
        Next i

        ' The sorted list holds exactly one entry per system, so the collection's Count is also
        ' its count.
        For i As Integer = 0 To gcolAllSystemObjects.Count - 1
            oIndicator = oSortedSystemsByShortName(oSortedSystemsByShortName.Keys(i))
            If Not oIndicator.Proprietary Then
                Dim sCategory As String = oIndicator.MenuCategory
                If sCategory.Length = 0 Then
                    Select Case oIndicator.ShortName.ToUpper.Chars(0)
                        Case "A", "B", "C" : sCategory = "A-C"
                        Case "D", "E", "F", "G", "H", "I", "J" : sCategory = "D-J"
                        Case "K", "L", "M" : sCategory = "K-M"
                        Case "N", "O", "P" : sCategory = "N-P"
                        Case "Q", "R", "S" : sCategory = "Q-S"
                        Case "T", "U" : sCategory = "T-U"
                        Case "V", "W", "X", "Y", "Z" : sCategory = "V-Z"
                        Case Else : sCategory = "Other"
                    End Select
                    sKey = sCategory
                Else
                    sKey = ("ZZZZ_" & sCategory)
                End If
                If oCatMenus.ContainsKey(sKey) Then
                    oParentMenu = oCatMenus(sKey)
                Else
                    oParentMenu = New CMenuItem
                    oParentMenu.Initialize(sCategory, sCategory)
                    oCatMenus.Add(sKey, oParentMenu)
                End If
                ' The caption shows the short name, a tab and the full name, while the id is the
                ' short name alone. The column-break test matches the one in the indicator menu.
                oIndicatorMenu = oParentMenu.AddItem("&" & oIndicator.ShortName & " " & vbTab & oIndicator.Name, oIndicator.ShortName, (oParentMenu.Count > 0) And (oParentMenu.Count Mod mnMENUITEMSPERCOLUMN) = 0)
                oIndicatorMenu.ParentId = sMenuId
            End If
        Next i

        'Add a splitter between the category with names and the short name categories
        Dim sPrevKey As String = ""

        'Add the top level menus here
        For i As Integer = 0 To oCatMenus.Count - 1
            If oCatMenus.Keys(i).StartsWith("ZZZZ") AndAlso Not sPrevKey.StartsWith("ZZZZ") Then
                ' This separator id differs from the indicator menu's, so the two built menus do
                ' not share that id.
                oResult.AddItem("-", "SplitterSystems1")
            End If
            oParentMenu = oCatMenus(oCatMenus.Keys(i))
            oResult.AddItem(oParentMenu)
            sPrevKey = oCatMenus.Keys(i)
        Next i

        Return oResult

    End Function

    ''' <summary>
    ''' Returns only a captioned menu with the given id and no children.
    ''' </summary>
    Private Function CreateMeasurementsMenu(sCaption As String, sMenuId As String) As CMenuItem
        'Get the categories
        Dim oResult As New CMenuItem
        Dim sCategory As String = ""

        oResult.Initialize(sCaption, sMenuId)

        Return oResult

    End Function


    Private Function CreateTemplateApplyMenu(oChart As CChart, sCaption As String, sMenuId As String) As CMenuItem
        Dim oResult As New CMenuItem

        'Get the current template
        oResult.Initialize(sCaption, sMenuId)

        ' The name of the chart's own template is passed down so the matching entry gets a check
        ' mark.
        SetTemplatesMenu(oResult, goChartTemplateMgr.TemplateTree, oChart.Template.Name)

        Return oResult
    End Function

    ''' <summary>
    ''' Recurses through the template tree. A non-empty directory becomes a submenu whose id is the
    ''' parent id, "_", and the directory name, so nested ids stay distinct. An empty directory is
    ''' skipped, and each template becomes a checkable item whose id is its name.
    ''' </summary>
    Private Sub SetTemplatesMenu(oMenu As CMenuItem, oTemplateTree As CDirectoryTree, sCurrentTemplate As String)
        Dim i As Integer
        Dim oChartMenu As CMenuItem
        For i = 0 To oTemplateTree.NumItems - 1
            If oTemplateTree.Item(i).IsDirectory Then
                If oTemplateTree.Item(i).NumItems <> 0 Then
                    oChartMenu = New CMenuItem
                    oChartMenu.Initialize(oTemplateTree.Item(i).Name, oMenu.Id & "_" & oTemplateTree.Item(i).Name)
                    oMenu.AddItem(oChartMenu)
                    SetTemplatesMenu(oChartMenu, oTemplateTree.Item(i), sCurrentTemplate)
                End If
            Else
                ' The column break uses the tree index i, which counts skipped and submenu
                ' directories too, not the number of items actually added. The check compares
                ' names case-insensitively.
                oMenu.AddItem(oTemplateTree.Item(i).Name, oTemplateTree.Item(i).Name, (i > 0) And (i Mod mnMENUITEMSPERCOLUMN) = 0)
                oMenu.Item(oTemplateTree.Item(i).Name).Checked = StrComp(oTemplateTree.Item(i).Name, sCurrentTemplate, CompareMethod.Text) = 0
            End If
        Next i
        ' After the loop, i equals NumItems, so the break test uses the item count of this level.
        ' If NumItems were 20 and the per-column value 20, the strategy entry would start a new
        ' column. Because it runs at every recursion level, each submenu also gets this entry.
        oMenu.AddItem(goChartTemplateMgr.STRATEGY_TEMPLATE, goChartTemplateMgr.STRATEGY_TEMPLATE, (i > 0) And (i Mod mnMENUITEMSPERCOLUMN) = 0)
        oMenu.Item(goChartTemplateMgr.STRATEGY_TEMPLATE).Checked = StrComp(goChartTemplateMgr.STRATEGY_TEMPLATE, sCurrentTemplate, CompareMethod.Text) = 0

    End Sub

#End Region

#Region "Trade Scope"
    ''' <summary>
    ''' Authorization is checked again here, not only when the menu item is shown, so a call from
    ''' elsewhere without TradeScope rights does nothing.
    ''' </summary>
    Public Sub EditTradeScope()
        Dim sError As String = String.Empty
        Try
            If Not goSecurity.AuthorizedTradeScope Then Exit Sub

            ' This runs before the dialog reads moTemplate, so the dialog edits whichever template
            ' moTemplate refers to after the switch.
            SwitchToCustomIfApplicable()

            Dim oDlg As New frmTradeScopeSettings
            oDlg.Initialize(moTemplate)

            If oDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                oDlg.GetValues(moTemplate)
                ' Settings are written back into the template, and it is saved only if the
                ' dialog's values marked it Dirty. Cancelling leaves the template untouched.
                If moTemplate.Dirty Then moTemplate.Save()
            End If

            oDlg.Dispose()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError)
        End Try
    End Sub

#End Region

End Class
