' Shows a modal settings dialog for the hot strategy finder and hands the edited settings back to
' the caller. Initialize builds an in-memory strategy table, binds a grid to a sorted and filtered
' view of it, and then loads the incoming settings into the controls. The exit-type and
' optimization option groups filter which strategies the grid shows, and the mechanical check box
' can force and lock both groups. When OK is pressed, ValidateInput must pass before the dialog
' returns OK. The caller then calls GetValues, which reads the controls back into a settings
' structure and returns the same strategy table, with its Test flags.
Option Strict On
Option Explicit On

Friend Class frmHotStrategyFinderSettings
       Inherits DrasaDex.frmBase


       ''' <summary>
       ''' Holds one row per strategy, with columns Test (checked for testing), Strategy (name, the
       ''' primary key), MechanicalExits and NonOptimized. GetValues returns this same object, so
       ''' edits made in the grid reach the caller.
       ''' </summary>
       Private mdtStrategies As System.Data.DataTable
       ''' <summary>
       ''' Is the view the grid is bound to, sorted by name. Its RowFilter is built from the two
       ''' option groups only, without the Test condition, so the grid lists both checked and
       ''' unchecked strategies that match.
       ''' </summary>
       Private mdvStrategies As System.Data.DataView

       ''' <summary>
       ''' Wraps the strategy grid with simple multi-select behaviour and one-row paging.
       ''' </summary>
       Private moGridStrategies As OTUtility2016.CGrid

       ''' <summary>
       ''' Is created in code rather than by the designer, and InitializeNSComponents puts it in the
       ''' slot that the label lblctlCmbPC marks on the form.
       ''' </summary>
       Dim ctlCmbPC As New OTUtility2016.ctlCmbPC

       ''' <summary>
       ''' Copies the placeholder label's parent, anchor, size, location, dock and tab index so the
       ''' combo takes the label's place in the layout. Parent is set first so the control joins the
       ''' same container before it is positioned.
       ''' </summary>
       Protected Overrides Sub InitializeNSComponents()
           CType(ctlCmbPC, Control).Parent = lblctlCmbPC.Parent
           CType(ctlCmbPC, Control).Name = "ctlCmbPC"
           CType(ctlCmbPC, Control).Anchor = lblctlCmbPC.Anchor
           CType(ctlCmbPC, Control).Size = lblctlCmbPC.Size
           CType(ctlCmbPC, Control).Location = lblctlCmbPC.Location
           CType(ctlCmbPC, Control).Dock = lblctlCmbPC.Dock
           CType(ctlCmbPC, Control).TabIndex = lblctlCmbPC.TabIndex
       End Sub

       ''' <summary>
       ''' Sets every caption and tooltip through the TL localization call, so each visible string
       ''' passes through translation.
       ''' </summary>
       Protected Overrides Sub TranslateForm()
           Text = DrasaDex.modLocalize.TL("Strategy Finder Settings")

           tpSettings.Text = DrasaDex.modLocalize.TL("Settings")
           fraEvaluationPeriod.Text = DrasaDex.modLocalize.TL("Evaluation Period:")
           optBackTest.Text = DrasaDex.modLocalize.TL("Back Test")
           optForwardTest.Text = DrasaDex.modLocalize.TL("Forward Test")
           optBothBTFT.Text = DrasaDex.modLocalize.TL("Both")

           fraTradesToEvaluate.Text = DrasaDex.modLocalize.TL("Trades to Evaluate:")
           optLongs.Text = DrasaDex.modLocalize.TL("Longs")
           optShorts.Text = DrasaDex.modLocalize.TL("Shorts")
           optBothLS.Text = DrasaDex.modLocalize.TL("Both")

           fraRunStrategies.Text = DrasaDex.modLocalize.TL("Run Strategies On:")
           optCurrentList.Text = DrasaDex.modLocalize.TL("Current List")
           optAllLists.Text = DrasaDex.modLocalize.TL("All Lists in this Profile")

           lblTestSegments.Text = DrasaDex.modLocalize.TL("Number of Test Segments:")
           ' Passes 12 as the value for the (%1) placeholder, so this label is text only. The
           ' limit that is actually enforced is the up-down control's own Maximum, which
           ' nudTestBins_KeyUp applies.
           lblSegmentMax.Text = DrasaDex.modLocalize.TL("Maximum of (%1)", 12)

           lblTimeFrame.Text = DrasaDex.modLocalize.TL("Timeframe:")
           lblRankBy.Text = DrasaDex.modLocalize.TL("Rank Strategies By:")
           lblAutoPlot.Text = DrasaDex.modLocalize.TL("Automatically Plot Top:")
           lblStrategies.Text = DrasaDex.modLocalize.TL("Strategies")

           tpStrategies.Text = DrasaDex.modLocalize.TL("Strategies")
           fraStrategyExitType.Text = DrasaDex.modLocalize.TL("Strategy Type:")
           optReversalExits.Text = DrasaDex.modLocalize.TL("Market Reversals")
           optMechanicalExits.Text = DrasaDex.modLocalize.TL("Standard Exits")
           optBothExits.Text = DrasaDex.modLocalize.TL("Both")
           fraStrategyOptimization.Text = DrasaDex.modLocalize.TL("Strategy Optimization")

           optOptimized.Text = DrasaDex.modLocalize.TL("Optimized")
           optNonOptimized.Text = DrasaDex.modLocalize.TL("Non-Optimized")
           optBothOptimized.Text = DrasaDex.modLocalize.TL("Both")

           cmdCancel.Text = DrasaDex.modLocalize.TL("&Cancel")
           cmdOK.Text = DrasaDex.modLocalize.TL("&Ok")

           ttMain.SetToolTip(optBackTest, DrasaDex.modLocalize.TL("Evaluate trades on the in the Back Test."))
           ttMain.SetToolTip(optForwardTest, DrasaDex.modLocalize.TL("Evaluate trades on the in the Forward Test."))
           ttMain.SetToolTip(optBothBTFT, DrasaDex.modLocalize.TL("Evaluate trades both in the Back Test and Forward Test."))

           ttMain.SetToolTip(optLongs, DrasaDex.modLocalize.TL("Evaluate only long trades."))
           ttMain.SetToolTip(optShorts, DrasaDex.modLocalize.TL("Evaluate only short trades."))
           ttMain.SetToolTip(optBothLS, DrasaDex.modLocalize.TL("Evaluate both short and long trades."))

           ttMain.SetToolTip(optCurrentList, DrasaDex.modLocalize.TL("Run strategies against current list only."))
           ttMain.SetToolTip(optAllLists, DrasaDex.modLocalize.TL("Run strategies against all lists in the profile."))

           ttMain.SetToolTip(nudTestBins, DrasaDex.modLocalize.TL("The number of test segments to use for ranking."))
           ttMain.SetToolTip(cmbRankBy, DrasaDex.modLocalize.TL("The statistic to rank strategies by."))
           ttMain.SetToolTip(txtNumPlot, DrasaDex.modLocalize.TL("The number of the top plots to show."))

           ttMain.SetToolTip(optMechanicalExits, DrasaDex.modLocalize.TL("Display strategies using only mechanical exits."))
           ttMain.SetToolTip(optReversalExits, DrasaDex.modLocalize.TL("Display strategies using only Next Pivot Point exits."))
           ttMain.SetToolTip(optBothExits, DrasaDex.modLocalize.TL("Display strategies using either mechanical or Next Pivot Point exits."))

           ttMain.SetToolTip(optNonOptimized, DrasaDex.modLocalize.TL("Display strategies using no optimization."))
           ttMain.SetToolTip(optOptimized, DrasaDex.modLocalize.TL("Display strategies using optimization."))
           ttMain.SetToolTip(optBothOptimized, DrasaDex.modLocalize.TL("Display strategies using no optimization or optimization."))

           ttMain.SetToolTip(tdbStrategies, DrasaDex.modLocalize.TL("The list of possible Strategies to test meeting the criteria above."))

           ttMain.SetToolTip(cmdCancel, DrasaDex.modLocalize.TL("Cancel any changes made."))
           ttMain.SetToolTip(cmdOK, DrasaDex.modLocalize.TL("Accept any changes made."))
       End Sub

       ''' <summary>
       ''' Runs for every option in both filter groups, so one click fires it twice: once for the
       ''' option being cleared and once for the option being set. It rebuilds the filter from the
       ''' current state of the controls each time, so the final filter is the same either way. It
       ''' also fires while SetSettings sets the options, after InitializeData has created the view.
       ''' </summary>
       Private Sub StrategyFilter_Changed(sender As Object, e As System.EventArgs) Handles optMechanicalExits.CheckedChanged, optReversalExits.CheckedChanged, optBothExits.CheckedChanged, optNonOptimized.CheckedChanged, optOptimized.CheckedChanged, optBothOptimized.CheckedChanged
           Dim sError As String = String.Empty

           Try
               ' Variables.
               Dim nStrategyExitType As DrasaDex.enuStrategyExitType
               Dim nStrategyOptimizationType As DrasaDex.enuStrategyOptimizationType

               ' Reads which exit-type and optimization options are checked.
               GetStrategyFilter(nStrategyExitType, nStrategyOptimizationType)

               ' And apply it.
               mdvStrategies.RowFilter = GetStrategyRowFilter(nStrategyExitType, nStrategyOptimizationType, False)


           Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
               ' The exception filter fills sError with native exception details before this
               ' handler runs, and those details are appended to the logged stack trace.
               DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
           End Try
       End Sub

       ''' <summary>
       ''' Lets through only digits, backspace and period when typing into the plot count box. This
       ''' filter covers keystrokes only, so ValidateInput still checks the final text before the
       ''' dialog is accepted.
       ''' </summary>
       Private Sub txtNumPlot_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumPlot.KeyPress
           Dim sError As String = String.Empty

           Try
               ' Ensure it is not just whitespace or nonnumeric
               If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
                   If Asc(e.KeyChar) <> 8 And Asc(e.KeyChar) <> 46 Then
                       e.Handled = True
                   End If
               End If

           Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
               DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
           End Try
       End Sub


       ''' <summary>
       ''' When checked, forces Standard Exits plus Non-Optimized and disables all six filter
       ''' options. When cleared, resets both groups to Both and re-enables them. Each option change
       ''' fires StrategyFilter_Changed, so the grid is refiltered as a side effect.
       ''' </summary>
       Private Sub chkMechanical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkMechanical.CheckedChanged
           Dim sError As String = String.Empty

           Try
               If chkMechanical.Checked Then
                   optMechanicalExits.Checked = chkMechanical.Checked
                   optNonOptimized.Checked = chkMechanical.Checked
               Else
                   optBothExits.Checked = Not chkMechanical.Checked
                   optBothOptimized.Checked = Not chkMechanical.Checked
               End If

               optReversalExits.Enabled = Not chkMechanical.Checked
               optMechanicalExits.Enabled = Not chkMechanical.Checked
               optBothExits.Enabled = Not chkMechanical.Checked

               optOptimized.Enabled = Not chkMechanical.Checked
               optNonOptimized.Enabled = Not chkMechanical.Checked
               optBothOptimized.Enabled = Not chkMechanical.Checked
           Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
               DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
           End Try
       End Sub

       ''' <summary>
       ''' Marks the dialog as cancelled and closes it, so the caller can skip GetValues.
       ''' </summary>
       Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
           Dim sError As String = String.Empty

           Try
               ' flag; cancel pressed
               Me.DialogResult = Windows.Forms.DialogResult.Cancel

               ' Unload the form
               Me.Close()
               Exit Sub

           Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
               DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
           End Try
       End Sub

       ''' <summary>
       ''' Sets DialogResult to OK only when validation passes. On a form shown modally, that closes
       ''' the dialog. If validation fails, the reason is shown in a message box and the form stays
       ''' open for correction.
       ''' </summary>
       Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
           Dim sError As String = String.Empty

           Try
               ' Variables
               Dim sMessage As String = Nothing

               ' Validate the input.  
               If ValidateInput(sMessage) Then
                   ' Return where the input is valid
                   Me.DialogResult = Windows.Forms.DialogResult.OK
                   Exit Sub
               End If

               MsgBox(sMessage, MsgBoxStyle.Information, DrasaDex.modLocalize.TL("Incorrect Strategy Finder Settings"))
               Exit Sub

           Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
               DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
           End Try
       End Sub

       ''' <summary>
       ''' Clamps the segment count to the control's Maximum after each key release.
       ''' </summary>
       Private Sub nudTestBins_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles nudTestBins.KeyUp
           Dim sError As String = String.Empty

           Try
               If nudTestBins.Value > nudTestBins.Maximum Then nudTestBins.Value = nudTestBins.Maximum

           Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
               DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
           End Try
       End Sub

       ''' <summary>
       ''' Must be called before the form is shown. InitializeData has to run first because
       ''' InitializeGrid binds to mdvStrategies, and SetSettings then fills the table and sets the
       ''' initial filter. abStrategySelected is read with the same index as atStrategyRecs.
       ''' </summary>
       Friend Sub Initialize(ByVal atStrategyRecs() As DrasaDex.TypeStrategyRecord, ByVal abStrategySelected() As Boolean, ByVal asRankBy() As String, ByVal aoPeriods() As OTUtility2016.CPeriod, ByVal tSettings As DrasaDex.TypeHotStrategyFinderSettings, ByVal oIni As OTUtility2016.CIni)

           InitializeData()

           InitializeGrid(oIni)
           SetSettings(atStrategyRecs, abStrategySelected, asRankBy, aoPeriods, tSettings)

       End Sub

       ''' <summary>
       ''' Reads the controls into tSettings and returns a reference to the live strategy table,
       ''' including the Test flags the user changed in the grid.
       ''' </summary>
       Friend Sub GetValues(ByRef tSettings As DrasaDex.TypeHotStrategyFinderSettings, ByRef dtStrategies As System.Data.DataTable)

           GetSettings(tSettings)

           dtStrategies = mdtStrategies
       End Sub

       ''' <summary>
       ''' Builds the empty strategy table and its sorted view. Because Strategy is the primary key,
       ''' adding two records with the same name makes Rows.Add throw a constraint exception.
       ''' </summary>
       Private Sub InitializeData()

           ' Variables
           Dim aoTempArray(0) As DataColumn

           mdtStrategies = New DataTable("Strategies")
           mdtStrategies.Columns.Add("Test", System.Type.GetType("System.Boolean"))
           mdtStrategies.Columns.Add("Strategy", System.Type.GetType("System.String"))
           mdtStrategies.Columns.Add("MechanicalExits", System.Type.GetType("System.Boolean"))
           mdtStrategies.Columns.Add("NonOptimized", System.Type.GetType("System.Boolean"))

           ' PrimaryKey takes an array of columns, so the single key column is wrapped in a
           ' one-element array.
           aoTempArray(0) = mdtStrategies.Columns("Strategy")
           mdtStrategies.PrimaryKey = aoTempArray

           mdvStrategies = New DataView(mdtStrategies)
           mdvStrategies.Sort = "[Strategy] Asc"

       End Sub

       ''' <summary>
       ''' Sets up the strategy grid from the ini settings and binds it to the filtered, sorted
       ''' view.
       ''' </summary>
       Private Sub InitializeGrid(ByVal oINI As OTUtility2016.CIni)

           ' Grid Column Template
           Dim anGridWidthArray() As Integer = {40, 100}

           ' Initialize the grid and set the customized columns visibility.
           OTUtility2016.CGrid.InitGrid(tdbStrategies)
           ' Hands the ini object and the default widths 40 and 100 to LoadGrid together.
           OTUtility2016.CGrid.LoadGrid(oINI, tdbStrategies, anGridWidthArray)

           ' Instantiate Strategy grid object
           moGridStrategies = New OTUtility2016.CGrid(Me.tdbStrategies, OTUtility2016.CGrid.enuMultiSelect.Simple, True)
           moGridStrategies.PageOneRow = True

           Me.tdbStrategies.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.NoMarquee

           ' Lock the name column
           tdbStrategies.Splits(0).DisplayColumns("Strategy").Locked = True

           ' Don't let them do column selects do this.      
           Me.tdbStrategies.AllowColSelect = False

           ' Bind the grid to the strategy dataview
           Me.tdbStrategies.SetDataBinding(mdvStrategies, "", True)

       End Sub

       ''' <summary>
       ''' Copies tSettings into the controls. The option groups are set before chkMechanical, so
       ''' its handler sees the loaded state. The strategy rows are added next, and the view filter
       ''' is applied last from the stored types.
       ''' </summary>
       Private Sub SetSettings(ByVal atStrategyRecs() As DrasaDex.TypeStrategyRecord, ByVal abStrategySelected() As Boolean, ByVal asRankBy() As String, ByVal aoPeriods() As OTUtility2016.CPeriod, ByVal tSettings As DrasaDex.TypeHotStrategyFinderSettings)

           ' Variables
           Dim nIndex As Integer

           ' Run Strategies On
           optCurrentList.Checked = tSettings.nList = DrasaDex.enuListRunOptions.enuCurrentList
           optAllLists.Checked = tSettings.nList = DrasaDex.enuListRunOptions.enuAllListsInProfile

           ' Evaluate these trades in:
           optBackTest.Checked = tSettings.nTestPeriod = DrasaDex.enuSimulationPeriod.enuBackTest
           optForwardTest.Checked = tSettings.nTestPeriod = DrasaDex.enuSimulationPeriod.enuForwardTest
           ' The Both option is stored as enuBoth.
           optBothBTFT.Checked = tSettings.nTestPeriod = DrasaDex.enuSimulationPeriod.enuBoth

           ' Trades to Evaluate
           optLongs.Checked = tSettings.nTradeType = DrasaDex.enuTradeTypes.enuLongs
           optShorts.Checked = tSettings.nTradeType = DrasaDex.enuTradeTypes.enuShorts
           ' Both is stored as the two trade-type flags combined with Or, so it only matches when
           ' both flags are set. GetSettings writes the same combined value back.
           optBothLS.Checked = tSettings.nTradeType = (DrasaDex.enuTradeTypes.enuShorts Or DrasaDex.enuTradeTypes.enuLongs)

           ' Number of Test Segments
           nudTestBins.Value = CDec(tSettings.nNumBins)

           ' Need periodicities and compressions
           For nIndex = 0 To aoPeriods.Length - 1
               ctlCmbPC.Add(aoPeriods(nIndex))
           Next nIndex
           ' Selects the stored periodicity and compression among the periods just added.
           ctlCmbPC.PeriodicityCompression(tSettings.nPeriodicity, tSettings.nCompression)

           ' Rank By
           For nIndex = 0 To asRankBy.Length - 1
               cmbRankBy.Items.Add(asRankBy(nIndex))
           Next nIndex

           ' Check Object Validity
           If cmbRankBy.Items.Contains(tSettings.sRankBy) Then
               cmbRankBy.SelectedIndex = cmbRankBy.Items.IndexOf(tSettings.sRankBy)
           Else
               cmbRankBy.SelectedIndex = 0
           End If

           ' Auto Plot Top
           txtNumPlot.Text = tSettings.nPlotTop.ToString

           '''' Strategy Type
           optMechanicalExits.Checked = tSettings.nStrategyExitType = DrasaDex.enuStrategyExitType.enuMechanical
           optReversalExits.Checked = tSettings.nStrategyExitType = DrasaDex.enuStrategyExitType.enuNextPivotPoint
           optBothExits.Checked = tSettings.nStrategyExitType = DrasaDex.enuStrategyExitType.enuAny

           '''' Strategy Optimization
           optNonOptimized.Checked = tSettings.nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuNonOptimized
           optOptimized.Checked = tSettings.nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuOptimized
           optBothOptimized.Checked = tSettings.nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuAny


           '''' Strategies
           chkMechanical.Checked = (optMechanicalExits.Checked And optNonOptimized.Checked)

           ' Need to put the strategy and tests in the grid
           AddStrategies(atStrategyRecs, abStrategySelected, tSettings.asStrategiesToTest)

           ' Filter Strategy List as it gets initially done.
           mdvStrategies.RowFilter = GetStrategyRowFilter(tSettings.nStrategyExitType, tSettings.nStrategyOptimizationType, False)

       End Sub

       ''' <summary>
       ''' Writes the control state into tSettings. Each Select Case True takes the first checked
       ''' option in its group, and if no option in a group is checked, that field keeps the value
       ''' it came in with.
       ''' </summary>
       Private Sub GetSettings(ByRef tSettings As DrasaDex.TypeHotStrategyFinderSettings)

           ' Variables
           Dim dvTempView As System.Data.DataView
           Dim nIndex As Integer

           ' Run Strategies On
           Select Case True
               Case optCurrentList.Checked
                   tSettings.nList = DrasaDex.enuListRunOptions.enuCurrentList
               Case optAllLists.Checked
                   tSettings.nList = DrasaDex.enuListRunOptions.enuAllListsInProfile
           End Select

           ' Evaluate these trades in:
           Select Case True
               Case optBackTest.Checked
                   tSettings.nTestPeriod = DrasaDex.enuSimulationPeriod.enuBackTest
               Case optForwardTest.Checked
                   tSettings.nTestPeriod = DrasaDex.enuSimulationPeriod.enuForwardTest
               Case optBothBTFT.Checked
                   tSettings.nTestPeriod = DrasaDex.enuSimulationPeriod.enuBoth
           End Select

           ' Trades to Evaluate
           Select Case True
               Case optLongs.Checked
                   tSettings.nTradeType = DrasaDex.enuTradeTypes.enuLongs
               Case optShorts.Checked
                   tSettings.nTradeType = DrasaDex.enuTradeTypes.enuShorts
               Case optBothLS.Checked
                   tSettings.nTradeType = DrasaDex.enuTradeTypes.enuShorts Or DrasaDex.enuTradeTypes.enuLongs
           End Select

           ' Number of Test Segments
           tSettings.nNumBins = CType(nudTestBins.Value, Integer)

           ' Need periodicities and compressions
           tSettings.nPeriodicity = ctlCmbPC.Periodicity
           tSettings.nCompression = ctlCmbPC.Compression

           ' Rank By
           tSettings.sRankBy = CStr(cmbRankBy.Items(cmbRankBy.SelectedIndex))

           ' Auto Plot Top
           tSettings.nPlotTop = CInt(txtNumPlot.Text)

           '''' Strategy Type
           Select Case True
               Case optMechanicalExits.Checked
                   tSettings.nStrategyExitType = DrasaDex.enuStrategyExitType.enuMechanical
               Case optReversalExits.Checked
                   tSettings.nStrategyExitType = DrasaDex.enuStrategyExitType.enuNextPivotPoint
               Case optBothExits.Checked
                   tSettings.nStrategyExitType = DrasaDex.enuStrategyExitType.enuAny
           End Select

           '''' Strategy Optimization
           Select Case True
               Case optNonOptimized.Checked
                   tSettings.nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuNonOptimized
               Case optOptimized.Checked
                   tSettings.nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuOptimized
               Case optBothOptimized.Checked
                   tSettings.nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuAny
           End Select


           '''' Strategy List - based on what they just entered in above
           dvTempView = New System.Data.DataView(mdtStrategies)
           dvTempView.RowFilter = GetStrategyRowFilter(tSettings.nStrategyExitType, tSettings.nStrategyOptimizationType, True)

           ' Get Strategies to Test
           tSettings.nNumStrategiesToTest = dvTempView.Count
           ' A count of zero gives ReDim an upper bound of -1, which produces an empty array.
           ReDim tSettings.asStrategiesToTest(tSettings.nNumStrategiesToTest - 1)
           For nIndex = 0 To tSettings.nNumStrategiesToTest - 1
               tSettings.asStrategiesToTest(nIndex) = CStr(dvTempView.Item(nIndex).Item("Strategy"))
           Next nIndex

       End Sub

       ''' <summary>
       ''' Adds one table row per strategy record. abStrategySelected must have an entry for each
       ''' index of atStrategyRecs.
       ''' </summary>
       Private Sub AddStrategies(ByVal atStrategyRecs() As DrasaDex.TypeStrategyRecord, ByVal abStrategySelected() As Boolean, ByVal asStrategiesToTest() As String)

           ' Variables
           Dim nIndex As Integer
           Dim drNewStrategyRow As DataRow

           ' Make sure our incoming arrays are proper something vs nothing
           If asStrategiesToTest Is Nothing Then ReDim asStrategiesToTest(0)

           ' Go through the passed strategy rec array and add it
           For nIndex = 0 To atStrategyRecs.Length - 1

               drNewStrategyRow = mdtStrategies.NewRow()
               ' Uses Or rather than OrElse, so both the name lookup and the selected flag are
               ' evaluated for every row.
               drNewStrategyRow.Item("Test") = (Array.IndexOf(asStrategiesToTest, atStrategyRecs(nIndex).sName) >= 0) Or abStrategySelected(nIndex)        ' Either they are in the strategy test array OR the passed strategy selected 
               drNewStrategyRow.Item("Strategy") = atStrategyRecs(nIndex).sName
               drNewStrategyRow.Item("MechanicalExits") = atStrategyRecs(nIndex).bMechanicalExits
               drNewStrategyRow.Item("NonOptimized") = atStrategyRecs(nIndex).bNonOptimized
               mdtStrategies.Rows.Add(drNewStrategyRow)
           Next nIndex

       End Sub

       ''' <summary>
       ''' Checks the current controls rather than tSettings, and on failure returns False with a
       ''' localized message in sError. It requires at least one checked strategy that passes the
       ''' current filters, and a positive whole plot count.
       ''' </summary>
       Private Function ValidateInput(ByRef sError As String) As Boolean

           ' Variables
           Dim dvTempView As System.Data.DataView
           Dim nStrategyExitType As DrasaDex.enuStrategyExitType
           Dim nStrategyOptimizationType As DrasaDex.enuStrategyOptimizationType

           ' Get a temporary data view for test
           dvTempView = New System.Data.DataView(mdtStrategies)

           ' Get the filters
           GetStrategyFilter(nStrategyExitType, nStrategyOptimizationType)

           ' Apply the strategy filter as well
           dvTempView.RowFilter = GetStrategyRowFilter(nStrategyExitType, nStrategyOptimizationType, True)

           ' Determine if there are entries
           If dvTempView.Count <= 0 Then
               sError = DrasaDex.modLocalize.TL("You must have at least (%1) strategy selected to test.", 1)
               Return False
           End If

           '''' Auto Plot Top
           If Not IsNumeric(txtNumPlot.Text) OrElse CInt(txtNumPlot.Text) <= 0 Then
               sError = DrasaDex.modLocalize.TL("You must have at least (%1) top strategy to plot.", 1)
               Return False
           End If

           ' Valid
           Return True
       End Function

       ''' <summary>
       ''' Turns the checked options into the two filter values returned through ByRef. If no option
       ''' in a group is checked, that variable keeps whatever value the caller passed in.
       ''' </summary>
       Private Sub GetStrategyFilter(ByRef nStrategyExitType As DrasaDex.enuStrategyExitType, ByRef nStrategyOptimizationType As DrasaDex.enuStrategyOptimizationType)

           ' Where strategy type is concerned
           Select Case True
               Case optMechanicalExits.Checked
                   nStrategyExitType = DrasaDex.enuStrategyExitType.enuMechanical
               Case optReversalExits.Checked
                   nStrategyExitType = DrasaDex.enuStrategyExitType.enuNextPivotPoint
               Case optBothExits.Checked
                   nStrategyExitType = DrasaDex.enuStrategyExitType.enuAny
           End Select

           '''' Strategy Optimization
           Select Case True
               Case optNonOptimized.Checked
                   nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuNonOptimized
               Case optOptimized.Checked
                   nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuOptimized
               Case optBothOptimized.Checked
                   nStrategyOptimizationType = DrasaDex.enuStrategyOptimizationType.enuAny
           End Select

       End Sub

       ''' <summary>
       ''' Builds a DataView RowFilter expression from the two filter types. Unrecognised values are
       ''' treated like Any and add no condition, and bTest adds a condition that the row is
       ''' checked. For example, Mechanical plus Optimized with bTest True gives "[MechanicalExits]
       ''' = True AND [NonOptimized] = False And [Test] = True", while Any plus Any with bTest False
       ''' gives an empty filter that shows every row.
       ''' </summary>
       Private Function GetStrategyRowFilter(ByVal nStrategyExitType As DrasaDex.enuStrategyExitType, ByVal nStrategyOptimizationType As DrasaDex.enuStrategyOptimizationType, ByVal bTest As Boolean) As String

           ' Variables
           Dim sStrategyExitRowFilter As String
           Dim sStrategyOptimizationRowFilter As String

           Select Case nStrategyExitType
               Case DrasaDex.enuStrategyExitType.enuAny
                   sStrategyExitRowFilter = ""
               Case DrasaDex.enuStrategyExitType.enuMechanical
                   sStrategyExitRowFilter = "[MechanicalExits] = True"
               Case DrasaDex.enuStrategyExitType.enuNextPivotPoint
                   sStrategyExitRowFilter = "[MechanicalExits] = False"

               Case Else
                   sStrategyExitRowFilter = ""

           End Select

           Select Case nStrategyOptimizationType
               Case DrasaDex.enuStrategyOptimizationType.enuAny
                   sStrategyOptimizationRowFilter = ""
               Case DrasaDex.enuStrategyOptimizationType.enuNonOptimized
                   sStrategyOptimizationRowFilter = "[NonOptimized] = True"
               Case DrasaDex.enuStrategyOptimizationType.enuOptimized
                   sStrategyOptimizationRowFilter = "[NonOptimized] = False"

               Case Else
                   sStrategyOptimizationRowFilter = ""

           End Select

           ' Select Case True takes the first case that holds, so the combined form is tried
           ' before either single condition.
           Select Case True
               Case (sStrategyExitRowFilter.Length > 0) And (sStrategyOptimizationRowFilter.Length > 0)
                   GetStrategyRowFilter = sStrategyExitRowFilter & " AND " & sStrategyOptimizationRowFilter
               Case sStrategyExitRowFilter.Length > 0
                   GetStrategyRowFilter = sStrategyExitRowFilter
               Case sStrategyOptimizationRowFilter.Length > 0
                   GetStrategyRowFilter = sStrategyOptimizationRowFilter
               Case Else
                   GetStrategyRowFilter = ""
           End Select

           ' Only ValidateInput and GetSettings pass True; the grid's filter never includes the
           ' Test condition.
           If bTest Then
               If GetStrategyRowFilter.Length > 0 Then
                   GetStrategyRowFilter = GetStrategyRowFilter & " And [Test] = True"
               Else
                   GetStrategyRowFilter = "[Test] = True"
               End If
           End If

           ' The function name has been used as the result variable throughout, and its final
           ' value is returned here.
           Return GetStrategyRowFilter
       End Function

   End Class
