Imports DrasaDex
Imports OTToolbars2016

' The main window as the toolbars see it: an MDI frame with four tool pad strips, its callbacks,
' and a record of the commands the toolbars send.
Public Class Host
    Inherits Form
    Implements INSToolbarsInfo, INSToolbarExecute

    ''' <summary>
    ''' Each command the toolbars send is added here as text by Record, in the order it arrives.
    ''' </summary>
    Public colCalls As New List(Of String)
    ''' <summary>
    ''' Backs the Mode property that the toolbars read; SwitchMode changes it.
    ''' </summary>
    Public nMode As enuMode
    ''' <summary>
    ''' Five slots, but the constructor fills only 1 to 4, by side number; slot 0 stays Nothing.
    ''' </summary>
    Public aoPads(4) As INSToolPad

    ''' <summary>
    ''' Adapts a PictureBox to INSToolPad. The Single values are stored through CInt, which rounds
    ''' halves to even, so 2.5 becomes 2.
    ''' </summary>
    Private Class Pad
        Implements INSToolPad
        Public oBox As New PictureBox
        Public Property Left As Single Implements INSToolPad.Left
            Get
                Return oBox.Left
            End Get
            Set(v As Single)
                oBox.Left = CInt(v)
            End Set
        End Property
        Public Property Top As Single Implements INSToolPad.Top
            Get
                Return oBox.Top
            End Get
            Set(v As Single)
                oBox.Top = CInt(v)
            End Set
        End Property
        Public Property Width As Single Implements INSToolPad.Width
            Get
                Return oBox.Width
            End Get
            Set(v As Single)
                oBox.Width = CInt(v)
            End Set
        End Property
        Public Property Height As Single Implements INSToolPad.Height
            Get
                Return oBox.Height
            End Get
            Set(v As Single)
                oBox.Height = CInt(v)
            End Set
        End Property
        Public Property Visible As Boolean Implements INSToolPad.Visible
            Get
                Return oBox.Visible
            End Get
            Set(v As Boolean)
                oBox.Visible = v
            End Set
        End Property
    End Class

    ' The Focus List window.
    Public Class FocusList
        Implements INSfrmToolbar
        ''' <summary>
        ''' The properties only keep what is set; ModeChange and Refresh do nothing.
        ''' </summary>
        Public Property Left As Single Implements INSfrmToolbar.Left
        Public Property Top As Single Implements INSfrmToolbar.Top
        Public Property Width As Single Implements INSfrmToolbar.Width
        Public Property Height As Single Implements INSfrmToolbar.Height
        Public Property Visible As Boolean Implements INSfrmToolbar.Visible
        Public Property Hidden As Boolean Implements INSfrmToolbar.Hidden
        Public Sub ModeChange(nMode As enuMode) Implements INSfrmToolbar.ModeChange
        End Sub
        Public Sub Refresh() Implements INSfrmToolbar.Refresh
        End Sub
        ''' <summary>
        ''' Never set, so Handle reads IntPtr.Zero and WindowState reads 0.
        ''' </summary>
        Public ReadOnly Property Handle As IntPtr Implements INSfrmToolbar.Handle
        Public ReadOnly Property WindowState As Integer Implements INSfrmToolbar.WindowState
    End Class

    Public Sub New()
        ' The frame must be an MDI container for the toolbars' MDI callbacks below to describe a
        ' real MDI window.
        IsMdiContainer = True
        SetBounds(0, 0, 1000, 700)
        For nSide As Integer = 1 To 4
            Dim oPad As New Pad
            ' Side 1 is 1000x30 at the top, side 2 is 1000x30 at y 600, and sides 3 and 4 are
            ' 30x600. Docking then lays them out along the form's edges.
            oPad.oBox.SetBounds(0, If(nSide = 2, 600, 0), If(nSide > 2, 30, 1000), If(nSide > 2, 600, 30))
            ' Side 1 docks Top, side 2 Bottom, side 3 Left and side 4 Right.
            oPad.oBox.Dock = If(nSide = 1, DockStyle.Top, If(nSide = 2, DockStyle.Bottom, If(nSide = 3, DockStyle.Left, DockStyle.Right)))
            Controls.Add(oPad.oBox)
            aoPads(nSide) = oPad
        Next
    End Sub

    ''' <summary>
    ''' The arguments are joined by single spaces after CStr, so Record("ChartDateSetTBO", 5, True)
    ''' stores "ChartDateSetTBO 5 True".
    ''' </summary>
    Private Sub Record(ByVal ParamArray avArgs() As Object)
        colCalls.Add(String.Join(" ", avArgs.Select(Function(v) CStr(v))))
    End Sub

    ' INSToolbarsInfo
    Public Sub FLMove(fLeft As Single, fTop As Single) Implements INSToolbarsInfo.FLMove
    End Sub
    ''' <summary>
    ''' An auto-property with nothing else behind it; FLMove likewise ignores the position.
    ''' </summary>
    Public Property FLVisible As Boolean Implements INSToolbarsInfo.FLVisible
    ''' <summary>
    ''' The MDI geometry is the form's own bounds, so the toolbars lay out against a 1000x700 window
    ''' at 0,0.
    ''' </summary>
    Public ReadOnly Property MDILeft As Single Implements INSToolbarsInfo.MDILeft
        Get
            Return Left
        End Get
    End Property
    Public ReadOnly Property MDITop As Single Implements INSToolbarsInfo.MDITop
        Get
            Return Top
        End Get
    End Property
    Public ReadOnly Property MDIWidth As Single Implements INSToolbarsInfo.MDIWidth
        Get
            Return Width
        End Get
    End Property
    Public ReadOnly Property MDIHeight As Single Implements INSToolbarsInfo.MDIHeight
        Get
            Return Height
        End Get
    End Property
    Public ReadOnly Property MDITitleHeight As Single Implements INSToolbarsInfo.MDITitleHeight
        Get
            ' The caption height comes from the system, so it depends on the machine's settings.
            Return SystemInformation.CaptionHeight
        End Get
    End Property
    Public ReadOnly Property MDIBorderWidth As Single Implements INSToolbarsInfo.MDIBorderWidth
        Get
            ' A fixed 4 stands in for the border width, whatever the form's real border is.
            Return 4
        End Get
    End Property
    ''' <summary>
    ''' Both enabled flags are always True, so the toolbars never see a disabled frame.
    ''' </summary>
    Public ReadOnly Property MDIEnabled As Boolean Implements INSToolbarsInfo.MDIEnabled
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property MDIMenuEnabled As Boolean Implements INSToolbarsInfo.MDIMenuEnabled
        Get
            Return True
        End Get
    End Property
    Public ReadOnly Property MDIWindowState As Integer Implements INSToolbarsInfo.MDIWindowState
        Get
            Return CInt(WindowState)
        End Get
    End Property
    Public ReadOnly Property MDIWindowHandle As Integer Implements INSToolbarsInfo.MDIWindowHandle
        Get
            ' Reading Handle creates the form's window handle if none exists yet.
            Return Handle.ToInt32
        End Get
    End Property
    ''' <summary>
    ''' Retiling and the mode bar status are accepted but do nothing.
    ''' </summary>
    Public Sub MDIRetile() Implements INSToolbarsInfo.MDIRetile
    End Sub
    Public Sub MDISetModeBarStatus(bModeBarVisible As Boolean) Implements INSToolbarsInfo.MDISetModeBarStatus
    End Sub
    Public ReadOnly Property MDISTBStatusBarTop As Single Implements INSToolbarsInfo.MDISTBStatusBarTop
        Get
            ' With the 700-high frame this puts the status bar top at 680, leaving 20 for its
            ' height.
            Return Height - 20
        End Get
    End Property
    Public ReadOnly Property MDISTBStatusBarHeight As Single Implements INSToolbarsInfo.MDISTBStatusBarHeight
        Get
            Return 20
        End Get
    End Property
    ''' <summary>
    ''' Holds whatever the toolbars set; nothing else reads it.
    ''' </summary>
    Public Property MDISTBStatusBarVisible As Boolean Implements INSToolbarsInfo.MDISTBStatusBarVisible
    Public Sub ShowChartBookCharts(bVisible As Boolean) Implements INSToolbarsInfo.ShowChartBookCharts
    End Sub
    Public ReadOnly Property Mode As enuMode Implements INSToolbarsInfo.Mode
        Get
            ' Returns the last mode that SwitchMode stored.
            Return nMode
        End Get
    End Property

    ' INSToolbarExecute
    Public Sub AdvanceDate() Implements INSToolbarExecute.AdvanceDate
        ' Commands without arguments record their name alone.
        Record("AdvanceDate")
    End Sub
    Public Sub BrokerageEnterLong() Implements INSToolbarExecute.BrokerageEnterLong
        Record("BrokerageEnterLong")
    End Sub
    Public Sub BrokerageEnterShort() Implements INSToolbarExecute.BrokerageEnterShort
        Record("BrokerageEnterShort")
    End Sub
    Public Sub BrokerageClosePosition() Implements INSToolbarExecute.BrokerageClosePosition
        Record("BrokerageClosePosition")
    End Sub
    Public Sub BrokerageViewNotifications() Implements INSToolbarExecute.BrokerageViewNotifications
        Record("BrokerageViewNotifications")
    End Sub
    Public Sub BrokerageViewPortfolio() Implements INSToolbarExecute.BrokerageViewPortfolio
        Record("BrokerageViewPortfolio")
    End Sub
    Public Sub BrokerageViewAlerts() Implements INSToolbarExecute.BrokerageViewAlerts
        Record("BrokerageViewAlerts")
    End Sub
    Public Sub BrokerageViewEliteTraderSettings() Implements INSToolbarExecute.BrokerageViewEliteTraderSettings
        Record("BrokerageViewEliteTraderSettings")
    End Sub
    Public Sub BrokerageSelectBroker(sBroker As String) Implements INSToolbarExecute.BrokerageSelectBroker
        ' Commands with arguments record the name followed by each argument.
        Record("BrokerageSelectBroker", sBroker)
    End Sub
    Public Sub ChartBookNewTab(sCaption As String) Implements INSToolbarExecute.ChartBookNewTab
        Record("ChartBookNewTab", sCaption)
    End Sub
    Public Sub ChartbookCurrentTab(nTab As Integer) Implements INSToolbarExecute.ChartbookCurrentTab
        Record("ChartbookCurrentTab", nTab)
    End Sub
    Public Sub ChartBookInsertTab() Implements INSToolbarExecute.ChartBookInsertTab
        Record("ChartBookInsertTab")
    End Sub
    Public Sub ChartBookLabelTab() Implements INSToolbarExecute.ChartBookLabelTab
        Record("ChartBookLabelTab")
    End Sub
    Public Sub ChartBookPrint() Implements INSToolbarExecute.ChartBookPrint
        Record("ChartBookPrint")
    End Sub
    Public Sub ChartBookRemoveTab() Implements INSToolbarExecute.ChartBookRemoveTab
        Record("ChartBookRemoveTab")
    End Sub
    Public Sub ChartBookReset() Implements INSToolbarExecute.ChartBookReset
        Record("ChartBookReset")
    End Sub
    Public Sub ChartDateSetTBO(nTBO As Integer, bLastBar As Boolean) Implements INSToolbarExecute.ChartDateSetTBO
        Record("ChartDateSetTBO", nTBO, bLastBar)
    End Sub
    Public Sub ChartDateSetDate(dDate As Date, nCurrentTBO As Integer, nMinTBO As Integer, nMaxTBO As Integer) Implements INSToolbarExecute.ChartDateSetDate
        ' Only the date and the current TBO are recorded; the minimum and maximum are dropped, so
        ' tests can't check them.
        Record("ChartDateSetDate", dDate, nCurrentTBO)
    End Sub
    Public Sub ChartMonths(nMonths As Integer) Implements INSToolbarExecute.ChartMonths
        Record("ChartMonths", nMonths)
    End Sub
    Public Sub ChartPeriodsSetPeriods(nPeriods As Integer) Implements INSToolbarExecute.ChartPeriodsSetPeriods
        Record("ChartPeriodsSetPeriods", nPeriods)
    End Sub
    Public Sub DrawCommand(nCommand As enuDrawCommand) Implements INSToolbarExecute.DrawCommand
        Record("DrawCommand", nCommand)
    End Sub
    Public Sub DrawDynamicTarget(nMode As enuTargetMode) Implements INSToolbarExecute.DrawDynamicTarget
        Record("DrawDynamicTarget", nMode)
    End Sub
    Public Sub FastCharting(bChartFast As Boolean) Implements INSToolbarExecute.FastCharting
        Record("FastCharting", bChartFast)
    End Sub
    Public Sub PatternsEdit() Implements INSToolbarExecute.PatternsEdit
        Record("PatternsEdit")
    End Sub
    Public Sub PatternsSetPower(nPower As enuPatternPower) Implements INSToolbarExecute.PatternsSetPower
        Record("PatternsSetPower", nPower)
    End Sub
    Public Sub PeriodicitySetPeriodicityCompression(nPeriodicity As enuPeriodicity, nCompression As Short) Implements INSToolbarExecute.PeriodicitySetPeriodicityCompression
        ' Records periodicity and compression together, in that order.
        Record("PeriodicitySetPeriodicityCompression", nPeriodicity, nCompression)
    End Sub
    Public Sub QuickChartChartSymbol(sSymbol As String) Implements INSToolbarExecute.QuickChartChartSymbol
        Record("QuickChartChartSymbol", sSymbol)
    End Sub
    Public Sub RemoteChangeMode(nMode As enuMode) Implements INSToolbarExecute.RemoteChangeMode
        ' Records the requested mode without changing nMode, unlike SwitchMode.
        Record("RemoteChangeMode", nMode)
    End Sub
    Public Sub MoneyZoneDisplay() Implements INSToolbarExecute.MoneyZoneDisplay
        Record("MoneyZoneDisplay")
    End Sub
    Public Sub SeasonalityDisplay() Implements INSToolbarExecute.SeasonalityDisplay
        Record("SeasonalityDisplay")
    End Sub
    Public Sub StrategiesEditStrategy(sStrategy As String) Implements INSToolbarExecute.StrategiesEditStrategy
        Record("StrategiesEditStrategy", sStrategy)
    End Sub
    Public Sub StrategiesSwitchStrategy(sStrategy As String) Implements INSToolbarExecute.StrategiesSwitchStrategy
        Record("StrategiesSwitchStrategy", sStrategy)
    End Sub
    Public Sub TradeScopesSwitchTradeScope(bSymbol As Boolean, sTradeScope As String) Implements INSToolbarExecute.TradeScopesSwitchTradeScope
        Record("TradeScopesSwitchTradeScope", bSymbol, sTradeScope)
    End Sub
    Public Sub TradeScopesEditTradeScope() Implements INSToolbarExecute.TradeScopesEditTradeScope
        Record("TradeScopesEditTradeScope")
    End Sub
    Public Sub SwitchMode(nMode As enuMode) Implements INSToolbarExecute.SwitchMode
        ' The call is recorded, stored so that Mode reports it, and then pushed to the toolbars'
        ' global object, which must already be set.
        Record("SwitchMode", nMode)
        Me.nMode = nMode
        OTToolbars2016.modMain.goToolBars.Mode = nMode
    End Sub
    Public Sub ViewChartOptions() Implements INSToolbarExecute.ViewChartOptions
        Record("ViewChartOptions")
    End Sub
    Public Sub ViewFocuslist() Implements INSToolbarExecute.ViewFocuslist
        Record("ViewFocuslist")
    End Sub
    Public Sub ViewToDo() Implements INSToolbarExecute.ViewToDo
        Record("ViewToDo")
    End Sub
    Public Sub ViewFulcrumList() Implements INSToolbarExecute.ViewFulcrumList
        Record("ViewFulcrumList")
    End Sub
    ''' <summary>
    ''' The tile choice is recorded as given; no child windows are arranged.
    ''' </summary>
    Public Sub WindowsTile(nTile As Integer) Implements INSToolbarExecute.WindowsTile
        Record("WindowsTile", nTile)
    End Sub
    Public Sub WindowsTileAuto(bLock As Boolean) Implements INSToolbarExecute.WindowsTileAuto
        Record("WindowsTileAuto", bLock)
    End Sub
    Public Sub ScreenCaptureFrom(sImgpath As String) Implements INSToolbarExecute.ScreenCaptureFrom
        Record("ScreenCaptureFrom", sImgpath)
    End Sub
    ''' <summary>
    ''' Records the all-sessions flag, for example "UpdateAllSessions True".
    ''' </summary>
    Public Sub UpdateAllSessions(bAllSessions As Boolean) Implements INSToolbarExecute.UpdateAllSessions
        Record("UpdateAllSessions", bAllSessions)
    End Sub

End Class
