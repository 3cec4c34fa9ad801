' Runs automated checks of the charting and portfolio-simulation forms and their save/load paths,
' adding one to the caller's ByRef lNumTests for each check and one to lNumFailed for each
' failure, and throwing only when bErrorOnFailure is True. Most form tests share one cycle.
' AddControls collects dotted control paths, and GetControl resolves them again in each rebuilt
' form. A setter/comparer delegate pair writes a value for pass n, then the form is closed,
' disposed and rebuilt from the stored template or parameters, and the comparer checks that value
' n came back. Template and equity-parameter round trips save twice into CIni objects and compare
' them. Simulation tests delete, create and reuse fixed profile and result files under AppPath(),
' so the order of CloseProfile, deletes and profile creation matters.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Imports OTReportingEngine2016
Imports OTProcess2016
Imports OTIndi2016

''' <summary>
''' ComClass registers the class for COM with fixed class and interface GUIDs. Its Public Subs are
''' the entry points, and each takes the shared counters ByRef so one caller can add up results
''' across many tests.
''' </summary>
<Microsoft.VisualBasic.ComClass("DB7BB62A-CF6F-44AD-9E1A-71420E2C2F41", "4F5EDA7B-64BD-443C-94EA-A8A47FF0D0B7")> Public Class CTesting
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
    ''' <summary>
    ''' Curve kinds that FindSeeds is asked for. Only BreakEven makes FindSeeds add any curve index;
    ''' Profit100 and Loss100 return an empty list.
    ''' </summary>
    Public Enum enuOptionCurves
        BreakEven
        Profit100
        Loss100
    End Enum

   ''' <summary>
   ''' Gets the SDK class lists for indicators, systems, methods and position sizes and opens a
   ''' settings control on every entry. Parameter editing is switched on for indicators and systems
   ''' and off for methods and position sizes. Line styles are enabled for all four.
   ''' </summary>
   Public Sub TestEditPropertiesForAllPlots(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test editing the properties of all plots.
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 08/07/08  Improved.
      '************************************************************************************
      Dim sErrDesc As String = String.Empty
      ' Each list maps a display key (GetKey) to a class name (GetByIndex). The lists are only
      ' declared here, and the code relies on the two GetSDKCollections calls to hand them back
      ' filled before Count is read.
      Dim colIndicators, colSystems, colMethods, colPositionSizes As SortedList


      Try

         ' One call supplies three of the lists. Position sizes come from the pattern manager
         ' instead.
         goVotingEngineLib.GetSDKCollections(colMethods, colIndicators, colSystems)
         goPatternMgr.GetSDKCollections(colPositionSizes)

         TestEditPropertiesForPlotCollection(bErrorOnFailure, lNumTests, lNumFailed, colIndicators, bEditParameters:=True, bEditLineStyles:=True)
         TestEditPropertiesForPlotCollection(bErrorOnFailure, lNumTests, lNumFailed, colSystems, bEditParameters:=True, bEditLineStyles:=True)

         TestEditPropertiesForPlotCollection(bErrorOnFailure, lNumTests, lNumFailed, colMethods, bEditParameters:=False, bEditLineStyles:=True)
         TestEditPropertiesForPlotCollection(bErrorOnFailure, lNumTests, lNumFailed, colPositionSizes, bEditParameters:=False, bEditLineStyles:=True)

         ' Clears the progress caption that TestEditPropertiesForPlotCollection left naming the
         ' last plot.
         goProcess.ProcessMajor = String.Empty

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         ' Only exceptions for which FilterNativeException returns True reach this handler; all
         ' others propagate to the caller. sErrDesc, which was handed to the filter, is appended
         ' below the managed stack trace in the log text.
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub

   ''' <summary>
   ''' Counts one test per list entry and builds the plottable object from its class name. It then
   ''' initialises a new settings control with that object. bEditParameters is passed for two of the
   ''' flags at once. When Initialize throws, the key and class are logged and one failure is
   ''' counted. The error is rethrown, wrapped, only when bErrorOnFailure is set.
   ''' </summary>
   Private Sub TestEditPropertiesForPlotCollection(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer, colPlots As SortedList, bEditParameters As Boolean, bEditLineStyles As Boolean)

      ' An empty list runs no passes and leaves both counters unchanged.
      For lIndex As Integer = 0 To colPlots.Count - 1
         lNumTests += 1
         Dim sClass As String = CStr(colPlots.GetByIndex(lIndex))
         Dim sKey As String = CStr(colPlots.GetKey(lIndex))

         ' The caption is set before anything is created, so the caption left on screen names the
         ' plot that was being processed.
         goProcess.ProcessMajor = "Testing: Edit plot properties: " & sKey

         ' The plottable is created outside the Try, so an error here is not counted as a failed
         ' test and goes straight to the caller's filtered handler.
         Dim oPlottable As CPlottableBase = CVotingEngineLib.CreatePlottableObject(sClass)
         Dim oPlot As New ctlPlottableSettings
         Try
            ' gcolAllIndicatorObjects is the same shared indicator collection for every settings
            ' control built in this loop.
            oPlot.Initialize(oPlottable, bEditParameters, bEditParameters, bEditLineStyles, gcolAllIndicatorObjects)
         Catch ex As Exception
            Log("TestEditPropertiesForPlotCollection: errors on: " & sKey & " (" & sClass & ")")
            lNumFailed += 1

            If bErrorOnFailure Then
               Throw New System.SystemException("TestEditPropertiesForPlotCollection: errors on: " & sKey, ex)
            End If
         End Try

         ' Both objects are released per entry. When the failure branch rethrows, these two lines
         ' are not reached for that entry.
         oPlottable.Dispose()
         oPlot.Dispose()

      Next

   End Sub

   ''' <summary>
   ''' First checks clone and save/load consistency on a blank template. It then opens the chart
   ''' options form on the template named sTemplate, walks every named control in sorted path order
   ''' and round-trips each supported type through TestChartOptionsControl with matching delegates.
   ''' Afterwards the stored template is reset and refreshed.
   ''' </summary>
   Public Sub TestChartOptions(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer, sTemplate As String)
      '************************************************************************************
      'Purpose: Test chart options
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 05/20/10  Created
      '************************************************************************************
      Dim sErrDesc As String = String.Empty
      ' Loop index shared by several loops. In the colour loop it also serves as the seed for each
      ' label's test colour.
      Dim lIndex As Integer
      ' Ignore list for TestChartOptionsControl. A control is skipped when its whole dotted path
      ' equals an entry, ignoring case. The statistics combo boxes get an empty list instead.
      Dim sTabs As String() = {"cmbTemplates"}
      ' Filled by AddControls with one dotted path per named control. It starts as Nothing and
      ' grows one slot at a time.
      Dim sControls As String()
      Dim oFrm As frmChartOptions
      Dim oControl As Control
      ' Becomes True after the first statistics combo box is tested. Each later one cycles only 3
      ' passes instead of all its items.
      Dim bStatsTested As Boolean
      ' Number of paths AddControls collected. Inside the dispatch loop it is reassigned to a
      ' grid's row count.
      Dim lCount As Integer

      Try

         ' Adds two tests: one for Clone, one for Load/Save, on a default-constructed template.
         TestTemplateCloneSave(New CChartTemplate, bErrorOnFailure, lNumTests, lNumFailed)

         oFrm = New frmChartOptions
         ' Opens the form in Add mode on the stored template, with the default category and the
         ' OT.otd file in the application folder.
         oFrm.Init(goChartTemplateMgr, goChartTemplateMgr.GetTemplate(sTemplate, False), AppPath() & "\OT.otd", CChartTemplateMgr.enuTemplateCategory.enuDefault, enuMode.Add)

         ' The form is expected to hold exactly 7 tab pages. Any other count adds a failure
         ' without a matching test increment and continues unless bErrorOnFailure is set.
         If oFrm.tabsMain.Controls.Count <> 7 Then
            lNumFailed += 1
            If bErrorOnFailure = True Then
               Throw New System.Exception("TestChartOptionsControls: Incomplete test! Number of tabs changed")
            End If
         End If

         ' Selects every tab once, so each page has been shown before its controls are enumerated.
         For lIndex = 0 To oFrm.tabsMain.TabCount - 1
            oFrm.tabsMain.SelectedIndex = lIndex
         Next

         ' Collects paths such as "tabsMain.<page>.<control>". Sorting gives a fixed test order
         ' from run to run.
         AddControls(oFrm.Controls, String.Empty, sControls, lCount)
         Array.Sort(sControls)

         ' Forces the Normal scheme before labels are recoloured, as SetValueFuncColorLabel also
         ' does on every pass.
         oFrm.cmbColorScheme.Text = oFrm.enuChartColorSchemeToString(enuChartColorScheme.enuChartColorSchemeNormal)

         For lIndex = 0 To lCount - 1
            oControl = GetControl(oFrm.Controls, sControls(lIndex))
            ' Gives each colour label a distinct opaque colour from its position. For lIndex 3 the
            ' value is &HFF000000 + &H300 + &H30000, so red 3, green 3, blue 0. Labels whose name
            ' contains lblColorScheme are left alone.
            If TypeOf oControl Is Label AndAlso InStr(CType(oControl, Label).Name, "Color", CompareMethod.Text) > 0 AndAlso InStr(CType(oControl, Label).Name, "lblColorScheme", CompareMethod.Text) = 0 Then
               CType(oControl, Label).BackColor = Color.FromArgb(&HFF000000 + (lIndex * &H100) + (lIndex * &H10000))
            End If
         Next

         ' Called once after all labels are recoloured, so the form sees every new colour
         ' together.
         oFrm.UpdateColorsTab()


         ' Dispatches on control type. oFrm is passed ByRef and replaced inside
         ' TestChartOptionsControl, so each lookup here resolves the path in whichever form
         ' instance is current.
         For lIndex = 0 To lCount - 1
            oControl = GetControl(oFrm.Controls, sControls(lIndex))

            ' Matches any combo box under a path containing tabStatistics, ignoring case. And
            ' evaluates both sides, unlike the AndAlso tests further down.
            If InStr(sControls(lIndex), "tabStatistics", CompareMethod.Text) > 0 And TypeOf oControl Is ComboBox Then

               ' The RTStats delegates map pass 0 to item 1. With 3 passes the items chosen are 1,
               ' 1 and 2, so item 0 is never selected. These controls get an empty ignore list
               ' rather than sTabs.
               TestChartOptionsControl(bErrorOnFailure, lNumTests, lNumFailed, sTemplate, sControls(lIndex), New String() {}, False, CInt(IIf(bStatsTested, 3, CType(oControl, ComboBox).Items.Count)), AddressOf SetValueFuncComboBoxRTStats, AddressOf CompareValueFuncComboBoxRTSTats, Nothing, oFrm, oControl)
               bStatsTested = True

            ElseIf TypeOf oControl Is ComboBox Then

               ' Cycles every item of the combo box through save, rebuild and compare.
               TestChartOptionsControl(bErrorOnFailure, lNumTests, lNumFailed, sTemplate, sControls(lIndex), sTabs, False, CType(oControl, ComboBox).Items.Count, AddressOf SetValueFuncComboBox, AddressOf CompareValueFuncComboBox, Nothing, oFrm, oControl)

            ElseIf TypeOf oControl Is CheckBox Then

               ' Two passes: checked for pass 0, unchecked for pass 1.
               TestChartOptionsControl(bErrorOnFailure, lNumTests, lNumFailed, sTemplate, sControls(lIndex), sTabs, False, 2, AddressOf SetValueFuncCheckBox, AddressOf CompareValueFuncCheckBox, Nothing, oFrm, oControl)

            ElseIf TypeOf oControl Is Label AndAlso InStr(CType(oControl, Label).Name, "Color", CompareMethod.Text) > 0 AndAlso InStr(CType(oControl, Label).Name, "lblColorScheme", CompareMethod.Text) = 0 Then

               ' Three passes set the label to opaque black, then red and green 1, then red and
               ' green 2.
               TestChartOptionsControl(bErrorOnFailure, lNumTests, lNumFailed, sTemplate, sControls(lIndex), sTabs, False, 3, AddressOf SetValueFuncColorLabel, AddressOf CompareValueFuncColorLabel, Nothing, oFrm, oControl)

            ElseIf TypeOf oControl Is Label Then
               'NOP

            ElseIf TypeOf oControl Is TabPage Then
               'NOP

            ElseIf TypeOf oControl Is GroupBox Then
               'NOP

            ElseIf TypeOf oControl Is C1.Win.C1TrueDBGrid.C1TrueDBGrid AndAlso oControl Is oFrm.tdbIndicators Then

               ' VB fixes a For loop's upper bound when the loop starts, so reassigning lCount
               ' does not shorten or lengthen this loop. It only becomes the number of passes for
               ' the grid.
               lCount = CType(CType(oControl, C1.Win.C1TrueDBGrid.C1TrueDBGrid).DataSource, DataTable).Rows.Count
               ' Grids get bShowAllTabs True. With nCount equal to the row count, passes cover
               ' sorted rows nIndex \ 2, each enabled then disabled. For 6 rows, passes 0 to 5
               ' touch sorted rows 0, 0, 1, 1, 2, 2.
               TestChartOptionsControl(bErrorOnFailure, lNumTests, lNumFailed, sTemplate, sControls(lIndex), sTabs, True, lCount, AddressOf SetValueFuncGrid, AddressOf CompareValueFuncGrid, enuPlotType.enuPlotTypeIndicator, oFrm, oControl)

            ElseIf TypeOf oControl Is C1.Win.C1TrueDBGrid.C1TrueDBGrid AndAlso oControl Is oFrm.tdbSystems Then

               lCount = CType(CType(oControl, C1.Win.C1TrueDBGrid.C1TrueDBGrid).DataSource, DataTable).Rows.Count
               TestChartOptionsControl(bErrorOnFailure, lNumTests, lNumFailed, sTemplate, sControls(lIndex), sTabs, True, lCount, AddressOf SetValueFuncGrid, AddressOf CompareValueFuncGrid, enuPlotType.enuPlotTypeSystem, oFrm, oControl)

            Else
               ' Unhandled control types are only logged. No test or failure is counted for them.
               Log("TestChartOptions control '" & sControls(lIndex) & "' not tested.")
            End If
         Next

         ' Disposes the last form instance that TestChartOptionsControl left in oFrm.
         oFrm.Dispose()

         ' The stored template was changed by every pass, so it is reset and refreshed once all
         ' controls are done.
         goChartTemplateMgr.GetTemplate(sTemplate, False).Reset()
         goChartTemplateMgr.GetTemplate(sTemplate, False).Refresh()

         goProcess.ProcessMajor = String.Empty

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub

   ''' <summary>
   ''' Counts the template's plots, opens the form, calls its duplicate-indicator action five times
   ''' with the fourth tab selected, and counts again. lNumTests and lNumFailed are assigned rather
   ''' than added to here, so the caller's earlier totals are replaced.
   ''' </summary>
   Public Sub TestDuplicatePlots(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer, ByRef oTemplate As CChartTemplate)
      '************************************************************************************
      'Purpose: Test if a duplicate indicator is filtered out
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 06/02/10  Created
      '************************************************************************************
      Dim sErrDesc As String = String.Empty
      ' Plot counts before and after the five calls. Their difference drives the failure count.
      Dim nStartPlots As Integer
      Dim i As Integer
      Dim lIndex As Integer
      Dim nEndPlots As Integer

      Try

         ' A temporary collection receives the plots only so they can be counted. It is disposed
         ' straight away.
         Dim oList As New CPlotTemplateCollectionCore
         oTemplate.GetPlots(oList)
         nStartPlots = oList.Count
         oList.Dispose()

         Dim oFrm As New frmChartOptions
         ' Uses the passed template object itself, so the plot count below reflects what the form
         ' did to it.
         oFrm.Init(goChartTemplateMgr, oTemplate, AppPath() & "\OT.otd", CChartTemplateMgr.enuTemplateCategory.enuDefault, enuMode.Add)

         For lIndex = 0 To oFrm.tabsMain.TabCount - 1
            oFrm.tabsMain.SelectedIndex = lIndex
         Next
         ' After every tab has been visited, index 3 (the fourth tab) is left selected for
         ' TestDuplicateIndicator.
         oFrm.tabsMain.SelectedIndex = 3

         i = 0
         lNumFailed = 0

         ' lIndex runs 0 to 4: five calls.
         For lIndex = 0 To 4
            oFrm.TestDuplicateIndicator()
         Next
         ' After the loop completes lIndex is 5, so five tests are recorded.
         lNumTests = lIndex

         'lets check the number of indis as well
         oList = New CPlotTemplateCollectionCore
         oTemplate.GetPlots(oList)
         nEndPlots = oList.Count
         oList.Dispose()

         ' Each call counts as a pass when the template gained one plot for it. From 10 to 15
         ' plots gives 5 - 5 = 0 failures; from 10 to 12 gives 3. Gaining more than five plots
         ' makes the result negative, and no error is raised.
         lNumFailed = lNumTests - (nEndPlots - nStartPlots)

         If lNumFailed > 0 Then
            If bErrorOnFailure Then
               Throw New System.Exception("TestDuplicatePlots: Failed number: " & lNumFailed.ToString)
            End If
         End If

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub

   ''' <summary>
   ''' Round-trips one control nCount times. On each pass funcSetValue writes value lValue, and the
   ''' form is closed and disposed. A clone of the stored template goes through
   ''' TestTemplateCloneSave. A new form is then opened on the stored template, the control is found
   ''' again by its path, and funcCompareValue checks that value lValue is shown. oFrm and oControl
   ''' are ByRef, so the caller carries on with the last rebuilt pair.
   ''' </summary>
   Private Sub TestChartOptionsControl(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer, sTemplate As String, sKey As String, asIgnoreList As String(), bShowAllTabs As Boolean, nCount As Integer, funcSetValue As DelegateSetValueFunc, funcCompareValue As DelegateCompareValueFunc, nType As enuPlotType, ByRef oFrm As frmChartOptions, ByRef oControl As Control)

      ' An exact whole-path match, ignoring case, skips the control without counting a test.
      For lIndex As Integer = 0 To asIgnoreList.Length - 1
         If StrComp(sKey, asIgnoreList(lIndex), CompareMethod.Text) = 0 Then
            Exit Sub
         End If
      Next


      ' For grids every tab is visited first, matching the visit made after each rebuild below.
      If bShowAllTabs = True Then
         For intTabIndex As Integer = 0 To oFrm.tabsMain.TabCount - 1
            oFrm.tabsMain.SelectedIndex = intTabIndex
         Next
      End If

      ' One test for the control itself. Each pass adds two more through TestTemplateCloneSave.
      lNumTests += 1
      goProcess.ProcessMajor = "Testing: " & sKey

      For lValue As Integer = 0 To nCount - 1
         ' The Enabled check is made per pass. oControl only changes when a pass runs, so once it
         ' is disabled all remaining passes are skipped.
         If oControl.Enabled Then

            funcSetValue(lValue, oControl, oFrm, nType)
            ' The stored template is read only after the form is closed and disposed, so the clone
            ' and the rebuilt form see whatever state the form left behind.
            oFrm.Close()
            oFrm.Dispose()

            ' A clone, not the stored object, is handed to the clone and save/load check.
            Dim oTemplate As CChartTemplate = goChartTemplateMgr.GetTemplate(sTemplate, False).Clone
            TestTemplateCloneSave(oTemplate, bErrorOnFailure, lNumTests, lNumFailed)

            oFrm = New frmChartOptions
            ' Same Init arguments as in TestChartOptions, so every rebuilt form starts from the
            ' same category, file and mode.
            oFrm.Init(goChartTemplateMgr, goChartTemplateMgr.GetTemplate(sTemplate, False), AppPath() & "\OT.otd", CChartTemplateMgr.enuTemplateCategory.enuDefault, enuMode.Add)

            If bShowAllTabs = True Then
               For intTabIndex As Integer = 0 To oFrm.tabsMain.TabCount - 1
                  oFrm.tabsMain.SelectedIndex = intTabIndex
               Next
            End If
            ' GetControl returns Nothing when the path no longer resolves in the new form.
            oControl = GetControl(oFrm.Controls, sKey)

            ' A mismatch counts one failure. The thrown message names the control's Name, not its
            ' full path.
            If Not funcCompareValue(lValue, oControl, nType) Then
               lNumFailed += 1
               If bErrorOnFailure = True Then
                  Throw New System.Exception("TestChartOptionsControls: Control Load/Save failed: " & oControl.Name)
               End If
            End If
         End If
      Next

   End Sub

   ''' <summary>
   ''' Two checks, one test each. The clone must save to the same ini content as the original. A
   ''' blank template loaded from the original's saved ini must save that content back unchanged. A
   ''' non-zero CompareTo marks a failure.
   ''' </summary>
   Private Sub TestTemplateCloneSave(oTemplate As CChartTemplate, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      ' A fresh template, so every value it saves in the second check can only have come from
      ' Load.
      Dim oTemplate2 As New CChartTemplate

      lNumTests += 1
      Dim iniA As New CIni
      Dim iniB As New CIni
      ' Original and clone are each saved into their own CIni, created without a file name, and
      ' the two are compared.
      Dim oTemplateClone As CChartTemplate = oTemplate.Clone
      oTemplate.SaveEx(iniA)
      oTemplateClone.SaveEx(iniB)
      If iniA.CompareTo(iniB) <> 0 Then
         lNumFailed += 1
         If bErrorOnFailure = True Then
            Throw New System.Exception("TestTemplateCloneSave: Template.Clone is incomplete")
         End If
      End If

      lNumTests += 1
      ' New CIni objects, so nothing written during the first check is in the second comparison.
      iniA = New CIni
      iniB = New CIni
      oTemplate.SaveEx(iniA)
      oTemplate2.Load(iniA)
      oTemplate2.SaveEx(iniB)
      If iniA.CompareTo(iniB) <> 0 Then
         lNumFailed += 1
         If bErrorOnFailure = True Then
            Throw New System.Exception("TestTemplateCloneSave: Template.Load/Save is incomplete")
         End If
      End If

   End Sub

   ''' <summary>
   ''' Runs the translation check on both simulation forms, then the settings-form control round
   ''' trips, then the per-method Enabled save/load check, and finally full simulations over several
   ''' profiles. Each Using block disposes its form as soon as its translation check returns.
   ''' </summary>
   Public Sub TestPortfolioSimulation(oTestOT As DrasaDex.IOTTesting, oSignalWatch As DrasaDex.IOTSignalWatch, oWalkForward As DrasaDex.IOTWalkForward, ByRef aoChart As DrasaDex.IOTGraph(), ByRef anSettings As Byte(), bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test possible errors from portfolio simulation.
      '
      'Parameters: 
      '
      'Returns: 
      '
      'Modification history:
      '
      ' Date      Reason
      ' 06/21/07  1406 - eliminated deprecated delegate methods. Deleted code on
      '           filtering out non valid rules.
      ' 02/01/08  Add test for translation
      ' 12/12/11  3470 - All Strategies, New Strategy
      ' 03/28/18  5737 - UT500 testing should not overwrite OT profiles or OT strategies
      '           5738 - PortfolioSimulation testing should not overwrite OT profiles or OT strategies
      '************************************************************************************
      Dim sErrDesc As String = String.Empty

      Try

         Using oFrmSimulation As New frmPortfolioSimulation
            TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrmSimulation)
         End Using
         Using oFrmSettings As New frmPortfolioSimulationSettings
            TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrmSettings)
         End Using
         ' Both UI tests and TestPortfolioSimulationControl reuse
         ' Results\TestEquityParametersLoadSave1.otd and delete it before each use.
         TestPortfolioSimulationUI(bErrorOnFailure, lNumTests, lNumFailed)
         TestPortfolioSimulationUI2(bErrorOnFailure, lNumTests, lNumFailed)

         ' oTestOT creates the standard profiles and picks symbols. oSignalWatch and oWalkForward
         ' set the data service, open, run and close them.
         TestPortfolioSimulationProfiles(oTestOT, oSignalWatch, oWalkForward, aoChart, anSettings, bErrorOnFailure, lNumTests, lNumFailed)

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub

   ''' <summary>
   ''' Works through five set-ups in turn, each run through TestPortfolioSimulationSource: an empty
   ''' profile with a fixed symbol; a standard profile built from a named symbol list; the Funds
   ''' profile; an empty profile created with the second flag set and no data service; and a copied
   ''' forex profile. The profile and results files are deleted before each CreateStandardProfile,
   ''' so each set-up starts without earlier output.
   ''' </summary>
   Private Sub TestPortfolioSimulationProfiles(oTestOT As DrasaDex.IOTTesting, oSignalWatch As DrasaDex.IOTSignalWatch, oWalkForward As DrasaDex.IOTWalkForward, aoChart As DrasaDex.IOTGraph(), anSettings As Byte(), bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test portfolio simulation profiles.
      '
      'Parameters: 
      '
      'Returns: 
      '
      'Modification history:
      '
      ' Date      Reason
      ' 12/12/11  3470 -New Strategy
      ' 03/08/12  3826 - verify bFutures in case of InverseMAC
      ' 04/30/12  3921 - GetFundSymbol requires additional dates
      ' 03/28/18  5737 - UT500 testing should not overwrite OT profiles or OT strategies
      '           5738 - PortfolioSimulation testing should not overwrite OT profiles or OT strategies
      '************************************************************************************
      Dim lCountry As DrasaDex.enuSymbolType
      ' Passed to FLRandomSymbol. The symbol it yields is used as the valid symbol for the runs
      ' that may require trades.
      Dim symbol As String
      Dim sCountry As String
      Dim sSymbolType As String
      ' Paths of the files written under the name TestPortfolioSimulation.
      ' TestPortfolioSimulationSource reads the same .otp through its profile name.
      Dim sProfile As String = AppPath() & "\Profiles\TestPortfolioSimulation.otp"
      Dim sResults As String = AppPath() & "\Results\TestPortfolioSimulation.otr"

      ' Selects a named data service with test login values before the first profiles are built.
      ' The fourth set-up switches the service to "None".
      oSignalWatch.SetDataService("OmniData", "TestUser", "PASSWORD_PLACEHOLDER", True, False, False, 1)
      ' Closes any open profile before its files are deleted.
      oSignalWatch.CloseProfile()

      If System.IO.File.Exists(sProfile) Then
         System.IO.File.Delete(sProfile)
      End If
      If System.IO.File.Exists(sResults) Then
         System.IO.File.Delete(sResults)
      End If

      'Portfolio simulation profiles
      oTestOT.CreateStandardProfile("TestPortfolioSimulation", False, "", 1000)

      ' The empty profile passes bSymbols False, so none of its runs may demand trades.
      TestPortfolioSimulationSource(oSignalWatch, oWalkForward, "TestPortfolioSimulation", "empty", aoChart, anSettings, False, "GE", bErrorOnFailure, lNumTests, lNumFailed)
      oSignalWatch.CloseProfile()

      If System.IO.File.Exists(sProfile) Then
         System.IO.File.Delete(sProfile)
      End If
      If System.IO.File.Exists(sResults) Then
         System.IO.File.Delete(sResults)
      End If

      ' Built from a named symbol list and run with bSymbols True. This is the only set-up whose
      ' last two runs must produce trades.
      oTestOT.CreateStandardProfile("TestPortfolioSimulation", False, "Dow 30", 1000)
      ' When no symbol is found, one failure is counted without a test increment and this set-up's
      ' runs are skipped.
      If oTestOT.FLRandomSymbol(symbol, sCountry, sSymbolType, lCountry) Then
         TestPortfolioSimulationSource(oSignalWatch, oWalkForward, "TestPortfolioSimulation", "dow30", aoChart, anSettings, True, symbol, bErrorOnFailure, lNumTests, lNumFailed)
      Else
         lNumFailed += 1
         Log("TestPortfolioSimulationProfiles: No symbol found in profile with DOW30 components!")
         If bErrorOnFailure = True Then
            Throw New System.Exception("TestPortfolioSimulationProfiles: No symbol found in profile with DOW30 components!")
         End If
      End If
      oSignalWatch.CloseProfile()

      ' Funds is opened as it stands. The runs still go through TestPortfolioSimulation.otp,
      ' because the profile name passed below is fixed.
      oWalkForward.OpenProfile("Funds")
      If oTestOT.FLRandomSymbol(symbol, sCountry, sSymbolType, lCountry) Then
         TestPortfolioSimulationSource(oSignalWatch, oWalkForward, "TestPortfolioSimulation", "funds", aoChart, anSettings, False, symbol, bErrorOnFailure, lNumTests, lNumFailed)
      Else
         lNumFailed += 1
         Log("TestPortfolioSimulationProfiles: No symbol found in Funds profile!")
         If bErrorOnFailure = True Then
            Throw New System.Exception("TestPortfolioSimulationProfiles: No symbol found in Funds profile!")
         End If
      End If

      ' No data service for the remaining set-ups.
      oSignalWatch.SetDataService("None", "", "", True, False, False, 1)
      oSignalWatch.CloseProfile()

      If System.IO.File.Exists(sProfile) Then
         System.IO.File.Delete(sProfile)
      End If
      If System.IO.File.Exists(sResults) Then
         System.IO.File.Delete(sResults)
      End If

      ' The second argument is True only here. If FLRandomSymbol finds nothing, this set-up is
      ' skipped with no failure counted.
      oTestOT.CreateStandardProfile("TestPortfolioSimulation", True, "", 1000)
      If oTestOT.FLRandomSymbol(symbol, sCountry, sSymbolType, lCountry) Then
         TestPortfolioSimulationSource(oSignalWatch, oWalkForward, "TestPortfolioSimulation", "futures-empty", aoChart, anSettings, False, symbol, bErrorOnFailure, lNumTests, lNumFailed)
      End If
      oSignalWatch.CloseProfile()

      ' Any earlier forex copy and its results are removed before a fresh copy is taken from the
      ' TestData folder one level above the application path.
      If System.IO.File.Exists(AppPath() & "\Profiles\TestPortfolioSimulationForex.otp") Then
         System.IO.File.Delete(AppPath() & "\Profiles\TestPortfolioSimulationForex.otp")
      End If
      If System.IO.File.Exists(AppPath() & "\Results\TestPortfolioSimulationForex.otr") Then
         System.IO.File.Delete(AppPath() & "\Results\TestPortfolioSimulationForex.otr")
      End If
      System.IO.File.Copy(AppPath() & "\..\TestData\ForexTest\Forex.otp", AppPath() & "\Profiles\TestPortfolioSimulationForex.otp")
      ' File.Copy keeps source attributes such as read-only. Resetting to Normal lets later runs
      ' overwrite and delete the copy.
      System.IO.File.SetAttributes(AppPath() & "\Profiles\TestPortfolioSimulationForex.otp", System.IO.FileAttributes.Normal)
      oWalkForward.OpenProfile("TestPortfolioSimulationForex")
      If oTestOT.FLRandomSymbol(symbol, sCountry, sSymbolType, lCountry) Then
         TestPortfolioSimulationSource(oSignalWatch, oWalkForward, "TestPortfolioSimulation", "forex", aoChart, anSettings, False, symbol, bErrorOnFailure, lNumTests, lNumFailed)
      Else
         lNumFailed += 1
         Log("TestPortfolioSimulationProfiles: No symbol found in Forex profile!")
         If bErrorOnFailure = True Then
            Throw New System.Exception("TestPortfolioSimulationProfiles: No symbol found in Forex profile!")
         End If
      End If

   End Sub

   ''' <summary>
   ''' Loads the equity parameters stored in the profile and runs seven simulations, changing only
   ''' the trade source. Before RunToDo it tries the portfolio, a missing symbol, a fixed symbol and
   ''' the analysed-symbols list. After RunToDo it tries a missing symbol, sValidSymbol and the list
   ''' again. Only the last two runs may require trades, and only when bSymbols is True. oParams is
   ''' changed in place, so fields set for one run, such as sSymbol, stay set for the later runs.
   ''' </summary>
   Private Sub TestPortfolioSimulationSource(oSignalWatch As DrasaDex.IOTSignalWatch, oWalkForward As DrasaDex.IOTWalkForward, sProfileName As String, sProfileType As String, aoChart As DrasaDex.IOTGraph(), anSettings As Byte(), bSymbols As Boolean, sValidSymbol As String, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test the given profile for any errors.
      '
      'Parameters: 
      '
      'Returns: 
      '
      'Modification history:
      '
      ' Date      Reason
      ' 12/12/11  3470 -New Strategy
      '************************************************************************************
      Dim bENABLE_CODE_FOR_TESTING As Boolean = True

      Dim pConfig As CIni
      Dim oResolver As CEquity

      Dim oParams As CEquityParameters

      Dim oDT As DataTable = Nothing

      ' oDT is handed to LoadEquityParameters and passed unchanged to every run as the simulation
      ' parameter table.
      oResolver = New CEquity(goDBResults)
      pConfig = New CIni(AppPath() & "\Profiles\" & sProfileName & ".otp", "Ini")

      oParams = oResolver.LoadEquityParameters(pConfig, "EquityParameters", oDT)

      ' The ini is released before the runs, because each run reopens the same profile file to
      ' write the parameters.
      pConfig.Dispose()

      oParams.nTradeSource = enuSymbolSource.enuPortfolio
      oParams.sAccount = "Default"

      ' Portfolio source with account "Default". No trades are required.
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, False, bErrorOnFailure, lNumTests, lNumFailed)

      oParams.nTradeSource = enuSymbolSource.enuSymbol
      ' A symbol name that no data exists for, to check that the simulation runs without error on
      ' an unknown symbol.
      oParams.sSymbol = "non-existing symbol"
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, False, bErrorOnFailure, lNumTests, lNumFailed)

      oParams.nTradeSource = enuSymbolSource.enuSymbol
      oParams.sSymbol = "GE"
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, False, bErrorOnFailure, lNumTests, lNumFailed)

      oParams.nTradeSource = enuSymbolSource.enuSymbolList
      oParams.sList = "All Analyzed Symbols"
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, False, bErrorOnFailure, lNumTests, lNumFailed)

      ' The walk-forward engine processes the profile between the two groups of runs. Only runs
      ' after this point pass a non-False bExpectTrades.
      oWalkForward.RunToDo(False, False, False, False, False, False, True, True, True, False, False, True, True)


      oParams.nTradeSource = enuSymbolSource.enuSymbol
      oParams.sSymbol = "non-existing symbol"
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, False, bErrorOnFailure, lNumTests, lNumFailed)

      oParams.nTradeSource = enuSymbolSource.enuSymbol
      oParams.sSymbol = sValidSymbol
      ' bENABLE_CODE_FOR_TESTING is True, so the expectation reduces to bSymbols.
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, bENABLE_CODE_FOR_TESTING And bSymbols, bErrorOnFailure, lNumTests, lNumFailed)

      oParams.nTradeSource = enuSymbolSource.enuSymbolList
      oParams.sList = "All Analyzed Symbols"
      TestPortfolioSimulationRunAnalysis(oSignalWatch, oWalkForward, sProfileName, sProfileType, aoChart, anSettings, oParams, oDT, bENABLE_CODE_FOR_TESTING And bSymbols, bErrorOnFailure, lNumTests, lNumFailed)

   End Sub

   ''' <summary>
   ''' Writes oParameters into the profile ini. It then initialises a CPortfolioSimulation with
   ''' minute and daily periods, runs it, and takes its form to run the analysis again and to view
   ''' statistics and trades for each tab. When bExpectTrades is set, the trade counts of all
   ''' returned method statistics are summed, and a total of zero is a failure.
   ''' </summary>
   Private Sub TestPortfolioSimulationRunAnalysis(oSignalWatch As DrasaDex.IOTSignalWatch, oWalkForward As DrasaDex.IOTWalkForward, sProfileName As String, sProfileType As String, aoChart As DrasaDex.IOTGraph(), anSettings As Byte(), oParameters As CEquityParameters, dtSimulationParameters As DataTable, bExpectTrades As Boolean, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test the given parameters or profile for any errors.
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 03/12/09  Added check for DP first, if not, don't interpret analysis
      ' 04/28/16  1979 - Results form must save grid layout to database
      '************************************************************************************
      Dim lItem As Integer
      Dim lPeriod As Integer
      Dim nPortfolio3 As frmPortfolioSimulation
      ' Simulation engine built per call. Its form is fetched after the run and disposed at the
      ' end.
      Dim nPortfolio As CPortfolioSimulation
      Dim sPortfolio As String
      Dim aoMethods As CEquityStatistics()
      Dim oPeriods As OTUtility2016.CPeriod()
      Dim oResolver As CEquity
      Dim pConfig As CIni
      Dim oPeriod As OTUtility2016.CPeriod
      Dim nNumTrades As Integer


      nPortfolio = New CPortfolioSimulation
      sPortfolio = AppPath() & "\Profiles\" & sProfileName & ".otp"

      'init on Period()
      ReDim oPeriods(1)

      ' Initialize and RunAnalysisEx receive the profile path, not oParameters, so the parameters
      ' are first saved into that file's EquityParameters section.
      oResolver = New CEquity(goDBResults)
      pConfig = New CIni(sPortfolio, "Ini")
      oResolver.SaveEquityParameters(pConfig, "EquityParameters", oParameters, Nothing)
      pConfig.Dispose()

      ' The two slots from ReDim oPeriods(1): a 1-minute period and a daily period.
      oPeriods(0) = New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodMinutes, 1)
      oPeriods(1) = New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1)

      ' One test for initialisation and another for the run below.
      lNumTests += 1


      'EQUITY PARAMETERS
      nPortfolio.Initialize(sPortfolio, sProfileName, Nothing, Nothing, Nothing, Nothing, oPeriods, oWalkForward.GetDPMgr, oSignalWatch, aoChart, anSettings, Nothing, New IntPtr(0), 300, 100, 600, 600, False)

      oPeriod = CPortfolioSimulation.GetPeriod(oParameters.nPeriodicity, oParameters.nCompression, oPeriods)

      lNumTests += 1
      ' aoMethods is passed uninitialised and read afterwards for trade counts.
      nPortfolio.RunAnalysisEx(sPortfolio, sProfileName, oWalkForward.GetDPMgr(), oSignalWatch, aoChart, oPeriods, anSettings, aoMethods)
      nPortfolio3 = nPortfolio.GetForm
      ' The form's own analysis is run with both flags True before its tabs are walked.
      nPortfolio3.RunAnalysis(True, True)

      If bExpectTrades Then
         ' Sums nNumberOfTrades over every method. For example, counts of 0, 3 and 0 give 3, which
         ' passes; all zeros fail.
         For lItem = 0 To aoMethods.Length - 1
            nNumTrades += aoMethods(lItem).nNumberOfTrades
         Next lItem

         If nNumTrades = 0 Then
            Log("TestPortfolioSimulationRunAnalysis: No trades generated! " & sProfileName & "(" & sProfileType & "): " & CStr(oParameters.nTradeSource))
            lNumFailed += 1

            If bErrorOnFailure Then
               Throw New System.Exception("TestPortfolioSimulationRunAnalysis: No trades generated! " & sProfileName & "(" & sProfileType & "): " & CStr(oParameters.nTradeSource))
            End If
         End If
      End If


      '************************************************************************************
      'STATISTICS AND TRADES
      '************************************************************************************
      For lPeriod = 0 To nPortfolio3.tabsMain.TabPages.Count - 1

         ' On the first tab each summary row is selected alone and reported once. Every other tab
         ' is reported once. The row count comes from oResolver.SimulationMethods, not from the
         ' grid.
         nPortfolio3.tabsMain.SelectedIndex = lPeriod
         If lPeriod = 0 Then
            For lItem = 0 To oResolver.SimulationMethods.Count - 1
               With nPortfolio3.tdbSummary
                  .SelectedRows.Clear()
                  .SelectedRows.Add(lItem)
                  TestPortfolioSimulationReport(nPortfolio3, bErrorOnFailure, lNumTests, lNumFailed)
               End With
            Next lItem
         Else
            TestPortfolioSimulationReport(nPortfolio3, bErrorOnFailure, lNumTests, lNumFailed)
         End If

      Next lPeriod

      ' The form is closed and disposed before the next run reuses the same profile.
      nPortfolio3.Close()
      nPortfolio3.Dispose()

   End Sub

   ''' <summary>
   ''' Counts one test and opens the statistics and trades views. Nothing is compared; only an
   ''' exception from either view signals a problem.
   ''' </summary>
   Private Sub TestPortfolioSimulationReport(oFrm As frmPortfolioSimulation, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Generate statistics for portfolio simulation form
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      lNumTests += 1
      oFrm.ViewStatistics(True)

      oFrm.ViewTrades(True)

   End Sub

   ''' <summary>
   ''' For each simulation method on a fresh CEquity, flips its Enabled flag, saves the parameters
   ''' to the results ini, loads them back and checks the flag. It then flips and checks a second
   ''' time, so the method object ends with its original value. A settings form is opened for each
   ''' method and closed at the end of that pass.
   ''' </summary>
   Private Sub TestPortfolioSimulationUI2(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test portfolio sim settings
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 04/28/16  1979 - Results form must save grid layout to database
      '************************************************************************************
      Dim i As Integer
      Dim oDT As New DataTable
      Dim bEnabled As Boolean
      Dim nEquity As CEquity
      Dim oDT3 As DataTable
      Dim oParams3 As CEquityParameters
      Dim pConfig As CIni
      Dim oResolver As New CEquity(goDBResults)
      Dim oParams As CEquityParameters
      Dim nForm2 As frmPortfolioSimulationSettings

      ' Deleted first, so the load below starts from a missing file.
      Dim sFile As String = AppPath() & "\Results\TestEquityParametersLoadSave1.otd"

      If System.IO.File.Exists(sFile) Then
         System.IO.File.Delete(sFile)
      End If
      pConfig = New CIni(sFile, "Ini")
      oParams = oResolver.LoadEquityParameters(pConfig, "EquityParameters", oDT)

      ' Both commission references are set to the share/contract setting before any form or save
      ' sees the parameters.
      oParams.oCommissions.CommissionReferenceStocks = enuCommissionReference.enuShareContract
      oParams.oCommissions.CommissionReferenceFutures = enuCommissionReference.enuShareContract

      pConfig.Dispose()

      ' One pass per method in the resolver's list. Each pass builds its own CEquity and opens its
      ' own ini on the same file.
      For i = 0 To oResolver.SimulationMethods.Count - 1
         nForm2 = CreatefrmPortfolioSimulationSettings(oParams)

         nEquity = New CEquity(goDBResults)
         pConfig = New CIni(sFile, "Ini")
         ' The method object is cast to CPlottableBase to reach its Enabled flag.
         bEnabled = CType(nEquity.SimulationMethods(i), CPlottableBase).Enabled
         bEnabled = Not bEnabled
         CType(nEquity.SimulationMethods(i), CPlottableBase).Enabled = bEnabled
         nEquity.SaveEquityParameters(pConfig, "EquityParameters", oParams, oDT)
         oDT.Dispose()

         oDT3 = Nothing
         oParams3 = New CEquity(goDBResults).LoadEquityParameters(pConfig, "EquityParameters", oDT3)

         ' Disposed without a Nothing check, so LoadEquityParameters must hand back a table here.
         oDT3.Dispose()
         ' Compares bEnabled with the flag on nEquity's method object after the reload.
         If bEnabled <> CType(nEquity.SimulationMethods(i), CPlottableBase).Enabled Then
            Log("TestEquityParametersLoadSave: Method.Enabled Load/Save failed")
            lNumFailed += 1
            If bErrorOnFailure = True Then
               Throw New System.Exception("TestEquityParametersLoadSave: Method.Enabled Load/Save failed")
            End If
         End If

         ' The second toggle returns the method to its starting state.
         bEnabled = CType(nEquity.SimulationMethods(i), CPlottableBase).Enabled
         bEnabled = Not bEnabled
         CType(nEquity.SimulationMethods(i), CPlottableBase).Enabled = bEnabled
         nEquity.SaveEquityParameters(pConfig, "EquityParameters", oParams, oDT)

         oDT3 = Nothing
         oParams3 = New CEquity(goDBResults).LoadEquityParameters(pConfig, "EquityParameters", oDT3)

         oDT3.Dispose()
         If bEnabled <> CType(nEquity.SimulationMethods(i), CPlottableBase).Enabled Then
            Log("TestEquityParametersLoadSave: Method.Enabled Load/Save failed")
            lNumFailed += 1
            If bErrorOnFailure = True Then
               Throw New System.Exception("TestEquityParametersLoadSave: Method.Enabled Load/Save failed")
            End If
         End If

         ' Releases this pass's ini, then closes and disposes the form opened at the start of the
         ' pass.
         pConfig.Dispose()
         nForm2.Close()
         nForm2.Dispose()
      Next i

   End Sub

   ''' <summary>
   ''' Loads parameters from a freshly deleted file and checks their save/load round trip. It then
   ''' opens the settings form and round-trips every named control by type. Controls that no longer
   ''' resolve, and types not handled, count as failures without a test increment. Labels, panels,
   ''' group boxes, buttons, tab controls, tab pages and user controls are skipped. Finally every
   ''' tab is selected once and the form is closed.
   ''' </summary>
   Private Sub TestPortfolioSimulationUI(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test portfolio sim settings
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 10/01/07  1444 - change CAnalysisType.SimulationSystem to Portfolio Simulation 
      ' 10/08/07  1455 - Open Portfolio Simulation from Profile > Portfolio > Modify Plugins, See No Effect 
      ' 04/28/16  1979 - Results form must save grid layout to database
      '************************************************************************************
      Dim lIndex As Integer
      Dim asInputControls As String()
      ' Empty, so no control is skipped by name.
      Dim asIgnoreList As String() = {}
      Dim nCount As Integer
      Dim oControl As Control
      Dim nForm2 As frmPortfolioSimulationSettings
      Dim oParams As CEquityParameters
      Dim pConfig As CIni
      Dim oResolver As CEquity
      Dim oDT2 As DataTable

      Dim sFile As String = AppPath() & "\Results\TestEquityParametersLoadSave1.otd"

      If System.IO.File.Exists(sFile) Then
         System.IO.File.Delete(sFile)
      End If
      pConfig = New CIni(sFile, "Ini")
      oResolver = New CEquity(goDBResults)
      ' The returned table is disposed straight away; only oParams is used afterwards.
      oParams = oResolver.LoadEquityParameters(pConfig, "EquityParameters", oDT2)

      oDT2.Dispose()
      pConfig.Dispose()

      'Make sure all EquityParameters are being Saved/Loaded correctly
      TestEquityParametersLoadSave(oParams, bErrorOnFailure, lNumTests, lNumFailed)

      nForm2 = CreatefrmPortfolioSimulationSettings(oParams)

      ' nCount is the number of named controls. Sorting the paths gives a fixed test order.
      AddControls(nForm2.Controls, String.Empty, asInputControls, nCount)
      Array.Sort(asInputControls)

      For lIndex = 0 To nCount - 1
         ' nForm2 is replaced inside TestPortfolioSimulationControl, so each path is resolved in
         ' the latest form.
         oControl = GetControl(nForm2.Controls, asInputControls(lIndex))
         If oControl Is Nothing Then
            Log("TestPortfolioSimulationUI control '" & asInputControls(lIndex) & "' Invalid test! Control no longer found!")
            lNumFailed += 1
         Else
            If TypeOf oControl Is ComboBox Then
               TestPortfolioSimulationControl(bErrorOnFailure, lNumTests, lNumFailed, asInputControls(lIndex), asIgnoreList, CType(oControl, ComboBox).Items.Count, AddressOf SetValueFuncComboBox, AddressOf CompareValueFuncComboBox, nForm2, oControl)
            ElseIf TypeOf oControl Is CheckBox Then
               TestPortfolioSimulationControl(bErrorOnFailure, lNumTests, lNumFailed, asInputControls(lIndex), asIgnoreList, 2, AddressOf SetValueFuncCheckBox, AddressOf CompareValueFuncCheckBox, nForm2, oControl)
            ElseIf TypeOf oControl Is RadioButton Then
               ' Radio buttons get one pass: the button is set checked and must still be checked
               ' after the rebuild.
               TestPortfolioSimulationControl(bErrorOnFailure, lNumTests, lNumFailed, asInputControls(lIndex), asIgnoreList, 1, AddressOf SetValueFuncRadioButton, AddressOf CompareValueFuncRadioButton, nForm2, oControl)
            ElseIf TypeOf oControl Is TextBox Then
               ' Or evaluates both name tests. The two date boxes get date strings; every other
               ' text box gets the integers 1 and 2.
               If oControl.Name = "txtStartDate" Or oControl.Name = "txtEndDate" Then
                  TestPortfolioSimulationControl(bErrorOnFailure, lNumTests, lNumFailed, asInputControls(lIndex), asIgnoreList, 2, AddressOf SetValueFuncDateTextBox, AddressOf CompareValueFuncDateTextBox, nForm2, oControl)
               Else
                  TestPortfolioSimulationControl(bErrorOnFailure, lNumTests, lNumFailed, asInputControls(lIndex), asIgnoreList, 2, AddressOf SetValueFuncIntegerTextBox, AddressOf CompareValueFuncIntegerTextBox, nForm2, oControl)
               End If
            ElseIf TypeOf oControl Is Label Or TypeOf oControl Is Panel Or TypeOf oControl Is GroupBox Or TypeOf oControl Is Button Or _
                   TypeOf oControl Is TabControl Or TypeOf oControl Is TabPage Or TypeOf oControl Is UserControl Then
               'NOP
            Else
               Log("TestPortfolioSimulationUI control '" & oControl.Name & "' not tested.")
               lNumFailed += 1
            End If
         End If
      Next lIndex

      ' Runs on the last form built by TestPortfolioSimulationControl, since nForm2 was passed
      ' ByRef.
      For lIndex = 0 To nForm2.tabsMain.TabCount - 1
         nForm2.tabsMain.SelectedIndex = lIndex
      Next

      nForm2.Close()
      nForm2.Dispose()

      ' Clears the caption that TestPortfolioSimulationControl set to the last control tested.
      goProcess.ProcessMajor = String.Empty

   End Sub

   ''' <summary>
   ''' Round-trips one settings-form control nCount times. Each pass sets the value, copies the
   ''' form's parameters into oParams, closes the form and checks the parameters' save/load round
   ''' trip. It then saves the parameters to a second file under a "Settings" section, loads them
   ''' into t, rebuilds the form from t and compares the control. oFrm and oControl are ByRef, so
   ''' the caller continues with the rebuilt pair.
   ''' </summary>
   Private Sub TestPortfolioSimulationControl(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer, sKey As String, asIgnoreList As String(), nCount As Integer, funcSetValue As DelegateSetValueFunc, funcCompareValue As DelegateCompareValueFunc, ByRef oFrm As frmPortfolioSimulationSettings, ByRef oControl As Control)
      '************************************************************************************
      'Purpose: Test the given control
      '
      'Parameters: - sKey - 
      '            - nCount - 
      '            - funcSetValue - 
      '            - funcCompareValue - 
      '            - oFrm - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 10/01/07  1444 - change CAnalysisType.SimulationSystem to Portfolio Simulation 
      ' 04/28/16  1979 - Results form must save grid layout to database
      '************************************************************************************
      Dim lIndex As Integer
      Dim t As CEquityParameters
      Dim oParams As CEquityParameters
      Dim pConfig As CIni
      Dim sFile As String
      Dim oDT2 As DataTable

      For lIndex = 0 To asIgnoreList.Length - 1
         ' Unlike the chart version, any ignore entry found anywhere in the path, ignoring case,
         ' skips the control untested.
         If InStr(sKey, asIgnoreList(lIndex), CompareMethod.Text) > 0 Then
            Exit Sub
         End If
      Next

      lNumTests += 1
      goProcess.ProcessMajor = "Testing: " & sKey

      sFile = AppPath() & "\Results\TestEquityParametersLoadSave1.otd"

      If System.IO.File.Exists(sFile) Then
         System.IO.File.Delete(sFile)
      End If
      pConfig = New CIni(sFile, "Ini")
      ' oParams starts from a load of the deleted file and collects what the form writes on every
      ' pass, so values from earlier passes stay in it.
      oParams = New CEquity(goDBResults).LoadEquityParameters(pConfig, "EquityParameters", oDT2)

      pConfig.Dispose()
      oDT2.Dispose()

      ' Lets pending window messages run before the first value is set.
      Application.DoEvents()

      For lIndex = 0 To nCount - 1
         If oControl.Enabled Then

            funcSetValue(lIndex, oControl, oFrm, Nothing)
            ' Copies the form's current values into oParams. The second argument is 0 in every
            ' call in this class.
            oFrm.GetParameters(oParams, 0)
            oFrm.Close()
            oFrm.Dispose()

            '**********************************************************************************************************
            'Test ability not to 'lose' parameters [This is required instead of using CTypeDynamic()]
            TestEquityParametersLoadSave(oParams, bErrorOnFailure, lNumTests, lNumFailed)

            sFile = AppPath() & "\Results\TestEquityParametersLoadSave3.otd"

            If System.IO.File.Exists(sFile) Then
               System.IO.File.Delete(sFile)
            End If
            pConfig = New CIni(sFile, "Ini")
            ' Call is needed because VB cannot start a statement with New. The temporary CEquity
            ' only performs this save.
            Call New CEquity(goDBResults).SaveEquityParameters(pConfig, "Settings", oParams, Nothing)

            t = New CEquity(goDBResults).LoadEquityParameters(pConfig, "Settings", oDT2)
            oDT2.Dispose()
            pConfig.Dispose()

            ' The rebuilt form is fed only from t, so the comparison sees just what survived
            ' saving and reloading.
            oFrm = CreatefrmPortfolioSimulationSettings(t)
            oControl = GetControl(oFrm.Controls, sKey)
            ' A direction combo left with no selection (-1) after the rebuild is skipped for that
            ' pass. The name test is lower-cased, so any casing of a name starting with
            ' cmbdirection matches.
            If oControl.Name.ToLower.StartsWith("cmbdirection") AndAlso CType(oControl, ComboBox).SelectedIndex = -1 Then
               Continue For
            End If
            ' Nothing is passed as the plot type; only the grid comparers read it.
            If Not funcCompareValue(lIndex, oControl, Nothing) Then
               Log("TestPortfolioSimulationControl: Control Load/Save failed: " & oControl.Name)
               lNumFailed += 1
               If bErrorOnFailure = True Then
                  Throw New System.Exception("TestPortfolioSimulationControl: Control Load/Save failed: " & oControl.Name)
               End If
            End If

         End If
      Next

   End Sub


   ''' <summary>
   ''' Saves oParameters to file 4, loads them into a new object, saves that object to file 5 and
   ''' compares the two inis. A non-zero result means some field did not survive the round trip. The
   ''' Finally block disposes both inis and the loaded table even when the failure is thrown.
   ''' </summary>
   Private Sub TestEquityParametersLoadSave(oParameters As CEquityParameters, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Can I load and save EquityParameters
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 04/28/16  1979 - Results form must save grid layout to database
      '************************************************************************************
      'Make sure all EquityParameters are being Saved/Loaded correctly
      Dim oDT1 As DataTable
      Dim iniA As CIni
      Dim iniB As CIni
      Dim oParameters2 As CEquityParameters

      Dim sFile As String

      Try
         lNumTests += 1

         sFile = AppPath() & "\Results\TestEquityParametersLoadSave4.otd"

         If System.IO.File.Exists(sFile) Then
            System.IO.File.Delete(sFile)
         End If
         ' Each file is deleted first, so values from an earlier run cannot enter the comparison.
         iniA = New CIni(sFile, "Ini")

         sFile = AppPath() & "\Results\TestEquityParametersLoadSave5.otd"

         If System.IO.File.Exists(sFile) Then
            System.IO.File.Delete(sFile)
         End If
         iniB = New CIni(sFile, "Ini")

         Dim oEquity As New CEquity(goDBResults)
         oEquity.SaveEquityParameters(iniA, "EquityParameters", oParameters, Nothing)

         ' Each save and load uses its own CEquity, so no state is carried from the first save
         ' into the reload.
         oParameters2 = (New CEquity(goDBResults)).LoadEquityParameters(iniA, "EquityParameters", oDT1)
         oEquity = New CEquity(goDBResults)
         oEquity.SaveEquityParameters(iniB, "EquityParameters", oParameters2, Nothing)

         If iniA.CompareTo(iniB) <> 0 Then
            Log("TestEquityParametersLoadSave: TypeEquityParameters.Load / Save is incomplete")
            lNumFailed += 1
            If bErrorOnFailure = True Then
               Throw New System.Exception("TestEquityParametersLoadSave: TypeEquityParameters.Load / Save is incomplete")
            End If
         End If

      Finally
         If iniA IsNot Nothing Then
            iniA.Dispose()
         End If
         If iniB IsNot Nothing Then
            iniB.Dispose()
         End If

         If oDT1 IsNot Nothing Then
            oDT1.Dispose()
         End If

      End Try
   End Sub


   ''' <summary>
   ''' Builds and shows a settings form for oParameters, with a fixed two-stock symbol list, one
   ''' account, two strategy names, two list names, and minute and daily periods. The caller owns
   ''' the returned form and must close and dispose it.
   ''' </summary>
   Private Function CreatefrmPortfolioSimulationSettings(oParameters As CEquityParameters) As frmPortfolioSimulationSettings
      '************************************************************************************
      'Purpose: Create and initialize lite settings form
      '
      'Parameters: - oParameters - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 10/08/07  1455 - Open Portfolio Simulation from Profile > Portfolio > Modify Plugins, See No Effect 
      '************************************************************************************
      Dim symbol1, symbol2 As tSymbol
      Dim nForm2 As frmPortfolioSimulationSettings

      ' Two US stock symbols, one per exchange, give the form's symbol choices a fixed content.
      symbol1.sSymbol = "DELL"
      symbol1.sCountry = "US"
      symbol1.sExchange = "NASDAQ"
      symbol1.nSymbolType = enuSymbolType.enuSymbolTypeStock
      symbol2.sSymbol = "IBM"
      symbol2.sCountry = "US"
      symbol2.sExchange = "NYSE"
      symbol2.nSymbolType = enuSymbolType.enuSymbolTypeStock

      nForm2 = New frmPortfolioSimulationSettings

      ' The account "Default" and the list "All Analyzed Symbols" are the same names
      ' TestPortfolioSimulationSource sets in the parameters.
      nForm2.Initialize(oParameters, 0, New tSymbol() {symbol1, symbol2}, New String() {"Default"}, New String() {"All Strategies", "Default"}, New String() {"My Symbols", "All Analyzed Symbols"}, New OTUtility2016.CPeriod() {New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodMinutes, 1), New OTUtility2016.CPeriod(enuPeriodicity.enuPeriodDaily, 1)})
      ' The form is shown before it is returned.
      nForm2.Show()
      CreatefrmPortfolioSimulationSettings = nForm2

   End Function

   ''' <summary>
   ''' Replaces the forex test profile with a copy of a second source file, deletes a strategy file,
   ''' opens the profile and runs RunToDo with the same flags as TestPortfolioSimulationSource. One
   ''' test is counted. The test passes when nothing throws; failures appear only as exceptions.
   ''' </summary>
   Public Sub TestForex(oSignalWatch As DrasaDex.IOTSignalWatch, oWalkForward As DrasaDex.IOTWalkForward, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test  for OTF-1961 - Using the Oil profile, PortfolioSim - Forex mode
      '         improper walkforward of profile (Forex.otp) should be generated and run.
      '
      'Parameters:
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 02/16/17  4697 - Changes to Forex profiles
      '************************************************************************************
      Dim sErrDesc As String = String.Empty

      Try
         lNumTests += 1

         ' Closes any open profile before the copy is replaced.
         oSignalWatch.CloseProfile()

         If System.IO.File.Exists(AppPath() & "\Profiles\TestPortfolioSimulationForex.otp") Then
            System.IO.File.Delete(AppPath() & "\Profiles\TestPortfolioSimulationForex.otp")
         End If
         If System.IO.File.Exists(AppPath() & "\Results\TestPortfolioSimulationForex.otr") Then
            System.IO.File.Delete(AppPath() & "\Results\TestPortfolioSimulationForex.otr")
         End If

         System.IO.File.Copy(AppPath() & "\..\TestData\ForexTest\ForexSPX.otp", AppPath() & "\Profiles\TestPortfolioSimulationForex.otp")
         ' Clears attributes copied from the source, such as read-only, so the profile can later
         ' be rewritten and deleted.
         System.IO.File.SetAttributes(AppPath() & "\Profiles\TestPortfolioSimulationForex.otp", IO.FileAttributes.Normal)
         ' The strategy file is deleted so the run starts without it.
         If System.IO.File.Exists(AppPath() & "\Strategies\DefaultSPX.ots") Then
            System.IO.File.Delete(AppPath() & "\Strategies\DefaultSPX.ots")
         End If
         oWalkForward.OpenProfile("TestPortfolioSimulationForex")

         oWalkForward.RunToDo(False, False, False, False, False, False, True, True, True, False, False, True, True)

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)

      End Try

   End Sub

   ''' <summary>
   ''' Constructs each listed form, runs TestTranslation on it and disposes it. An exception from
   ''' any form stops the remaining forms; it is either logged by the filtered handler or
   ''' propagated.
   ''' </summary>
   Public Sub TestFormTranslation(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Test all form translations
      '
      'Parameters: - bErrorOnFailure - 
      '            - lNumTests - 
      '            - lNumFailed - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************
      Dim sErrDesc As String = String.Empty
      ' Typed as the shared base form, so every form here must derive from frmBase and expose
      ' TestTranslation.
      Dim oFrm As frmBase

      Try

         oFrm = New frmCDKeys()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmConfirmReplace()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmDataPeriodsAdd()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmImportSettings()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()


         oFrm = New frmManageTemplates()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmPlottableSettings()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmOptions()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmPortfolioSimulation()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmPortfolioSimulationSettings()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmStrategyNew()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

         oFrm = New frmToDoList()
         TestTranslation(bErrorOnFailure, lNumTests, lNumFailed, oFrm)
         oFrm.Dispose()

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub
   ''' <summary>
   ''' Overwrites every control that has text with a marker string and calls the form's own
   ''' TestTranslation. It then walks the control tree again: each checked control still showing the
   ''' marker counts as untranslated. Log entries carry a dotted path starting at the form's name.
   ''' </summary>
   Private Sub TestTranslation(bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer, oFrm As frmBase)
      '************************************************************************************
      'Purpose: Test the translation of a form
      '
      'Parameters: - oFrm - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 02/01/08  Created
      '************************************************************************************
      Const sRandomText As String = "zzz9823749823"

      ' Marking must come first; otherwise untranslated controls would keep their design-time text
      ' and pass.
      TestTranslationSetText(sRandomText, oFrm)

      oFrm.TestTranslation()

      ' The path prefix starts as the form name plus a dot, for example "frmOptions." followed by
      ' each child's name.
      TestTranslationTestText(sRandomText, oFrm, oFrm.Name & ".", bErrorOnFailure, lNumTests, lNumFailed)

   End Sub

   ''' <summary>
   ''' Only controls whose Text is non-empty get the marker, so controls without text can never be
   ''' flagged later. Recurses into every child, whether or not the parent had text.
   ''' </summary>
   Private Sub TestTranslationSetText(sRandomText As String, oControl As Control)
      '************************************************************************************
      'Purpose: Sets the Text property of all controls to something non-English to test
      '         the translation routine
      '
      'Parameters: - sRandomText - This text is set for all controls that have a Text property
      '            - oControl - Form or control to test
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 02/01/08  Created
      '************************************************************************************

      If oControl.Text.Length > 0 Then
         oControl.Text = sRandomText
      End If

      'Recursive
      For Each oControl In oControl.Controls
         ' oControl is reused as the For Each variable. VB evaluates oControl.Controls once before
         ' the loop starts, so the walk still covers the original control's children.
         TestTranslationSetText(sRandomText, oControl)
      Next oControl

   End Sub

   ''' <summary>
   ''' Text boxes, panels, picture boxes, scroll bars, combo boxes, tab controls and grids are not
   ''' tested themselves, but their children still are. Every other control counts one test and
   ''' fails if it still holds the marker text. Children are visited with the path extended by their
   ''' name and a dot.
   ''' </summary>
   Private Sub TestTranslationTestText(sRandomText As String, oControl As Control, sName As String, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose: Tests if a control has been translated. If it returns the text from the inputbox
      '         it has not been tranlated.
      '
      'Parameters: - sRandomText - If this text is present, then the control/form has not been translated
      '            - oControl - control or form to test
      '            - bErrorOnFailure - True if an error must be thrown
      '            - lNumTests - Return number of controltests
      '            - lNumFailed - Number of tests that failed
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 02/01/08  Created
      '************************************************************************************

      'Test only "important" controls (a winsock control does not have a text property, but it has a 'tag', ...)
      If Not (TypeOf oControl Is TextBox Or TypeOf oControl Is Panel Or TypeOf oControl Is PictureBox Or _
              TypeOf oControl Is HScrollBar Or TypeOf oControl Is VScrollBar Or TypeOf oControl Is ComboBox Or _
              TypeOf oControl Is System.Windows.Forms.TabControl Or TypeOf oControl Is C1.Win.C1TrueDBGrid.C1TrueDBGrid) Then
         lNumTests += 1
         ' Controls that had empty text during marking never hold the marker, so they always pass.
         If oControl.Text = sRandomText Then
            Log("TestTranslation: Control(" & sName & oControl.Name & ") not translated")
            lNumFailed += 1
            If bErrorOnFailure = True Then
               ' The thrown message has only the control's Name, while the log line above has the
               ' full path.
               Throw New System.Exception("TestTranslation: Control(" & oControl.Name & ") not translated")
            End If
         End If
      End If

      'Recursive
      For Each oControl In oControl.Controls
         ' The same variable-reuse rule as in TestTranslationSetText applies: the child collection
         ' is read once, before the loop begins.
         TestTranslationTestText(sRandomText, oControl, sName & oControl.Name & ".", bErrorOnFailure, lNumTests, lNumFailed)
      Next oControl

   End Sub


   ''' <summary>
   ''' Setter signature shared by every SetValueFunc routine. nIndex is the pass number, oFrm the
   ''' hosting form (read only by the colour and grid setters), and nType the plot kind (read only
   ''' by the grid setter).
   ''' </summary>
   Private Delegate Sub DelegateSetValueFunc(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)

   ''' <summary>
   ''' Comparer signature: returns True when the control shows the value the matching setter wrote
   ''' for the same nIndex.
   ''' </summary>
   Private Delegate Function DelegateCompareValueFunc(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean

   ''' <summary>
   ''' Pass 0 checks the box; every later pass clears it.
   ''' </summary>
   Private Sub SetValueFuncCheckBox(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Toggle the checkbox and set variables accordingly
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CType(oControl, CheckBox).Checked = (nIndex = 0)

   End Sub

   ''' <summary>
   ''' True when the box is checked on pass 0, or cleared on any later pass.
   ''' </summary>
   Private Function CompareValueFuncCheckBox(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare checkbox with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CompareValueFuncCheckBox = (CType(oControl, CheckBox).Checked = (nIndex = 0))

   End Function

   ''' <summary>
   ''' Always sets Checked; nIndex is ignored.
   ''' </summary>
   Private Sub SetValueFuncRadioButton(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Toggle the radiobutton and set variables accordingly
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CType(oControl, RadioButton).Checked = True

   End Sub

   ''' <summary>
   ''' Passes whenever the button is checked, whatever nIndex is.
   ''' </summary>
   Private Function CompareValueFuncRadioButton(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare radiobutton with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CompareValueFuncRadioButton = CType(oControl, RadioButton).Checked

   End Function


   ''' <summary>
   ''' Pass 0 writes "1"; every later pass writes "2".
   ''' </summary>
   Private Sub SetValueFuncIntegerTextBox(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Set the integer textbox and set variables accordingly
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CType(oControl, TextBox).Text = CStr(IIf(nIndex = 0, 1, 2))

   End Sub

   ''' <summary>
   ''' Rebuilds the same string as the setter; "01" or "1.0" would not match "1".
   ''' </summary>
   Private Function CompareValueFuncIntegerTextBox(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare integer textbox with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CompareValueFuncIntegerTextBox = (CType(oControl, TextBox).Text = CStr(IIf(nIndex = 0, 1, 2)))

   End Function

   ''' <summary>
   ''' Writes a fixed base date plus nIndex days, formatted by CStr for the current culture. The
   ''' comparer must run under the same culture to produce the same text.
   ''' </summary>
   Private Sub SetValueFuncDateTextBox(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Set the date textbox and set variables accordingly
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CType(oControl, TextBox).Text = CStr(#1/1/2006#.AddDays(nIndex))

   End Sub

   ''' <summary>
   ''' String comparison against the same CStr formatting, so a date shown in another format counts
   ''' as a failure.
   ''' </summary>
   Private Function CompareValueFuncDateTextBox(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare date textbox with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CompareValueFuncDateTextBox = (CType(oControl, TextBox).Text = CStr(#1/1/2006#.AddDays(nIndex)))

   End Function

   ''' <summary>
   ''' nIndex Mod Items.Count keeps the index in range; with 4 items, pass 5 selects item 1. Callers
   ''' pass Items.Count as the pass count, so an empty combo runs no passes.
   ''' </summary>
   Private Sub SetValueFuncComboBox(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Toggle the combobox and set variables accordingly
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      With CType(oControl, ComboBox)
         .SelectedIndex = nIndex Mod .Items.Count
      End With

   End Sub

   ''' <summary>
   ''' Applies the same Mod wrap as the setter to the reloaded combo box.
   ''' </summary>
   Private Function CompareValueFuncComboBox(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare combobox with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      With CType(oControl, ComboBox)
         CompareValueFuncComboBox = (.SelectedIndex = (nIndex Mod .Items.Count))
      End With

   End Function

   ''' <summary>
   ''' Pass 0 is mapped to item 1, so passes 0, 1 and 2 select items 1, 1 and 2. A combo with fewer
   ''' than two items cannot take item 1.
   ''' </summary>
   Private Sub SetValueFuncComboBoxRTStats(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Toggle the combobox and set variables accordingly
      '
      'Parameters: - nIndex - 
      '            - oControl -
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      With CType(oControl, ComboBox)
         .SelectedIndex = CInt(IIf(nIndex > 0, nIndex, 1))
      End With

   End Sub

   ''' <summary>
   ''' Uses the same pass-0-to-item-1 mapping as the setter.
   ''' </summary>
   Private Function CompareValueFuncComboBoxRTSTats(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare combobox with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      With CType(oControl, ComboBox)
         CompareValueFuncComboBoxRTSTats = (.SelectedIndex = CInt(IIf(nIndex > 0, nIndex, 1)))
      End With

   End Function
   ''' <summary>
   ''' Forces the Normal scheme again, since the form is rebuilt between passes. It then sets the
   ''' label to an opaque colour whose red and green both equal nIndex (nIndex 2 gives
   ''' &amp;HFF020200) and pushes the colours into the form.
   ''' </summary>
   Private Sub SetValueFuncColorLabel(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Set the color label and update the colors tab
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 12/03/09  Disable schemes for testing
      '************************************************************************************

      With CType(oFrm, frmChartOptions)
         'Disable schemes for testing
         .cmbColorScheme.Text = .enuChartColorSchemeToString(enuChartColorScheme.enuChartColorSchemeNormal)

         'notify every time the color changes
         CType(oControl, Label).BackColor = Color.FromArgb(&HFF000000 + (nIndex * &H100) + (nIndex * &H10000))

         .UpdateColorsTab()
      End With

   End Sub

   ''' <summary>
   ''' In VB, &amp;HFF000000 is an Integer with the value -16777216, and ToArgb also returns a
   ''' signed Integer. For nIndex 1 both sides are &amp;HFF010100.
   ''' </summary>
   Private Function CompareValueFuncColorLabel(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare color label with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************

      CompareValueFuncColorLabel = (CType(oControl, Label).BackColor.ToArgb = &HFF000000 + (nIndex * &H100) + (nIndex * &H10000))

   End Function

   ''' <summary>
   ''' Pass nIndex targets the row at position nIndex \ 2 when rows are ordered by ProgID, enabling
   ''' it on even passes and disabling it on odd ones. The row's Indicator or System value is then
   ''' found in the unsorted table, that row is made current and selected, and the matching tab is
   ''' updated.
   ''' </summary>
   Private Sub SetValueFuncGrid(nIndex As Integer, oControl As Control, oFrm As Form, nType As enuPlotType)
      '************************************************************************************
      'Purpose: Toggle the first column of a grid
      '
      'Parameters: - nIndex -
      '            - oControl -
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 10/09/09  3144 - preset selected row to 1 of tdb.
      '************************************************************************************
      Dim lPlot As Integer
      Dim oDT As DataTable
      Dim oView As DataView
      Dim lIndex As Integer
      Dim tdb As C1.Win.C1TrueDBGrid.C1TrueDBGrid
      Dim sColumn As String

      ' Any plot type other than indicator or system leaves the grid untouched.
      Select Case nType
         Case enuPlotType.enuPlotTypeIndicator
            sColumn = "Indicator"
         Case enuPlotType.enuPlotTypeSystem
            sColumn = "System"
         Case Else
            Exit Sub
      End Select

      tdb = CType(oControl, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
      oDT = CType(tdb.DataSource, DataTable)
      ' The DataView sorts by ProgID only to choose which row a pass targets; edits go through the
      ' table's own row order.
      oView = New DataView(oDT, String.Empty, "ProgID ASC", DataViewRowState.CurrentRows)
      ' Example: nIndex 5 selects sorted position 2, and since 5 Mod 2 = 1 that row is disabled.
      Dim sID As String = CStr(oView.Item(nIndex \ 2)(sColumn))

      ' A linear search maps the sorted row back to its table index. If no row matches, lIndex
      ' finishes at Rows.Count.
      For lIndex = 0 To oDT.Rows.Count - 1
         If CStr(oDT.Rows(lIndex).Item(sColumn)) = sID Then
            Exit For
         End If
      Next

      lPlot = lIndex
      ' Bookmark moves the grid's current row to the found index. EditActive True and False
      ' bracket the write to its Enabled cell.
      tdb.Bookmark = lPlot
      tdb.EditActive = True
      tdb.Columns("Enabled").Value = nIndex Mod 2 = 0

      tdb.EditActive = False

      ' Leaves only the edited row selected before the tab is updated.
      tdb.SelectedRows.Clear()
      tdb.SelectedRows.Add(lPlot)

      Select Case nType
         Case enuPlotType.enuPlotTypeIndicator
            CType(oFrm, frmChartOptions).UpdateIndicatorsTab()
         Case enuPlotType.enuPlotTypeSystem
            CType(oFrm, frmChartOptions).UpdateSystemsTab()
      End Select

   End Sub

   ''' <summary>
   ''' Finds the row the same way SetValueFuncGrid does and checks that Enabled follows the same
   ''' even/odd rule. Unknown plot types return False.
   ''' </summary>
   Private Function CompareValueFuncGrid(nIndex As Integer, oControl As Control, nType As enuPlotType) As Boolean
      '************************************************************************************
      'Purpose: Compare the first column of a grid with variable
      '
      'Parameters: - nIndex - 
      '            - oControl - 
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      '************************************************************************************
      Dim lPlot As Integer
      Dim oDT As DataTable
      Dim oView As DataView
      Dim lIndex As Integer
      Dim tdb As C1.Win.C1TrueDBGrid.C1TrueDBGrid
      Dim sColumn As String

      Select Case nType
         Case enuPlotType.enuPlotTypeIndicator
            sColumn = "Indicator"
         Case enuPlotType.enuPlotTypeSystem
            sColumn = "System"
         Case Else
            Return False
      End Select

      tdb = CType(oControl, C1.Win.C1TrueDBGrid.C1TrueDBGrid)
      oDT = CType(tdb.DataSource, DataTable)
      oView = New DataView(oDT, String.Empty, "ProgID ASC", DataViewRowState.CurrentRows)
      Dim sID As String = CStr(oView.Item(nIndex \ 2)(sColumn))

      For lIndex = 0 To oDT.Rows.Count - 1
         If CStr(oDT.Rows(lIndex).Item(sColumn)) = sID Then
            Exit For
         End If
      Next
      lPlot = lIndex
      tdb.Bookmark = lPlot
      ' Even passes expect True and odd passes False, read from the grid's current row after the
      ' Bookmark move.
      CompareValueFuncGrid = (CBool(tdb.Columns("Enabled").Value) = (nIndex Mod 2 = 0))
   End Function

   ''' <summary>
   ''' Resolves a dotted path one segment at a time. For "a.b.c" it finds child "a" in colControls,
   ''' then "b" among a's children, then "c". Names are compared exactly and with case. The first
   ''' match at each level wins, and Nothing is returned when any segment is missing.
   ''' </summary>
   Private Function GetControl(colControls As Control.ControlCollection, sKey As String) As Control
      '************************************************************************************
      'Purpose: Returns the control with the given key
      '
      'Parameters: - colControls -
      '            - sKey -
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 05/20/10  Received collection of controls instead of Form
      '************************************************************************************
      Dim lIndex As Integer
      Dim lPosition As Integer
      Dim sControl As String

      ' No dot means the last segment has been reached, so this level searches for the name
      ' itself.
      lPosition = sKey.IndexOf(".")

      If lPosition < 0 Then

         sControl = sKey
         sKey = ""

         For lIndex = 0 To colControls.Count - 1
            If colControls(lIndex).Name = sControl Then
               Return colControls(lIndex)
            End If
         Next

      Else
         sControl = sKey.Substring(0, lPosition)
         sKey = sKey.Substring(lPosition + 1)

         For lIndex = 0 To colControls.Count - 1
            If colControls(lIndex).Name = sControl Then
               ' Only the first control with a matching name is searched further. If the rest of
               ' the path is not under it, Nothing is returned without trying later siblings of
               ' the same name.
               Return GetControl(colControls(lIndex).Controls, sKey)
            End If
         Next
      End If

      Return Nothing
   End Function

   ''' <summary>
   ''' Appends the path of every named control in depth-first order, growing asID by one slot each
   ''' time. Unnamed controls and everything below them are skipped. A tab control "tabs" with page
   ''' "p1" holding "chk1" adds "tabs", "tabs.p1" and "tabs.p1.chk1".
   ''' </summary>
   Private Sub AddControls(colControls As Control.ControlCollection, sKey As String, ByRef asID As String(), ByRef nNumControls As Integer)
      '************************************************************************************
      'Purpose: Add the controls and all childcontrols to the array
      '
      'Parameters: - colControls -
      '            - sKey -
      '            - asID -
      '
      'Returns:
      '
      'Modification history:
      '
      ' Date      Reason
      ' 05/20/10  collection of controls instead of Form
      '************************************************************************************

      For Each oControl As Control In colControls
         If oControl.Name.Length > 0 Then
            ' nNumControls is both the count so far and the next free slot. ReDim Preserve also
            ' works when asID is still Nothing.
            ReDim Preserve asID(nNumControls)
            asID(nNumControls) = sKey & oControl.Name
            nNumControls += 1
            AddControls(oControl.Controls, sKey & oControl.Name & ".", asID, nNumControls)
         End If
      Next

   End Sub

   ''' <summary>
   ''' Takes the first daily data series from the focus list, loads its option data and requires at
   ''' least 200 records. It gets the option P/L curve calculation for that series, then for each
   ''' predefined position test sets positions priced at the last close, recalculates and checks the
   ''' curves. Setup problems count one failure and return early, raising an error only when
   ''' bErrorOnFailure is set.
   ''' </summary>
   Public Sub TestOptionCurves(oTestOT As DrasaDex.IOTTesting, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose:Runs the tests on the profit curves.
      '        This includes the behaviour of the up/down line, and double test to see if
      '        the calcs works on different locations.
      ' Actually done
      '  - retrieve a symbol
      '  - call subs to calculate all positions in all ways and see if it is ok
      '  - buy at different prices
      '  - try with short positions
      '  - out of the money
      '  - at the money
      '  - in the money
      '  - ITM call
      '  - OTM call
      '  - ITM put
      '  - OTM put
      '  - several options buys with different days to expiration, one symbol, one strike
      '************************************************************************************
      Dim sErrDesc As String = String.Empty
      Dim oPlot As CCalc_OptionPLCurves = Nothing
      Dim nLoop As Integer
      Dim aoDP() As IOTDP = Nothing
      Dim nNumDP As Integer
      Dim oDP As COTDPBase
      Dim nRecord As Integer
      Dim arrZeros() As Single = Nothing

      Try
         lNumTests += 1

         'LOOK FOR DP
         oTestOT.GetFocusListData(enuPeriodicity.enuPeriodDaily, 1, aoDP, nNumDP)
         ' Err.Raise throws straight away. Exit Sub is reached only when no error is raised.
         If nNumDP = 0 Then
            lNumFailed += 1
            Log("TestOptionCurves: No DP found")

            If bErrorOnFailure = True Then
               Err.Raise(-1, "TestOptionCurves: No DP found")
            End If
            Exit Sub
         End If
         oDP = CType(aoDP(0), COTDPBase)
         ' Option data is attached to the series before the curve calculation is requested.
         oDP.OptionData = goGlobals.goOptionsDataManager.LoadOptionable(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)

         ' Fewer than 200 records is treated as having no usable data.
         If oDP.NumRec < 200 Then
            lNumFailed += 1
            Log("TestOptionCurves: No data in DP")

            If bErrorOnFailure = True Then
               Err.Raise(-1, "TestOptionCurves: No data in DP")
            End If
            Exit Sub
         End If

         'LOOK FOR PLOT
         oPlot = CType(oDP.GetDPCalculation(enuDPCalculationType.enuDPCalculationOptionPLCurve, CType(-1, enuTerm), arrZeros), CCalc_OptionPLCurves)
         ' Nothing means the series produced no curve calculation object.
         If oPlot Is Nothing Then
            lNumFailed += 1
            Log("TestOptionCurves: No Calc Obj Created ")

            If bErrorOnFailure = True Then
               Err.Raise(-1, "TestOptionCurves", "No Calc Obj Created")
            End If
            Exit Sub
         End If

         'Calculate values and testing
         For nLoop = 0 To OTVotingEngine2016.CTesting.GetNumPositionTests(True) - 1

            lNumTests += 1

            ' Every position test uses the last record: its close is both the price at which
            ' positions are built and the stock price checked later.
            nRecord = oDP.NumRec - 1
            Dim tInfo As New TypeOptionCurvesInfo
            With tInfo
               .colPositions = OTVotingEngine2016.CTesting.GetPositions(nLoop, oDP, nRecord, oDP.Close(nRecord), True)
               .bDirty = True
               .dStartDate = oDP.Date(nRecord)
               .fStockPrice = oDP.Close(nRecord)
            End With
            ' The settings structure is filled first and then assigned as a whole, before
            ' Calculate runs on the series from index 0.
            oPlot.OptionCurveSettings = tInfo

            oPlot.Calculate(oDP, 0)

            ' Passes the entry value that the calculation wrote back into its settings, together
            ' with the stock price used for entry.
            TestOptionCurvesValues(oPlot, oPlot.OptionCurveSettings.fPositionValueAtEntry, tInfo.fStockPrice, bErrorOnFailure, lNumTests, lNumFailed)

         Next nLoop

      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub

   ''' <summary>
   ''' Applies only when at least one position is an option. It fails when 100 or more curves exist,
   ''' when the number of curves whose value equals fEntryPrice is not exactly one, or when that
   ''' curve's first point differs from the stock price by more than 0.001% of it.
   ''' </summary>
   Private Shared Sub TestOptionCurvesValues(oCalc As CCalc_OptionPLCurves, fEntryPrice As Single, fStockPrice As Single, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)

      Dim arrData() As Single
      Dim nBreakEvenSeeds As ArrayList

      Dim bOptions As Boolean
      Dim tInfo As TypeOptionCurvesInfo
      tInfo = oCalc.OptionCurveSettings
      ' Or across all positions, so a single option anywhere is enough. An empty position list
      ' leaves bOptions False, and the check is skipped.
      For nCount As Integer = 0 To tInfo.colPositions.Count - 1
         bOptions = bOptions Or tInfo.colPositions(nCount).SymbolType = enuSymbolType.enuSymbolTypeOption
      Next nCount
      If Not bOptions Then
         Exit Sub
      End If

      If oCalc.NumArrays >= 100 Then
         lNumFailed += 1
         Log("TestOptionCurves Too many curves(over 100)")

         If bErrorOnFailure = True Then
            Err.Raise(-1, "TestOptionCurves", "Too many curves (over 100)")
         End If
         Exit Sub
      End If

      'BREAK EVEN LINE
      nBreakEvenSeeds = FindSeeds(enuOptionCurves.BreakEven, oCalc, fEntryPrice)

      If nBreakEvenSeeds.Count <> 1 Then
         lNumFailed += 1
         Log("TestOptionCurves: No breakeven line found, or too many lines found (" & nBreakEvenSeeds.Count & ")")

         If bErrorOnFailure = True Then
            Err.Raise(-1, "TestOptionCurves", "No breakeven line found")
         End If
         Exit Sub
      End If
      arrData = oCalc.ArraySingleData(CInt(nBreakEvenSeeds.Item(0)))
      ' Example: a stock price of 50 with a first point of 50.0004 gives 0.000008, inside 0.00001.
      ' A first point of 50.001 gives 0.00002 and fails.
      If Math.Abs(fStockPrice - arrData(0)) / (fStockPrice) > 0.00001 Then  'Reasonable to consider that a 0.001% margin is enough
         lNumFailed += 1
         Log("TestOptionCurves: Breakeven Line doesn't stop at entry stock price ")

         If bErrorOnFailure = True Then
            Err.Raise(-1, "TestOptionCurves", "Breakeven Line doesn't stop at entry stock price ")
         End If
         Exit Sub
      End If

   End Sub

   ''' <summary>
   ''' For BreakEven, returns the indices of curves whose OptionCurveValue equals fEntryPrice
   ''' exactly, as a Single equality with no tolerance. The other curve kinds return an empty list.
   ''' </summary>
   Private Shared Function FindSeeds(nType As enuOptionCurves, oCalc As CCalc_OptionPLCurves, fEntryPrice As Single) As ArrayList

      Dim nCount As Integer
      Dim lSeeds As New ArrayList
      Select Case nType
         Case enuOptionCurves.BreakEven
            For nCount = 0 To oCalc.NumArrays - 1
               If fEntryPrice = oCalc.OptionCurveValue(nCount) Then
                  lSeeds.Add(nCount)
               End If
            Next nCount
         Case enuOptionCurves.Loss100
      End Select
      Return lSeeds

   End Function

   ''' <summary>
   ''' Timing run. Fetches the daily series of a fixed stock symbol and takes the record 50 from the
   ''' end. It then calls OptionPrice 11 times for each of 10001 outer iterations and logs the
   ''' elapsed time. Only a missing series or empty data counts as a failure; the prices themselves
   ''' are not checked.
   ''' </summary>
   Public Sub TestOptionPrices(oTestOT As DrasaDex.IOTTesting, bErrorOnFailure As Boolean, ByRef lNumTests As Integer, ByRef lNumFailed As Integer)
      '************************************************************************************
      'Purpose:
      '       Need to optimize.
      '       to test things you need to see how fast it runs, at least once.
      '          this function was done to help me find out which version of the code
      '          was optimized.
      '************************************************************************************
      Dim lErr As Integer
      Dim sErrDesc As String = String.Empty

      Try
         Dim dExDate As Date
         Dim dExDate1 As Date
         Dim fPricePaid As Single
         Dim fOPriceExDate As Single
         Dim fStrike As Single
         Dim fOPriceExDate1 As Single
         Dim nDelta As Integer


         Dim sSymbol As String = "DELL"
         Dim sExchange As String = "NASDAQ"
         Dim oResult As CRTData = goDataServer.GetReference(sSymbol, "US", sExchange, enuSymbolType.enuSymbolTypeStock, Nothing)
         ' OrElse stops DPObject from being called when no reference was returned.
         If oResult Is Nothing OrElse oResult.DPObject(enuPeriodicity.enuPeriodDaily, 1).NumRec = 0 Then
            lNumFailed += 1
            Log("TestOptionCurves No DP Created or No Data for '" & sSymbol & "'")

            If bErrorOnFailure = True Then
               Err.Raise(-1, "TestOptionPrices", "No DP created or no Data")
            End If
            Exit Sub
         End If

         lNumTests += 1

         'LOOK FOR DP
         Dim oDP As CDP = CType(oResult.DPObject(enuPeriodicity.enuPeriodDaily, 1), CDP)

         ' The series needs at least 50 records; with 300 records nDelta is 250, and with exactly
         ' 50 it is 0.
         nDelta = oDP.NumRec - 50
         dExDate1 = oDP.Date(nDelta)
         ' The expiry date is set 21 days after the chosen record's date.
         dExDate = dExDate1.AddDays(21)
         fPricePaid = oDP.ArrClose()(nDelta)
         ' The strike is the paid price with its fraction dropped, plus 1.8; for example, 37.6
         ' gives 38.8.
         fStrike = Fix(fPricePaid) + 1.8F

         Dim dNow As Date = Now()
         ' 0 To 10000 and 0 To 10 give 10001 x 11 = 110011 OptionPrice calls.
         For lErr = 0 To 10000
            For lIndex As Integer = 0 To 10
               ' The underlying price rises from the paid price in steps of 0.5, reaching +5.0 at
               ' lIndex 10.
               fOPriceExDate = fPricePaid + (lIndex * 0.5F)
               fOPriceExDate1 = oDP.OptionData.OptionPrice(dExDate1, True, fStrike, dExDate, fOPriceExDate)
            Next
         Next lErr
         ' Wall-clock span measured from Now, so other work on the machine is included in the
         ' logged time.
         Dim lElapsed As TimeSpan = Now().Subtract(dNow)
         Log("Option Prices: " & lElapsed.ToString)                    '1000 x 10 [40s], 100000 x 10 [1,09 m]
      Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sErrDesc)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sErrDesc, False)
      End Try

   End Sub

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
