' Implements the "Orders && Alerts" toolbar: order-entry buttons (long, short, close),
' notifications, portfolio, alerts and Elite settings buttons, plus a broker dropdown.
' InitTBControls registers each control's position for icon-only and icon-with-text sizes, using a
' wider layout when security grants brokerage or PRO access. SyncMenuEnabled then enables controls
' by trading mode. Every click handler calls HideFocus and forwards to goToolbarExecute, logging
' errors through modOTError. Changes to the broker selection keep cmbBrokers.Tag equal to the
' selected name and refresh tooltips, while ConnectionStatus colors the combo and the Elite
' button.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports DrasaDex
Imports OTUtility2016
Friend Class frmTBBrokerage
    Inherits frmTBBase
    Implements DrasaDex.IBrokerEventsNotify

    ''' <summary>
    ''' Returned by TBName. The doubled ampersand displays as a single "&amp;" wherever WinForms
    ''' applies mnemonic processing to control text.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Orders && Alerts"

#Region "Toolbar Control Regions"
    ''----------------------------------------------------------------------------
    'TOOLBAR CONTROL REGION
    ''  All code to support the toolbar 
    ''----------------------------------------------------------------------------

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Overrides the base name with the shared TOOLBARNAME value, so assigning that field changes
    ''' what every instance reports.
    ''' </summary>
    Public Overrides ReadOnly Property TBName() As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        SetDescriptionLabel(lblDescription)
        ' The portfolio and notifications images treat light gray &HC0C0C0 as transparent, while
        ' cmdElite uses white. NotificationsAlert applies the same gray key when it swaps the
        ' notifications image later.
        MakeTransparent(cmdPortfolio, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
        MakeTransparent(cmdNotifications, System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))
        MakeTransparent(cmdElite, System.Drawing.ColorTranslator.FromWin32(&HFFFFFF))

        'Button placement
        Dim bShowBroker As Boolean = (goSecurity.AuthorizedBrokerage Or goSecurity.AuthorizedPRO)

        ' bShowBroker is True when either brokerage or PRO authorization is present. Only then is
        ' cmbBrokers placed, at 0 with width 9.8, so the buttons start at 10. Buttons step by 2.2
        ' (width 2 plus a 0.2 gap): 10, 12.2, and so on up to cmdElite at 23.2, ending at 25.2.
        ' Without broker access the combo gets no position and the same seven buttons start at 0.
        If bShowBroker = True Then
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, cmbBrokers, 0, 0, 9.8, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdLong, 10, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdShort, 12.2, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdExit, 14.4, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdNotifications, 16.6, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdPortfolio, 18.8, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdAlerts, 21.0, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdElite, 23.2, 0, 2, 2)
        Else
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdLong, 0, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdShort, 2.2, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdExit, 4.4, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdNotifications, 6.6, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdPortfolio, 8.8, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdAlerts, 11.0, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_ONLY, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdElite, 13.2, 0, 2, 2)
        End If

        ' The icon-with-text size adds lblDescription at 0 (y 0.3, height 1.7) and the combo at
        ' 3.7 with width 9.4, ending at 13.1. The buttons therefore begin at 13.2 and keep the 2.2
        ' step. The non-broker branch matches the icon-only layout.
        If bShowBroker = True Then
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.lblDescription, 0, 0.3, 4.4, 1.7)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, cmbBrokers, 3.7, 0, 9.4, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdLong, 13.2, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdShort, 15.4, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdExit, 17.6, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdNotifications, 19.8, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdPortfolio, 22.0, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdAlerts, 24.2, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdElite, 26.4, 0, 2, 2)
        Else
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdLong, 0, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdShort, 2.2, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdExit, 4.4, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdNotifications, 6.6, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdPortfolio, 8.8, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdAlerts, 11.0, 0, 2, 2)
            moToolBar.SetPos(modMain.enuTB_Size.TB_ICON_TEXT, modMain.enuTB_Orientation.TB_HORIZ, Me.cmdElite, 13.2, 0, 2, 2)
        End If


        'Security 
        moToolBar.Allow(enuMode.REAL_MODE, "TB")
        ' Together with the REAL_MODE call above, these calls allow the toolbar in real, remote,
        ' game and lab modes. After that, the Elite connection is started only when
        ' goBrokerManager exists.
        moToolBar.Allow(enuMode.REMOTE_MODE, "TB")
        moToolBar.Allow(enuMode.GAME_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "TB")

        'connect to Elite
        If goBrokerManager Is Nothing = False Then goBrokerManager.ConnectToElite()
    End Sub

    ''' <summary>
    ''' Each control's state is bEnabled ANDed with a mode test. Alerts and the broker combo need
    ''' REAL or REMOTE mode, while portfolio and notifications also accept LAB mode. For example,
    ''' with bEnabled True in LAB_MODE, portfolio and notifications are enabled and alerts and the
    ''' combo are disabled. In GAME_MODE all four are disabled. Long, short, exit and Elite are not
    ''' touched here.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        Dim nMode As enuMode = goOTCallBack.Mode
        'Set toolbar enabled flag
        cmdAlerts.Enabled = (bEnabled And (nMode = enuMode.REAL_MODE Or nMode = enuMode.REMOTE_MODE))
        cmdPortfolio.Enabled = (bEnabled And (nMode = enuMode.LAB_MODE Or nMode = enuMode.REAL_MODE Or nMode = enuMode.REMOTE_MODE))
        cmdNotifications.Enabled = (bEnabled And (nMode = enuMode.LAB_MODE Or nMode = enuMode.REAL_MODE Or nMode = enuMode.REMOTE_MODE))
        cmbBrokers.Enabled = (bEnabled And (nMode = enuMode.REAL_MODE Or nMode = enuMode.REMOTE_MODE))

    End Sub
    Public Overrides Sub ResizeTB()

    End Sub
    ''' <summary>
    ''' For cmdElite the ByRef flag is forced to False and the button is made visible before the
    ''' base call. The base therefore never sees a skip request for that button, and the caller's
    ''' flag also reads False afterwards. Other controls pass through with bSkip unchanged.
    ''' </summary>
    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        If oCtrl Is cmdElite Then
            bSkip = False
            cmdElite.Visible = Not (bSkip)
        End If
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
    End Sub
#End Region

#Region "Toolbar Language"
    Protected Overrides Sub TranslateForm()
        'text
        lblDescription.Text = TL("Broker:")
        ''tool tip text
        'Note: the toolbar button keycode mapping is done inside of the CallBack so no need to update command in the tooltip
        Me.cmdAlerts.Tag = TL("Display the alerts.")
        Me.cmdExit.Tag = TL("Close the position in the active chart window.")
        Me.cmdLong.Tag = TL("Enter a long position in the active chart window.")
        Me.cmdShort.Tag = TL("Enter a short position in the active chart window.")
        Me.cmdNotifications.Tag = TL("Display the notifications window.")
        ' Set only when goBrokerManager, its DefaultBroker and that broker's DefaultAccount
        ' exist. The portfolio tooltip shows the account name.
        If goBrokerManager IsNot Nothing AndAlso goBrokerManager.DefaultBroker IsNot Nothing AndAlso goBrokerManager.DefaultBroker.DefaultAccount IsNot Nothing Then
            ' The account name goes through TL like the fixed strings. When the chain checked
            ' above is incomplete, cmdPortfolio.Tag keeps whatever value it had before.
            Me.cmdPortfolio.Tag = TL(goBrokerManager.DefaultBroker.DefaultAccount.AccountName)     'portfolio button gets the broker's account name
        End If
        Me.cmdElite.Tag = TL("Elite Trader Server settings.")
    End Sub
#End Region

#Region "Broker dropdowm"
    ''' <summary>
    ''' Rebuilds the combo from asBrokers, then selects sSelectedBroker and mirrors that name in Tag
    ''' for the tooltips. When the selected index changes, WinForms raises SelectedIndexChanged, so
    ''' cmbBrokers_SelectedIndexChanged also runs and passes the name to BrokerageSelectBroker. The
    ''' final call colors the combo using the broker rules of ConnectionStatus, never the Elite
    ''' rules.
    ''' </summary>
    Public Sub InitializeBrokerList(ByVal asBrokers() As String, ByVal sSelectedBroker As String, ByVal bConnected As Boolean, ByVal bPaperBased As Boolean)

        'Description: array of brokers set the array and sync the current connection,  BrokerPaperBased flag is passed to display differently
        cmbBrokers.Items.Clear()
        ' asBrokers must not be Nothing, because Items.AddRange throws ArgumentNullException on a
        ' null array. An empty array leaves the list empty and no item selected.
        cmbBrokers.Items.AddRange(asBrokers)

        'select the current broker and show its connection status
        cmbBrokers.SelectedItem = sSelectedBroker
        cmbBrokers.Tag = sSelectedBroker
        moToolBar.UpdateToolTips()
        ConnectionStatus(False, bConnected, bPaperBased)

    End Sub

    ''' <summary>
    ''' Get returns "" when nothing is selected. Otherwise it returns SelectedItem, which converts
    ''' implicitly to String under Option Strict Off. Set repeats the selection, Tag and tooltip
    ''' steps of InitializeBrokerList without reloading the list or changing the connection color.
    ''' </summary>
    Friend Property Broker() As String
        Get
            If cmbBrokers.SelectedItem Is Nothing Then
                Broker = ""
            Else
                Broker = cmbBrokers.SelectedItem
            End If
        End Get
        Set(ByVal newValue As String)
            cmbBrokers.SelectedItem = newValue
            cmbBrokers.Tag = newValue
            moToolBar.UpdateToolTips()
        End Set
    End Property
    ''' <summary>
    ''' bElite chooses which control is colored. For the Elite button, bConnected alone gives green
    ''' or the default back color, and bPaperBased is ignored. For the broker combo, bPaperBased
    ''' wins: (False, False, True) gives white. Only non-paper brokers show red when disconnected
    ''' and green when connected.
    ''' </summary>
    Friend Sub ConnectionStatus(ByVal bElite As Boolean, ByVal bConnected As Boolean, ByVal bPaperBased As Boolean)

        If bElite = True Then
            If bConnected = True Then
                cmdElite.BackColor = System.Drawing.Color.FromArgb(255, 0, 255, 0)
            Else
                cmdElite.BackColor = System.Windows.Forms.Control.DefaultBackColor
            End If
        Else
            If bPaperBased = True Then
                cmbBrokers.BackColor = System.Drawing.Color.White
            Else
                If bConnected = False Then
                    cmbBrokers.BackColor = System.Drawing.Color.Red
                Else
                    cmbBrokers.BackColor = System.Drawing.Color.FromArgb(255, 0, 255, 0)
                End If
            End If
        End If


    End Sub
#End Region


#Region "Toolbar Buttons"
    ''' <summary>
    ''' Picks the alert or plain dollar image by key, so both keys must exist in imgListDollar. The
    ''' chosen image is copied into a new Bitmap before oImage is disposed, so the button holds its
    ''' own bitmap.
    ''' </summary>
    Friend Sub NotificationsAlert(ByVal bEnable As Boolean)

        'Call this sub to change the Notifications alert icon
        Dim oBMP As System.Drawing.Bitmap
        Dim oImage As System.Drawing.Image

        'set to dollar icon with alert
        If bEnable = True Then
            'set main image
            oImage = imgListDollar.Images.Item("TBOrderDollarAlert")
        Else
            oImage = imgListDollar.Images.Item("TBOrderDollar")
        End If

        'syncronizes the main toolbar image to the current one
        oBMP = New System.Drawing.Bitmap(oImage)
        oImage.Dispose()
        oBMP.MakeTransparent(System.Drawing.ColorTranslator.FromWin32(&HC0C0C0))

        ' The old image is captured before the swap and disposed only after the button points at
        ' the new bitmap. This way the button never displays a disposed image.
        Dim oOldImage As System.Drawing.Image = cmdNotifications.Image
        cmdNotifications.Image = oBMP
        If oOldImage IsNot Nothing Then oOldImage.Dispose()


    End Sub
#End Region

#Region "Button Clicks"
    'button click
    Private Sub cmdLong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLong.Click
        ' Every click handler follows this pattern. The When clause runs FilterNativeException
        ' before the stack unwinds, while Marshal.GetExceptionPointers still refers to the current
        ' exception. Only when the filter returns True is the error logged, with the managed stack
        ' and sStackTrace joined together. Otherwise the exception propagates past this handler.
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            goToolbarExecute.BrokerageEnterLong()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub

    'button click
    Private Sub cmdShort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShort.Click
        ' Same filter-and-log pattern as cmdLong_Click, forwarding to the short-entry command.
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            goToolbarExecute.BrokerageEnterShort()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub

    'button click
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        ' Same pattern, forwarding to the close-position command for the active chart.
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            goToolbarExecute.BrokerageClosePosition()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub

    Private Sub cmdNotifications_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNotifications.Click
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            ' Opens the notifications window. Its alert icon is changed separately through
            ' NotificationsAlert.
            goToolbarExecute.BrokerageViewNotifications()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub

    Private Sub cmdPortfolio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPortfolio.Click
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            ' Opens the portfolio view. The button's tooltip is the default account name set in
            ' TranslateForm.
            goToolbarExecute.BrokerageViewPortfolio()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub

    Private Sub cmdAlerts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAlerts.Click
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            ' Opens the alerts view. SyncMenuEnabled enables this button only in REAL or REMOTE
            ' mode.
            goToolbarExecute.BrokerageViewAlerts()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub
    Private Sub cmdElite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdElite.Click
        Dim sStackTrace As String = String.Empty
        Try
            HideFocus()
            ' Opens the Elite Trader settings. This button stays visible because HideControl never
            ' lets it be skipped.
            goToolbarExecute.BrokerageViewEliteTraderSettings()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub
#End Region

#Region "Event Handlers"
    'event
    Private Sub cmbBrokers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBrokers.SelectedIndexChanged
        Dim sStackTrace As String = String.Empty
        Try
            Dim sBroker As String

            HideFocus()

            'execute the command
            sBroker = CStr(cmbBrokers.SelectedItem)
            ' When the list is empty or cleared, SelectedItem is Nothing and CStr returns Nothing.
            ' This step turns that into "", so BrokerageSelectBroker and Tag always receive a
            ' String.
            If sBroker Is Nothing Then sBroker = ""
            ' The command runs before Tag and the tooltips are updated. If it throws, the filter
            ' path is taken and Tag still holds the previous broker name.
            goToolbarExecute.BrokerageSelectBroker(sBroker)

            'repaint the tool tips because they contain the name of the selected broker
            cmbBrokers.Tag = sBroker
            moToolBar.UpdateToolTips()
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStackTrace, True)
        End Try
    End Sub
#End Region


#Region "IBrokerEventsNotify Interface implementation"
    ''' <summary>
    ''' Name returns Nothing, and the six callbacks below have empty bodies. Broker or quote events
    ''' delivered through IBrokerEventsNotify therefore leave the toolbar unchanged, and its colors
    ''' come only from ConnectionStatus calls.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements DrasaDex.IBrokerEventsNotify.Name
        Get

            'unused entity - empty implementation
            Return Nothing
        End Get
    End Property

    Public Sub OnConnect(ByVal sBroker As String) Implements DrasaDex.IBrokerEventsNotify.OnConnect

        'empty implementation

    End Sub

    Public Sub OnDisconnect(ByVal sBroker As String, ByVal bAutoReconnect As Boolean) Implements DrasaDex.IBrokerEventsNotify.OnDisconnect

        'empty implementation

    End Sub

    ''' <summary>
    ''' A logon result, successful or not, does not change the combo color here.
    ''' </summary>
    Public Sub OnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean) Implements DrasaDex.IBrokerEventsNotify.OnLogon

        'empty implementation

    End Sub

    Public Sub QuotesOnConnect(ByVal sBroker As String) Implements DrasaDex.IBrokerEventsNotify.QuotesOnConnect

        'empty implementation

    End Sub

    Public Sub QuotesOnDisconnect(ByVal sBroker As String) Implements DrasaDex.IBrokerEventsNotify.QuotesOnDisconnect

        'empty implementation

    End Sub

    ''' <summary>
    ''' The quote-feed logon callback is likewise a no-op. Quote connection state is not shown
    ''' anywhere on this toolbar.
    ''' </summary>
    Public Sub QuotesOnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean) Implements DrasaDex.IBrokerEventsNotify.QuotesOnLogon

        'empty implementation

    End Sub
#End Region

End Class
