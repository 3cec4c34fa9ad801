''' <summary>
''' Hosts a toolbar that shows and edits how many bars a chart displays. It has a button captioned
''' with the current count, and a horizontal and a vertical scroll bar that carry the same value.
''' The owner calls Initialize to set the allowed range and SetPeriods to show a value, and both
''' raise mbUser while they write to the controls so the resulting events are not sent back out.
''' User changes travel the other way: a scroll bar's ValueChanged, or a number typed into the
''' dialog opened by the button, goes to goToolbarExecute.ChartPeriodsSetPeriods. LargeScroll widens
''' the page-click step of both scroll bars.
''' </summary>
Friend Class frmTBChartPeriods
    Inherits OTToolbars2016.frmTBBase

    '************************************************************************************************
    ' Declarations
    '************************************************************************************************

    Friend Shared TOOLBARNAME As String = "Chart Periods"

    '************************************************************************************************
    ' Constructor
    '************************************************************************************************
    Public Sub New()
        InitializeComponent()
    End Sub

    '************************************************************************************************
    ' Toolbar Interface
    '************************************************************************************************

    Public Overrides ReadOnly Property TBName As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        ' The description label is handed to the base class, and the layout below places it only
        ' in the icon-and-text horizontal layout.
        SetDescriptionLabel(lblDescription)

        ' Icon-only horizontal puts the button at 0 with width 4 and the horizontal scroll bar
        ' right after it at 4. Both vertical layouts use only the vertical scroll bar.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.cmdPeriods, 0, 0, 4, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.hscPeriods, 4, 0, 10, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.vscPeriods, 0, 0, 2, 8)

        'Large 
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.lblDescription, 0, 0, 4, 2)
        ' With text, the label takes the first 4 units, which shifts the button to 4 and the
        ' scroll bar to 8.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.cmdPeriods, 4, 0, 4, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.hscPeriods, 8, 0, 10, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.vscPeriods, 0, 0, 2, 8)

        moToolBar.Allow(DrasaDex.enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(DrasaDex.enuMode.REMOTE_MODE, "RTB")
        ' GAME_MODE gets "TB" rather than the "RTB" given to the other modes.
        moToolBar.Allow(DrasaDex.enuMode.GAME_MODE, "TB")
        moToolBar.Allow(DrasaDex.enuMode.LAB_MODE, "RTB")
        ' AUTO_MODE is allowed here, though not on the Chart Options toolbar.
        moToolBar.Allow(DrasaDex.enuMode.AUTO_MODE, "RTB")

        moToolBar.Allow(DrasaDex.enuMode.SIMULATION_MODE, "RTB")
    End Sub

    ''' <summary>
    ''' All three value controls follow the menu state together, and the description label is left
    ''' as it is.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdPeriods.Enabled = bEnabled
        hscPeriods.Enabled = bEnabled
        vscPeriods.Enabled = bEnabled
    End Sub

    Public Overrides Sub ResizeTB()
    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As DrasaDex.enuMode)
    End Sub

    Protected Overrides Sub TranslateForm()

        lblDescription.Text = DrasaDex.modLocalize.TL("Chart\nPeriods")

        ' The three value controls share one localized string in their Tag.
        hscPeriods.Tag = DrasaDex.modLocalize.TL("Select the number of bars shown in charts.")
        vscPeriods.Tag = DrasaDex.modLocalize.TL("Select the number of bars shown in charts.")
        cmdPeriods.Tag = DrasaDex.modLocalize.TL("Select the number of bars shown in charts.")
    End Sub

    ''' <summary>
    ''' True while this class writes to the scroll bars itself. The ValueChanged handlers and
    ''' LargeScroll return early while it is set, so programmatic updates are not reported to
    ''' goToolbarExecute.
    ''' </summary>
    Private mbUser As Boolean

    ''' <summary>
    ''' Sets the same range on both scroll bars. Call it before SetPeriods, whose clamp reads these
    ''' limits. Changing Minimum or Maximum can move a scroll bar's Value and fire ValueChanged,
    ''' which mbUser suppresses here.
    ''' </summary>
    Public Sub Initialize(ByVal nPeriodsMin As Integer, ByVal nPeriodsMax As Integer)
        mbUser = True
        hscPeriods.Minimum = nPeriodsMin
        hscPeriods.Maximum = nPeriodsMax
        vscPeriods.Minimum = nPeriodsMin
        vscPeriods.Maximum = nPeriodsMax
        mbUser = False
    End Sub

    ''' <summary>
    ''' Clamps to the horizontal bar's range, then writes the value to both bars and to the button
    ''' caption. For example, with a range of 10 to 500, an input of 5 shows 10 and 900 shows 500.
    ''' Nothing is sent to goToolbarExecute, so callers that need that must do it themselves, as
    ''' cmdPeriods_Click does.
    ''' </summary>
    Public Sub SetPeriods(ByVal nPeriods As Integer)
        mbUser = True
        If nPeriods < hscPeriods.Minimum Then nPeriods = hscPeriods.Minimum
        If nPeriods > hscPeriods.Maximum Then nPeriods = hscPeriods.Maximum
        hscPeriods.Value = nPeriods
        vscPeriods.Value = nPeriods
        cmdPeriods.Text = nPeriods.ToString
        ' Refresh repaints the new caption at once instead of waiting for the next paint.
        cmdPeriods.Refresh()
        mbUser = False
    End Sub

    Private Sub cmdPeriods_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPeriods.Click
        Dim sNativeStackInfo As String = String.Empty

        Try

            Dim oFormInput As New frmUserInput
            Dim nNumber As Integer
            Dim sData As String
            Dim sMsg As String

            HideFocus()
            ' The dialog starts with the current horizontal bar value as its default text.
            oFormInput.Initialize(DrasaDex.modLocalize.TL("Chart Periods"), DrasaDex.modLocalize.TL("Periods:"), hscPeriods.Value.ToString)
            With oFormInput
                ' The dialog opens directly above the toolbar, because its top is this form's Top
                ' minus the dialog's own height.
                .Location = New Point(Me.Left, Me.Top - oFormInput.Height)
                ' Any result other than OK disposes the dialog and leaves the value unchanged.
                If .ShowDialog() <> System.Windows.Forms.DialogResult.OK Then .Dispose() : Exit Sub
                sData = oFormInput.GetData
                .Close()
                .Dispose()
                If sData.Length = 0 Then Exit Sub 'Dialog cancelled
                If Not IsNumeric(sData) Then
                    MsgBox(DrasaDex.modLocalize.TL("Please enter a numerical value"), MsgBoxStyle.Exclamation, DrasaDex.modLocalize.TL("Invalid value"))
                    Exit Sub
                End If
                ' CInt rounds a fractional entry, so 20.5 becomes 20 by banker's rounding. An
                ' entry too large for Integer throws, and is logged only if the filter accepts it.
                nNumber = CInt(sData)
                ' Out-of-range entries are rejected with a message naming the limits, rather than
                ' clamped as SetPeriods would do.
                If nNumber < hscPeriods.Minimum Or nNumber > hscPeriods.Maximum Then
                    sMsg = DrasaDex.modLocalize.TL("Enter a value between %1 and %2.", hscPeriods.Minimum, hscPeriods.Maximum)
                    MsgBox(sMsg, MsgBoxStyle.Exclamation, DrasaDex.modLocalize.TL("Invalid value"))
                    Exit Sub
                End If
                ' SetPeriods runs with mbUser raised, so its Value writes do not notify. The
                ' explicit call below sends the new count once.
                SetPeriods(nNumber)
                goToolbarExecute.ChartPeriodsSetPeriods(nNumber)
            End With

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            ' As in the other handlers, this runs only when FilterNativeException returns True,
            ' and the filter's string is appended to the logged stack trace.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

    Private Sub hscPeriods_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles hscPeriods.ValueChanged
        Dim sNativeStackInfo As String = String.Empty

        Try

            ' Skips changes made by Initialize or SetPeriods, so only user-driven moves are
            ' forwarded.
            If mbUser Then Exit Sub
            goToolbarExecute.ChartPeriodsSetPeriods(hscPeriods.Value)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

    Private Sub vscPeriods_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vscPeriods.ValueChanged
        Dim sNativeStackInfo As String = String.Empty

        Try

            ' Same guard as the horizontal bar; each bar reports only its own value.
            If mbUser Then Exit Sub
            goToolbarExecute.ChartPeriodsSetPeriods(vscPeriods.Value)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Scroll fires before Value is set, so adjusting e.NewValue in LargeScroll changes where the
    ''' bar lands.
    ''' </summary>
    Private Sub hscPeriods_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscPeriods.Scroll
        Dim sNativeStackInfo As String = String.Empty

        Try

            LargeScroll(e, hscPeriods.Minimum, hscPeriods.Maximum)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

    Private Sub vscPeriods_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscPeriods.Scroll
        Dim sNativeStackInfo As String = String.Empty

        Try

            LargeScroll(e, vscPeriods.Minimum, vscPeriods.Maximum)

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' NewValue already holds the position the scroll bar proposes for the page click, so the 19 is
    ''' added on top of that. For example, with a range of 10 to 500, a LargeDecrement proposal of
    ''' 25 would give 6, which is below 10, so it becomes 10. A LargeIncrement proposal of 200
    ''' becomes 219. Other scroll types pass through unchanged.
    ''' </summary>
    Private Sub LargeScroll(ByVal e As System.Windows.Forms.ScrollEventArgs, ByVal nMinimum As Integer, ByVal nMaximum As Integer)
        '------------------------------------------------------------------------------------------------
        'PURPOSE: Scrolls by a fixed large step, clamped to the Minimum and Maximum
        '------------------------------------------------------------------------------------------------
        Dim sNativeStackInfo As String = String.Empty

        Try

            ' Repeats the programmatic-update guard, so no step is added while mbUser is set.
            If mbUser Then Exit Sub

            Select Case e.Type
                Case ScrollEventType.LargeDecrement
                    If e.NewValue - 19 < nMinimum Then e.NewValue = nMinimum : Exit Sub
                    e.NewValue -= 19
                Case ScrollEventType.LargeIncrement
                    If e.NewValue + 19 > nMaximum Then e.NewValue = nMaximum : Exit Sub
                    e.NewValue += 19
            End Select

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub
End Class
