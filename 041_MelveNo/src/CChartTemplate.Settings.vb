Option Strict Off
Option Explicit On

Imports System.Reflection
Imports DrasaDex
Imports OTUtility2016

' The rest of CChartTemplate: a chart's look and plots. Its settings (every mb/mn/mf field below, the pane
' heights and the plots with their plottables' parameters and lines) are kept in a settings store: SaveEx/Load
' write and read them, Save writes them to the template's table (msTable) of its database file (msPath).
Partial Public Class CChartTemplate

  ''' <summary>
  ''' The enumeration's values are bit flags, so they combine: enuAll is enuColors Or enuPlots, that
  ''' is 1 Or 2 = 3.
  ''' </summary>
  <Flags()> Public Enum enuTemplateUpdate
    enuColors = 1
    enuPlots = 2
    enuAll = 3
  End Enum

  ''' <summary>
  ''' Section names in the settings store: the scalar settings and pane heights go under Template,
  ''' the plot count goes under Plots, and each plot gets its own Plot_&lt;index&gt; section.
  ''' </summary>
  Private Const msSECT_TEMPLATE As String = "Template"
  Private Const msSECT_PLOTS As String = "Plots"

  Private msName As String = ""
  Private msPath As String = ""
  Private msTable As String = ""
  ''' <summary>
  ''' This is the settings store that Open and Save point at the database table and then switch back
  ''' to memory. GetDisplaySettings hands this same object to CNSDisplaySettings.
  ''' </summary>
  Private moIni As New CIni
  ''' <summary>
  ''' This flag is set by every setter, by Reset, and by the plot and colour changes. Load and Save
  ''' clear it, and so does New after its Reset. VBAScriptChangedFinalCall saves only when it is
  ''' set.
  ''' </summary>
  Private mbDirty As Boolean
  ''' <summary>
  ''' SettingFields excludes this field and the next two by name, so SaveEx, Load and Reset never
  ''' touch them. Clone copies them by hand.
  ''' </summary>
  Private mbCustom As Boolean
  Private mbStrategyTemplate As Boolean
  Private mnVBAScriptNotifyUniqueID As Integer
  Private mcolPlots As New CPlotTemplateCollectionCore
  Private moColorChart As New CColorChart
  ''' <summary>
  ''' There are sixteen slots, 0 to 15. An array is not a primitive type, so SettingFields skips it,
  ''' and SaveEx and Load store it as PaneHeight_0 to PaneHeight_15.
  ''' </summary>
  Private mafPaneHeights(15) As Single

  Private mnChartColorScheme As enuChartColorScheme
  ''' <summary>
  ''' Every field here and in the rows below is picked up by SettingFields from its mn prefix. Each
  ''' ...Custom field pairs with the field of the same name without that suffix, and
  ''' SetColorSchemeNormalCustom relies on that to copy the values, so rename both fields together.
  ''' </summary>
  Private mnColorBackground, mnColorTitle, mnColorText, mnColorDivider, mnColorGrid As Integer
  Private mnColorPriceBarEdgeUp, mnColorPriceBarEdgeDown, mnColorPriceUpBar, mnColorPriceDownBar As Integer
  Private mnMultiColorPriceBarEdgeUp, mnMultiColorPriceBarEdgeDown, mnMultiColorPriceUpBar, mnMultiColorPriceDownBar As Integer
  Private mnColorHistoryMarker, mnColorRTStatsBackground, mnColorRTStatsText, mnColorDataValuesBackground, mnColorDataValuesText As Integer
  Private mnColorVolumeUp, mnColorVolumeDown, mnColorBTMarks, mnColorTPMarkersBrokerage, mnColorTPMarkersStrategies As Integer
  Private mnColorOptionCurveGain, mnColorOptionCurveLoss, mnColorOptionCurveBreakeven, mnColorLongSignal, mnColorShortSignal As Integer
  Private mnColorBackgroundCustom, mnColorTitleCustom, mnColorTextCustom, mnColorDividerCustom, mnColorGridCustom As Integer
  Private mnColorPriceBarEdgeUpCustom, mnColorPriceBarEdgeDownCustom, mnColorPriceUpBarCustom, mnColorPriceDownBarCustom As Integer
  Private mnMultiColorPriceBarEdgeUpCustom, mnMultiColorPriceBarEdgeDownCustom, mnMultiColorPriceUpBarCustom, mnMultiColorPriceDownBarCustom As Integer
  Private mnColorHistoryMarkerCustom, mnColorRTStatsBackgroundCustom, mnColorRTStatsTextCustom, mnColorDataValuesBackgroundCustom, mnColorDataValuesTextCustom As Integer
  Private mnColorVolumeUpCustom, mnColorVolumeDownCustom, mnColorBTMarksCustom, mnColorTPMarkersBrokerageCustom, mnColorTPMarkersStrategiesCustom As Integer
  Private mnColorOptionCurveGainCustom, mnColorOptionCurveLossCustom, mnColorOptionCurveBreakevenCustom, mnColorLongSignalCustom, mnColorShortSignalCustom As Integer

  Private mbShowStops, mbPlotVotedSignals As Boolean
  Private mnPatternPowerToolbar As enuPatternPower
  Private mnTargetMode, mnTargetMethod As Integer
  Private mbShowTarget1, mbShowTarget2, mbShowTarget3 As Boolean
  Private mfTarget1, mfTarget2, mfTarget3 As Single
  Private mbShowTimeProjection, mbShowTargetStopLevel, mbTargetAllCycles, mbShowTargetCycles, mbShowTargetProjection, mbShowTargetRuleOfEights As Boolean
  Private mfLossNumerator, mfLossDenominator, mfPivotSensitivity As Single
  Private mnATRPeriods, mnNumCycles As Integer

  Private msTradeScope As String = ""
  Private mbSymbolTradeScope, mbAdjustVerticalScale, mbTradeScopePlotHistorical As Boolean
  Private mnTradeScopeLowColor, mnTradeScopeMiddleColor, mnTradeScopeHighColor As Integer
  Private mfTradeScopeLowColorValue, mfTradeScopeMiddleColorValue, mfTradeScopeHighColorValue As Single
  Private mnHorizontalMargin As Integer
  Private mfPriceHeight, mfVolumeHeight As Single
  Private mnNumPanes As Integer

  Public Sub New()
    ' Reset ends by setting mbDirty, so New clears it again: a fresh template does not count as
    ' changed.
    Reset()
    mbDirty = False
  End Sub

  ' Back to a new template's settings: the normal colours and no plots; name and file stay.
  Public Sub Reset()
    ' The plots are cleared here. moColorChart, the name, the path and the table are left as they
    ' are.
    mcolPlots.Clear()
    ' Each setting field first gets its type's default: "" for the string, and 0, False or an
    ' enum's zero value for the rest. The lines below then override the ones that need another
    ' default.
    For Each oField As FieldInfo In SettingFields()
      If oField.FieldType Is GetType(String) Then oField.SetValue(Me, "") Else oField.SetValue(Me, Activator.CreateInstance(oField.FieldType))
    Next
    mnPatternPowerToolbar = enuPatternPower.enuPatternPowerToolbarDefined
    mnTargetMode = 1 : mnTargetMethod = 1
    mbShowTarget1 = True : mbShowTarget2 = True : mbShowTarget3 = True
    mfTarget1 = 1 : mfTarget2 = 1.618 : mfTarget3 = 2.618
    mfLossNumerator = 1 : mfLossDenominator = 3 : mfPivotSensitivity = 3 : mnATRPeriods = 14 : mnNumCycles = 3
    mnTradeScopeLowColor = System.Drawing.Color.Red.ToArgb : mnTradeScopeMiddleColor = System.Drawing.Color.Yellow.ToArgb : mnTradeScopeHighColor = System.Drawing.Color.Lime.ToArgb
    mfTradeScopeLowColorValue = 33 : mfTradeScopeMiddleColorValue = 66 : mfTradeScopeHighColorValue = 100
    mnHorizontalMargin = 10
    mfPriceHeight = 0.7 : mfVolumeHeight = 0.15 : mnNumPanes = 16
    ' All sixteen slots are filled, whatever mnNumPanes says.
    For i As Integer = 0 To 15 : mafPaneHeights(i) = 0.15 : Next
    ' The scheme is set first, then SetColorSchemeNormalCustom copies the normal colours into the
    ' ...Custom fields.
    SetColorScheme(enuChartColorScheme.enuChartColorSchemeNormal)
    SetColorSchemeNormalCustom()
    mbDirty = True
  End Sub

  ' The fields that make up the template's settings, saved under their own names.
  Private Shared Function SettingFields() As IEnumerable(Of FieldInfo)
    ' The fields are found by reflection. A private instance field is included when its name
    ' starts with mn, mb or mf (or is msTradeScope), it is not one of the four bookkeeping fields,
    ' and its type is primitive, enum or String. For example, mnColorGrid is included, while
    ' mcolPlots, moColorChart and mafPaneHeights are not. A new field with one of these prefixes
    ' is therefore saved, loaded and reset with no other change. Keys are field names, so renaming
    ' a field orphans its stored value.
    Return GetType(CChartTemplate).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(
      Function(f) (f.Name.StartsWith("mn") OrElse f.Name.StartsWith("mb") OrElse f.Name.StartsWith("mf") OrElse f.Name = "msTradeScope") AndAlso
                  f.Name <> "mbDirty" AndAlso f.Name <> "mbCustom" AndAlso f.Name <> "mbStrategyTemplate" AndAlso f.Name <> "mnVBAScriptNotifyUniqueID" AndAlso
                  (f.FieldType.IsPrimitive OrElse f.FieldType.IsEnum OrElse f.FieldType Is GetType(String)))
  End Function

  Public Sub SaveEx(ByVal oIni As CIni)
    Dim i As Integer
    ' The section is cleared first, so keys of fields that no longer exist do not linger in the
    ' store.
    oIni.DeleteSection(msSECT_TEMPLATE)
    For Each oField As FieldInfo In SettingFields()
      oIni.SaveData(msSECT_TEMPLATE, oField.Name, oField.GetValue(Me))
    Next
    For i = 0 To 15
      oIni.SaveData(msSECT_TEMPLATE, "PaneHeight_" & i, mafPaneHeights(i))
    Next
    ' Load reads only NumPlots plot sections. Plot_ sections beyond that count, left from an
    ' earlier longer list, are not read back.
    oIni.SaveData(msSECT_PLOTS, "NumPlots", mcolPlots.Count)
    For i = 0 To mcolPlots.Count - 1
      Dim sSection As String = "Plot_" & i
      ' Each plot section is cleared before it is rewritten, so keys from the plot that used that
      ' index before are dropped.
      oIni.DeleteSection(sSection)
      With mcolPlots.Item(i)
        oIni.SaveData(sSection, "Type", CInt(.Type))
        oIni.SaveData(sSection, "PlotArea", CInt(.PlotArea))
        oIni.SaveData(sSection, "ProgID", .ProgID)
        oIni.SaveData(sSection, "SubProgId", .SubProgId)
        ' Only a CPlottableBase plottable has its parameters and lines written. Any other plot
        ' keeps just its type, area, ProgID and SubProgId.
        If TypeOf .Plottable Is CPlottableBase Then CPlottableUtil.SavePlottable(CType(.Plottable, CPlottableBase), True, True, oIni, sSection)
      End With
    Next
    ' The colour chart's panes are written to the same store as the template.
    SaveColorPanes(oIni, moColorChart)
  End Sub

  Public Sub Load(ByVal oIni As CIni)
    Dim i As Integer
    For Each oField As FieldInfo In SettingFields()
      ' The field's current value is passed as the default, so a key missing from the store leaves
      ' the field as it was, such as the value Reset gave it.
      Dim vValue As Object = oIni.LoadData(msSECT_TEMPLATE, oField.Name, oField.GetValue(Me))
      ' An enum is built with Enum.ToObject because Convert.ChangeType does not convert to enum
      ' types. The invariant culture makes stored numbers read back the same whatever the
      ' machine's culture.
      If oField.FieldType.IsEnum Then oField.SetValue(Me, [Enum].ToObject(oField.FieldType, vValue)) Else oField.SetValue(Me, Convert.ChangeType(vValue, oField.FieldType, Globalization.CultureInfo.InvariantCulture))
    Next
    For i = 0 To 15
      mafPaneHeights(i) = CSng(oIni.LoadData(msSECT_TEMPLATE, "PaneHeight_" & i, mafPaneHeights(i)))
    Next
    mcolPlots.Clear()
    ' NumPlots defaults to 0, so a store with no Plots section loads no plots.
    For i = 0 To CInt(oIni.LoadData(msSECT_PLOTS, "NumPlots", 0)) - 1
      Dim sSection As String = "Plot_" & i
      Dim nType As enuPlotType = CType(CInt(oIni.LoadData(sSection, "Type", 0)), enuPlotType)
      Dim sProgId As String = oIni.LoadData(sSection, "ProgID", "")
      Dim nArea As enuPCDChartZone = CType(CInt(oIni.LoadData(sSection, "PlotArea", CInt(enuPCDChartZone.enuChartZonePricePlot))), enuPCDChartZone)
      If String.IsNullOrEmpty(sProgId) Then
        ' A built-in plot has an empty ProgID and is keyed by its type. A second section with the
        ' same type is skipped, so each built-in type appears at most once.
        If mcolPlots.IndexOfKey(mcolPlots.GetKey(nType)) < 0 Then
          mcolPlots.Add(nType)
          mcolPlots.Item(mcolPlots.Count - 1).PlotArea = nArea
        End If
      Else
        ' A quick indicator's ProgID names its script: the older libraries' names (an "80" anywhere) are not looked for in it
        If Not sProgId.StartsWith(QUICK_INDICATOR_PROGID, StringComparison.OrdinalIgnoreCase) Then ProgIDFixup(sProgId)
        ' CreatePlottable returns Nothing for a quick indicator whose script file is missing.
        Dim oPlottable As CPlottableBase = CreatePlottable(sProgId)
        ' A plottable whose library is gone is dropped from the template.
        If oPlottable Is Nothing Then Continue For
        ' The plottable is filled from its section before it is added, so the collection never
        ' holds a plottable without its saved parameters.
        CPlottableUtil.LoadPlottable(oPlottable, True, True, oIni, sSection)
        mcolPlots.Add(nArea, nType, oPlottable, sProgId, CInt(oIni.LoadData(sSection, "SubProgId", 0)))
      End If
    Next
    mbDirty = False
  End Sub

  ' Opens the template stored in table sTable of the database file sPath.
  Public Sub Open(ByVal sPath As String, ByVal sTable As String, ByVal sName As String)
    ' The path and table are kept so that Save later writes back to the same table.
    msPath = sPath : msTable = sTable : msName = sName
    moIni.SwitchToDB(msPath, msTable)
    ' Load reads while the store points at the database. The store then returns to memory, so
    ' later changes stay in memory until Save.
    Load(moIni)
    moIni.SwitchToMemory()
  End Sub

  ' Writes the template to its table; a template with no file (a new or cloned one) stays in memory.
  Public Sub Save()
    ' With no path, SaveEx writes to the store while it is in memory, and nothing reaches a file.
    If msPath.Length > 0 Then moIni.SwitchToDB(msPath, msTable)
    SaveEx(moIni)
    moIni.SwitchToMemory()
    mbDirty = False
  End Sub

  Public Sub SaveAs(ByVal sPath As String, ByVal sTable As String)
    msPath = sPath : msTable = sTable
    ' Save switches the store to the new path and table and writes the template there.
    Save()
  End Sub

  Public Function Clone() As CChartTemplate
    ' The copy is made by writing all settings and plots to a temporary in-memory store and
    ' loading them into the new template. The plots are therefore rebuilt from their saved
    ' parameters rather than shared.
    Dim oIni As New CIni
    Clone = New CChartTemplate
    SaveEx(oIni)
    Clone.Load(oIni)
    oIni.Dispose()
    ' These three fields are outside SettingFields, so they are copied by hand. The path and table
    ' are not copied, so the clone's Save stays in memory until SaveAs gives it a table.
    Clone.msName = msName : Clone.mbCustom = mbCustom : Clone.mbStrategyTemplate = mbStrategyTemplate
  End Function

  ' Re-applies the template to every open chart window that shows it (through INSChart.Template).
  Public Sub Refresh()
    ' ToArray takes a snapshot of the open forms, so forms opening or closing during the loop do
    ' not disturb it.
    For Each oForm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms.Cast(Of System.Windows.Forms.Form).ToArray
      ' A form counts as a chart window when it has a public Chart property whose value implements
      ' INSChart. Forms without one give Nothing and are passed over.
      Dim oProp As PropertyInfo = oForm.GetType.GetProperty("Chart")
      Dim oChart As INSChart = If(oProp Is Nothing, Nothing, TryCast(oProp.GetValue(oForm, Nothing), INSChart))
      ' The chart's Template setter is called with the very object it already holds.
      If oChart IsNot Nothing AndAlso oChart.Template Is Me Then oChart.Template = Me
    Next
  End Sub

  ' Copies of the template's plots (the caller disposes them) into colPlotTemplates.
  Public Sub GetPlots(ByVal colPlotTemplates As CPlotTemplateCollectionCore)
    ' This appends to colPlotTemplates without clearing it first.
    CopyPlots(mcolPlots, colPlotTemplates)
  End Sub

  ' The template's plots become copies of colPlotTemplates' plots.
  Public Sub SetPlots(ByVal colPlotTemplates As CPlotTemplateCollectionCore)
    ' The old list is cleared before copying. The copies are taken from colPlotTemplates, so the
    ' caller keeps ownership of its own plots.
    mcolPlots.Clear()
    CopyPlots(colPlotTemplates, mcolPlots)
    mbDirty = True
  End Sub

  Private Shared Sub CopyPlots(ByVal colFrom As CPlotTemplateCollectionCore, ByVal colTo As CPlotTemplateCollectionCore)
    For i As Integer = 0 To colFrom.Count - 1
      With colFrom.Item(i)
        ' A built-in plot has no plottable, so it is re-created from its type and given the
        ' source's area.
        If .Plottable Is Nothing Then
          colTo.Add(.Type)
          colTo.Item(colTo.Count - 1).PlotArea = .PlotArea
        Else
          ' A CPlottableBase plottable is cloned, so source and target do not share it. A
          ' plottable of any other class is added as the same object in both collections.
          colTo.Add(.PlotArea, .Type, If(TypeOf .Plottable Is CPlottableBase, ClonePlottable(CType(.Plottable, CPlottableBase), .ProgID), .Plottable), .ProgID, .SubProgId)
        End If
      End With
    Next
  End Sub

  ' A quick indicator (chart menu > Add Quick Indicator) is kept under this ProgID followed by its name.
  Friend Const QUICK_INDICATOR_PROGID As String = "QuickIndicator."

  ' A new plottable of sProgID: a quick indicator's script (AppPath\VBA\QuickIndicator\<name>.txt) compiled, Nothing
  ' once the script is gone; else the libraries' class of that name.
  Public Shared Function CreatePlottable(ByVal sProgID As String) As CPlottableBase
    ' Anything that is not a quick indicator, Nothing included, is created by the voting engine
    ' library from the ProgID. The prefix test ignores case.
    If sProgID Is Nothing OrElse Not sProgID.StartsWith(QUICK_INDICATOR_PROGID, StringComparison.OrdinalIgnoreCase) Then Return OTVotingEngine2016.CVotingEngineLib.CreatePlottableObject(sProgID)
    ' The script name is the ProgID after the prefix: for "QuickIndicator.MyAvg" the path ends in
    ' the quick-indicator directory plus "\MyAvg". The ".txt" extension is added only for the
    ' existence check.
    Dim sScript As String = AppPath() & VBA_DIR & OTVBA2016.CIDE.GetScriptDirectory(enumVBAScriptType.enuQuickIndicator, "") & "\" & sProgID.Substring(QUICK_INDICATOR_PROGID.Length)
    Return If(IO.File.Exists(sScript & ".txt"), New OTVBA2016.CVBAIndicator(sScript, False), Nothing)
  End Function

  ' A new plottable of sProgID (or of oPlottable's class) with oPlottable's parameters, lines and symbol.
  Public Shared Function ClonePlottable(ByVal oPlottable As CPlottableBase, ByVal sProgID As String) As CPlottableBase
    Dim oCopy As CPlottableBase
    If oPlottable Is Nothing Then Return Nothing
    oCopy = CreatePlottable(sProgID)
    ' When the ProgID yields nothing, or a different class than the original's, the original's own
    ' class is created by reflection instead. This needs that class to have a parameterless
    ' constructor.
    If oCopy Is Nothing OrElse oCopy.GetType IsNot oPlottable.GetType Then oCopy = CType(Activator.CreateInstance(oPlottable.GetType), CPlottableBase)
    Dim oIni As New CIni
    ' The parameters and lines are copied by a round trip through a temporary store under the
    ' section "Plottable", using the same routines SaveEx and Load use.
    CPlottableUtil.SavePlottable(oPlottable, True, True, oIni, "Plottable")
    CPlottableUtil.LoadPlottable(oCopy, True, True, oIni, "Plottable")
    oIni.Dispose()
    For i As Integer = 0 To Math.Min(oCopy.NumLines, oPlottable.NumLines) - 1
      oCopy.LineName(i) = oPlottable.LineName(i)
    Next
    oCopy.LibraryID = oPlottable.LibraryID
    ' The symbol is set only when the original has one, so a copy whose original has none keeps
    ' whatever symbol it was created with.
    If Not String.IsNullOrEmpty(oPlottable.Symbol) Then oCopy.SetSymbol(oPlottable.Symbol)
    Return oCopy
  End Function

  ''' <summary>
  ''' This returns one more than the highest SubProgId among plots with the same ProgID, compared
  ''' ignoring case, or 0 when there are none. For example, SubProgIds 0 and 2 give 3, because gaps
  ''' are not reused.
  ''' </summary>
  Friend Function GetNextSubProgId(ByVal sProgId As String, ByVal colPlotTemplates As CPlotTemplateCollectionCore) As Integer
    Dim nNext As Integer = 0
    For i As Integer = 0 To colPlotTemplates.Count - 1
      If String.Compare(colPlotTemplates.Item(i).ProgID, sProgId, True) = 0 Then nNext = Math.Max(nNext, colPlotTemplates.Item(i).SubProgId + 1)
    Next
    Return nNext
  End Function

  Private Sub UpdatePlotArea(ByVal sProgId As String, ByVal nSubProgId As Integer, ByVal nArea As enuPCDChartZone)
    For i As Integer = 0 To mcolPlots.Count - 1
      With mcolPlots.Item(i)
        ' Every plot that matches both the ProgID (ignoring case) and the SubProgId is moved. The
        ' template is marked changed only when at least one plot matches.
        If String.Compare(.ProgID, sProgId, True) = 0 AndAlso .SubProgId = nSubProgId Then .PlotArea = nArea : mbDirty = True
      End With
    Next
  End Sub

  Private Sub RemovePlot(ByVal nPos As Integer)
    ' The plottable is disposed before the entry is removed, because nothing refers to it
    ' afterwards.
    If mcolPlots.Item(nPos).Plottable IsNot Nothing Then mcolPlots.Item(nPos).Plottable.Dispose()
    mcolPlots.Remove(nPos)
    mbDirty = True
  End Sub

  Public Function GetDisplaySettings() As INSDisplaySettings
    ' The display settings are built on the template's own store, not on a copy.
    Return New CNSDisplaySettings(moIni)
  End Function

  Public Sub SetPaneHeights(ByVal fPriceHeight As Single, ByVal fVolumeHeight As Single, ByVal nNumPanes As Integer, ByVal afPaneHeights() As Single)
    mfPriceHeight = fPriceHeight : mfVolumeHeight = fVolumeHeight : mnNumPanes = nNumPanes
    ' Only as many heights are copied as both nNumPanes and the array allow. For example,
    ' nNumPanes = 3 with a 5-element array copies slots 0 to 2, and the other slots keep their old
    ' heights.
    For i As Integer = 0 To Math.Min(nNumPanes, afPaneHeights.Length) - 1
      mafPaneHeights(i) = afPaneHeights(i)
    Next
    mbDirty = True
  End Sub

  Public ReadOnly Property PaneHeight(ByVal nPane As Integer) As Single
    Get
      ' nPane must be 0 to 15. The value is returned as stored, with no check against mnNumPanes.
      Return mafPaneHeights(nPane)
    End Get
  End Property

  ' The colour (Win32) each bar of nStartRec to nEndRec takes from the colour chart's pane of nChartZone, area
  ' sArea: the colour of the first criteria rule (a condition script of the chart's symbol) that holds; -1 where none holds.
  Public Function GetColorArray(ByVal oDP As COTDPBase, ByVal nChartZone As enuPCDChartZone, ByVal sArea As String, ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByRef anColor() As Integer) As Boolean Implements IChartTemplate.GetColorArray
    ' Only panes of the requested chart zone are searched, and within them only the area whose
    ' name matches sArea, ignoring case.
    For nPane As Integer = 0 To moColorChart.NumColorPanes - 1
      If moColorChart.Item(nPane).ChartZone <> nChartZone Then Continue For
      For nArea As Integer = 0 To moColorChart.Item(nPane).NumColorPaneAreas - 1
        Dim oArea As CColorPaneArea = moColorChart.Item(nPane).Item(nArea)
        If String.Compare(oArea.Area, sArea, True) <> 0 Then Continue For
        ' The array has one entry per record, from nStartRec to nEndRec, and every entry starts at
        ' -1. For example, records 100 to 104 give 5 entries, and record 102 maps to anColor(2).
        ReDim anColor(nEndRec - nStartRec)
        For i As Integer = 0 To anColor.Length - 1 : anColor(i) = -1 : Next
        ' Rules are applied from last to first, so an earlier rule overwrites a later one on the
        ' same bar, and the first rule that holds decides the colour.
        For nRule As Integer = oArea.NumCriteriaRules - 1 To 0 Step -1
          Dim abHolds() As Boolean = Nothing
          ' A rule applies when its symbol is empty, is "Current", or equals the data's symbol
          ' (ignoring case). Rules for other symbols are skipped.
          If Not String.IsNullOrEmpty(oArea.Symbol(nRule)) AndAlso oArea.Symbol(nRule) <> "Current" AndAlso String.Compare(oArea.Symbol(nRule), oDP.Symbol, True) <> 0 Then Continue For
          ' The rule's condition script is compiled and evaluated over the range. A rule whose
          ' evaluation returns False is skipped and leaves the bars untouched.
          If Not New OTVBA2016.CVBAFuncBool(oArea.Function(nRule)).GetBooleanData(oDP, nStartRec, nEndRec, Nothing, Nothing, Nothing, abHolds) Then Continue For
          ' abHolds is indexed by record number, so the loop stops at whichever comes first:
          ' nEndRec or the last record the result covers.
          For i As Integer = nStartRec To Math.Min(nEndRec, abHolds.Length - 1)
            If abHolds(i) Then anColor(i - nStartRec) = System.Drawing.ColorTranslator.ToWin32(oArea.Color(nRule))
          Next
        Next
        ' The function returns True once the matching area is found, even when no rule held and
        ' every entry is still -1. It returns False only when no pane and area match, and anColor
        ' is then left as the caller passed it.
        Return True
      Next
    Next
    Return False
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    ' Disposing the collection is left to CPlotTemplateCollectionCore.
    mcolPlots.Dispose()
    moIni.Dispose()
  End Sub

#Region "Colour schemes"
  Private Sub SetColors(ByVal nBack As Integer, ByVal nTitle As Integer, ByVal nText As Integer, ByVal nDivider As Integer, ByVal nGrid As Integer, ByVal nEdgeUp As Integer, ByVal nEdgeDown As Integer, ByVal nUp As Integer, ByVal nDown As Integer, ByVal nVolUp As Integer, ByVal nVolDown As Integer)
    ' One call sets the whole palette from eleven colours. The multi-colour bars copy the plain
    ' bar colours; the history marker and backtest marks take the divider colour; the real-time
    ' stats and data values take the background and text colours. The trade markers, option curves
    ' and signal colours are the same in every scheme.
    mnColorBackground = nBack : mnColorTitle = nTitle : mnColorText = nText : mnColorDivider = nDivider : mnColorGrid = nGrid
    mnColorPriceBarEdgeUp = nEdgeUp : mnColorPriceBarEdgeDown = nEdgeDown : mnColorPriceUpBar = nUp : mnColorPriceDownBar = nDown
    mnMultiColorPriceBarEdgeUp = nEdgeUp : mnMultiColorPriceBarEdgeDown = nEdgeDown : mnMultiColorPriceUpBar = nUp : mnMultiColorPriceDownBar = nDown
    mnColorHistoryMarker = nDivider : mnColorRTStatsBackground = nBack : mnColorRTStatsText = nText
    mnColorDataValuesBackground = nBack : mnColorDataValuesText = nText
    mnColorVolumeUp = nVolUp : mnColorVolumeDown = nVolDown
    mnColorBTMarks = nDivider : mnColorTPMarkersBrokerage = RGB(0, 128, 255) : mnColorTPMarkersStrategies = RGB(255, 128, 0)
    mnColorOptionCurveGain = RGB(0, 160, 0) : mnColorOptionCurveLoss = RGB(200, 0, 0) : mnColorOptionCurveBreakeven = RGB(128, 128, 128)
    mnColorLongSignal = RGB(0, 160, 0) : mnColorShortSignal = RGB(200, 0, 0)
    mbDirty = True
  End Sub

  Private Sub SetColorSchemeNormal()
    SetColors(RGB(255, 255, 255), RGB(0, 0, 128), RGB(0, 0, 0), RGB(128, 128, 128), RGB(224, 224, 224), RGB(0, 128, 0), RGB(192, 0, 0), RGB(0, 192, 0), RGB(255, 0, 0), RGB(0, 160, 0), RGB(192, 0, 0))
  End Sub

  Private Sub SetColorSchemeBlackWhite()
    SetColors(RGB(255, 255, 255), RGB(0, 0, 0), RGB(0, 0, 0), RGB(0, 0, 0), RGB(192, 192, 192), RGB(0, 0, 0), RGB(0, 0, 0), RGB(255, 255, 255), RGB(0, 0, 0), RGB(0, 0, 0), RGB(0, 0, 0))
  End Sub

  Private Sub SetColorSchemeGrey()
    SetColors(RGB(224, 224, 224), RGB(64, 64, 64), RGB(0, 0, 0), RGB(96, 96, 96), RGB(192, 192, 192), RGB(64, 64, 64), RGB(64, 64, 64), RGB(255, 255, 255), RGB(96, 96, 96), RGB(128, 128, 128), RGB(64, 64, 64))
  End Sub

  Private Sub SetColorSchemeReversed()
    SetColors(RGB(0, 0, 0), RGB(255, 255, 0), RGB(255, 255, 255), RGB(128, 128, 128), RGB(48, 48, 48), RGB(0, 255, 0), RGB(255, 0, 0), RGB(0, 192, 0), RGB(255, 0, 0), RGB(0, 192, 0), RGB(255, 0, 0))
  End Sub

  Private Sub SetColorSchemeClassicOT()
    SetColors(RGB(0, 0, 64), RGB(255, 255, 255), RGB(255, 255, 255), RGB(128, 128, 192), RGB(0, 0, 128), RGB(0, 255, 255), RGB(255, 0, 255), RGB(0, 255, 255), RGB(255, 0, 255), RGB(0, 255, 255), RGB(255, 0, 255))
  End Sub

  ' The custom colours start as the normal scheme's.
  Private Sub SetColorSchemeNormalCustom()
    ' The current scheme is saved first, because filling the normal colours overwrites every
    ' colour field.
    Dim nScheme As enuChartColorScheme = mnChartColorScheme
    SetColorSchemeNormal()
    ' Each ...Custom setting gets the value of the field whose name is the same without the
    ' six-letter "Custom" suffix. For example, mnColorGridCustom takes mnColorGrid's value.
    For Each oField As FieldInfo In SettingFields().Where(Function(f) f.Name.EndsWith("Custom"))
      oField.SetValue(Me, GetType(CChartTemplate).GetField(oField.Name.Substring(0, oField.Name.Length - 6), BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Me))
    Next
    ' The saved scheme's colours are restored, so only the ...Custom fields keep the normal
    ' colours.
    SetColorScheme(nScheme)
  End Sub
#End Region

#Region "Properties"
  Public Property Name() As String
    Get
      Return msName
    End Get
    Set(ByVal value As String)
      msName = value
    End Set
  End Property

  Public Property Custom() As Boolean
    Get
      Return mbCustom
    End Get
    Set(ByVal value As Boolean)
      mbCustom = value
    End Set
  End Property

  Public Property StrategyTemplate() As Boolean
    Get
      Return mbStrategyTemplate
    End Get
    Set(ByVal value As Boolean)
      mbStrategyTemplate = value
    End Set
  End Property

  Public Property Dirty() As Boolean
    Get
      Return mbDirty
    End Get
    Set(ByVal value As Boolean)
      mbDirty = value
    End Set
  End Property

  Public ReadOnly Property Path() As String
    Get
      Return msPath
    End Get
  End Property

  Public ReadOnly Property ChartColorScheme() As enuChartColorScheme
    Get
      Return mnChartColorScheme
    End Get
  End Property

  ' A setting by its field's name (e.g. "mnColorGrid", "mbShowStops"); setting it marks the template changed.
  Public Property Setting(ByVal sField As String) As Object
    Get
      ' A name that matches no private instance field makes GetField return Nothing, and the
      ' GetValue call then throws.
      Return GetType(CChartTemplate).GetField(sField, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Me)
    End Get
    Set(ByVal value As Object)
      Dim oField As FieldInfo = GetType(CChartTemplate).GetField(sField, BindingFlags.Instance Or BindingFlags.NonPublic)
      ' An enum field goes through Enum.ToObject and any other field through Convert.ChangeType,
      ' so a value of another numeric type, such as a Double for a Single field, is accepted.
      oField.SetValue(Me, If(oField.FieldType.IsEnum, [Enum].ToObject(oField.FieldType, value), Convert.ChangeType(value, oField.FieldType)))
      mbDirty = True
    End Set
  End Property

  Public Property ColorBackground() As Integer
    Get
      Return mnColorBackground
    End Get
    Set(ByVal value As Integer)
      mnColorBackground = value : mbDirty = True
    End Set
  End Property

  Public Property ColorGrid() As Integer
    Get
      Return mnColorGrid
    End Get
    Set(ByVal value As Integer)
      mnColorGrid = value : mbDirty = True
    End Set
  End Property

  Public Property ColorDivider() As Integer
    Get
      Return mnColorDivider
    End Get
    Set(ByVal value As Integer)
      mnColorDivider = value : mbDirty = True
    End Set
  End Property

  Public Property ShowStops() As Boolean
    Get
      Return mbShowStops
    End Get
    Set(ByVal value As Boolean)
      mbShowStops = value : mbDirty = True
      ' DisplayStops runs after the flag is updated, so it sees the new value.
      DisplayStops()
    End Set
  End Property

  Public Property PlotVotedSignals() As Boolean
    Get
      Return mbPlotVotedSignals
    End Get
    Set(ByVal value As Boolean)
      mbPlotVotedSignals = value : mbDirty = True
      ' DisplayVotedSignals runs after the flag is updated, so it sees the new value.
      DisplayVotedSignals()
    End Set
  End Property

  Public Property PatternPowerToolbar() As enuPatternPower
    Get
      Return mnPatternPowerToolbar
    End Get
    Set(ByVal value As enuPatternPower)
      mnPatternPowerToolbar = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScope() As String
    Get
      Return msTradeScope
    End Get
    Set(ByVal value As String)
      msTradeScope = value : mbDirty = True
    End Set
  End Property

  Public Property SymbolTradeScope() As Boolean
    Get
      Return mbSymbolTradeScope
    End Get
    Set(ByVal value As Boolean)
      mbSymbolTradeScope = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopeLowColor() As Integer
    Get
      Return mnTradeScopeLowColor
    End Get
    Set(ByVal value As Integer)
      mnTradeScopeLowColor = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopeMiddleColor() As Integer
    Get
      Return mnTradeScopeMiddleColor
    End Get
    Set(ByVal value As Integer)
      mnTradeScopeMiddleColor = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopeHighColor() As Integer
    Get
      Return mnTradeScopeHighColor
    End Get
    Set(ByVal value As Integer)
      mnTradeScopeHighColor = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopeLowColorValue() As Single
    Get
      Return mfTradeScopeLowColorValue
    End Get
    Set(ByVal value As Single)
      mfTradeScopeLowColorValue = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopeMiddleColorValue() As Single
    Get
      Return mfTradeScopeMiddleColorValue
    End Get
    Set(ByVal value As Single)
      mfTradeScopeMiddleColorValue = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopeHighColorValue() As Single
    Get
      Return mfTradeScopeHighColorValue
    End Get
    Set(ByVal value As Single)
      mfTradeScopeHighColorValue = value : mbDirty = True
    End Set
  End Property

  Public Property TradeScopePlotHistorical() As Boolean
    Get
      Return mbTradeScopePlotHistorical
    End Get
    Set(ByVal value As Boolean)
      mbTradeScopePlotHistorical = value : mbDirty = True
    End Set
  End Property

  Public Property HorizontalMargin() As Integer
    Get
      Return mnHorizontalMargin
    End Get
    Set(ByVal value As Integer)
      mnHorizontalMargin = value : mbDirty = True
    End Set
  End Property

  Public Property AdjustVerticalScale() As Boolean
    Get
      Return mbAdjustVerticalScale
    End Get
    Set(ByVal value As Boolean)
      mbAdjustVerticalScale = value : mbDirty = True
    End Set
  End Property
#End Region

#Region "IOTVBAScriptNotify"
  Private ReadOnly Property VBAScriptNotifyName() As String Implements IOTVBAScriptNotify.VBAScriptNotifyName
    Get
      ' The notifier sees the template under its current name.
      Return "CChartTemplate " & msName
    End Get
  End Property

  Private Property VBAScriptNotifyUniqueID() As Integer Implements IOTVBAScriptNotify.VBAScriptNotifyUniqueID
    Get
      ' The ID is kept in a field that SettingFields excludes, so it is never saved or reset.
      Return mnVBAScriptNotifyUniqueID
    End Get
    Set(ByVal value As Integer)
      mnVBAScriptNotifyUniqueID = value
    End Set
  End Property

  Private ReadOnly Property VBAScriptNotifyPriority() As enumNotifyPriority Implements IOTVBAScriptNotify.VBAScriptNotifyPriority
    Get
      Return enumNotifyPriority.enuLowest
    End Get
  End Property

  ' The plots of a deleted script leave the template.
  Private Sub VBAScriptDeleted(ByVal nType As enumVBAScriptType, ByVal sProgID As String) Implements IOTVBAScriptNotify.VBAScriptDeleted
    ' The loop runs backwards so that removing a plot does not shift the indices still to be
    ' visited. Each plot with the script's ProgID is removed, compared ignoring case.
    For i As Integer = mcolPlots.Count - 1 To 0 Step -1
      If String.Compare(mcolPlots.Item(i).ProgID, sProgID, True) = 0 Then RemovePlot(i)
    Next
  End Sub

  ' The plots of changed scripts get plottables of the recompiled scripts, keeping their settings.
  Private Sub VBAScriptChanged(ByRef anType() As enumVBAScriptType, ByRef asProgID() As String) Implements IOTVBAScriptNotify.VBAScriptChanged
    For i As Integer = 0 To mcolPlots.Count - 1
      With mcolPlots.Item(i)
        ' The ProgID is matched with Array.IndexOf, an exact and case-sensitive comparison, unlike
        ' the other ProgID checks in this class.
        If TypeOf .Plottable Is CPlottableBase AndAlso asProgID IsNot Nothing AndAlso Array.IndexOf(asProgID, .ProgID) >= 0 Then
          Dim oOld As INSPlottable = .Plottable
          ' The new plottable is built from the old one's parameters, so the old one must stay
          ' alive until the clone is finished. It is disposed only afterwards.
          .Plottable = ClonePlottable(CType(oOld, CPlottableBase), .ProgID)
          oOld.Dispose()
          mbDirty = True
        End If
      End With
    Next
  End Sub

  Private Sub VBAScriptChangedFinalCall() Implements IOTVBAScriptNotify.VBAScriptChangedFinalCall
    ' After a batch of script changes the template is saved once, and only if something changed:
    ' to its table, or to memory when it has no path.
    If mbDirty Then Save()
  End Sub

  Private Sub DelegatesUpdated(ByVal nType As enuVBACompileProject) Implements IOTVBAScriptNotify.DelegatesUpdated
  End Sub
#End Region

End Class
