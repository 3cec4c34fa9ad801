' Saves and rebuilds parts of a chart template, such as color-pane rules, fulcrum line styles, and
' stop, pattern and trade-plan plottables, through the shared moIni store. When msPath is set, the
' store is switched to the database table and then back to memory afterwards. ProgIDFixup rewrites
' stored ProgIDs to the current prefixes and falls back to ConvertProgIDToCurrentProduct, which
' tries each library name with CheckDllName. The Display routines add, reset or remove special
' plots, either in mcolPlots or in a copy that GetPlots fills and SetPlots writes back, and some
' then save and refresh. Color-scheme routines copy a palette into the active color fields, and
' the custom palette can be written to its own INI file.
Option Strict Off
Option Explicit On

Imports OTUtility2016
Imports DrasaDex
Imports OTIndicators2016
Imports OTGraphs2016

<ComClass("357D9574-B5B2-40F0-A7D4-3CAD61C65668", "8AC8CE87-1358-447F-A624-776E941A0864", "F9B2A39B-99E5-42F4-A367-83F909AB744B")>
Partial Public Class CChartTemplate
  Implements DrasaDex.IChartTemplate
  Implements DrasaDex.IOTVBAScriptNotify, System.IDisposable

  ''' <summary>
  ''' Writes the color chart as three levels of INI sections. A pane count goes under ColorChart;
  ''' each pane stores its zone, pane and area count; each area stores its area value and rule
  ''' count; each rule stores four keys. For pane 1, area 0, rule 2, the rule keys go under
  ''' "ColorPane_1_0_2". Any reader must rebuild exactly these section names and use the stored
  ''' counts to know how far to loop.
  ''' </summary>
  Private Shared Sub SaveColorPanes(ByVal oIni As OTUtility2016.CIni, ByVal oColorChart As CColorChart)
    Dim lColorPane As Integer
    Dim lRule As Integer
    Dim oMemStr As System.IO.MemoryStream
    Dim oBinWriter As System.IO.BinaryWriter
    Dim sSymbol As String

    '  //Save NumColorPanes...
    oIni.SaveData("ColorChart", "NumColorPanes", oColorChart.NumColorPanes)
    ' An empty chart writes only NumColorPanes = 0, because the loop runs from 0 to -1 and does
    ' nothing.
    For lColorPane = 0 To oColorChart.NumColorPanes - 1
      Dim lArea As Integer

      oIni.SaveData("ColorPane_" & lColorPane, "PlotZone", CType(oColorChart.Item(lColorPane).ChartZone, Integer))
      oIni.SaveData("ColorPane_" & lColorPane, "Pane", oColorChart.Item(lColorPane).Pane)
      oIni.SaveData("ColorPane_" & lColorPane, "NumColorPaneAreas", oColorChart.Item(lColorPane).NumColorPaneAreas)
      For lArea = 0 To oColorChart.Item(lColorPane).NumColorPaneAreas - 1
        oIni.SaveData("ColorPane_" & lColorPane & "_" & lArea, "ColorPaneArea", oColorChart.Item(lColorPane).Item(lArea).Area)
        oIni.SaveData("ColorPane_" & lColorPane & "_" & lArea, "NumColorPaneCriteria", oColorChart.Item(lColorPane).Item(lArea).NumCriteriaRules)
        For lRule = 0 To oColorChart.Item(lColorPane).Item(lArea).NumCriteriaRules - 1
          ' A fresh stream and writer are made for each rule, so each saved byte array holds only
          ' that rule's bytes and not the bytes of earlier rules.
          oMemStr = New System.IO.MemoryStream
          oBinWriter = New System.IO.BinaryWriter(oMemStr)

          sSymbol = oColorChart.Item(lColorPane).Item(lArea).Symbol(lRule)
          ' "Current" is stored as an empty string, so a symbol of "Current" and an empty symbol
          ' are written the same way.
          If sSymbol = "Current" Then
            sSymbol = ""
          End If
          '  //Save Rule...
          oBinWriter.Write(oColorChart.Item(lColorPane).Item(lArea).Rule(lRule))
          ' The rule is stored as the byte array that BinaryWriter produced for the rule's type,
          ' not as text.
          oIni.SaveData("ColorPane_" & lColorPane & "_" & lArea & "_" & lRule, "CriteriaRule", oMemStr.ToArray)
          oIni.SaveData("ColorPane_" & lColorPane & "_" & lArea & "_" & lRule, "CriteriaRuleSymbol", sSymbol)
          ' The color is stored as an OLE color integer, so a reader must convert it back with
          ' ColorTranslator.FromOle.
          oIni.SaveData("ColorPane_" & lColorPane & "_" & lArea & "_" & lRule, "CriteriaRuleColor", System.Drawing.ColorTranslator.ToOle(oColorChart.Item(lColorPane).Item(lArea).Color(lRule)))
          oIni.SaveData("ColorPane_" & lColorPane & "_" & lArea & "_" & lRule, "CriteriaRuleFunction", oColorChart.Item(lColorPane).Item(lArea).Function(lRule))
        Next 'lRule
      Next 'lArea
    Next 'lColorPane
  End Sub

  ''' <summary>
  ''' Loads a stop, pattern or trade-plan plottable from a section named from its type prefix and
  ''' its name plus "_0". These names must stay identical to the ones SavePlottable builds.
  ''' </summary>
  Friend Sub LoadPlottable(ByVal oPlottable As DrasaDex.CPlottableBase)

    Dim sSection As String

    Select Case oPlottable.PlotType
      Case DrasaDex.enuPlotType.enuPlotTypeStops : sSection = "Stop_" & oPlottable.Name & "_0"
      Case DrasaDex.enuPlotType.enuPlotTypePatterns : sSection = "Pattern_" & oPlottable.Name & "_0"
      Case DrasaDex.enuPlotType.enuPlotTypeTradePlans : sSection = "TradePlan_" & oPlottable.Name & "_0"
      ' Any other plot type has no section and is left untouched.
      Case Else : Exit Sub
    End Select

    Call CPlottableUtil.LoadPlottable(oPlottable, False, True, moIni, sSection)

  End Sub

  ''' <summary>
  ''' Fills a four-entry array (ReDim to upper bound 3) with the fixed fulcrum line names and reads
  ''' each entry's color, width and style from "Fulcrum_&lt;name&gt;". Missing values default to
  ''' black as a Win32 color, width 1, solid style for the first two entries and dashed style for
  ''' the last two.
  ''' </summary>
  Friend Sub LoadFulcrumPlotInfo(ByRef atFulcrumInfo() As DrasaDex.CPlottableBase.TypeFulcrumPlotInfo)
    Dim lFulcrum As Integer
    Dim nFulcrumStyle As DrasaDex.enuLineStyle

    ReDim atFulcrumInfo(3)

    atFulcrumInfo(0).sName = "Long Position"
    atFulcrumInfo(1).sName = "Short Position"
    atFulcrumInfo(2).sName = "Trade Cushion"
    atFulcrumInfo(3).sName = "Fulcrum Zone"

    ' With a path set, the values come from the database table. The store is switched back to
    ' memory at the end so later callers see the in-memory data again.
    If msPath.Length > 0 Then moIni.SwitchToDB(msPath, msTable)

    nFulcrumStyle = DrasaDex.enuLineStyle.enuLineStyleSolid
    For lFulcrum = 0 To atFulcrumInfo.Length - 1
      atFulcrumInfo(lFulcrum).nColor = moIni.LoadData("Fulcrum_" & atFulcrumInfo(lFulcrum).sName, "Color", System.Drawing.ColorTranslator.ToWin32(System.Drawing.Color.Black))
      atFulcrumInfo(lFulcrum).nWidth = CShort(moIni.LoadData("Fulcrum_" & atFulcrumInfo(lFulcrum).sName, "Width", 1))

      ' Once set, the default stays dashed, so entries 2 and 3 (Trade Cushion and Fulcrum Zone)
      ' default to dashed and entries 0 and 1 to solid.
      If (lFulcrum > 1) Then nFulcrumStyle = DrasaDex.enuLineStyle.enuLineStyleDash
      atFulcrumInfo(lFulcrum).nStyle = CType(moIni.LoadData("Fulcrum_" & atFulcrumInfo(lFulcrum).sName, "Style", CInt(nFulcrumStyle)), DrasaDex.enuLineStyle)
    Next lFulcrum

    '  //Restore to memory...
    moIni.SwitchToMemory()

  End Sub

  ''' <summary>
  ''' Counterpart of LoadPlottable that uses the same section names. It writes through
  ''' CPlottableUtil, passing on the caller's flags for parameters and line styles, and targets the
  ''' database when msPath is set.
  ''' </summary>
  Friend Sub SavePlottable(ByVal oPlottable As DrasaDex.CPlottableBase, ByVal bSaveParameters As Boolean, ByVal bSaveLineStyles As Boolean)

    Dim sSection As String

    If msPath.Length > 0 Then moIni.SwitchToDB(msPath, msTable)

    Select Case oPlottable.PlotType
      Case DrasaDex.enuPlotType.enuPlotTypeStops : sSection = "Stop_" & oPlottable.Name & "_0"
      Case DrasaDex.enuPlotType.enuPlotTypePatterns : sSection = "Pattern_" & oPlottable.Name & "_0"
      Case DrasaDex.enuPlotType.enuPlotTypeTradePlans : sSection = "TradePlan_" & oPlottable.Name & "_0"
      Case Else : Exit Sub
    End Select

    CPlottableUtil.SavePlottable(oPlottable, bSaveParameters, bSaveLineStyles, moIni, sSection)

    moIni.SwitchToMemory()

  End Sub

  ''' <summary>
  ''' Writes each entry's color, width and style under "Fulcrum_&lt;sName&gt;", which are the keys
  ''' LoadFulcrumPlotInfo reads. Width and style are stored as Integer.
  ''' </summary>
  Friend Sub SaveFulcrumPlotInfo(ByVal atFulcrumInfo() As DrasaDex.CPlottableBase.TypeFulcrumPlotInfo)
    Dim lFulcrum As Integer

    If msPath.Length > 0 Then moIni.SwitchToDB(msPath, msTable)

    For lFulcrum = 0 To atFulcrumInfo.Length - 1
      moIni.SaveData("Fulcrum_" & atFulcrumInfo(lFulcrum).sName, "Color", atFulcrumInfo(lFulcrum).nColor)
      moIni.SaveData("Fulcrum_" & atFulcrumInfo(lFulcrum).sName, "Width", CInt(atFulcrumInfo(lFulcrum).nWidth))
      moIni.SaveData("Fulcrum_" & atFulcrumInfo(lFulcrum).sName, "Style", CInt(atFulcrumInfo(lFulcrum).nStyle))
    Next lFulcrum

    '  //Restore to memory...
    moIni.SwitchToMemory()

  End Sub

  ''' <summary>
  ''' Rewrites a stored ProgID to a current prefix and returns True when it changed it. A ProgID
  ''' that already starts with one of the two current prefixes, or that no rule matches, keeps its
  ''' value and returns False. Three MelveNo tables are tried in order: project DLL prefixes mapped
  ''' to "OTIndi2016.", system DLL prefixes mapped to "OTSystems2016.", and name endings replaced by
  ''' "2016.".
  ''' </summary>
  Private Shared Function ProgIDFixup(ByRef sProgID As String) As Boolean
    Dim lPos As Integer
    Dim sOriginal As String

    ' Prefix tests ignore case because both sides go through ToUpper.
    If sProgID.ToUpper.StartsWith("OTIndi2016.".ToUpper) Or sProgID.ToUpper.StartsWith("OTSystems2016.".ToUpper) Then Exit Function

    sOriginal = sProgID
    For lPos = 0 To MelveNo.masProjectDLLs.Length - 1
      If sProgID.ToUpper.StartsWith(MelveNo.masProjectDLLs(lPos).ToUpper) Then
        sProgID = sProgID.Replace(MelveNo.masProjectDLLs(lPos), "OTIndi2016.")
        ProgIDFixup = True
        Exit Function
      End If
    Next lPos

    For lPos = 0 To MelveNo.masSystemDLLs.Length - 1
      If sProgID.ToUpper.StartsWith(MelveNo.masSystemDLLs(lPos).ToUpper) Then
        sProgID = sProgID.Replace(MelveNo.masSystemDLLs(lPos), "OTSystems2016.")
        ProgIDFixup = True
        Exit Function
      End If
    Next lPos

    For lPos = 0 To MelveNo.masProjectEnds.Length - 1
      ' InStr with CompareMethod.Text finds the ending anywhere in the ProgID, ignoring case.
      ' After the replacement, a ProgID that does not start with "OT" also gets its DLL part
      ' renamed by ConvertProgIDToCurrentProduct.
      If InStr(sProgID, MelveNo.masProjectEnds(lPos), CompareMethod.Text) > 0 Then
        sProgID = sProgID.Replace(MelveNo.masProjectEnds(lPos), "2016.")
        If Not sProgID.ToUpper.StartsWith("OT".ToUpper) Then ConvertProgIDToCurrentProduct(sProgID)
        ProgIDFixup = True
        Exit Function
      End If
    Next lPos

  End Function

  ''' <summary>
  ''' Tries the known library names in turn and stops at the first CheckDllName call that rewrites
  ''' sProgId; if none matches, sProgId keeps its value. Exceptions that FilterNativeException
  ''' accepts are logged together with the native details it collected in sDLLOnly.
  ''' </summary>
  Public Shared Sub ConvertProgIDToCurrentProduct(ByRef sProgId As String)

    Dim sDLLOnly As String = String.Empty
    Try

      If CheckDllName(sProgId, "GMMA", "OTGMMA2016") Then Exit Sub
      If CheckDllName(sProgId, "PatternSystems", "OTPatternSystems2016") Then Exit Sub
      If CheckDllName(sProgId, "PatternSystemsTwo", "OTPatternSystemsTwo2016") Then Exit Sub
      If CheckDllName(sProgId, "CandlePatternSystems", "OTCandlePatternSystems2016") Then Exit Sub
      If CheckDllName(sProgId, "TLBSystemsTwo", "OTTLBSystemsTwo2016") Then Exit Sub
      If CheckDllName(sProgId, "TLBSystems", "OTTLBSystems2016") Then Exit Sub
      If CheckDllName(sProgId, "TrendBreak", "OTTrendBreak2016") Then Exit Sub

      If CheckDllName(sProgId, "RSITLB", "OTRSITLB2016") Then Exit Sub
      If CheckDllName(sProgId, "CamPivot", "OTCamPivot2016") Then Exit Sub
      If CheckDllName(sProgId, "ARMSupport", "OTARMSupport2016") Then Exit Sub
      If CheckDllName(sProgId, "VolumeSystems", "OTVolumeSystems2016") Then Exit Sub
      If CheckDllName(sProgId, "DBox", "OTDBox2016") Then Exit Sub
      If CheckDllName(sProgId, "FVE", "OTFVE2016") Then Exit Sub
      If CheckDllName(sProgId, "Pring", "OTPring2016") Then Exit Sub

      If CheckDllName(sProgId, "ValidTrendLine", "ValidTrendLine2016") Then Exit Sub
      If CheckDllName(sProgId, "TradabilityIndex", "TradabilityIndex2016") Then Exit Sub

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sDLLOnly)
      Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sDLLOnly, False)
    End Try

  End Sub

  ''' <summary>
  ''' Takes the DLL part, which is the text before the first dot. It rewrites that part to
  ''' sNameSpace only when it ends with sNameOnly &amp; "2016", ignoring case, and has the same
  ''' length as sNameSpace. With "GMMA", the name "XXGMMA2016.CChart" has a 10-character DLL part,
  ''' the same length as "OTGMMA2016", so it becomes "OTGMMA2016.CChart". "GMMA2016.CChart" has only
  ''' 8 characters and is not rewritten. A ProgID without a dot returns False.
  ''' </summary>
  Public Shared Function CheckDllName(ByRef sProgId As String, ByVal sNameOnly As String, ByVal sNameSpace As String) As Boolean

    Dim sDLLOnly As String = String.Empty
    Dim sDllName As String
    Try

      If sProgId.IndexOf(".") = -1 Then ' DLL Name Only
        Return False
      Else
        sDllName = sProgId.Substring(0, sProgId.IndexOf("."))

      End If

      ' The length test stops longer names that only share the ending from being renamed. For
      ' example, "CandlePatternSystems2016" ends with "PatternSystems2016" but is 24 characters
      ' against 20, so it waits for its own test.
      If sDllName.ToUpper.EndsWith((sNameOnly & "2016").ToUpper) Then
        '  //Make sure name length is intact....
        If sDllName.Length = sNameSpace.Length Then
          ' //OK...
          sProgId = sProgId.Replace(sDllName, sNameSpace)
          ' Replace changes every occurrence of the DLL part in the whole ProgID, not only the
          ' leading one.
          Return True
        End If
      End If

    Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sDLLOnly)
      Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sDLLOnly, False)
    End Try

  End Function

  ''' <summary>
  ''' Adds or removes the "Voted Signals" indicator according to mbPlotVotedSignals. It works on a
  ''' copy filled by GetPlots and written back by SetPlots, then saves and refreshes. When the
  ''' indicator is shown but not yet present, it is created from the ProgID looked up by name, given
  ''' the next free sub-ID and placed in the price plot zone.
  ''' </summary>
  Private Sub DisplayVotedSignals()
    Dim colPlotTemplates As CPlotTemplateCollectionCore
    Dim lTemplate As Integer
    Dim bFound As Boolean
    Dim pz As DrasaDex.enuPCDChartZone
    Dim lSubProgId As Integer
    Dim oPlottable As DrasaDex.INSPlottable
    Dim sProgId As String
    Const csVotedSignalsName As String = "Voted Signals"

    lSubProgId = 0
    pz = DrasaDex.enuPCDChartZone.enuChartZonePricePlot
    oPlottable = Nothing

    If mbPlotVotedSignals = True Then
      bFound = False
      colPlotTemplates = New CPlotTemplateCollectionCore
      Call GetPlots(colPlotTemplates)
      For lTemplate = 0 To colPlotTemplates.Count - 1
        If colPlotTemplates.Item(lTemplate).Plottable IsNot Nothing Then
          If String.Compare(colPlotTemplates.Item(lTemplate).Plottable.Name, csVotedSignalsName) = 0 Then
            bFound = True
            Exit For 'OK...
          End If
        End If
      Next lTemplate

      ' The voting engine's indicator list is keyed by display name, so the same constant serves
      ' both to find the plot and to look up its ProgID.
      sProgId = OTVotingEngine2016.modSDK.gcolAllIndicators.Item(csVotedSignalsName)

      If Not bFound And (oPlottable Is Nothing) Then
        '  //Create New PCD...
        oPlottable = OTVotingEngine2016.CVotingEngineLib.CreatePlottableObject(sProgId)
        lSubProgId = GetNextSubProgId(sProgId, colPlotTemplates)
        colPlotTemplates.Add(pz, DrasaDex.enuPlotType.enuPlotTypeIndicator, oPlottable, sProgId, lSubProgId)
        '  //Set...
        Call SetPlots(colPlotTemplates)
        Call UpdatePlotArea(sProgId, lSubProgId, pz)

      End If
    Else
      colPlotTemplates = New CPlotTemplateCollectionCore
      Call GetPlots(colPlotTemplates)
      '  //Remove ...
      For lTemplate = colPlotTemplates.Count - 1 To 0 Step -1

        ' The loop runs backwards so that Remove does not shift the entries still to be visited.
        ' Each matching plottable is disposed before its entry is removed.
        If (colPlotTemplates.Item(lTemplate).Plottable IsNot Nothing) Then
          If String.Compare(colPlotTemplates.Item(lTemplate).Plottable.Name, csVotedSignalsName) = 0 Then
            oPlottable = colPlotTemplates.Item(lTemplate).Plottable
            If oPlottable IsNot Nothing Then Call oPlottable.Dispose()
            Call colPlotTemplates.Remove(lTemplate)
          End If
        End If

      Next lTemplate
    End If

    ' Both branches reach this point, so the plots are written back, saved and redrawn even when
    ' nothing changed.
    Call SetPlots(colPlotTemplates)
    Call Save()
    Call Refresh()
    colPlotTemplates.Clear()
    colPlotTemplates = Nothing

  End Sub

  ''' <summary>
  ''' Makes sure a "Dynamic Target" indicator exists, creating it the same way as the voted-signals
  ''' plot if absent. On every call it reloads parameters 0 to 18 from the target fields. Saving and
  ''' refreshing happen only when the caller's flags ask for them.
  ''' </summary>
  Friend Sub DisplayDynamicTarget(ByVal bSave As Boolean, ByVal bRefresh As Boolean)
    Dim colPlotTemplates As CPlotTemplateCollectionCore
    Dim lTemplate As Integer
    Dim bFound As Boolean
    Dim pz As DrasaDex.enuPCDChartZone
    Dim lSubProgId As Integer
    Dim oPlottable As DrasaDex.INSPlottable = Nothing
    Dim sProgId As String
    Const csDynamicTargetName As String = "Dynamic Target"

    lSubProgId = 0
    pz = DrasaDex.enuPCDChartZone.enuChartZonePricePlot

    bFound = False
    colPlotTemplates = New CPlotTemplateCollectionCore
    Call GetPlots(colPlotTemplates)
    For lTemplate = 0 To colPlotTemplates.Count - 1
      If colPlotTemplates.Item(lTemplate).Plottable IsNot Nothing Then

        If String.Compare(colPlotTemplates.Item(lTemplate).Plottable.Name, csDynamicTargetName) = 0 Then

          bFound = True
          oPlottable = colPlotTemplates.Item(lTemplate).Plottable
          Exit For 'OK...

        End If
      End If
    Next lTemplate

    sProgId = OTVotingEngine2016.modSDK.gcolAllIndicators.Item(csDynamicTargetName)

    If Not bFound Then
      '  //Create New PCD...
      oPlottable = OTVotingEngine2016.CVotingEngineLib.CreatePlottableObject(sProgId)
    End If

    ' The enum values are passed as their numeric value converted to Single.
    oPlottable.ParameterValue(0) = CType(mnTargetMode, Single)
    oPlottable.ParameterValue(1) = CType(mnTargetMethod, Single)

    ' Booleans go through CInt before CSng, so True is stored as -1 and False as 0.
    oPlottable.ParameterValue(2) = CSng(CInt(mbShowTarget1))
    oPlottable.ParameterValue(3) = mfTarget1

    oPlottable.ParameterValue(4) = CSng(CInt(mbShowTarget2))
    oPlottable.ParameterValue(5) = mfTarget2

    oPlottable.ParameterValue(6) = CSng(CInt(mbShowTarget3))
    oPlottable.ParameterValue(7) = mfTarget3

    oPlottable.ParameterValue(8) = CSng(CInt(mbShowTimeProjection))
    oPlottable.ParameterValue(9) = CSng(CInt(mbShowTargetStopLevel))
    oPlottable.ParameterValue(10) = mfLossNumerator
    oPlottable.ParameterValue(11) = mfLossDenominator
    oPlottable.ParameterValue(12) = mfPivotSensitivity
    oPlottable.ParameterValue(13) = mnATRPeriods
    oPlottable.ParameterValue(14) = mnNumCycles
    oPlottable.ParameterValue(15) = CSng(CInt(mbTargetAllCycles))
    oPlottable.ParameterValue(16) = CSng(CInt(mbShowTargetCycles))
    oPlottable.ParameterValue(17) = CSng(CInt(mbShowTargetProjection))
    oPlottable.ParameterValue(18) = CSng(CInt(mbShowTargetRuleOfEights))

    ' A sub-ID is computed on both paths, but only a newly created plottable is added. An existing
    ' one was changed in place through the reference taken from the collection.
    lSubProgId = GetNextSubProgId(sProgId, colPlotTemplates)
    If Not bFound Then
      colPlotTemplates.Add(pz, DrasaDex.enuPlotType.enuPlotTypeIndicator, oPlottable, sProgId, lSubProgId)
    End If
    Call UpdatePlotArea(sProgId, lSubProgId, pz)
    '  //Set...
    Call SetPlots(colPlotTemplates)

    If bSave Then Save()
    If bRefresh Then Refresh()

  End Sub
  ''' <summary>
  ''' When mbShowStops is set, adds a stops plot if none exists or resets the existing one.
  ''' Otherwise it removes every stops plot from mcolPlots.
  ''' </summary>
  Private Sub DisplayStops()
    Dim lPos As Integer
    Dim pz As DrasaDex.enuPCDChartZone

    '  //Is the Stop Plotted...?
    If mbShowStops Then
      ' GetKey builds the key for the plot type, and -1 from IndexOfKey means no stops plot is
      ' present yet.
      lPos = mcolPlots.IndexOfKey(mcolPlots.GetKey(DrasaDex.enuPlotType.enuPlotTypeStops))
      If lPos = -1 Then
        '  //No...make sure stops are being plotted...
        Call mcolPlots.Add(DrasaDex.enuPlotType.enuPlotTypeStops)
      Else
        '  //Reinitialize...
        pz = mcolPlots.Item(lPos).PlotArea
        ' Reset reinitializes the plot, so its plot area is saved before and restored after to
        ' keep it in the same zone.
        Call mcolPlots.Item(lPos).Reset(DrasaDex.enuPlotType.enuPlotTypeStops)
        mcolPlots.Item(lPos).PlotArea = pz
      End If

    Else
      lPos = 0
      ' lPos advances only when nothing was removed, because RemovePlot shifts later items down.
      ' With stops at positions 0 and 1, both are removed while lPos stays 0.
      Do While lPos < mcolPlots.Count
        '  //Is the Stop Plotted...? '  //No...make sure stops are removed...
        If mcolPlots.Item(lPos).Type = DrasaDex.enuPlotType.enuPlotTypeStops Then
          Call RemovePlot(lPos)
        Else
          lPos = lPos + 1
        End If
      Loop
    End If

  End Sub
  ''' <summary>
  ''' Performs the same add-or-reset step as DisplayStops, but for patterns and with no removal
  ''' branch, so a patterns plot always exists after this call.
  ''' </summary>
  Private Sub DisplayPatterns()
    Dim lPos As Integer
    Dim pz As DrasaDex.enuPCDChartZone

    lPos = mcolPlots.IndexOfKey(mcolPlots.GetKey(DrasaDex.enuPlotType.enuPlotTypePatterns))

    If lPos = -1 Then
      '  //No...make sure patterns are being plotted...
      Call mcolPlots.Add(DrasaDex.enuPlotType.enuPlotTypePatterns)
    Else
      '  //Reinitialize...
      pz = mcolPlots.Item(lPos).PlotArea
      Call mcolPlots.Item(lPos).Reset(DrasaDex.enuPlotType.enuPlotTypePatterns)
      mcolPlots.Item(lPos).PlotArea = pz
    End If

  End Sub

  ''' <summary>
  ''' Performs the same add-or-reset step for trade plans, keeping the existing plot area across
  ''' Reset.
  ''' </summary>
  Private Sub DisplayTradePlans()
    Dim lPos As Integer
    Dim pz As DrasaDex.enuPCDChartZone

    lPos = mcolPlots.IndexOfKey(mcolPlots.GetKey(DrasaDex.enuPlotType.enuPlotTypeTradePlans))

    If lPos = -1 Then
      '  //No...make sure trade plans are being plotted...
      Call mcolPlots.Add(DrasaDex.enuPlotType.enuPlotTypeTradePlans)
    Else
      '  //Reinitialize...
      pz = mcolPlots.Item(lPos).PlotArea
      Call mcolPlots.Item(lPos).Reset(DrasaDex.enuPlotType.enuPlotTypeTradePlans)
      mcolPlots.Item(lPos).PlotArea = pz
    End If

  End Sub

  ''' <summary>
  ''' Stores the chosen scheme and copies its palette into the active color fields. An unrecognized
  ''' value gets the Normal palette, while mnChartColorScheme still keeps the value passed in.
  ''' </summary>
  Friend Sub SetColorScheme(ByVal nChartColorScheme As DrasaDex.enuChartColorScheme)
    mnChartColorScheme = nChartColorScheme

    Select Case nChartColorScheme
      Case DrasaDex.enuChartColorScheme.enuChartColorSchemeCustom
        Call SetColorSchemeCustom()
      Case DrasaDex.enuChartColorScheme.enuChartColorSchemeNormal
        Call SetColorSchemeNormal()
      Case DrasaDex.enuChartColorScheme.enuChartColorSchemeBlackWhite
        Call SetColorSchemeBlackWhite()
      Case DrasaDex.enuChartColorScheme.enuChartColorSchemeGrey
        Call SetColorSchemeGrey()
      Case DrasaDex.enuChartColorScheme.enuChartColorSchemeReversed
        Call SetColorSchemeReversed()
      Case DrasaDex.enuChartColorScheme.enuChartColorSchemeClasssicOT
        Call SetColorSchemeClassicOT()
      Case Else
        Call SetColorSchemeNormal()
    End Select

  End Sub

  ''' <summary>
  ''' Copies each custom color field into its active counterpart. Later changes to the custom fields
  ''' appear only after this runs again.
  ''' </summary>
  Private Sub SetColorSchemeCustom()
    mnColorBackground = mnColorBackgroundCustom
    mnColorTitle = mnColorTitleCustom
    mnColorText = mnColorTextCustom
    mnColorDivider = mnColorDividerCustom
    mnColorGrid = mnColorGridCustom

    mnColorPriceBarEdgeUp = mnColorPriceBarEdgeUpCustom
    mnColorPriceBarEdgeDown = mnColorPriceBarEdgeDownCustom
    mnColorPriceUpBar = mnColorPriceUpBarCustom
    mnColorPriceDownBar = mnColorPriceDownBarCustom

    mnMultiColorPriceBarEdgeUp = mnMultiColorPriceBarEdgeUpCustom
    mnMultiColorPriceBarEdgeDown = mnMultiColorPriceBarEdgeDownCustom
    mnMultiColorPriceUpBar = mnMultiColorPriceUpBarCustom
    mnMultiColorPriceDownBar = mnMultiColorPriceDownBarCustom

    mnColorHistoryMarker = mnColorHistoryMarkerCustom
    mnColorRTStatsBackground = mnColorRTStatsBackgroundCustom
    mnColorRTStatsText = mnColorRTStatsTextCustom
    mnColorDataValuesBackground = mnColorDataValuesBackgroundCustom
    mnColorDataValuesText = mnColorDataValuesTextCustom
    mnColorVolumeUp = mnColorVolumeUpCustom
    mnColorVolumeDown = mnColorVolumeDownCustom

    mnColorBTMarks = mnColorBTMarksCustom
    mnColorTPMarkersBrokerage = mnColorTPMarkersBrokerageCustom
    mnColorTPMarkersStrategies = mnColorTPMarkersStrategiesCustom
    mnColorOptionCurveGain = mnColorOptionCurveGainCustom
    mnColorOptionCurveLoss = mnColorOptionCurveLossCustom
    mnColorOptionCurveBreakeven = mnColorOptionCurveBreakevenCustom

    mnColorLongSignal = mnColorLongSignalCustom
    mnColorShortSignal = mnColorShortSignalCustom
  End Sub
  ''' <summary>
  ''' Writes the custom palette to the file named sName in the application's ColorSchemes folder,
  ''' under section "Colors". Each key is the active field's name without the Custom suffix, and
  ''' each value is the color's ToString text. sName is appended to the folder path as given.
  ''' </summary>
  Friend Sub SaveCustomScheme(ByVal sName As String)

    Dim sPath As String
    sPath = OTUtility2016.modAppUtils.AppPath & "\ColorSchemes\" & sName
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorBackground", mnColorBackgroundCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorTitle", mnColorTitleCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorText", mnColorTextCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorDivider", mnColorDividerCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorGrid", mnColorGridCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorPriceBarEdgeUp", mnColorPriceBarEdgeUpCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorPriceBarEdgeDown", mnColorPriceBarEdgeDownCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorPriceUpBar", mnColorPriceUpBarCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorPriceDownBar", mnColorPriceDownBarCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnMultiColorPriceBarEdgeUp", mnMultiColorPriceBarEdgeUpCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnMultiColorPriceBarEdgeDown", mnMultiColorPriceBarEdgeDownCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnMultiColorPriceUpBar", mnMultiColorPriceUpBarCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnMultiColorPriceDownBar", mnMultiColorPriceDownBarCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorHistoryMarker", mnColorHistoryMarkerCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorRTStatsBackground", mnColorRTStatsBackgroundCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorRTStatsText", mnColorRTStatsTextCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorDataValuesBackground", mnColorDataValuesBackgroundCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorDataValuesText", mnColorDataValuesTextCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorVolumeUp", mnColorVolumeUpCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorVolumeDown", mnColorVolumeDownCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorBTMarks", mnColorBTMarksCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorTPMarkersBrokerage", mnColorTPMarkersBrokerageCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorTPMarkersStrategies", mnColorTPMarkersStrategiesCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorOptionCurveGain", mnColorOptionCurveGainCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorOptionCurveLoss", mnColorOptionCurveLossCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorOptionCurveBreakeven", mnColorOptionCurveBreakevenCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorLongSignal", mnColorLongSignalCustom.ToString)
    OTUtility2016.CIni.SaveStringToIni(sPath, "Colors", "mnColorShortSignal", mnColorShortSignalCustom.ToString)
  End Sub
End Class
