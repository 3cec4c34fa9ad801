' Shows a small toolbar whose buttons toggle the shared flag goGlobals.TradeViewPublishTrades,
' open the TradeView window held by goBrokerManager, and show that manager's server connection
' state. InitTBControls places the buttons for each size and orientation, registers a permission
' string per mode, and reads the shared flag to pick the starting enable icon. The click handlers
' and the timer tick read or change state held in goGlobals and goBrokerManager, so the icons
' mirror that state rather than anything stored in this form.
Option Explicit On

Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

Friend Class frmTBTradeView

    ''' <summary>
    ''' Shared, so every instance reports the same name through TBName.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "TradeView"

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()

        Dim nWidth As Single

        SetDescriptionLabel(lblDescription)

        ' Converts the label width into layout units where a button is 2 wide, plus 1 unit of
        ' margin; for example, a 100-pixel label and 40-pixel buttons give 100 / 40 * 2 + 1 = 6.
        nWidth = CSng(lblDescription.Width / cmdUserInterface.Width * 2 + 1)

        'Set toolbar layout
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdEnable, 0, 0, 2, 2)
        ' In icon-only mode each button takes a 2x2 cell, so the buttons step by 2 along x when
        ' horizontal and along y when vertical.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdUserInterface, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdStatus, 4, 0, 2, 2)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdEnable, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdUserInterface, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdStatus, 0, 4, 2, 2)

        ' With text, the label comes first, starting 0.3 down and 1.7 high so it ends level with
        ' the 2-high buttons, and the buttons shift right by nWidth.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3, nWidth, 1.7)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdEnable, nWidth + 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdUserInterface, nWidth + 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdStatus, nWidth + 4, 0, 2, 2)

        ' Vertical icon-and-text drops the label and uses the same column as vertical icon-only.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdEnable, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdUserInterface, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdStatus, 0, 4, 2, 2)

        'INIT PERMISSIONS
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        ' Game mode gets a different permission string from the other three modes.
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        moToolBar.Allow(enuMode.GAME_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")
        Me.MakeTransparent(Me.cmdClose, System.Drawing.ColorTranslator.FromWin32(255))

        ' The enable icon starts from the stored flag, so it matches the setting already in
        ' goGlobals when the toolbar is built.
        cmdEnable.ImageKey = If(goGlobals.TradeViewPublishTrades, "Enabled", "Disabled")

    End Sub

    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdEnable.Enabled = bEnabled
        cmdUserInterface.Enabled = bEnabled
        cmdStatus.Enabled = bEnabled
    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)

    End Sub

    Protected Overrides Sub TranslateForm()
        lblDescription.Text = TL("TradeView:")
        cmdEnable.Tag = TL("Enable/Disable TradeView")
        cmdUserInterface.Tag = TL("Show TradeView UI")
        cmdStatus.Tag = TL("TradeView Server Connection Status")
    End Sub

    Private Sub cmdEnable_Click(sender As Object, e As EventArgs) Handles cmdEnable.Click
        Dim sNativeInfo As String = String.Empty
        Try

            ' Flips the shared flag first, so EnableTradeView and the icon update below both see
            ' the new value.
            If goGlobals.TradeViewPublishTrades = True Then
                goGlobals.TradeViewPublishTrades = False
            Else
                goGlobals.TradeViewPublishTrades = True
            End If

            goBrokerManager.EnableTradeView(goGlobals.TradeViewPublishTrades, True)
            ' The icon changes only after the broker call returns without throwing.
            cmdEnable.ImageKey = If(goGlobals.TradeViewPublishTrades, "Enabled", "Disabled")

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

            ' The When filter runs before the stack unwinds, so GetExceptionPointers still sees
            ' the faulting exception; exceptions the filter rejects pass to the caller uncaught.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try
    End Sub

    Private Sub cmdUserInterface_Click(sender As Object, e As EventArgs) Handles cmdUserInterface.Click
        Dim sNativeInfo As String = String.Empty
        Try

            goBrokerManager.ShowTradeViewUI(Me)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try
    End Sub

    Private Sub tmrStatusUpdate_Tick(sender As Object, e As EventArgs) Handles tmrStatusUpdate.Tick
        Dim sNativeInfo As String = String.Empty
        Try
            ' Each guard returns quietly, so a tick while goGlobals or goBrokerManager is unset,
            ' or after gbExit is raised, changes nothing.
            If goGlobals Is Nothing Then Exit Sub
            If goGlobals.gbExit Then Exit Sub
            If goBrokerManager Is Nothing Then Exit Sub
            ' The status icon is polled from EliteConnected on every tick rather than set by an
            ' event.
            cmdStatus.ImageKey = If(goBrokerManager.EliteConnected, "Connected", "Disconnected")
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)

        End Try
    End Sub

End Class
