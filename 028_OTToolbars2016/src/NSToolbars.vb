' Holds the toolbar library's shared layout constants, its enums, its global objects and two
' image-file helpers, and declares three COM-visible interfaces whose members take toolbar
' commands, state updates and host-window queries. The module-level fields are the state that the
' rest of the library shares: most start as Nothing, while goFLToolBar and goSecurity are built
' when the module first loads. SaveImage and LoadImage pair up through file paths. SaveImage
' cycles through four PNG files and returns the path it wrote, and LoadImage reads an image back
' from such a path. Each Guid attribute gives its enum or interface a fixed COM identity.
Imports OTWindowsHook2016
Imports DrasaDex
Imports System.IO
Imports System.Runtime.InteropServices
Imports OTUtility2016


Public Module modMain

#Region "Constants"
  Friend Const PROJECT_NAME As String = "Toolbar Library"
  Friend Const PROJECT_ASSEMBLY_KEY As String = "X:\VB60\Dlls\Toolbars.snk"

  Friend Const TB_MODEBAR_SIZE_X = 53.3333321F

  Friend Const TB_SIZE_X As Integer = 25
  Friend Const TB_SIZE_Y As Integer = 24
  Friend Const TB_SPACE As Integer = 1
  Friend Const TB_BORDER As Integer = 3

  Private Const TB_BORDER_SIDE As Integer = 5
  Private Const TB_BORDER_SIDE_FLAT As Integer = 12

  Friend Const TB_OFFSET As Single = 6.66666651F
  Friend Const CAPTION_HEIGHT As Single = 13.3333329F
  Friend Const TITLEHEIGHT = 15

  Friend Const TB_ICON_OVERLAP_SIZE_X As Single = 25
  Friend Const TB_ICON_OVERLAP_SIZE_Y As Single = 24

  Friend Const TOOLPADBORDER As Single = 3
  Friend Const TOOLPADSIZEX As Single = 34
  Friend Const TOOLPADSIZEY As Single = 33

  Friend Const TOOLSIZEX As Single = 12
  Friend Const TOOLSIZEY As Single = 11.5F
  Friend Const vbMagenta As Integer = &HFF00FF


  ''' <summary>
  ''' Classic style gives 5 and flat gives 12. Any other value, such as an Integer 7 cast to the
  ''' enum, falls to Case Else and also gives 12.
  ''' </summary>
  Friend Function Get_TB_BORDER_SIDE(ByVal nStyle As enuToolbarStyle) As Integer
    Select Case nStyle
      Case enuToolbarStyle.enuClassic
        Return TB_BORDER_SIDE
      Case enuToolbarStyle.enuFlat
        Return TB_BORDER_SIDE_FLAT
      Case Else
        Return TB_BORDER_SIDE_FLAT
    End Select
  End Function

#End Region


#Region "Declarations"
  'Toolbars
  <Guid("CE71A55F-6FDA-42D3-8F2E-3BF4F7188FDD")>
  Public Enum enuTB_Align
    ''' <summary>
    ''' Zero is an enum's default, so an enuTB_Align variable that was never set reads as
    ''' TB_FLOATING.
    ''' </summary>
    TB_FLOATING = 0
    TB_ALIGN_TOP = 1
    TB_ALIGN_BOTTOM = 2
    TB_ALIGN_LEFT = 3
    TB_ALIGN_RIGHT = 4
  End Enum
  <Guid("941E4E9C-DBE8-4D2E-9814-E37EF4B127F2")>
  Public Enum enuTB_Size
    TB_ICON_TEXT = 0
    TB_ICON_ONLY = 1
  End Enum
  Friend Enum enuTB_Type
    TB_TOOLBAR = 1
    TB_FORM = 2
  End Enum
  Friend Enum enuTB_Orientation
    ''' <summary>
    ''' Values run from 3 to 6, so they do not overlap enuTB_Type's 1 and 2.
    ''' </summary>
    TB_HORIZ = 3
    TB_VERT = 4
    TB_FLOAT = 5
    TB_REDRAW = 6
  End Enum
  Public Enum enuToolbarStyle
    ''' <summary>
    ''' enuClassic is the implicit value 0, so an unset style reads as classic.
    ''' </summary>
    enuClassic
    enuFlat
  End Enum


  ''' <summary>
  ''' Callers must assign this field before they use it, because it is Nothing until then, as are
  ''' the other globals declared without New.
  ''' </summary>
  Public goOTCallBack As INSToolbarsInfo


  Friend gaoPicToolPad() As INSToolPad

  Public goToolbarExecute As INSToolbarExecute

  Public goToolBars As CToolBars

  Friend goFLToolBar As New CToolBar(False)


  Friend goIni As CIni

  Friend gfrmToolbars As frmToolBars

  Friend gfrmTBRemote As frmTBRemote

  Friend goPersist As CPersistToolBar

  Friend goSecurity As New CSecurity

#End Region

#Region "Standard Functions"
  ''' <summary>
  ''' When the values are equal, f2 is returned. Because any comparison with NaN is False,
  ''' MaxVal(NaN, 3) returns 3 while MaxVal(3, NaN) returns NaN.
  ''' </summary>
  Friend Function MaxVal(ByVal f1 As Single, ByVal f2 As Single) As Single
    If f1 > f2 Then
      Return f1
    Else
      Return f2
    End If
  End Function
  ''' <summary>
  ''' This slot counter persists across calls and starts at 0, so it chooses which of the four
  ''' rotating image files SaveImage writes next.
  ''' </summary>
  Private mnImageSlot As Integer
  ''' <summary>
  ''' Writes the image as PNG under AppPath's _NSImg folder and returns its full path. A path from
  ''' an earlier call names a file that a later call will overwrite. The Catch runs only when
  ''' FilterNativeException returns True, and then sNativeInfo is appended to the logged stack and
  ''' Nothing is returned. Otherwise the exception propagates.
  ''' </summary>
  Public Function SaveImage(ByVal oImage As Image) As String
    Dim sNativeInfo As String = String.Empty
    Try
      Dim spath As String

      ' The folder is created on first use, so the Save below never targets a missing directory.
      spath = AppPath() & "\_NSImg\"
      If Not Directory.Exists(spath) Then
        Directory.CreateDirectory(spath)
      End If

      ' The counter is advanced before use, so successive calls write slots 1, 2, 3, 0, 1 and so
      ' on. The fifth call therefore replaces the file returned by the first.
      If mnImageSlot = 3 Then mnImageSlot = 0 Else mnImageSlot = mnImageSlot + 1

      ' Any old file in the slot is removed before the new image is saved.
      If File.Exists(spath & "_NsImg" & mnImageSlot & ".png") Then File.Delete(spath & "_NsImg" & mnImageSlot & ".png")
      oImage.Save(spath & "_NsImg" & mnImageSlot & ".png", System.Drawing.Imaging.ImageFormat.Png)

      Return spath & "_NsImg" & mnImageSlot & ".png"

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
    Return Nothing
  End Function


  ''' <summary>
  ''' Image.FromFile keeps the file open until the returned Image is disposed. The caller should
  ''' dispose it before SaveImage comes back to the same slot, or the Delete there may fail. On a
  ''' filtered exception, Nothing is returned.
  ''' </summary>
  Public Function LoadImage(ByVal spath As String) As Image
    Dim sNativeInfo As String = String.Empty
    Try

      Return System.Drawing.Image.FromFile(spath)

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
    End Try
    Return Nothing

  End Function



#End Region

End Module

#Region "Toolbars"
''' <summary>
''' Command sink with one Sub per toolbar action. Each member takes only the values that the action
''' needs, such as a tab index, a symbol, a mode or a date with its TBO bounds.
''' </summary>
<Guid("08E277E1-4FF9-49D0-9BC9-5C0DB9C98C44")>
Public Interface INSToolbarExecute


    Sub AdvanceDate()

    Sub BrokerageEnterLong()
    Sub BrokerageEnterShort()
    Sub BrokerageClosePosition()
    Sub BrokerageViewNotifications()
    Sub BrokerageViewPortfolio()
    Sub BrokerageViewAlerts()
    Sub BrokerageViewEliteTraderSettings()
    Sub BrokerageSelectBroker(ByVal sBroker As String)

    Sub ChartBookNewTab(ByVal sCaption As String)
    Sub ChartbookCurrentTab(ByVal nTab As Integer)
    Sub ChartBookInsertTab()
    Sub ChartBookLabelTab()
    Sub ChartBookPrint()
    Sub ChartBookRemoveTab()
    Sub ChartBookReset()

    Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal bLastBar As Boolean)
    ''' <summary>
    ''' Along with the chosen date, this passes the current TBO and the allowed minimum and maximum,
    ''' so the receiver gets the whole range in a single call.
    ''' </summary>
    Sub ChartDateSetDate(ByVal dDate As Date, ByVal nCurrentTBO As Integer, ByVal nMinTBO As Integer, ByVal nMaxTBO As Integer)
    Sub ChartMonths(ByVal nMonths As Integer)
    Sub ChartPeriodsSetPeriods(ByVal nPeriods As Integer)

    Sub DrawCommand(ByVal nCommand As enuDrawCommand)
    Sub DrawDynamicTarget(ByVal nMode As enuTargetMode)

  Sub FastCharting(ByVal bChartFast As Boolean)


  Sub PatternsEdit()
    Sub PatternsSetPower(ByVal nPower As enuPatternPower)

    Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Sub QuickChartChartSymbol(ByVal sSymbol As String)

    Sub RemoteChangeMode(ByVal nMode As enuMode)

    Sub MoneyZoneDisplay()

  Sub SeasonalityDisplay()

  Sub StrategiesEditStrategy(ByVal sStrategy As String)
    Sub StrategiesSwitchStrategy(ByVal sStrategy As String)

    Sub TradeScopesSwitchTradeScope(ByVal bSymbol As Boolean, ByVal sTradeScope As String)
    Sub TradeScopesEditTradeScope()

    Sub SwitchMode(ByVal nMode As enuMode)

    Sub ViewChartOptions()
    Sub ViewFocuslist()
    Sub ViewToDo()
    Sub ViewFulcrumList()

    Sub WindowsTile(ByVal nTile As Integer)
    Sub WindowsTileAuto(ByVal bLock As Boolean)


    Sub ScreenCaptureFrom(ByVal sImgpath As String)

    Sub UpdateAllSessions(ByVal bAllSessions As Boolean)
End Interface

''' <summary>
''' Interface for pushing state into the toolbars: initializers fill lists and ranges, setters
''' select values, and the properties expose the current selections.
''' </summary>
<Guid("03B6F7E9-1AFD-414B-8E0A-B6F7E4005DDE")>
Public Interface INSToolbarUpdate

  Sub ShowToolbarsForm()

  'Toolbars
  Sub AdvanceDateSetDate(ByVal sDate As String)
    Sub AdvanceDateEnable(ByVal bEnable As Boolean)

    Sub BrokerConnectionStatus(ByVal bElite As Boolean, ByVal bConnected As Boolean, ByVal bPaperBased As Boolean)
    Sub BrokerNotificationsAlert(ByVal bEnable As Boolean)
    ''' <summary>
    ''' The broker names are passed ByRef together with the selected broker and the connection
    ''' flags, so one call can fill the list and set the status.
    ''' </summary>
    Sub BrokerageInitializeBrokerList(ByRef asBrokers() As String, ByVal sSelectedBroker As String, ByVal bConnected As Boolean, ByVal bPaperBased As Boolean)

    Sub ChartBookClear()
    Sub ChartBookSetTab(ByVal nTab As Integer, ByVal sCaption As String)
    Sub ChartBookSetNumTabs(ByVal nNumTabs As Integer)
    Sub ChartDateInitialize(ByVal nTBOMin As Integer, ByVal nTBOMax As Integer)
    Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal sDate As String)
    ''' <summary>
    ''' This is the only Function here and reports whether the chart date sits at its upper bound.
    ''' </summary>
    Function ChartDateIsAtMaximum() As Boolean
    Sub ChartMonthsReset()
    Sub ChartMonthsSetTimeFrame(ByVal nPeriodicity As enuPeriodicity)

    Sub ChartPeriodsInitialize(ByVal nPeriodsMin As Integer, ByVal nPeriodsMax As Integer)
    Sub ChartPeriodsSetPeriod(ByVal nPeriods As Integer)

    Sub DrawingSwitchtoPointer()

    'Misc Toolbars
    Sub FLRecordPosition(ByVal fLeft As Single, ByVal fTop As Single)


  Sub PeriodicityFillPeriodNameComboBox(ByVal oStrategyMgr As OTVotingEngine2016.CStrategyManager, ByVal nSelectPeriodicity As enuPeriodicity, ByVal nSelectCompression As Int32, ByVal bEOD As Boolean)
    Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Sub RemoteDisplay(ByVal nButtonSize As Integer)
    Sub RemoteHide()

    ''' <summary>
    ''' The bSelectDefaultStrategy flag decides whether sDefaultStrategy becomes the current
    ''' selection after the list is filled.
    ''' </summary>
    Sub StrategiesInitialize(ByRef asStrategies() As String, ByVal sDefaultStrategy As String, ByVal bSelectDefaultStrategy As Boolean)

    Sub TradeScopesInitialize(ByVal sDefaultScope As String, ByVal bSelectDefault As Boolean, ByVal bSymbol As Boolean)

    Sub ViewsSetToDoStatus(ByVal bRT As Boolean, ByVal bExclamation As Boolean)

    ' Read and set through goToolBars.TB by 015 and 041.
    Property ChartBookCurrentTab As Integer
    Property ChartBookTabCaption As String
    Property PatternPower As enuPatternPower
    Property QuickChartActiveSymbol As String
    Property StrategiesStrategy As String
    Property WindowsTileAuto As Boolean
    Property WindowsTileMode As Integer
End Interface

''' <summary>
''' Interface for querying the host window. It reports position, size, title and border measures as
''' Single values, along with enabled, state, handle and status-bar data, and it accepts calls that
''' move the floating label, retile windows and set the mode bar.
''' </summary>
<Guid("9A1056CC-2A64-4875-81F2-4A8355ED8573")>
Public Interface INSToolbarsInfo
    'Floating Label
    Sub FLMove(ByVal fLeft As Single, ByVal fTop As Single)
    Property FLVisible As Boolean

    ReadOnly Property MDILeft As Single
    ReadOnly Property MDITop As Single
    ReadOnly Property MDIWidth As Single
    ReadOnly Property MDIHeight As Single
    ReadOnly Property MDITitleHeight As Single
    ReadOnly Property MDIBorderWidth As Single
    ReadOnly Property MDIEnabled As Boolean
    ReadOnly Property MDIMenuEnabled As Boolean
    ReadOnly Property MDIWindowState As Integer
    ReadOnly Property MDIWindowHandle As Integer

    Sub MDIRetile()
    Sub MDISetModeBarStatus(ByVal bModeBarVisible As Boolean)

    ReadOnly Property MDISTBStatusBarTop As Single
    ReadOnly Property MDISTBStatusBarHeight As Single
    Property MDISTBStatusBarVisible As Boolean

    Sub ShowChartBookCharts(ByVal bVisible As Boolean)
    ReadOnly Property Mode As enuMode
End Interface


#End Region
