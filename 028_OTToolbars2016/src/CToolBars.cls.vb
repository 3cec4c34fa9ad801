Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTVotingEngine2016
Imports OTUtility2016

''' <summary>
''' The class is exposed to COM under these class and interface GUIDs. COM clients bind to them, so
''' they must stay fixed.
''' </summary>
<ComClass("CEC65339-129F-4F70-A8F8-2A407557CFF9", "54E6C982-F5C9-4A2F-80D7-6044FDF349D2")> _
Public Class CToolBars
    Implements IDisposable
    Implements INSToolbarUpdate
    ''' <summary>
    ''' Toolbars heading in the INI File
    ''' </summary>
    Public Const INI_SECT_TOOLBARS As String = "Toolbars"
    ''' <summary>
    ''' ToolSize item in the INI File
    ''' </summary>
    Private Const INI_ITEM_TOOL_SIZE As String = "ToolSize"
    ''' <summary>
    ''' ToolTips item in the INI File
    ''' </summary>
    Private Const INI_ITEM_TOOL_TIPS As String = "ToolTips"
    ''' <summary>
    ''' ToolLock item in the INI File
    ''' </summary>
    Private Const INI_ITEM_TOOL_LOCK As String = "ToolbarLock"

    Private mnSize As enuTB_Size
    Private mnMode As enuMode
    Private mnStyle As enuToolbarStyle
    Private mbLocked As Boolean
    Private mbToolTips As Boolean
    Private mbInitialized As Boolean
    Private mbDocking As Boolean
    Private mbDrawingTBQuickClick As Boolean
    ''' <summary>
    ''' This is keyed by enuTB_Align, with one pad per side. It is created in Initialize and is
    ''' Nothing after Dispose.
    ''' </summary>
    Private mcolToolPad As SortedList
    ''' <summary>
    ''' This is a SortedList keyed by toolbar name, so enumeration follows name sort order, not load
    ''' order. The indexer returns Nothing for a name that was never added, which is what happens to
    ''' toolbars the licence does not load.
    ''' </summary>
    Private mcolToolBars As New SortedList()
    ''' <summary>
    ''' This is the width reserved left of the left toolpad for the mode bar. It is 0 while the bar
    ''' is hidden and 53.333332 once it is shown.
    ''' </summary>
    Private mfModeBarOffset As Single
    Private mbModeBarVis As Boolean
    ''' <summary>
    ''' The mode bar is created with the instance, before Initialize, so the Mode setter can always
    ''' reach it.
    ''' </summary>
    Private mfrmTBModeBar As New frmTBModeBar

    ''' <summary>
    ''' Initialize all of the toolbars
    ''' </summary>
    ''' <param name="sIniPath">Program's executable path</param>
    ''' <param name="oOTCallBack">OTCallBack object to query the MDI interface and handle images</param>
    ''' <param name="oToolbarExecute">Object that defines Toolbar Click Events</param>
    ''' <param name="oFLToolbarFRM">Focus List Form Interface Pointer</param>
    ''' <param name="aoPicToolPad">PictureBox Array that houses the toolbar icon images</param>
    ''' <param name="hWndMDI">MDI Handle</param>
    Public Sub Initialize(ByVal sIniPath As String, _
                          ByVal oOTCallBack As INSToolbarsInfo, _
                          ByVal oToolbarExecute As INSToolbarExecute, _
                          ByVal oFLToolbarFRM As INSfrmToolbar, _
                          ByRef aoPicToolPad() As INSToolPad, _
                          ByVal hWndMDI As Integer)
        Const sPROC As String = "Initialize"

        Dim sProcLine As String = String.Empty

        Try

            mcolToolPad = New SortedList

            ' Set the global pointers
            goToolBars = Me
            ' These globals are set first because InitToolPads, GetToolSize and the Focus List
            ' setup read them. The Focus List reads its tooltip setting back through goToolBars.
            goIni = New OTUtility2016.CIni(sIniPath, "INI")
            goPersist = New CPersistToolBar(sIniPath)
            goOTCallBack = oOTCallBack
            goToolbarExecute = oToolbarExecute

            ' make sure the security module get initialized here
            goSecurity.Initialize()

            ' Keep Track of the Picture Boxes
            gaoPicToolPad = aoPicToolPad

            ' Set up default values
            mnSize = -1        ' Force size change, when SIZE is set
            ' Mode 0 means no mode. Assigning 0 through Mode later only stores it and never
            ' triggers ChangeMode.
            mnMode = 0
            ' gaoPicToolPad must be assigned and mcolToolPad created before this call, because
            ' each toolpad is built from the picture box indexed by its side.
            InitToolPads()
            ' This runs before any toolbar is loaded and while mbInitialized is still False. The
            ' mode set inside UpdateSize is 0, and NotifyDrop exits at its guard, so in practice
            ' this resets the toolpads and records the saved size.
            SIZE = GetToolSize()
            mbLocked = GetToolLock()
            mbToolTips = GetToolTips()
            ' The style always starts as Classic. The Style setter only acts on a value that
            ' differs from the current one.
            mnStyle = enuToolbarStyle.enuClassic
            ' The key defaults to False when it is missing from the INI file.
            mbDrawingTBQuickClick = goIni.LoadData(INI_SECT_TOOLBARS, "DrawingTBQuickClick", False)

            ' Initialize The Focus List
            InitializeFL(oFLToolbarFRM, hWndMDI)
            mfrmTBModeBar.Initialize(hWndMDI)
            ' This is set before the toolbars load, so any call back into this class during
            ' LoadToolbar already passes the mbInitialized guards in NotifyDrop, Redraw and
            ' ChangeMode.
            mbInitialized = True

            '// If you add new toolbars or change the name of the toolbar | form
            ' then change the associated toolbar name in the following function calls.
            ' Load toolbars (alphabetically) and initialize menus
            LoadToolbar(New frmTBAdvanceDate, False, hWndMDI)
            LoadToolbar(New frmTBBrokerage, False, hWndMDI)
            LoadToolbar(New frmTBChartBook, False, hWndMDI)
            LoadToolbar(New frmTBChartDate, False, hWndMDI)
            LoadToolbar(New frmTBChartMonths, False, hWndMDI)
            LoadToolbar(New frmTBChartOptions, False, hWndMDI)
            LoadToolbar(New frmTBChartPeriods, False, hWndMDI)
            LoadToolbar(New frmTBDrawings, False, hWndMDI)
            ' Licence checks decide which toolbars exist. A toolbar that is skipped here is absent
            ' from mcolToolBars, so its update methods below do nothing.
            If goSecurity.OTXpress() = False Then
                LoadToolbar(New frmTBDrawings2, False, hWndMDI)
            End If
            LoadToolbar(New frmTBTutorials, False, hWndMDI)
            LoadToolbar(New frmTBOnlineMode, False, hWndMDI)
            LoadToolbar(New frmTBPatternPower, False, hWndMDI)
            LoadToolbar(New frmTBPeriodicity, False, hWndMDI)
            LoadToolbar(New frmTBQuickChart, False, hWndMDI)
            If goSecurity.AuthorizedSeasonality() OrElse goSecurity.AuthorizedSeasonality2() Then
                LoadToolbar(New frmTBSeasonality, False, hWndMDI)
            End If
            If goSecurity.AuthorizedMoneyZone() Then
                LoadToolbar(New frmTBMoneyZone, False, hWndMDI)  ' This toolbar is the configuration toolbar for the Money Zones
            End If
            LoadToolbar(New frmTBSnapShot, False, hWndMDI)
            LoadToolbar(New frmTBStrategy, False, hWndMDI)
            LoadToolbar(New frmTBViews, False, hWndMDI)
            LoadToolbar(New frmTBWindows, False, hWndMDI)

            If goSecurity.AuthorizedFulcrum() Or goSecurity.AuthorizedFulcrumBlock() Then
                LoadToolbar(New frmTBFulcrum, False, hWndMDI)
            End If

            If goSecurity.AuthorizedOptionsModule Then
                LoadToolbar(New frmTBOptionFinder, False, hWndMDI)
            End If
            ' AllSessions and TradeView are loaded for every licence.
            LoadToolbar(New frmTBAllSessions, False, hWndMDI)
            If goSecurity.AuthorizedDynamicTarget Then
                LoadToolbar(New frmTBDynamicTarget, False, hWndMDI)
            End If

            If goSecurity.AuthorizedAdvancedCycleTrader Then
                LoadToolbar(New frmTBAdvancedCycleTrader, False, hWndMDI)
            End If

            If goSecurity.AuthorizedTradeScope2() Then
                LoadToolbar(New frmTBTradeScope, False, hWndMDI)
            End If
            LoadToolbar(New frmTBTradeView, False, hWndMDI)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            ' This is reached only when FilterNativeException returns True. Any other exception
            ' leaves Initialize unhandled, possibly with only part of the toolbars loaded.
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Shutdown Everything!
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose

        Const sPROC As String = "Dispose"

        Dim sProcLine As String = String.Empty

        Try

            Dim foToolBar As CToolBar
            Dim foToolPad As CToolPad

            ' This is cleared first so that any Redraw, NotifyDrop or ChangeMode call triggered
            ' during teardown exits early.
            mbInitialized = False

            ' Unload all new forms
            goFLToolBar = Nothing

            ' Release pointers to toolbars
            For Each foToolBar In mcolToolBars.Values
                ' Only toolbar-type entries are disposed here. Form-type entries such as the Focus
                ' List are just released with the list.
                If foToolBar.ToolType <> enuTB_Type.TB_FORM Then
                    foToolBar.Dispose()
                End If
            Next foToolBar

            ' Initialize recreates mcolToolPad but not mcolToolBars, so this instance cannot be
            ' initialized again after Dispose.
            mcolToolBars = Nothing

            For Each foToolPad In mcolToolPad.Values
                ' Each pad is hidden before it is disposed.
                foToolPad.Visible = False
                foToolPad.Dispose()
            Next foToolPad

            mcolToolPad = Nothing

            ' Redraw checks gaoPicToolPad and exits once it is Nothing.
            gaoPicToolPad = Nothing

            If Not mfrmTBModeBar Is Nothing Then
                mfrmTBModeBar.Dispose()
                mfrmTBModeBar = Nothing
            End If
            ' gfrmToolbars is the form created by ShowToolbarsForm, and the SIZE setter
            ' re-initializes it.
            If Not gfrmToolbars Is Nothing Then
                gfrmToolbars.Dispose()
                gfrmToolbars = Nothing
            End If

            goOTCallBack = Nothing
            goToolbarExecute = Nothing

            ' Release INI object
            If goIni IsNot Nothing Then
                ' GetToolTips checks goIni for Nothing, so after this line it returns False
                ' instead of reading the file.
                goIni.Dispose()
            End If
            goIni = Nothing

            If goPersist IsNot Nothing Then
                goPersist.Dispose()
            End If
            goPersist = Nothing

            ' The self pointer is cleared last, after everything reachable through it has been
            ' released.
            goToolBars = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Initialize a specific toolbar
    ''' </summary>
    ''' <param name="oFrm">Toolbar instance of a specific toolbar</param>
    ''' <param name="bForm">If true it is a form else a toolbar</param>
    ''' <param name="hWndMDI">MDI Handle</param>
    Private Sub LoadToolbar(ByVal oFrm As frmTBBase, ByVal bForm As Boolean, ByVal hWndMDI As Integer)

        ' Init a specific toolbar
        Dim foToolBar As New CToolBar(True)
        ' Every call in Initialize passes False, so all loaded toolbars are of type TB_TOOLBAR.
        Dim fnTBType As enuTB_Type

        If bForm = True Then
            fnTBType = enuTB_Type.TB_FORM
        Else
            fnTBType = enuTB_Type.TB_TOOLBAR
        End If

        ' The form receives its CToolBar before that toolbar is initialized with the form.
        ' InitTBControls runs last, after the toolbar is registered under its name.
        oFrm.InitTB(foToolBar)

        foToolBar.Initialize(oFrm.TBName, fnTBType, hWndMDI, oFrm, oFrm)
        ' SortedList.Add throws on a duplicate name, which stops the loading of every toolbar
        ' after this one. The update methods below look toolbars up by each form's TOOLBARNAME, so
        ' TBName has to equal that constant for them to be found.
        mcolToolBars.Add(oFrm.TBName, foToolBar)

        'frmTB.InitTBControls added to initialize the form somewhere deep in the bowels
        oFrm.InitTBControls()

    End Sub


    ''' <summary>
    ''' Initialize the Focus List
    ''' </summary>
    ''' <param name="oFLToolbarFRM">Focus List Form Interface Pointer</param>
    ''' <param name="hWndMDI">MDI Handle</param>
    Private Sub InitializeFL(ByVal oFLToolbarFRM As INSfrmToolbar, ByVal hWndMDI As Integer)

        ' Focus List Toolbar
        ' Note:  goFLToolBar is instantiated in modMain

        goFLToolBar.Initialize("Focus List", enuTB_Type.TB_FORM, hWndMDI, Nothing, oFLToolbarFRM)
        ' The Focus List is registered like a form-type toolbar. Its CToolBar is the global
        ' goFLToolBar, and it has no TBForm.
        mcolToolBars.Add(goFLToolBar.Name, goFLToolBar)
        ' The Focus List is allowed only in these four modes. The "L" argument is passed as it
        ' stands.
        goFLToolBar.Allow(enuMode.REAL_MODE, "L")
        goFLToolBar.Allow(enuMode.REMOTE_MODE, "L")
        goFLToolBar.Allow(enuMode.GAME_MODE, "L")
        goFLToolBar.Allow(enuMode.LAB_MODE, "L")

        ' Oct02 - Make Focus List docking
        goFLToolBar.MinWidth = 6.0#
        goFLToolBar.MaxWidth = 100.0#

        ' Mar19
        goFLToolBar.ToolTips(goToolBars.GetToolTips)

    End Sub


    ''' <summary>
    ''' Initialize the toolpads
    ''' </summary>
    Private Sub InitToolPads()

        Dim nSide As enuTB_Align

        ' This assumes the four sides are contiguous enum values from TB_ALIGN_TOP to
        ' TB_ALIGN_RIGHT. The picture box array must have an entry at each of those indices.
        For nSide = enuTB_Align.TB_ALIGN_TOP To enuTB_Align.TB_ALIGN_RIGHT
            ' Pads are keyed by side, so enumeration order and the first-match rules in NotifyMove
            ' and NotifyDrop follow enum order.
            mcolToolPad.Add(nSide, New CToolPad(nSide, gaoPicToolPad(nSide)))
        Next nSide

    End Sub


    ''' <summary>
    ''' Determines which toolpad the toolbar falls into
    ''' </summary>
    ''' <param name="oToolBar">Toolbar that has been moved</param>
    Friend Sub NotifyMove(ByVal oToolBar As CToolBar)
        ' oToolBar moved. Determine which toolpad to dock to if necessary

        Dim oToolPad As CToolPad

        ' Pending window messages are processed before the toolbar and pad positions are compared.
        goProcess.DoEvents(True)

        For Each oToolPad In mcolToolPad.Values
            ' Only the orientation is previewed while the toolbar moves; docking happens in
            ' NotifyDrop. The first pad in side order that both overlaps and allows the toolbar
            ' wins.
            If (oToolPad.Overlap(oToolBar) And oToolBar.Allowed(oToolPad.Side)) Then

                oToolBar.Orientation = oToolPad.Orientation
                Exit Sub

            End If
        Next oToolPad

        ' A toolbar that overlaps no allowed pad is shown as floating.
        oToolBar.Orientation = enuTB_Orientation.TB_FLOAT

    End Sub


    ''' <summary>
    ''' Focus List Drop
    ''' </summary>
    ''' <param name="bDelete">If TRUE then we have a delete operation</param>
    Public Sub NotifyDropFL(ByVal bDelete As Boolean)
        Const sPROC As String = "NotifyDropFL"

        Dim sProcLine As String = String.Empty

        Try
            NotifyDrop(goFLToolBar, bDelete)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' NotifyDrop
    ''' </summary>
    ''' <param name="oToolBar">Toolbar object</param>
    ''' <param name="bDelete">Boolean, if True then T is being removed</param>
    Friend Sub NotifyDrop(ByVal oToolBar As CToolBar, ByVal bDelete As Boolean)
        ' oToolBar details a drop event. Determine which toolpad should receive it and dock.
        ' Also notify the toolpads where the toolbar was docked to.

        Dim oToolPad As CToolPad

        ' Drops are ignored while the Docking property is set, and also for a Nothing toolbar.
        If mbDocking Or (oToolBar Is Nothing) Then Exit Sub
        If (mbInitialized = False) Then Exit Sub

        ' If toolbar was docked then notify the old toolpad
        If oToolBar.Docked Then
            ' Form-type toolbars have their position recorded while still docked on the old pad.
            ' Toolbar-type entries are recorded further down, after a new dock has been looked
            ' for.
            If oToolBar.ToolType = enuTB_Type.TB_FORM Then
                If bDelete = True Then
                    goPersist.Delete(oToolBar)
                Else
                    goPersist.RecordPosition(oToolBar)
                End If
            End If

            ' The toolbar always leaves its old pad first, even if it is dropped back onto the
            ' same one.
            oToolBar.ToolPad.UnDock(oToolBar)

        End If

        ' A hidden toolbar is undocked and stays undocked.
        If oToolBar.Visible() Then
            ' Find a new dock

            For Each oToolPad In mcolToolPad.Values

                ' The first pad in side order that overlaps the toolbar and is allowed for it
                ' receives the toolbar. If none qualifies, the toolbar stays floating.
                If (oToolPad.Overlap(oToolBar) AndAlso oToolBar.Allowed(oToolPad.Side)) Then

                    oToolPad.Dock(oToolBar, True)
                    Exit For

                End If

            Next oToolPad

        End If

        ' If toolbar was not docked then it is floating.
        If oToolBar.ToolType = enuTB_Type.TB_TOOLBAR Then
            If bDelete = True Then
                goPersist.Delete(oToolBar)
            Else
                goPersist.RecordPosition(oToolBar)
            End If
        End If

        ' This always runs, so every drop ends with a retile of the MDI window.
        CleanPads()

    End Sub

    ''' <summary>
    ''' Clean up the padding on the toolpads
    ''' </summary>
    Private Sub CleanPads()
        Dim bUpdated As Boolean
        Dim oToolPad As CToolPad

        For Each oToolPad In mcolToolPad.Values

            ' Or is used instead of OrElse so that CleanUp runs on every toolpad. Otherwise pads
            ' after the first one that reports a change would not be cleaned.
            bUpdated = bUpdated Or oToolPad.CleanUp

        Next oToolPad

        ' Redraw only runs when some pad actually changed, but the MDI retile below runs every
        ' time.
        If bUpdated Then
            Redraw()
        End If

        ' Tell Parent to retile
        goOTCallBack.MDIRetile()

    End Sub

    ''' <summary>
    ''' Check the number of available on the toolpads
    ''' </summary>
    Public Sub CheckPosition()
        Dim fTop As Single
        Dim fLeft As Single
        Dim fHeight As Single
        Dim fWidth As Single
        Dim oToolPad As CToolPad
        Const sPROC As String = "CheckPosition"

        Dim sProcLine As String = String.Empty

        Try
            ' oForm moved programatically.
            If Not mbInitialized Then Exit Sub
            ' Nothing is repositioned while the MDI window is minimized.
            If goOTCallBack.MDIWindowState = FormWindowState.Minimized Then Exit Sub

            For Each oToolPad In mcolToolPad.Values

                oToolPad.CheckPosition()

                ' Only the left toolpad positions the mode bar. The height here is the pad's own
                ' height, without the bottom pad's ModeBarHeight.
                If (oToolPad.Side = enuTB_Align.TB_ALIGN_LEFT) Then

                    If ModeBarVis Then

                        fTop = oToolPad.Top
                        ' The mode bar fills the strip mfModeBarOffset wide just left of the left
                        ' toolpad. For example, pad Left 60 and offset 53.333332 give Left
                        ' CInt(6.666668) = 7 and Width CInt(53.333332) = 53.
                        fLeft = oToolPad.Left - mfModeBarOffset
                        fHeight = oToolPad.Height
                        fWidth = mfModeBarOffset

                        mfrmTBModeBar.Location = New System.Drawing.Point(CInt(fLeft), CInt(fTop))
                        mfrmTBModeBar.Size = New System.Drawing.Size(CInt(fWidth), CInt(fHeight))

                    End If

                End If

            Next oToolPad

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Redraws the toolbars
    ''' </summary>
    Public Sub Redraw()
        Const sPROC As String = "Redraw"

        Dim sProcLine As String = String.Empty

        Try
            Dim fTop As Single
            Dim fLeft As Single
            Dim fHeight As Single
            Dim fWidth As Single
            Dim fModeHeight As Single
            Dim oToolPad As CToolPad

            ' These guards let Redraw be called before Initialize completes and after Dispose
            ' without touching released objects.
            If Not mbInitialized Then Exit Sub

            If mcolToolPad Is Nothing Then Exit Sub
            If mcolToolPad.Values Is Nothing Then Exit Sub
            If gaoPicToolPad Is Nothing Then Exit Sub

            ' First redraw the toolpads
            For Each oToolPad In mcolToolPad.Values

                ' The pads are redrawn first so that the Top, Left and Height values read below
                ' are current.
                oToolPad.Redraw()

            Next oToolPad

            ' The mode bar is not repositioned while the MDI window is minimized.
            If ModeBarVis AndAlso goOTCallBack.MDIWindowState <> FormWindowState.Minimized Then

                ' get the mode height
                oToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_BOTTOM)
                fModeHeight = oToolPad.ModeBarHeight

                ' get the left toolpad's info
                oToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_LEFT)
                fTop = oToolPad.Top
                fLeft = oToolPad.Left - mfModeBarOffset
                ' The mode bar reaches below the left pad by the bottom pad's ModeBarHeight. For
                ' example, Top 30, Height 400 and ModeBarHeight 20 give a bar 420 high starting at
                ' 30.
                fHeight = oToolPad.Height + fModeHeight
                fWidth = mfModeBarOffset

                ' A zero width, as when the offset is 0, or a zero height leaves the mode bar
                ' where it was.
                If (fWidth > 0) And (fHeight > 0) Then
                    mfrmTBModeBar.Location = New System.Drawing.Point(CInt(fLeft), CInt(fTop))
                    mfrmTBModeBar.Size = New System.Drawing.Size(CInt(fWidth), CInt(fHeight))
                End If

            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Resets the size of all the toolbars if there is a change
    ''' </summary>
    Private Sub Reset()

        Dim oToolBar As CToolBar
        Dim oToolPad As CToolPad

        ' First reset toolbars
        For Each oToolBar In mcolToolBars.Values
            ' Only toolbar-type entries are reset; form-type entries such as the Focus List are
            ' left alone. The pads are reset afterwards.
            If oToolBar.ToolType <> enuTB_Type.TB_FORM Then
                oToolBar.Reset()
            End If
        Next oToolBar

        For Each oToolPad In mcolToolPad.Values
            oToolPad.Reset()
        Next oToolPad

    End Sub


    ''' <summary>
    ''' GetList
    ''' </summary>
    ''' <param name="asToolbarNames">Array Of Toolbar Names</param>
    ''' <param name="nNumToolbars">Number Of Toolbars</param>
    Friend Sub GetList(ByRef asToolbarNames() As String, ByRef nNumToolbars As Integer)

        Dim oToolBar As CToolBar
        Dim nIndex As Integer

        nNumToolbars = mcolToolBars.Count

        ' Index 0 is left empty, and names fill indices 1 to the count in name order. With no
        ' toolbars, the result is a one-element array and a count of 0.
        ReDim asToolbarNames(0 To nNumToolbars)

        For nIndex = 1 To nNumToolbars
            ' The collection is zero-based, so index 1 of the result reads item 0.
            oToolBar = CType(mcolToolBars.GetByIndex(nIndex - 1), CToolBar)
            asToolbarNames(nIndex) = oToolBar.Name
        Next

    End Sub


    ''' <summary>
    ''' Maximum size allowed on each toolpad
    ''' </summary>
    ''' <param name="nSide">Side: top, bottom, right, left</param>
    ''' <returns>On the toolpad the max length is given</returns>
    Private Function MaxAvailable(ByVal nSide As enuTB_Align) As Single

        Dim oToolPad As CToolPad

        If Not mcolToolPad Is Nothing Then
            If gaoPicToolPad Is Nothing Then Exit Function

            Select Case nSide
                Case enuTB_Align.TB_ALIGN_LEFT
                    oToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_RIGHT)
                    If oToolPad.Visible Then
                        MaxAvailable = oToolPad.Left
                    Else
                        MaxAvailable = goOTCallBack.MDIWidth - goOTCallBack.MDIBorderWidth * 2
                    End If

                Case enuTB_Align.TB_ALIGN_RIGHT
                    oToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_LEFT)
                    If oToolPad.Visible Then
                        MaxAvailable = goOTCallBack.MDIWidth - goOTCallBack.MDIBorderWidth * 2 - oToolPad.Width
                    Else
                        MaxAvailable = goOTCallBack.MDIWidth - goOTCallBack.MDIBorderWidth * 2
                    End If

                Case enuTB_Align.TB_ALIGN_TOP
                    oToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_BOTTOM)
                    If oToolPad.Visible Then
                        MaxAvailable = oToolPad.Top
                    Else
                        MaxAvailable = goOTCallBack.MDIHeight - goOTCallBack.MDIBorderWidth - goOTCallBack.MDITitleHeight
                    End If

                Case enuTB_Align.TB_ALIGN_BOTTOM
                    oToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_TOP)
                    If oToolPad.Visible Then
                        MaxAvailable = goOTCallBack.MDIHeight - goOTCallBack.MDIBorderWidth - goOTCallBack.MDITitleHeight + 3 - oToolPad.Height
                    Else
                        MaxAvailable = goOTCallBack.MDIHeight - goOTCallBack.MDIBorderWidth - goOTCallBack.MDITitleHeight + 3
                    End If
            End Select

        End If

    End Function


    ''' <summary>
    ''' Size the Toolbar
    ''' </summary>
    ''' <param name="nSize">Size of the toolbar</param>
    Private Sub UpdateSize(ByVal nSize As enuTB_Size)

        Dim bFLVisible As Boolean
        Dim nTempMode As enuMode

        ' The Focus List visibility and the current mode are captured before the mode is cleared,
        ' so that both can be restored after the resize.
        bFLVisible = goOTCallBack.FLVisible
        nTempMode = Mode

        ' Globally set all toolbars to none
        Mode = 0

        ' Chart book charts stay hidden for the whole reset and resize and are shown again at the
        ' end.
        goOTCallBack.ShowChartBookCharts(False)

        ' Reset toolbars to default size
        Reset()

        ' Process events to give toolbars chance to reset before resize
        goProcess.DoEvents(True)

        ' Set new size and reset toolbars
        mnSize = nSize

        ' mnSize must already hold the new size here. Restoring a non-zero mode that differs from
        ' the cleared mnMode runs ChangeMode, and ChangeMode passes mnSize to DisplayAllToolbars.
        ' If the saved mode was 0, nothing is redisplayed at this point.
        Mode = nTempMode ' reset mode (Reset will reset the mode settings)

        ' A Focus List that was visible is moved to its pad's top-left corner and dropped again,
        ' so that it docks at the new size. Without a pad it is only shown, floating.
        If bFLVisible Then
            'Set the FL display position
            Dim oToolPad As CToolPad = goFLToolBar.ToolPad

            If Not (oToolPad Is Nothing) Then
                goOTCallBack.FLMove(oToolPad.Left, oToolPad.Top)
                goOTCallBack.FLVisible = True
                ' This only docks after Initialize has completed, because NotifyDrop exits before
                ' that.
                NotifyDrop(goFLToolBar, False)
            Else
                goOTCallBack.FLVisible = True
            End If

        End If

        goOTCallBack.ShowChartBookCharts(True)

    End Sub

    ''' <summary>
    ''' Change mode of toolbar and disable certain toolbars
    ''' based on security and the new screen mode
    ''' </summary>
    ''' <param name="nMode">Mode</param>
    Private Sub ChangeMode(ByVal nMode As enuMode)

        Dim oToolBar As CToolBar

        If Not mbInitialized Then Exit Sub

        ' Auto, simulation and hot strategy finder modes always lock the toolbars. Every other mode takes the lock
        ' setting from the INI file again. The INI file itself is not changed here.
        If nMode = enuMode.AUTO_MODE Or nMode = enuMode.SIMULATION_MODE Or nMode = enuMode.HOT_STRATEGY_FINDER_MODE Then
            mbLocked = True
        Else
            mbLocked = GetToolLock()
        End If

        ' First reset toolbars
        Reset()

        ' Display appropriate toolbars
        goPersist.DisplayAllToolbars(mcolToolBars, mcolToolPad, nMode, mnSize)

        ' Set  relative mode settings
        For Each oToolBar In mcolToolBars.Values
            ' mnMode still holds the previous mode while each toolbar receives ModeChanged. The
            ' new mode is stored only after this loop.
            oToolBar.ModeChanged(nMode)

            ' Set DotNetMainWindow - Make sure that we Always have a handle!
            If goGlobals.DotNetMainWindow Is Nothing Then
                ' While no main window is recorded, the first visible toolbar in name order
                ' supplies it.
                If oToolBar.Visible Then goGlobals.DotNetMainWindow = oToolBar.Win32Window
            End If
        Next oToolBar

        ' Store current mode
        mnMode = nMode

        ' Redraw pads and clean up
        Redraw()
        ' Redraw runs first so that CleanPads works on fresh pad geometry. CleanPads may redraw
        ' again and always retiles.
        CleanPads()

    End Sub


    ''' <summary>
    ''' Sync Menu Enabled
    ''' </summary>
    Public Sub SyncMenuEnabled()
        Const sPROC As String = "SyncMenuEnabled"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar

            For Each oToolBar In mcolToolBars.Values
                If oToolBar.ToolType <> enuTB_Type.TB_FORM Then
                    oToolBar.SyncMenuEnabled()
                End If
            Next oToolBar

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Show the toolbar
    ''' </summary>
    ''' <param name="sToolBar">Toolbar name</param>
    Friend Sub Show(ByVal sToolBar As String)

        Dim oToolBar As CToolBar

        ' sToolBar must name a loaded toolbar. Otherwise the lookup gives Nothing and the next
        ' line throws, with no handler in this method.
        oToolBar = CType(mcolToolBars(sToolBar), CToolBar)
        oToolBar.Visible = True

    End Sub


    ''' <summary>
    ''' Hide the toolbar
    ''' </summary>
    ''' <param name="sToolBar">Toolbar name</param>
    Friend Sub Hide(ByVal sToolBar As String)

        Dim oToolBar As CToolBar

        ' sToolBar must name a loaded toolbar, for the same reason as in Show.
        oToolBar = CType(mcolToolBars(sToolBar), CToolBar)
        oToolBar.Visible = False

    End Sub


    ''' <summary>
    ''' Activate the toolbar based on user permissions.
    ''' </summary>
    ''' <param name="sToolBar">Toolbar name</param>
    Public Sub Activate(ByVal sToolBar As String, ByVal fBottom As Single)

        Const sPROC As String = "Activate"

        Dim sProcLine As String = String.Empty

        Try

            ' A form has been activated
            Dim oToolBar As CToolBar

            ' Exit if not initialized correctly or this toolbar is not available in this mode
            If Not mbInitialized Then Exit Sub

            ' An unknown or unlicensed name gives Nothing here, so the Activate call below throws.
            oToolBar = CType(mcolToolBars(sToolBar), CToolBar)

            oToolBar.Activate(fBottom)

            ' ONLY set DotNetMainWindow if it is NULL
            If goGlobals.DotNetMainWindow Is Nothing Then
                ' The first activated toolbar becomes the main window only when none is recorded
                ' yet; later activations do not replace it.
                goGlobals.DotNetMainWindow = oToolBar.Win32Window
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Deactivate the toolbar that is no longer the topmost window
    ''' </summary>
    ''' <param name="sToolBar">Toolbar name</param>
    Public Sub DeActivate(ByVal sToolBar As String)
        Const sPROC As String = "DeActivate"

        Dim sProcLine As String = String.Empty

        Try
            ' A form has been deactivated
            Dim oToolBar As CToolBar
            Dim foToolBar As CToolBar

            ' Exit if not initialized correctly or this toolbar is not available in this mode
            If Not mbInitialized Then Exit Sub

            oToolBar = CType(mcolToolBars(sToolBar), CToolBar)

            ' goGlobals.DotNetMainWindow is read below without a check for Nothing, so it must
            ' already be set when DeActivate is called.
            oToolBar.DeActivate()

            ' Now find just activated toolbar
            ' As long as it is not deactivating again set the DotNetMainWindow
            If goGlobals.DotNetMainWindow.Handle.Equals(oToolBar.Win32Window.Handle) Then
                ' The main window is handed to the first other visible toolbar in name order, but
                ' only if the deactivated toolbar held it. If no other toolbar is visible, it
                ' stays as it was.
                For Each foToolBar In mcolToolBars.Values
                    If foToolBar IsNot oToolBar Then
                        If foToolBar.Visible Then
                            goGlobals.DotNetMainWindow = foToolBar.Win32Window
                            Exit For
                        End If
                    End If
                Next foToolBar
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Set the toolbar to full or small size.
    ''' </summary>
    ''' <param name="nToolSize">Tool Size. 1 is small, 2 is large</param>
    Friend Sub SetToolSize(ByVal nToolSize As enuTB_Size)

        ' Ensure value is in range
        If (nToolSize <> enuTB_Size.TB_ICON_ONLY) And (nToolSize <> enuTB_Size.TB_ICON_TEXT) Then nToolSize = enuTB_Size.TB_ICON_ONLY
        ' This only persists the size; the toolbars change only when SIZE is assigned. Values
        ' other than the two sizes are saved as TB_ICON_ONLY.
        goIni.SaveData(INI_SECT_TOOLBARS, INI_ITEM_TOOL_SIZE, CInt(nToolSize))

    End Sub


    ''' <summary>
    ''' Get the toolbar size
    ''' </summary>
    ''' <returns>Toolbar size</returns>
    Friend Function GetToolSize() As enuTB_Size

        Dim nSize As enuTB_Size

        ' The value 1 is the default when the key is missing. Anything that is neither
        ' TB_ICON_ONLY nor TB_ICON_TEXT falls back to TB_ICON_ONLY.
        nSize = goIni.LoadData(INI_SECT_TOOLBARS, INI_ITEM_TOOL_SIZE, 1)
        If (nSize <> enuTB_Size.TB_ICON_ONLY) And (nSize <> enuTB_Size.TB_ICON_TEXT) Then
            nSize = enuTB_Size.TB_ICON_ONLY
        End If

        GetToolSize = nSize

    End Function


    ''' <summary>
    ''' Returns a toolbar if one can be found
    ''' </summary>
    ''' <param name="sName">Name of Toolbar</param>
    ''' <returns>toolbar object</returns>
    Friend Function Toolbar(ByVal sName As String) As CToolBar

        ' This returns Nothing for a name that is not loaded.
        Toolbar = CType(mcolToolBars(sName), CToolBar)

    End Function


    ''' <summary>
    ''' Get the lock value
    ''' </summary>
    ''' <returns>Boolean value</returns>
    Public Function GetToolLock() As Boolean
        Const sPROC As String = "GetToolLock"

        Dim sProcLine As String = String.Empty

        Try
            ' A missing key means locked. If the read throws and is logged, the result is False.
            GetToolLock = goIni.LoadData(INI_SECT_TOOLBARS, INI_ITEM_TOOL_LOCK, True)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Function


    ''' <summary>
    ''' Set the lock value
    ''' </summary>
    ''' <param name="bLock">Locking value</param>
    Public Sub SetToolLock(ByVal bLock As Boolean)
        Const sPROC As String = "SetToolLock"

        Dim sProcLine As String = String.Empty

        Try
            ' This only persists the setting. The current lock changes through Locked or on the
            ' next mode change that re-reads the INI file.
            goIni.SaveData(INI_SECT_TOOLBARS, INI_ITEM_TOOL_LOCK, bLock)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' Get or Set the Toolbar Style (Classic or XP or Office)
    ''' </summary>
    ''' <value>Classic, XP or Office</value>
    ''' <returns>Style of ToolBar</returns>
    Public Property Style() As enuToolbarStyle
        Get
            Const sPROC As String = "Style.Get"

            Dim sProcLine As String = String.Empty

            Try
                Style = mnStyle

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get

        Set(ByVal Value As enuToolbarStyle)
            ' A repeated value neither saves nor redraws. A new value is stored as an integer
            ' under "Style", and every toolbar, including the Focus List, receives it.
            If (mnStyle <> Value) Then
                mnStyle = Value
                goIni.SaveData(INI_SECT_TOOLBARS, "Style", CInt(Value))

                ' Update all toolbars with a new style
                Dim foToolBar As CToolBar

                For Each foToolBar In mcolToolBars.Values
                    foToolBar.SetStyle(Value)
                Next foToolBar

                Redraw()

            End If

        End Set

    End Property

    ''' <summary>
    ''' Get the Tooltip Value
    ''' </summary>
    ''' <returns>Boolean value for whether the toolTip is available</returns>
    Public Function GetToolTips() As Boolean
        Const sPROC As String = "GetToolTips"

        Dim sProcLine As String = String.Empty

        Try
            ' Before goIni exists or after Dispose, this returns False.
            If goIni IsNot Nothing Then
                GetToolTips = goIni.LoadData(INI_SECT_TOOLBARS, INI_ITEM_TOOL_TIPS, True)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Function


    ''' <summary>
    ''' Set the Tooltip Value
    ''' </summary>
    ''' <param name="bToolTips">Tooltip Boolean value if tooltip is available</param>
    Public Sub SetToolTips(ByVal bToolTips As Boolean)
        Const sPROC As String = "SetToolTips"

        Dim sProcLine As String = String.Empty

        Try
            goIni.SaveData(INI_SECT_TOOLBARS, INI_ITEM_TOOL_TIPS, bToolTips)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Test if the toolbar is docked
    ''' </summary>
    ''' <param name="sName">Name of toolbar</param>
    ''' <returns>Docked Status</returns>
    Public Function Docked(ByVal sName As String) As Boolean
        Const sPROC As String = "Docked"

        Dim sProcLine As String = String.Empty

        Try
            ' Get the toolbar
            Dim oToolBar As CToolBar

            oToolBar = CType(mcolToolBars(sName), CToolBar)

            ' An unknown name returns False.
            If (oToolBar IsNot Nothing) Then
                Docked = oToolBar.Docked
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Function


    ''' <summary>
    ''' Set the visibility of all the toolbars appropriately
    ''' based on security and other properties.
    ''' </summary>
    Public Sub ToolbarVisibilityTest()
        Const sPROC As String = "ToolbarVisibilityTest"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar

            For Each oToolBar In mcolToolBars.Values
                ' The names are compared case-insensitively. Toolbars named frmTBModeBar or
                ' frmTBRemote are skipped.
                If StrComp(oToolBar.Name, "frmTBModeBar", CompareMethod.Text) <> 0 And
                    StrComp(oToolBar.Name, "frmTBRemote", CompareMethod.Text) <> 0 Then
                    oToolBar.VisibilityTest()
                End If
            Next oToolBar

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Get or Set the Toolbar Size (Small or Icon Only and Large or Icon with Text)
    ''' </summary>
    ''' <value>Size Of Toolbar</value>
    ''' <returns>TB_SMALL(1) or TB_LARGE(2)</returns>
    Friend Property SIZE() As enuTB_Size
        Get
            SIZE = mnSize

        End Get

        Set(ByVal Value As enuTB_Size)
            ' UpdateSize runs only on a change, which is why Initialize first sets mnSize to -1.
            If (mnSize <> Value) Then
                UpdateSize(Value)

                ' An open toolbars form is rebuilt from the list after every size change.
                If Not (gfrmToolbars Is Nothing) Then
                    gfrmToolbars.ReInitialize(mcolToolBars)
                End If
            End If

        End Set

    End Property


    ''' <summary>
    ''' Get or Set the mode value
    ''' </summary>
    ''' <value>Mode</value>
    ''' <returns>Mode</returns>
    Public Property Mode() As enuMode
        Get
            Const sPROC As String = "Mode.Get"

            Dim sProcLine As String = String.Empty

            Try
                Mode = mnMode

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal Value As enuMode)
            ' The mode bar is told about every assignment, including repeats and 0.
            mfrmTBModeBar.UpdateMode(Value)
            ' Setting the current mode again, or 0, only stores the value and does not redisplay
            ' any toolbars. A real change goes through ChangeMode, which drops it without storing
            ' it if Initialize has not completed.
            If (mnMode = Value) Or (Value = 0) Then
                ' Doesn't really change the mode. It just initializes it.
                mnMode = Value

            Else
                ' Change toolbars according to the new mode
                ChangeMode(Value)

            End If

        End Set
    End Property


    ''' <summary>
    ''' Get or Set the offset of the mode bar
    ''' </summary>
    ''' <value>Mode bar offset</value>
    ''' <returns>Mode bar offset</returns>
    Public Property ModeBarOffset() As Single
        Get
            Const sPROC As String = "ModeBarOffset.Get"

            Dim sProcLine As String = String.Empty

            Try
                ModeBarOffset = mfModeBarOffset

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal value As Single)
            ' This does not redraw; the new offset takes effect on the next Redraw or
            ' CheckPosition.
            mfModeBarOffset = value

        End Set
    End Property


    ''' <summary>
    ''' Get or Set the locked status of a toolbar
    ''' </summary>
    ''' <value>Lock Status</value>
    ''' <returns>Locked Status</returns>
    Public Property Locked() As Boolean
        Get
            Const sPROC As String = "Locked.Get"

            Dim sProcLine As String = String.Empty

            Try
                Locked = mbLocked

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal Value As Boolean)

            ' Set toolbar locked status and update toolpads.
            If (mbLocked <> Value) Then
                ' The lock is not persisted here; SetToolLock writes the INI file.
                mbLocked = Value
                Redraw()
            End If

        End Set
    End Property


    ''' <summary>
    ''' Get or Set the toolTip availability
    ''' </summary>
    ''' <value>ToolTip status if available</value>
    ''' <returns>ToolTip status if available</returns>
    Public Property ToolTips() As Boolean
        Get
            Const sPROC As String = "ToolTips.Get"

            Dim sProcLine As String = String.Empty

            Try
                ToolTips = mbToolTips

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal Value As Boolean)

            ' Set tooltips for all toolbars.
            Dim foToolBar As CToolBar

            If (mbToolTips <> Value) Then
                mbToolTips = Value

                ' Before Initialize completes, the value is stored but no toolbar is updated.
                If Not mbInitialized Then Exit Property

                For Each foToolBar In mcolToolBars.Values
                    foToolBar.ToolTips(Value)
                Next foToolBar

            End If

        End Set
    End Property


    ''' <summary>
    ''' Return position of left (window coords) edge of client
    ''' area across toptoolpad
    ''' </summary>
    ''' <returns>Left edge of client area</returns>
    Public ReadOnly Property ClientAreaLeft() As Single
        Get

            Const sPROC As String = "ClientAreaLeft.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim foToolPad As CToolPad    ' left toolpad

                ' Before Initialize completes, these client-area properties return 0.
                If Not mbInitialized Then Exit Property

                foToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_LEFT)


                ' With a border metric of 1 and a left picture box at Left 0, Width 40, the client
                ' area starts at 41.
                If foToolPad.Visible Then
                    ' If left toolpad is showing, just to right of it (+1 for border)
                    ClientAreaLeft = GetSystemMetrics(SM_CXBORDER) + _
                                     (gaoPicToolPad(enuTB_Align.TB_ALIGN_LEFT).Left + _
                                      gaoPicToolPad(enuTB_Align.TB_ALIGN_LEFT).Width)


                ElseIf mbModeBarVis Then
                    ' With the left pad hidden but the mode bar shown, a border metric of 1 gives
                    ' 1 + 53.333332 = 54.333332.
                    ClientAreaLeft = GetSystemMetrics(SM_CXBORDER) + mfModeBarOffset

                Else
                    ' Otherwise, just left (+1 for border)
                    ClientAreaLeft = GetSystemMetrics(SM_CXBORDER)

                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Return position of top (window coords) edge of client area
    ''' across top toolpad.
    ''' </summary>
    ''' <returns>Top edge of client area</returns>
    Public ReadOnly Property ClientAreaTop() As Single
        Get
            Const sPROC As String = "ClientAreaTop.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim foToolPad As CToolPad    ' top toolpad

                If Not mbInitialized Then Exit Property

                foToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_TOP)

                ' With a border metric of 1 and a top picture box at Top 0, Height 30, the client
                ' area starts at 31.
                If foToolPad.Visible Then
                    ' If top toolpad is showing, just below it (+1 for border).
                    ClientAreaTop = GetSystemMetrics(SM_CYBORDER) + _
                                     (gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Top + _
                                      gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Height)
                Else
                    ' Otherwise, just top (+1 for border).
                    ClientAreaTop = GetSystemMetrics(SM_CYBORDER)
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Return position of right (window coords) edge of client area
    ''' across right toolpad.
    ''' </summary>
    ''' <returns>Right edge of client area</returns>
    Public ReadOnly Property ClientAreaRight() As Single
        Get
            Const sPROC As String = "ClientAreaRight.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim foToolPad As CToolPad    ' right toolpad

                If Not mbInitialized Then Exit Property

                foToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_RIGHT)

                ' The hidden-pad branch reduces to MDIWidth - 2 * metric(5) - metric(32). With
                ' metrics of 1 and 4 and a width of 1000, that gives 994.
                If foToolPad.Visible Then
                    ' If right toolpad is showing, just before it (+1 for border).
                    ClientAreaRight = (-2 * GetSystemMetrics(SM_CXBORDER)) + gaoPicToolPad(enuTB_Align.TB_ALIGN_RIGHT).Left
                Else
                    ' Otherwise, just at right (+1 for border).
                    ClientAreaRight = (-2 * GetSystemMetrics(SM_CXBORDER) + goOTCallBack.MDIWidth - (2 * GetSystemMetrics(SM_CXBORDER) + GetSystemMetrics(SM_CXFRAME))) + 2 * GetSystemMetrics(SM_CXBORDER)
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Return position of bottom (window coords) edge of client area
    ''' across bottom toolpad.
    ''' </summary>
    ''' <returns>Bottom edge of client area</returns>
    Public ReadOnly Property ClientAreaBottom() As Single
        Get
            Const sPROC As String = "ClientAreaBottom.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim foToolPad As CToolPad    ' bottom toolpad

                If Not mbInitialized Then Exit Property

                foToolPad = mcolToolPad.Item(enuTB_Align.TB_ALIGN_BOTTOM)

                ' Both branches subtract twice the vertical border metric. The reference point is
                ' the bottom picture box's Top when the pad is shown, and the status bar's top
                ' otherwise.
                If foToolPad.Visible Then
                    ' If bottom toolpad is showing, well just on it (-1 for border).
                    ClientAreaBottom = (-2 * GetSystemMetrics(SM_CYBORDER)) + gaoPicToolPad(enuTB_Align.TB_ALIGN_BOTTOM).Top
                Else
                    ' Otherwise, just at bottom (-1 for border).
                    ClientAreaBottom = (-2 * GetSystemMetrics(SM_CYBORDER)) + goOTCallBack.MDISTBStatusBarTop
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
    End Property


    ''' <summary>
    ''' Get or Set the Visibility of the modebar
    ''' </summary>
    ''' <value>Boolean to show the mode bar</value>
    ''' <returns>Visibility status of mode bar</returns>
    Public Property ModeBarVis() As Boolean
        Get
            Const sPROC As String = "ModeBarVis.Get"

            Dim sProcLine As String = String.Empty

            Try
                ModeBarVis = mbModeBarVis

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal bNewVisibility As Boolean)

            Dim bOldVis As Boolean

            bOldVis = mbModeBarVis
            ' The new value is stored even before Initialize, but the offset, redraw and show or
            ' hide happen only on a real change after Initialize.
            mbModeBarVis = bNewVisibility

            ' This exits when the class is not initialized or the visibility did not change.
            If Not mbInitialized Or Not (bOldVis <> bNewVisibility) Then
                Exit Property
            End If

            If (bNewVisibility) Then

                ' The offset is set before Redraw so that the mode bar gets the new width and
                ' position, and it is set before Show.
                ModeBarOffset = TB_MODEBAR_SIZE_X

                Redraw()
                mfrmTBModeBar.Show()
                mfrmTBModeBar.Refresh()
            Else
                ' Since we are going invisible, hide things
                mfrmTBModeBar.Hide()
                ' The offset drops to 0 so that the client area no longer reserves the strip.
                ' CleanPads then retiles the windows into the freed space.
                ModeBarOffset = 0
                Redraw()
                CleanPads()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Get or Set whether we are currently Docking
    ''' </summary>
    ''' <value>Boolean value Document if docking is available</value>
    ''' <returns>Boolean value Document if docking is available</returns>
    Friend Property Docking() As Boolean
        Get
            Docking = mbDocking
        End Get
        Set(ByVal Value As Boolean)
            ' While this is True, NotifyDrop ignores every drop.
            mbDocking = Value
        End Set
    End Property

    ''' <summary>
    ''' Get or Set whether the drawingTBQuickClick is enabled or not
    ''' </summary>
    ''' <value>Boolean value if drawingTBQuickClick element is enabled</value>
    ''' <returns>Enabled value for drawingTBQuickClick</returns>
    Public Property DrawingTBQuickClick() As Boolean
        Get
            Const sPROC As String = "DrawingTBQuickClick.Get"

            Dim sProcLine As String = String.Empty

            Try
                DrawingTBQuickClick = mbDrawingTBQuickClick

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal bEnable As Boolean)
            mbDrawingTBQuickClick = bEnable
        End Set
    End Property


    ''' <summary>
    ''' Provides interface to toolbars from outside the CToolbars class.
    ''' </summary>
    ''' <returns>Self</returns>
    Public ReadOnly Property TB() As INSToolbarUpdate
        Get
            Const sPROC As String = "TB.Get"

            Dim sProcLine As String = String.Empty

            Try
                ' This returns this same instance through its update interface.
                TB = Me

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
    End Property


    ' Note: The Sub/Function declarations should match the ones in the Interface.
    ' This is a good way to add new Update methods. You should be able to cut and
    ' paste these into the class CToolBar and the interface INSToolbarUpdates.

    ' Do not include in these methods: Poor Coding... calls to another OT Component
    ' that the caller should make a call to.


    ''' <summary>
    ''' Advance Date.SetDate(sDate) - sDate is a string in format "mm/dd/yyyy"
    ''' </summary>
    ''' <param name="sDate">Date to update to</param>
    Public Sub AdvanceDateSetDate(ByVal sDate As String) Implements INSToolbarUpdate.AdvanceDateSetDate
        Const sPROC As String = "AdvanceDateSetDate"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oAdvanceDateFRM As frmTBAdvanceDate

            ' This lookup pattern repeats in every update member below. An unlicensed or unloaded
            ' toolbar gives Nothing, so the call does nothing, and getters return Nothing, 0 or
            ' False.
            oToolBar = CType(mcolToolBars(frmTBAdvanceDate.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oAdvanceDateFRM = CType(oToolBar.TBForm, frmTBAdvanceDate)
                If (oAdvanceDateFRM IsNot Nothing) Then
                    oAdvanceDateFRM.SetDate(sDate)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Advance Date.Enabled(Boolean) - Enabled depends if size is "large with text"
    ''' </summary>
    ''' <param name="bEnable">If True Then Enable Toolbar</param>
    Public Sub AdvanceDateEnable(ByVal bEnable As Boolean) Implements INSToolbarUpdate.AdvanceDateEnable
        Const sPROC As String = "AdvanceDateEnable"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oAdvanceDateFRM As frmTBAdvanceDate

            oToolBar = CType(mcolToolBars(frmTBAdvanceDate.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oAdvanceDateFRM = CType(oToolBar.TBForm, frmTBAdvanceDate)
                If (oAdvanceDateFRM IsNot Nothing) Then
                    oAdvanceDateFRM.Enable(bEnable)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Brokerage.Broker property
    ''' </summary>
    ''' <value>Selected Broker</value>
    ''' <returns>Selected Broker</returns>
    Public Property BrokerageBroker() As String
        Get
            Const sPROC As String = "BrokerageBroker.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oBrokerFRM As frmTBBrokerage

                oToolBar = CType(mcolToolBars(frmTBBrokerage.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oBrokerFRM = CType(oToolBar.TBForm, frmTBBrokerage)
                    If (oBrokerFRM IsNot Nothing) Then
                        BrokerageBroker = oBrokerFRM.Broker
                        Exit Property ' return BrokerageBroker
                    End If
                End If
                ' This is Nothing when the brokerage toolbar or its form is missing.
                BrokerageBroker = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal sBroker As String)
            Dim oToolBar As CToolBar
            Dim oBrokerFRM As frmTBBrokerage

            oToolBar = CType(mcolToolBars(frmTBBrokerage.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oBrokerFRM = CType(oToolBar.TBForm, frmTBBrokerage)
                If (oBrokerFRM IsNot Nothing) Then
                    oBrokerFRM.Broker = sBroker
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' Brokerage.ConnectionStatus(Boolean bElite, Boolean bConnected, Boolean bPaperBased)
    ''' </summary>
    ''' <param name="bElite">If TRUE then ooTrader.elite else OptionVue</param>
    ''' <param name="bConnected">If TRUE then we are connected</param>
    ''' <param name="bPaperBased">If TRUE then the broker is PaperBased</param>
    Public Sub BrokerConnectionStatus(ByVal bElite As Boolean, ByVal bConnected As Boolean, ByVal bPaperBased As Boolean) _
        Implements INSToolbarUpdate.BrokerConnectionStatus


        Const sPROC As String = "BrokerConnectionStatus"

        Dim sProcLine As String = String.Empty

        Try

            Dim oToolBar As CToolBar
            Dim oBrokerFRM As frmTBBrokerage

            oToolBar = CType(mcolToolBars(frmTBBrokerage.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oBrokerFRM = CType(oToolBar.TBForm, frmTBBrokerage)
                If (oBrokerFRM IsNot Nothing) Then
                    oBrokerFRM.ConnectionStatus(bElite, bConnected, bPaperBased)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' Brokerage.NotificationsAlert(Boolean) - is there is an Alert on System Notification
    ''' </summary>
    ''' <param name="bEnable">If True, then there is an Alert</param>
    Public Sub BrokerNotificationsAlert(ByVal bEnable As Boolean) Implements INSToolbarUpdate.BrokerNotificationsAlert
        Const sPROC As String = "BrokerNotificationsAlert"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oBrokerFRM As frmTBBrokerage

            oToolBar = CType(mcolToolBars(frmTBBrokerage.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oBrokerFRM = CType(oToolBar.TBForm, frmTBBrokerage)
                If (oBrokerFRM IsNot Nothing) Then
                    oBrokerFRM.NotificationsAlert(bEnable)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' Brokerage.InitializeBrokerList - Load Toolbar with Broker List
    ''' </summary>
    ''' <param name="asBrokers">List of Brokers</param>
    ''' <param name="sSelectedBroker">Initially Selected Broker</param>
    ''' <param name="bConnected">If True, then Connected to Broker</param>
    ''' <param name="bPaperBased">If True, then PaperBased Broker</param>
    Public Sub BrokerageInitializeBrokerList(ByRef asBrokers() As String, ByVal sSelectedBroker As String, _
        ByVal bConnected As Boolean, ByVal bPaperBased As Boolean) _
        Implements INSToolbarUpdate.BrokerageInitializeBrokerList

        Const sPROC As String = "BrokerageInitializeBrokerList"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oBrokerFRM As frmTBBrokerage

            oToolBar = CType(mcolToolBars(frmTBBrokerage.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oBrokerFRM = CType(oToolBar.TBForm, frmTBBrokerage)
                If (oBrokerFRM IsNot Nothing) Then
                    oBrokerFRM.InitializeBrokerList(asBrokers, sSelectedBroker, bConnected, bPaperBased)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' ChartBook.Clear
    ''' </summary>
    Public Sub ChartBookClear() Implements INSToolbarUpdate.ChartBookClear
        Const sPROC As String = "ChartBookClear"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartBookFRM As frmTBChartBook

            oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                If (oChartBookFRM IsNot Nothing) Then
                    oChartBookFRM.Clear()
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' ChartBook.SetTab
    ''' </summary>
    ''' <param name="nTab">Tab in the Chart</param>
    ''' <param name="sCaption">Caption of the Tab</param>
    Public Sub ChartBookSetTab(ByVal nTab As Integer, ByVal sCaption As String) Implements INSToolbarUpdate.ChartBookSetTab
        Const sPROC As String = "ChartBookSetTab"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartBookFRM As frmTBChartBook

            oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                If (oChartBookFRM IsNot Nothing) Then
                    oChartBookFRM.SetTab(nTab, sCaption)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' ChartBook.CurrentTab
    ''' </summary>
    ''' <value>Current Tab in the Chart Book</value>
    ''' <returns>Current Tab in the Chart Book</returns>
    Public Property ChartBookCurrentTab() As Integer Implements INSToolbarUpdate.ChartBookCurrentTab
        Get
            Const sPROC As String = "ChartBookCurrentTab.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oChartBookFRM As frmTBChartBook

                oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                    If (oChartBookFRM IsNot Nothing) Then
                        ' This stays 0 when the chart book toolbar is missing.
                        ChartBookCurrentTab = oChartBookFRM.CurrentTab
                    End If
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try
        End Get
        Set(ByVal nTab As Integer)
            Dim oToolBar As CToolBar
            Dim oChartBookFRM As frmTBChartBook

            oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                If (oChartBookFRM IsNot Nothing) Then
                    oChartBookFRM.CurrentTab = nTab
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' ChartBook.TabCaption
    ''' </summary>
    ''' <value>Caption of the Current Tab</value>
    ''' <returns>Caption of the Current Tab</returns>
    Public Property ChartBookTabCaption() As String Implements INSToolbarUpdate.ChartBookTabCaption
        Get
            Const sPROC As String = "ChartBookTabCaption.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oChartBookFRM As frmTBChartBook

                oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                    If (oChartBookFRM IsNot Nothing) Then
                        ChartBookTabCaption = oChartBookFRM.TabCaption
                        Exit Property ' return ChartBookTabCaption
                    End If
                End If
                ChartBookTabCaption = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try
        End Get
        Set(ByVal sCaption As String)
            Dim oToolBar As CToolBar
            Dim oChartBookFRM As frmTBChartBook

            oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                If (oChartBookFRM IsNot Nothing) Then
                    oChartBookFRM.TabCaption = sCaption
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Chartbook.ChartBookSetNumTabs
    ''' </summary>
    ''' <param name="nNumTabs">Number of tabs that are available in the chart book</param>
    Public Sub ChartBookSetNumTabs(ByVal nNumTabs As Integer) Implements INSToolbarUpdate.ChartBookSetNumTabs
        Const sPROC As String = "ChartBookSetNumTabs"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartBookFRM As frmTBChartBook

            oToolBar = CType(mcolToolBars(frmTBChartBook.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartBookFRM = CType(oToolBar.TBForm, frmTBChartBook)
                If (oChartBookFRM IsNot Nothing) Then
                    oChartBookFRM.SetNumTabs(nNumTabs)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' ChartDate.Initialize
    ''' </summary>
    ''' <param name="nTBOMin">Minimum number of bars to go back</param>
    ''' <param name="nTBOMax">Maximum number of bars to go back</param>
    Public Sub ChartDateInitialize(ByVal nTBOMin As Integer, ByVal nTBOMax As Integer) Implements INSToolbarUpdate.ChartDateInitialize
        Const sPROC As String = "ChartDateInitialize"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartDateFRM As frmTBChartDate

            oToolBar = CType(mcolToolBars(frmTBChartDate.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartDateFRM = CType(oToolBar.TBForm, frmTBChartDate)
                If (oChartDateFRM IsNot Nothing) Then
                    oChartDateFRM.Initialize(nTBOMin, nTBOMax)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' ChartDate.TBO - SetTBO(nTBO As Integer, sDate As String)
    ''' </summary>
    ''' <param name="nTBO">Number of bars to go back</param>
    ''' <param name="sDate">Current Date based on nTBO</param>
    Public Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal sDate As String) Implements INSToolbarUpdate.ChartDateSetTBO
        Const sPROC As String = "ChartDateSetTBO"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartDateFRM As frmTBChartDate

            oToolBar = CType(mcolToolBars(frmTBChartDate.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartDateFRM = CType(oToolBar.TBForm, frmTBChartDate)
                If (oChartDateFRM IsNot Nothing) Then
                    oChartDateFRM.SetTBO(nTBO, sDate)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' ChartDate.IsAtMaximum - Is number of Bars to go back at minimum
    ''' </summary>
    ''' <returns>True If number of bars to go back is at its minimum. Else returns False.</returns>
    Public Function ChartDateIsAtMaximum() As Boolean Implements INSToolbarUpdate.ChartDateIsAtMaximum
        Const sPROC As String = "ChartDateIsAtMaximum"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartDateFRM As frmTBChartDate

            oToolBar = CType(mcolToolBars(frmTBChartDate.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartDateFRM = CType(oToolBar.TBForm, frmTBChartDate)
                If (oChartDateFRM IsNot Nothing) Then
                    ' This is False when the chart date toolbar is missing.
                    Return oChartDateFRM.IsAtMaximum
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Function


    ''' <summary>
    ''' ChartMonths.Reset - Resets current state
    ''' </summary>
    Public Sub ChartMonthsReset() Implements INSToolbarUpdate.ChartMonthsReset
        Const sPROC As String = "ChartMonthsReset"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartMonthsFRM As frmTBChartMonths

            oToolBar = CType(mcolToolBars(frmTBChartMonths.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartMonthsFRM = CType(oToolBar.TBForm, frmTBChartMonths)
                If (oChartMonthsFRM IsNot Nothing) Then
                    oChartMonthsFRM.ChartMonthsReset()
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' ChartMonths.SetTimeFrame(nPeriodicity)
    ''' Set the Time Frame
    ''' </summary>
    Public Sub ChartMonthsSetTimeFrame(ByVal nPeriodicity As enuPeriodicity) Implements INSToolbarUpdate.ChartMonthsSetTimeFrame
        Const sPROC As String = "ChartMonthsSetTimeFrame"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartMonthsFRM As frmTBChartMonths

            oToolBar = CType(mcolToolBars(frmTBChartMonths.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartMonthsFRM = CType(oToolBar.TBForm, frmTBChartMonths)
                If (oChartMonthsFRM IsNot Nothing) Then
                    oChartMonthsFRM.SetTimeFrame(nPeriodicity)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' ChartPeriods.Initialize(nPeriodsMin As Integer, nPeriodsMax As Integer)
    ''' </summary>
    ''' <param name="nPeriodsMin">Minimum Periods Possible</param>
    ''' <param name="nPeriodsMax">Maximum Periods Possible</param>
    Public Sub ChartPeriodsInitialize(ByVal nPeriodsMin As Integer, ByVal nPeriodsMax As Integer) Implements INSToolbarUpdate.ChartPeriodsInitialize
        Const sPROC As String = "ChartPeriodsInitialize"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartPeriodsFRM As frmTBChartPeriods

            oToolBar = CType(mcolToolBars(frmTBChartPeriods.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartPeriodsFRM = CType(oToolBar.TBForm, frmTBChartPeriods)
                If (oChartPeriodsFRM IsNot Nothing) Then
                    oChartPeriodsFRM.Initialize(nPeriodsMin, nPeriodsMax)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' ChartPeriods.SetPeriod(Periods)
    ''' </summary>
    ''' <param name="nPeriods">Current Number Of Periods</param>
    Public Sub ChartPeriodsSetPeriod(ByVal nPeriods As Integer) Implements INSToolbarUpdate.ChartPeriodsSetPeriod
        Const sPROC As String = "ChartPeriodsSetPeriod"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oChartPeriodsFRM As frmTBChartPeriods

            oToolBar = CType(mcolToolBars(frmTBChartPeriods.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oChartPeriodsFRM = CType(oToolBar.TBForm, frmTBChartPeriods)
                If (oChartPeriodsFRM IsNot Nothing) Then
                    oChartPeriodsFRM.SetPeriods(nPeriods)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Drawing.SwitchToPointer - this should "click" the pointer button on the toolbar
    ''' </summary>
    Public Sub DrawingSwitchtoPointer() Implements INSToolbarUpdate.DrawingSwitchtoPointer
        Const sPROC As String = "DrawingSwitchtoPointer"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oDrawingFRM As frmTBDrawings

            oToolBar = CType(mcolToolBars(frmTBDrawings.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oDrawingFRM = CType(oToolBar.TBForm, frmTBDrawings)
                If (oDrawingFRM IsNot Nothing) Then
                    oDrawingFRM.SwitchToPointer()
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Drawing.PropertiesButtonEnabled - is enabling the Properties Button
    ''' </summary>
    ''' <value>Enable Properties Button</value>
    ''' <returns>Properties Button Status</returns>
    Public Property DrawingPropertiesEnabled() As Boolean
        Get
            Const sPROC As String = "DrawingPropertiesEnabled.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oDrawingFRM As frmTBDrawings

                oToolBar = CType(mcolToolBars(frmTBDrawings.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oDrawingFRM = CType(oToolBar.TBForm, frmTBDrawings)
                    If (oDrawingFRM IsNot Nothing) Then
                        DrawingPropertiesEnabled = oDrawingFRM.PropertiesButtonEnabled
                        Exit Property
                    End If
                End If
                DrawingPropertiesEnabled = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal bEnabled As Boolean)
            Dim oToolBar As CToolBar
            Dim oDrawingFRM As frmTBDrawings

            oToolBar = CType(mcolToolBars(frmTBDrawings.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oDrawingFRM = CType(oToolBar.TBForm, frmTBDrawings)
                If (oDrawingFRM IsNot Nothing) Then
                    oDrawingFRM.PropertiesButtonEnabled = bEnabled
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Option2.FastCharting - is enabling the Fast Charting Mode
    ''' </summary>
    ''' <value>Enable Fast Charting</value>
    ''' <returns>Fast Charting Mode Status</returns>
    Public Property FastCharting() As Boolean
        Get
            Const sPROC As String = "FastCharting.Get"

            Dim sProcLine As String = String.Empty

            Try
                FastCharting = False

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal bEnabled As Boolean)
            ' OT Chart Option Toolbar does not have a FastCharting feature
        End Set
    End Property

    ''' <summary>
    ''' FL.RecordPosition(fLeft As Single, fTop As Single)
    ''' </summary>
    ''' <param name="fLeft">Left Edge of the positon</param>
    ''' <param name="fTop">Top Edge of the Position</param>
    Public Sub FLRecordPosition(ByVal fLeft As Single, ByVal fTop As Single) Implements INSToolbarUpdate.FLRecordPosition
        Const sPROC As String = "FLRecordPosition"


        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar

            ' This is looked up under the Focus List's own name, and its current position is
            ' recorded.
            oToolBar = CType(mcolToolBars(goFLToolBar.Name), CToolBar)

            If (oToolBar IsNot Nothing) Then
                goPersist.RecordPosition(oToolBar)
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' Periodicity.FillPeriodNameComboBox - Update Periodicity List
    ''' </summary>
    ''' <param name="oStrategyMgr">StrategyManager object</param>
    ''' <param name="nSelectPeriodicity">Selected Periodicity</param>
    ''' <param name="nSelectCompression">Selected Compression</param>
    ''' <param name="bEOD">If TRUE, then this is a Historical Close Only</param>
    Public Sub PeriodicityFillPeriodNameComboBox(ByVal oStrategyMgr As CStrategyManager, ByVal nSelectPeriodicity As enuPeriodicity, ByVal nSelectCompression As Integer, ByVal bEOD As Boolean) Implements INSToolbarUpdate.PeriodicityFillPeriodNameComboBox
        Const sPROC As String = "PeriodicityFillPeriodNameComboBox"

        Dim sProcLine As String = String.Empty

        Try

            Dim oToolBar As CToolBar
            Dim oPeriodicityFRM As frmTBPeriodicity

            oToolBar = CType(mcolToolBars(frmTBPeriodicity.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oPeriodicityFRM = CType(oToolBar.TBForm, frmTBPeriodicity)
                If (oPeriodicityFRM IsNot Nothing) Then
                    oPeriodicityFRM.FillPeriodNameComboBox(oStrategyMgr, nSelectPeriodicity, nSelectCompression, bEOD)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Periodicity.Periodicity.Compression
    ''' </summary>
    ''' <param name="nPeriodicity">Periodicity</param>
    ''' <param name="nCompression">Compression</param>
    Public Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements INSToolbarUpdate.PeriodicitySetPeriodicityCompression
        Const sPROC As String = "PeriodicitySetPeriodicityCompression"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oPeriodicityFRM As frmTBPeriodicity

            oToolBar = CType(mcolToolBars(frmTBPeriodicity.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oPeriodicityFRM = CType(oToolBar.TBForm, frmTBPeriodicity)
                If (oPeriodicityFRM IsNot Nothing) Then
                    oPeriodicityFRM.PeriodicityCompression(nPeriodicity, nCompression)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' PatternPower.PatternPower - get or set the toolbar mode to display option levels
    ''' </summary>
    ''' <value>Options level to Show</value>
    ''' <returns>Options level to display</returns>
    Public Property PatternPower() As enuPatternPower Implements INSToolbarUpdate.PatternPower
        Get
            Const sPROC As String = "PatternPower.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oPatternPowerFRM As frmTBPatternPower

                oToolBar = CType(mcolToolBars(frmTBPatternPower.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oPatternPowerFRM = CType(oToolBar.TBForm, frmTBPatternPower)
                    If (oPatternPowerFRM IsNot Nothing) Then
                        ' When the toolbar is missing, the enum's default value is returned.
                        PatternPower = oPatternPowerFRM.PatternPower
                        Exit Property
                    End If
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal nPower As enuPatternPower)
            Dim oToolBar As CToolBar
            Dim oPatternPowerFRM As frmTBPatternPower

            oToolBar = CType(mcolToolBars(frmTBPatternPower.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oPatternPowerFRM = CType(oToolBar.TBForm, frmTBPatternPower)
                If (oPatternPowerFRM IsNot Nothing) Then
                    oPatternPowerFRM.PatternPower = (nPower)
                End If
            End If

        End Set

    End Property

    ''' <summary>
    ''' frmTBDynamicTarget.Targer Mode
    ''' </summary>
    ''' <value>Dynamic Target Mode</value>
    ''' <returns>Dynamic Target Mode</returns>
    Public Property DynamicTargetMode() As enuTargetMode
        Get
            Const sPROC As String = "DynamicTargetMode.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oDynamicTargetFRM As frmTBDynamicTarget

                oToolBar = CType(mcolToolBars(frmTBDynamicTarget.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oDynamicTargetFRM = CType(oToolBar.TBForm, frmTBDynamicTarget)
                    If (oDynamicTargetFRM IsNot Nothing) Then
                        DynamicTargetMode = oDynamicTargetFRM.TargetMode
                        Exit Property
                    End If
                End If

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal nMode As enuTargetMode)
            Dim oToolBar As CToolBar
            Dim oDynamicTargetFRM As frmTBDynamicTarget

            oToolBar = CType(mcolToolBars(frmTBDynamicTarget.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oDynamicTargetFRM = CType(oToolBar.TBForm, frmTBDynamicTarget)
                If (oDynamicTargetFRM IsNot Nothing) Then
                    oDynamicTargetFRM.TargetMode = (nMode)
                End If
            End If

        End Set

    End Property
    ''' <summary>
    ''' Toolbar.ShowToolbarForm - Shows the Form in the OT Program
    ''' </summary>
    Public Sub ShowToolbarsForm() Implements INSToolbarUpdate.ShowToolbarsForm
        Const sPROC As String = "ShowToolbarForm"

        Dim sProcLine As String = String.Empty

        Try
            ' A new form is created on every call. This reference is the one SIZE re-initializes
            ' and Dispose releases.
            gfrmToolbars = New frmToolBars
            gfrmToolbars.Initialize(mcolToolBars, goOTCallBack.MDIWindowHandle)
            gfrmToolbars.Show()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' QuickChart.ActiveSymbol
    ''' </summary>
    ''' <value>Symbol to Activate</value>
    ''' <returns>Symbol that is activated</returns>
    Public Property QuickChartActiveSymbol() As String Implements INSToolbarUpdate.QuickChartActiveSymbol
        Get
            Const sPROC As String = "QuickChartActiveSymbol.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oQuickChartFRM As frmTBQuickChart

                oToolBar = CType(mcolToolBars(frmTBQuickChart.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oQuickChartFRM = CType(oToolBar.TBForm, frmTBQuickChart)
                    If (oQuickChartFRM IsNot Nothing) Then
                        QuickChartActiveSymbol = oQuickChartFRM.ActiveSymbol
                        Exit Property
                    End If
                End If
                QuickChartActiveSymbol = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal sSymbol As String)
            Dim oToolBar As CToolBar
            Dim oQuickChartFRM As frmTBQuickChart

            oToolBar = CType(mcolToolBars(frmTBQuickChart.TOOLBARNAME), CToolBar)
            ' A Nothing symbol is ignored, but an empty string is passed on.
            If (oToolBar IsNot Nothing) AndAlso (sSymbol IsNot Nothing) Then
                oQuickChartFRM = CType(oToolBar.TBForm, frmTBQuickChart)
                If (oQuickChartFRM IsNot Nothing) Then
                    oQuickChartFRM.ActiveSymbol = sSymbol
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' Remote.Display - Show the Remote form
    ''' </summary>
    ''' <param name="nButtonSize">Size of the Remote Form Button: 0 = Short, 1 = Tall, 2 = Double</param>
    Public Sub RemoteDisplay(ByVal nButtonSize As Integer) Implements INSToolbarUpdate.RemoteDisplay
        Const sPROC As String = "RemoteDisplay"

        Dim sProcLine As String = String.Empty

        Try
            ' The remote toolbar is never added to mcolToolBars, so name lookups, Dispose and the
            ' other loops over the list do not reach it.
            Dim foToolBar As New CToolBar(False)

            'Set up the remote form
            gfrmTBRemote = New frmTBRemote
            gfrmTBRemote.InitTB(foToolBar)
            foToolBar.Initialize(gfrmTBRemote.TBName, enuTB_Type.TB_FORM, goOTCallBack.MDIWindowHandle, gfrmTBRemote, gfrmTBRemote)
            gfrmTBRemote.Show()
            ' The button size is applied after Show. The documented values are 0 for short, 1 for
            ' tall and 2 for double.
            gfrmTBRemote.ButtonSize = nButtonSize

            ' Make the Remote Form Stay ON Top ; else the mouse (flashes) in some instances appear to work on the form
            ' if it is set to true.
            CUtility.MakeWindowStayOnTop(gfrmTBRemote.Handle, True)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Remote.Hide - Removes the Remote Form
    ''' </summary>
    Public Sub RemoteHide() Implements INSToolbarUpdate.RemoteHide
        Const sPROC As String = "RemoteHide"

        Dim sProcLine As String = String.Empty

        Try

            ' RemoteDisplay must have run first, because the position is recorded from the open
            ' form before it is closed and released.
            goPersist.RecordPosition(gfrmTBRemote.ToolBar)
            gfrmTBRemote.Close()
            gfrmTBRemote.Dispose()
            gfrmTBRemote = Nothing

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Strategies.Initialize(ByRef asStrategies() As String, _
    ''' sDefaultStrategy As String, bSelectDefaultStrategy As Boolean)
    ''' </summary>
    ''' <param name="asStrategies">List of Strategies</param>
    ''' <param name="sDefaultStrategy">Default Strategy</param>
    ''' <param name="bSelectDefaultStrategy">Select Default Strategy?</param>
    Public Sub StrategiesInitialize(ByRef asStrategies() As String, _
        ByVal sDefaultStrategy As String, ByVal bSelectDefaultStrategy As Boolean) _
        Implements INSToolbarUpdate.StrategiesInitialize

        Const sPROC As String = "StrategiesInitialize"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oStrategiesFRM As frmTBStrategy

            oToolBar = CType(mcolToolBars(frmTBStrategy.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oStrategiesFRM = CType(oToolBar.TBForm, frmTBStrategy)
                If (oStrategiesFRM IsNot Nothing) Then
                    oStrategiesFRM.Initialize(asStrategies, sDefaultStrategy, bSelectDefaultStrategy)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' TradeScope.Initialize(sDefaultScope As String, bSelectDefaultStrategy As Boolean)
    ''' </summary>
    Public Sub TradeScopesInitialize(ByVal sDefaultScope As String, _
     ByVal bSelectDefaultStrategy As Boolean, _
     ByVal bSymbol As Boolean) _
     Implements INSToolbarUpdate.TradeScopesInitialize

        Const sPROC As String = "TradeScopesInitialize"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oTradeScopeFRM As frmTBTradeScope

            oToolBar = CType(mcolToolBars(frmTBTradeScope.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oTradeScopeFRM = CType(oToolBar.TBForm, frmTBTradeScope)
                If (oTradeScopeFRM IsNot Nothing) Then
                    oTradeScopeFRM.Initialize(sDefaultScope, bSelectDefaultStrategy, bSymbol)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub

    ''' <summary>
    ''' Strategies.Strategy
    ''' </summary>
    ''' <value>Selected Strategy</value>
    ''' <returns>Selected Strategy</returns>
    Public Property StrategiesStrategy() As String Implements INSToolbarUpdate.StrategiesStrategy
        Get
            Const sPROC As String = "StrategiesStrategy.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oStrategiesFRM As frmTBStrategy

                oToolBar = CType(mcolToolBars(frmTBStrategy.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oStrategiesFRM = CType(oToolBar.TBForm, frmTBStrategy)
                    If (oStrategiesFRM IsNot Nothing) Then
                        StrategiesStrategy = oStrategiesFRM.Strategy
                        Exit Property
                    End If
                End If
                StrategiesStrategy = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try
        End Get
        Set(ByVal sStrategy As String)
            Dim oToolBar As CToolBar
            Dim oStrategiesFRM As frmTBStrategy

            oToolBar = CType(mcolToolBars(frmTBStrategy.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oStrategiesFRM = CType(oToolBar.TBForm, frmTBStrategy)
                If (oStrategiesFRM IsNot Nothing) Then
                    oStrategiesFRM.Strategy = sStrategy
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' Views.SetToDoStatus - set To Do Status
    ''' </summary>
    ''' <param name="bRT">If TRUE then have new Real Time ToDo Item</param>
    ''' <param name="bExclamation">If TRUE then have new ToDo Exclamation Item</param>
    Public Sub ViewsSetToDoStatus(ByVal bRT As Boolean, ByVal bExclamation As Boolean) Implements INSToolbarUpdate.ViewsSetToDoStatus
        Const sPROC As String = "ViewsSetToDoStatus"

        Dim sProcLine As String = String.Empty

        Try
            Dim oToolBar As CToolBar
            Dim oViewsFRM As frmTBViews

            oToolBar = CType(mcolToolBars(frmTBViews.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oViewsFRM = CType(oToolBar.TBForm, frmTBViews)
                If (oViewsFRM IsNot Nothing) Then
                    oViewsFRM.SetToDoStatus(bRT, bExclamation)
                End If
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
            LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
        End Try

    End Sub


    ''' <summary>
    ''' Windows.TileAuto
    ''' </summary>
    ''' <value>Tile Automatically</value>
    ''' <returns>Tile Automatically</returns>
    Public Property WindowsTileAuto() As Boolean Implements INSToolbarUpdate.WindowsTileAuto
        Get
            Const sPROC As String = "WindowsTileAuto.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oWindowsFRM As frmTBWindows

                oToolBar = CType(mcolToolBars(frmTBWindows.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oWindowsFRM = CType(oToolBar.TBForm, frmTBWindows)
                    If (oWindowsFRM IsNot Nothing) Then
                        WindowsTileAuto = oWindowsFRM.TileAuto
                        Exit Property
                    End If
                End If
                WindowsTileAuto = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal bAuto As Boolean)
            Dim oToolBar As CToolBar
            Dim oWindowsFRM As frmTBWindows

            oToolBar = CType(mcolToolBars(frmTBWindows.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oWindowsFRM = CType(oToolBar.TBForm, frmTBWindows)
                If (oWindowsFRM IsNot Nothing) Then
                    oWindowsFRM.TileAuto = bAuto
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Windows.TileMode
    ''' </summary>
    ''' <value>0 = vertical, 1 = horizontal</value>
    ''' <returns>0 = vertical, 1 = horizontal</returns>
    Public Property WindowsTileMode() As Integer Implements INSToolbarUpdate.WindowsTileMode
        Get
            Const sPROC As String = "WindowsTileMode.Get"

            Dim sProcLine As String = String.Empty

            Try
                Dim oToolBar As CToolBar
                Dim oWindowsFRM As frmTBWindows

                oToolBar = CType(mcolToolBars(frmTBWindows.TOOLBARNAME), CToolBar)
                If (oToolBar IsNot Nothing) Then
                    oWindowsFRM = CType(oToolBar.TBForm, frmTBWindows)
                    If (oWindowsFRM IsNot Nothing) Then
                        WindowsTileMode = oWindowsFRM.TileMode
                        Exit Property
                    End If
                End If
                WindowsTileMode = Nothing

            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sProcLine)
                LogError(ex, Err.Number, Err.Description, $"{ex.StackTrace}{vbCrLf}{vbCrLf}NATIVE EXCEPTION INFO/STACK:{vbCrLf}{sProcLine}", False)
            End Try

        End Get
        Set(ByVal nTileMode As Integer)
            Dim oToolBar As CToolBar
            Dim oWindowsFRM As frmTBWindows

            oToolBar = CType(mcolToolBars(frmTBWindows.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oWindowsFRM = CType(oToolBar.TBForm, frmTBWindows)
                If (oWindowsFRM IsNot Nothing) Then
                    oWindowsFRM.TileMode = (nTileMode)
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' Drawing.PriceMagnet
    ''' </summary>
    ''' <value>True to Magnet Set</value>
    ''' <returns>True if Magnet is Set</returns>
    Friend Property PriceMagnet() As Boolean
        Get

            Dim oToolBar As CToolBar
            Dim oDrawingFRM As frmTBDrawings

            ' There is no error handler here. A missing toolbar or form makes the getter return
            ' False.
            oToolBar = CType(mcolToolBars(frmTBDrawings.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oDrawingFRM = CType(oToolBar.TBForm, frmTBDrawings)
                If (oDrawingFRM IsNot Nothing) Then
                    Return (oDrawingFRM.PriceMagnet)
                End If
            End If

        End Get
        Set(ByVal bPriceMagnet As Boolean)
            Dim oToolBar As CToolBar
            Dim oDrawingFRM As frmTBDrawings

            oToolBar = CType(mcolToolBars(frmTBDrawings.TOOLBARNAME), CToolBar)
            If (oToolBar IsNot Nothing) Then
                oDrawingFRM = CType(oToolBar.TBForm, frmTBDrawings)
                If (oDrawingFRM IsNot Nothing) Then
                    oDrawingFRM.PriceMagnet = bPriceMagnet
                End If
            End If

        End Set
    End Property

End Class
