' Manages the main window's configurable status bar and exposes the window's geometry and state
' through IOTProcessStatus. LoadStatusBarConfig rebuilds the panels from INI values: it adds each
' panel with SB_InsertPanel and types it with InitializePanel, which sets the layout and tooltip
' and records the indexes of special panels in form fields. SaveStatusBarConfig writes the same
' keys back. Every panel keeps its type in its Tag as an enumStatusBarType, and all of these
' methods read or write that Tag. Loading always makes panel 0 the process image panel: clicking
' it can pause or resume realtime processing, while clicking any other panel stores it in moPanel
' and opens a context menu prepared by UpdateStatusBarMenus.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
Imports OTProcess2016

Partial Public Class mdiMain

    ''' <summary>
    ''' Prepares the status bar context menu for the clicked panel: enables the entries that apply
    ''' and checks the one matching the panel's current type. A Nothing panel disables every type
    ''' entry and checks none.
    ''' </summary>
    Private Sub UpdateStatusBarMenus(ByVal oPanel As ToolStripItem)
        Dim bIsActivePanel As Boolean
        Dim bDisabled As Boolean

        Dim nSBType As enumStatusBarType

        If Not oPanel Is Nothing Then
            ' Len of Nothing is 0, so a panel with no Tag is treated as untyped (OTSB_None)
            ' instead of failing the enum conversion.
            If Len(oPanel.Tag) = 0 Then
                nSBType = enumStatusBarType.OTSB_None
            Else
                nSBType = CType(oPanel.Tag, enumStatusBarType)
            End If
            ' A panel counts as active only when there is more than one item and it is not the
            ' process image panel. The image panel's type must therefore never be changed from
            ' this menu.
            bIsActivePanel = sbStatus.Items.Count > 1 And nSBType <> enumStatusBarType.OTSB_ProcessImage
        Else
            bIsActivePanel = False
            nSBType = enumStatusBarType.OTSB_None
        End If

        ' The realtime-related entries below are enabled only when no profile is loaded or the
        ' profile is in enuRT mode.
        If goProfile Is Nothing Then
            bDisabled = True
        Else
            bDisabled = goProfile.ProfileMode = enuProfileMode.enuRT
        End If

        ' Removing requires more than two items, so at least the image panel and one other panel
        ' always stay. Example: with 2 items, removal is disabled even on an active panel.
        mnuSB_RemovePanel.Enabled = bIsActivePanel And sbStatus.Items.Count > 2
        mnuSB_InsertPanel.Enabled = True
        mnuSB_ProcessMajor.Enabled = bIsActivePanel
        mnuSB_ProcessMajorPercent.Enabled = bIsActivePanel
        mnuSB_LocalTime.Enabled = bIsActivePanel
        mnuSB_AnalyzeTime.Enabled = bIsActivePanel
        mnuSB_AnalyzeCommandsQueued.Enabled = bIsActivePanel

        mnuSB_SymbolsDone.Enabled = bIsActivePanel And bDisabled
        mnuSB_TimeSinceLastUpdate.Enabled = bIsActivePanel And bDisabled
        mnuSB_Events.Enabled = bIsActivePanel And bDisabled
        mnuSB_EventsProcessed.Enabled = bIsActivePanel And bDisabled
        mnuSB_EventsUnprocessed.Enabled = bIsActivePanel And bDisabled
        ' The unprocessed-events entry is shown only in debug builds or sessions, as flagged by
        ' gbDebug, but its enabled and checked state is still kept up to date.
        mnuSB_EventsUnprocessed.Visible = gbDebug
        mnuSB_EventsPerSecond.Enabled = bIsActivePanel And bDisabled
        mnuSB_EventsQueued.Enabled = bIsActivePanel And bDisabled
        mnuSB_EventsPerSymbolSecond.Enabled = bIsActivePanel And bDisabled

        ' Each Checked line compares the panel's type with one entry, so at most one entry ends up
        ' checked. An untyped panel checks none.
        mnuSB_ProcessMajor.Checked = nSBType = enumStatusBarType.OTSB_ProcessMajor
        mnuSB_ProcessMajorPercent.Checked = nSBType = enumStatusBarType.OTSB_ProcessMajorPercent
        mnuSB_LocalTime.Checked = nSBType = enumStatusBarType.OTSB_LocalTime
        mnuSB_SymbolsDone.Checked = nSBType = enumStatusBarType.OTSB_SymbolsDone
        mnuSB_TimeSinceLastUpdate.Checked = nSBType = enumStatusBarType.OTSB_TimeSinceLastUpdate
        mnuSB_AnalyzeTime.Checked = nSBType = enumStatusBarType.OTSB_AnalyzeTime
        mnuSB_AnalyzeCommandsQueued.Checked = nSBType = enumStatusBarType.OTSB_AnalyzeCommandsQueued

        mnuSB_Events.Checked = nSBType = enumStatusBarType.OTSB_Events
        mnuSB_EventsProcessed.Checked = nSBType = enumStatusBarType.OTSB_EventsProcessed
        mnuSB_EventsUnprocessed.Checked = nSBType = enumStatusBarType.OTSB_EventsUnProcessed
        mnuSB_EventsPerSecond.Checked = nSBType = enumStatusBarType.OTSB_EventsPerSecond
        mnuSB_EventsQueued.Checked = nSBType = enumStatusBarType.OTSB_EventsQueued
        mnuSB_EventsPerSymbolSecond.Checked = nSBType = enumStatusBarType.OTSB_EventsPerSymbolSecond

        ' The Stats entry is visible only while goGlobals.DebugStats is set.
        mnuSB_Stats.Visible = goGlobals.DebugStats
        mnuSB_Stats.Checked = nSBType = enumStatusBarType.OTSB_Stats
    End Sub


    ''' <summary>
    ''' Returns the index of moPanel (the panel last clicked) within sbStatus, or -1 when moPanel is
    ''' Nothing or no longer in the bar. The search compares references, not types.
    ''' </summary>
    Private Function FindPanel(ByVal oPanel As ToolStripStatusLabel) As Integer
        Dim n As Integer

        If moPanel Is Nothing Then Return -1
        '  Make sure this is in this window's status bar. If it's
        '  not, then get outta here.
        For n = 0 To sbStatus.Items.Count - 1
            If sbStatus.Items.Item(n) Is moPanel Then
                FindPanel = n
                Exit Function
            End If
        Next n

        FindPanel = -1

    End Function

    ''' <summary>
    ''' Inserts an untyped panel after panel nIndex. InitializePanel assigns its real type.
    ''' </summary>
    Private Sub SB_InsertPanel(ByVal nIndex As Integer)
        ' A fresh label is created for each insert; InitializePanel later gives it its type, size
        ' and tooltip.
        Dim oPanel As New ToolStripStatusLabel

        ' Inserting at nIndex + 1 places the panel right after nIndex. Passing -1 inserts at
        ' position 0, which is how LoadStatusBarConfig appends panels in order.
        sbStatus.Items.Insert(nIndex + 1, oPanel)
        oPanel.Tag = enumStatusBarType.OTSB_None


        ' Forces the bar to recompute panel positions now, so the Bounds of later items are
        ' current.
        sbStatus.PerformLayout()

    End Sub


    ''' <summary>
    ''' Clicking a normal panel opens the panel-type context menu at that panel. Clicking the
    ''' process image panel toggles realtime processing, but only when it is the sole item in the
    ''' bar.
    ''' </summary>
    Private Sub sbStatus_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles sbStatus.ItemClicked
        Dim oPanel As ToolStripStatusLabel
        Dim oSBar As Control
        Dim sCallstack As String = String.Empty

        Try
            ' The cast assumes every item in sbStatus is a ToolStripStatusLabel, which holds for
            ' items created by SB_InsertPanel.
            oPanel = CType(e.ClickedItem, ToolStripStatusLabel)
            oSBar = CType(sender, Control)

            If CType(oPanel.Tag, enumStatusBarType) <> enumStatusBarType.OTSB_ProcessImage Then
                UpdateStatusBarMenus(oPanel)
                ' moPanel must be set before the menu opens, because the menu's handlers depend on
                ' knowing which panel was clicked (FindPanel reads it).
                moPanel = oPanel
                ' The point is the panel's top-left corner in the status bar's coordinates, so the
                ' menu opens over the clicked panel.
                mnuStatusbar.Show(CType(sender, Control), New System.Drawing.Point(oPanel.Bounds.X, oPanel.Bounds.Y))
            Else
                If sbStatus.Items.Count = 1 Then
                    Me.WigglyChartClicked()
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, True)
        End Try


    End Sub

    ''' <summary>
    ''' While a cancelable process is running, the click only requests cancellation. Otherwise, in
    ''' realtime mode, it toggles the data server between paused and running, asking for
    ''' confirmation first where needed.
    ''' </summary>
    Private Sub WigglyChartClicked()
        Dim bHasConnection As Boolean
        ' Defaulting to Ok means that resuming while connected happens without a prompt, because
        ' no MsgBox call overwrites this value on that path.
        Dim nResult As Microsoft.VisualBasic.MsgBoxResult = MsgBoxResult.Ok

        If ProcessIsCancelable Then
            Me.ProcessIsCanceled = True

        Else
            Const ksCAPTION As String = "Realtime data processing"

            If goProfile Is Nothing Then Exit Sub
            If goProfile.ProfileMode = enuProfileMode.enuRT Then
                If Not goDataServer Is Nothing Then
                    ' bHasConnection stays False when there is no data server, so the disconnected
                    ' wording is used.
                    bHasConnection = goDataServer.RTConnected()
                End If

                ' Running: always confirm before stopping, with wording that depends on the
                ' connection. Paused: confirm only when disconnected.
                If Not goDataServer.Paused Then
                    If bHasConnection Then
                        nResult = MsgBox("Are you sure you want to stop the realtime data processing?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, ksCAPTION)
                    Else
                        nResult = MsgBox("You're currently not connected to the " & Chr(32) & "real-time datafeed." & vbNewLine & "Do you want to stop the realtime data processing anyway?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, ksCAPTION)
                    End If
                Else
                    If Not bHasConnection Then
                        nResult = MsgBox("You're currently not connected to the " & Chr(32) & "real-time datafeed." & vbNewLine & "Do you still want to try to start the loop?", MsgBoxStyle.Question Or MsgBoxStyle.Critical Or MsgBoxStyle.OkCancel, ksCAPTION)
                    End If
                End If

                ' The action follows the server's state at this moment: Pause(True) when it is
                ' running, PauseDone when it is paused.
                If nResult = MsgBoxResult.Ok Then
                    If goDataServer.Paused = False Then
                        goDataServer.Pause(True)
                    Else
                        goDataServer.PauseDone()
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Persists the layout as a count plus one entry per panel type. Example: with 3 items, the
    ''' count 3 is saved along with the panel keys suffixed 1 and 2.
    ''' </summary>
    Public Sub SaveStatusBarConfig()

        Dim sCallstack As String = String.Empty

        Try
            Dim nPanelId As Integer
            Dim nCount As Integer
            Dim oPanel As ToolStripItem

            ' The saved count includes panel 0, so loading re-creates the same total number of
            ' items.
            goGlobals.goIni.SaveData(INI_SECT_STATUSBAR, INI_ITEM_SB_COUNT, sbStatus.Items.Count)
            ' Starting at 1 skips the image panel, because loading forces index 0 to
            ' OTSB_ProcessImage whatever is stored.
            For nCount = 1 To sbStatus.Items.Count - 1
                oPanel = sbStatus.Items.Item(nCount)
                ' The Tag holds an enumStatusBarType, so the stored value is the enum's integer
                ' value.
                nPanelId = CType(oPanel.Tag, Integer)
                goGlobals.goIni.SaveData(INI_SECT_STATUSBAR, INI_ITEM_SB_PANEL & Format(nCount, ""), nPanelId)
            Next nCount

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
        End Try


    End Sub
    ''' <summary>
    ''' Discards all current panels and rebuilds them from the INI file, then refreshes their
    ''' contents. Any panel index fields recorded earlier are overwritten as panels are
    ''' re-initialized.
    ''' </summary>
    Public Sub LoadStatusBarConfig()

        Dim sCallstack As String = String.Empty

        Try
            Dim nPanel As Integer
            Dim nPanelId As Integer
            Dim nPanelCount As Integer

            sbStatus.Items.Clear()

            ' Turning off AutoSize lets the fixed height set below take effect.
            sbStatus.AutoSize = False

            sbStatus.Height = 18

            nPanelCount = CInt(goGlobals.goIni.LoadData(INI_SECT_STATUSBAR, INI_ITEM_SB_COUNT, 1))
            ' A missing or invalid count still produces one panel, the image panel.
            If nPanelCount < 1 Then
                nPanelCount = 1
            End If
            ' Insert any missing panels.
            For nPanel = 0 To nPanelCount - 1
                ' Inserting at nPanel - 1 + 1 appends, so item nPanel exists before it is cast and
                ' initialized below. Example: for a count of 3, the items are inserted at
                ' positions 0, 1 and 2 in turn.
                SB_InsertPanel(nPanel - 1)
                ' A missing key yields 0, which is then converted to the enum type like any stored
                ' value.
                nPanelId = CInt(goGlobals.goIni.LoadData(INI_SECT_STATUSBAR, INI_ITEM_SB_PANEL & Format(nPanel, ""), 0))
                If nPanel = 0 Then nPanelId = enumStatusBarType.OTSB_ProcessImage
                InitializePanel(CType(sbStatus.Items(nPanel), ToolStripStatusLabel), CType(nPanelId, enumStatusBarType), nPanel)
            Next nPanel

            ' One full refresh after all panels exist; each InitializePanel call has already done
            ' a partial refresh with UpdateStatusBar(False).
            UpdateStatusBar(True)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Resets a panel to the default look (text-only, sunken border, width 50, right-aligned), then
    ''' applies its type-specific settings and records in form fields the index of panels that other
    ''' code updates by position.
    ''' </summary>
    Private Sub InitializePanel(ByVal oPanel As ToolStripStatusLabel, ByVal nPanelId As enumStatusBarType, ByVal nIndex As Integer)

        If oPanel Is Nothing Then Exit Sub
        oPanel.Text = ""
        ' The Tag is the single source of the panel's type for the menu, the tooltips and the
        ' saved configuration.
        oPanel.Tag = nPanelId
        oPanel.DisplayStyle = ToolStripItemDisplayStyle.Text

        oPanel.BorderSides = ToolStripStatusLabelBorderSides.All
        oPanel.BorderStyle = Border3DStyle.SunkenOuter


        oPanel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        oPanel.AutoSize = False
        oPanel.Width = 50
        oPanel.Spring = False
        ' The negative bottom margin lets the bordered label extend slightly into the bar's lower
        ' edge.
        oPanel.Margin = New Padding(0, 2, 0, -1)

        Select Case nPanelId
            Case enumStatusBarType.OTSB_None
            Case enumStatusBarType.OTSB_ProcessImage
                oPanel.Width = 40
                oPanel.DisplayStyle = ToolStripItemDisplayStyle.Image
                oPanel.ImageScaling = ToolStripItemImageScaling.None
                oPanel.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter

            Case enumStatusBarType.OTSB_LocalTime
            Case enumStatusBarType.OTSB_TimeSinceLastUpdate
                ' Recording nIndex lets later updates find this panel by position. Inserting or
                ' removing earlier items would shift the real position.
                mnRTTimeSinceLastUpdateID = nIndex
            Case enumStatusBarType.OTSB_ProcessMajor
                ' Only one panel is tracked as ProcessMajor. A previously recorded one (a
                ' non-negative index) is downgraded to untyped and auto-sized, so its Spring width
                ' goes to the new panel.
                If mnProcessMajorID >= 0 Then
                    sbStatus.Items(mnProcessMajorID).Tag = enumStatusBarType.OTSB_None
                    sbStatus.Items(mnProcessMajorID).AutoSize = True
                End If
                mnProcessMajorID = nIndex
                oPanel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                oPanel.Spring = True
                oPanel.Spring = True
            Case enumStatusBarType.OTSB_ProcessMajorPercent
                ' The same one-panel rule applies to the percentage panel, but the old panel keeps
                ' its size.
                If mnProcessMajorPercentID >= 0 Then
                    sbStatus.Items(mnProcessMajorPercentID).Tag = enumStatusBarType.OTSB_None
                End If
                mnProcessMajorPercentID = nIndex
            Case enumStatusBarType.OTSB_AnalyzeCommandsQueued
                mnAnalyzeCommandsQueued = nIndex
            Case enumStatusBarType.OTSB_AnalyzeTime
                mnAnalyzeTimeID = nIndex
            Case enumStatusBarType.OTSB_Stats
                mnDebugStatsID = nIndex
                ' The statistics panel needs more room than the default width of 50.
                oPanel.Width = 140
        End Select


        ' Tooltips depend on the Tag set above, so this call must come after it.
        InitializePanelTooltips(oPanel)

        ' The panel at index 1 always springs to fill the remaining width, whatever its type.
        If nIndex = 1 Then
            oPanel.Spring = True
        End If
        sbStatus.PerformLayout()
        ' False requests the partial refresh used while panels are still being built.
        UpdateStatusBar(False)

    End Sub
    ''' <summary>
    ''' Sets the panel's tooltip from its type, passing the text through TL. Maximized windows get
    ''' empty tooltips.
    ''' </summary>
    Private Sub InitializePanelTooltips(ByVal oPanel As ToolStripStatusLabel)
        Dim sToolTipText As String

        If oPanel Is Nothing Then Exit Sub
        '  Set the tooltipText
        If Me.WindowState = FormWindowState.Maximized Then
            sToolTipText = ""
        Else
            Select Case CType(oPanel.Tag, enumStatusBarType)
                ' For OTSB_None, and for any type not listed, sToolTipText stays unassigned
                ' (Nothing), which leaves the panel with no tooltip.
                Case enumStatusBarType.OTSB_None
                Case enumStatusBarType.OTSB_ProcessImage
                    sToolTipText = TL("Process status")
                Case enumStatusBarType.OTSB_ProcessMajor
                    sToolTipText = TL("Current process status")
                Case enumStatusBarType.OTSB_ProcessMajorPercent
                    sToolTipText = TL("Current process percentage")
                Case enumStatusBarType.OTSB_LocalTime
                    sToolTipText = TL("Local time")
                Case enumStatusBarType.OTSB_SymbolsDone
                    sToolTipText = TL("Number of RT symbols")
                Case enumStatusBarType.OTSB_Events
                    sToolTipText = TL("Total number of RT updates")
                Case enumStatusBarType.OTSB_EventsQueued
                    sToolTipText = TL("Number of data events queued")
                Case enumStatusBarType.OTSB_EventsProcessed
                    sToolTipText = TL("Total number of RT updates processed")
                Case enumStatusBarType.OTSB_EventsUnProcessed
                    sToolTipText = TL("Total number of unprocessed RT updates")
                Case enumStatusBarType.OTSB_EventsPerSecond
                    sToolTipText = TL("Number of data events per second")
                Case enumStatusBarType.OTSB_EventsPerSymbolSecond
                    sToolTipText = TL("Number of data events per second per symbol")
                Case enumStatusBarType.OTSB_TimeSinceLastUpdate
                    sToolTipText = TL("Number of seconds since the last RT update")
                Case enumStatusBarType.OTSB_Stats
                    sToolTipText = TL("Misc statistics for debugging purpose")
                Case enumStatusBarType.OTSB_AnalyzeTime
                    sToolTipText = TL("Average time, in milliseconds, requires to run analysis")
                Case enumStatusBarType.OTSB_AnalyzeCommandsQueued
                    sToolTipText = TL("Number of analysis events queued")
            End Select
        End If

        oPanel.ToolTipText = sToolTipText

    End Sub
    ''' <summary>
    ''' The window's Name as reported through IOTProcessStatus. Errors that pass the native filter
    ''' are logged, and the default empty result is returned.
    ''' </summary>
    Public ReadOnly Property MDIName() As String Implements IOTProcessStatus.MDIName
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIName = Name

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reports the form's window handle as an Integer for callers of IOTProcessStatus.
    ''' </summary>
    Public ReadOnly Property MDIhWnd() As Integer Implements IOTProcessStatus.MDIhWnd
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIhWnd = Handle.ToInt32

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
    End Property


    ''' <summary>
    ''' The getter scales the pixel Left by 15, and the setter divides by 15 and rounds with CInt,
    ''' which rounds halves to even. Example: Left 100 reads as 1500; setting 1507 gives 100.47,
    ''' which becomes 100.
    ''' </summary>
    Public Property MDILeft() As Single Implements IOTProcessStatus.MDILeft
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDILeft = Left * 15

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
        Set(ByVal fLeft As Single)
            Left = CInt(fLeft / 15)
        End Set
    End Property


    ''' <summary>
    ''' Uses the same scale of 15 as MDILeft, applied to Top.
    ''' </summary>
    Public Property MDITop() As Single Implements IOTProcessStatus.MDITop
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDITop = Top * 15

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
        Set(ByVal fTop As Single)
            Top = CInt(fTop / 15)
        End Set
    End Property


    ''' <summary>
    ''' Uses the same scale of 15 as MDILeft, applied to Width.
    ''' </summary>
    Public Property MDIWidth() As Single Implements IOTProcessStatus.MDIWidth
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIWidth = Width * 15

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
        Set(ByVal fWidth As Single)
            Width = CInt(fWidth / 15)
        End Set
    End Property


    ''' <summary>
    ''' Uses the same scale of 15 as MDILeft, applied to Height.
    ''' </summary>
    Public Property MDIHeight() As Single Implements IOTProcessStatus.MDIHeight
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIHeight = Height * 15

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
        Set(ByVal fHeight As Single)
            Height = CInt(fHeight / 15)
        End Set
    End Property


    ''' <summary>
    ''' Passes WindowState through unchanged. Only the getter is wrapped in the exception filter.
    ''' </summary>
    Public Property MDIWindowState() As System.Windows.Forms.FormWindowState Implements IOTProcessStatus.MDIWindowState
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIWindowState = WindowState

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
        Set(ByVal nWindowState As System.Windows.Forms.FormWindowState)
            WindowState = nWindowState
        End Set
    End Property

    ''' <summary>
    ''' Passes Visible through unchanged. Setting it shows or hides the form.
    ''' </summary>
    Public Property MDIVisible() As Boolean Implements IOTProcessStatus.MDIVisible
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIVisible = Visible

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
        Set(ByVal bVisible As Boolean)
            Visible = bVisible
        End Set
    End Property

    Public ReadOnly Property MDIEnabled() As Boolean Implements IOTProcessStatus.MDIEnabled
        Get
            Dim sCallstack As String = String.Empty

            Try
                MDIEnabled = Enabled

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' 0 brings the form to the front; any other value sends it to the back.
    ''' </summary>
    Public Sub ZOrder(ByVal nOrder As Integer) Implements IOTProcessStatus.ZOrder
        Dim sCallstack As String = String.Empty

        Try
            If nOrder = 0 Then
                Me.BringToFront()
            Else
                Me.SendToBack()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
        End Try
    End Sub


    ''' <summary>
    ''' Always returns Nothing, so callers never get an active child form through this interface.
    ''' </summary>
    Friend Function MDIActiveForm() As System.Windows.Forms.Form Implements IOTProcessStatus.MDIActiveForm
        Return Nothing

    End Function

    ''' <summary>
    ''' Unlike MDILeft and the related properties, these values are applied unscaled, converted to
    ''' whole numbers with CInt.
    ''' </summary>
    Public Sub MDIMove(ByVal fLeft As Single, ByVal fTop As Single, ByVal fWidth As Single, ByVal fHeight As Single) Implements IOTProcessStatus.MDIMove
        Dim sCallstack As String = String.Empty

        Try
            ' Location is set before Size, so the window moves first and is then resized.
            Me.Location = New System.Drawing.Point(CInt(fLeft), CInt(fTop))
            Me.Size = New System.Drawing.Size(CInt(fWidth), CInt(fHeight))

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sCallstack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sCallstack, False)
        End Try
    End Sub

End Class
