' Manages the MDI main window's tool pads, its status-bar animation icon, the layout of visible
' chart child windows, and which menus are enabled in each application mode. Tile, Retile and
' TileReset share two fields, the stored layout mnTileMode and the auto-arrange flag mbTileAuto.
' They send horizontal and vertical layouts to TileManually, hand other layouts to LayoutMdi, and
' then bring the Window menu check marks in line through SetTileMenus. Redraw rebuilds the menu
' states and caption from goGlobals.Mode and goProfile, then refreshes the status icon. Most
' public members log only the exceptions that FilterNativeException accepts; any other exception
' reaches the caller.
#Region "imports..."
Imports OTUtility2016
Imports OTToolbars2016
Imports DrasaDex

#End Region

Partial Public Class mdiMain

    ''' <summary>
    ''' Fills slots 1 to 4 of the caller's array, so the array needs an upper bound of at least 4;
    ''' slot 0 is never written.
    ''' </summary>
    Public Sub InitToolPads(ByRef aoToolPads() As OTToolbars2016.INSToolPad)

        Const csFUNCTION As String = "InitToolPads"

        Dim lToolPadIdx As Int32
        Dim sAns As String = String.Empty

        Try

            ' Each pad is bound to the picture control at the same index of mpicToolpad before it
            ' is stored, so pad N always draws into mpicToolpad(N).
            For lToolPadIdx = 1 To 4
                Dim oTP As MelveNo.CToolPadMDI = New MelveNo.CToolPadMDI()
                oTP.Initialize(Me.mpicToolpad(lToolPadIdx))
                aoToolPads(lToolPadIdx) = oTP
            Next lToolPadIdx

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            ' The exception filter decides whether the exception is caught at all; when it is, the
            ' native details in sAns are appended after the managed stack trace and the error is
            ' logged.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub


    ''' <summary>
    ''' Chooses the static status-bar image: a cancelable process takes priority over everything
    ''' else, and the profile-based images are set only while the animation timer is off.
    ''' </summary>
    Private Sub UpdateRectangle()
        If mbProcessIsCancelable Then
            'make sure we use the "bug12.gif" bmp here.....
            sbStatus.Items(0).Image = ImageListAnimation.Images(12)
        Else
            ' While the animation is running and the process is not cancelable, the image is left
            ' as it is.
            If AnimationEnabled = False Then
                If goProfile IsNot Nothing Then
                    ' A test-mode profile gets image 13; any other profile, or no profile at all,
                    ' gets image 14.
                    If goProfile.ProfileMode = DrasaDex.enuProfileMode.enuTest Then
                        sbStatus.Items(0).Image = ImageListAnimation.Images(13)
                    Else
                        sbStatus.Items(0).Image = ImageListAnimation.Images(14)
                    End If
                Else
                    sbStatus.Items(0).Image = ImageListAnimation.Images(14)
                End If

            End If
        End If

        sbStatus.Refresh()
    End Sub

    ''' <summary>
    ''' Reflects the animation timer directly, so no separate flag can fall out of step with it.
    ''' </summary>
    Public Property AnimationEnabled() As Boolean
        Get

            Const csFUNCTION As String = "AnimationEnabled.Get"
            Dim sAns As String = String.Empty

            Try


                AnimationEnabled = tmrAnimation.Enabled

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
            End Try


        End Get
        Set(ByVal bEnabled As Boolean)

            ' Acts only on a real change, so setting the current value again neither restarts the
            ' timer nor repaints the status bar.
            If bEnabled <> tmrAnimation.Enabled Then
                tmrAnimation.Enabled = bEnabled
                ' Runs after the timer state changes so that UpdateRectangle sees the new value
                ' and sets the static icon when animation stops.
                UpdateRectangle()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Re-applies the current layout and then refreshes every chart; bForce skips the
    ''' maximized-chart check, and bNative is passed on to TileManually.
    ''' </summary>
    Public Sub Retile(ByVal bForce As Boolean, ByVal bNative As Boolean)

        Const csFUNCTION As String = "Retile"
        Dim sAns As String = String.Empty

        Try

            Dim oForm As System.Windows.Forms.Form

            If bForce Then

            Else
                ' Without bForce, one maximized chart is enough to cancel the whole retile, so a
                ' maximized chart is not pushed back into a tiled slot.
                For Each oForm In System.Windows.Forms.Application.OpenForms()
                    If TypeOf oForm Is frmChart Then
                        If oForm.WindowState = FormWindowState.Maximized Then 'if any charts is maximized then we are done here...
                            Return
                        End If
                    End If
                Next

            End If

            'Don't TileReset when minimized, causes focus issues with many EWs, etc
            If ((mnLastWindowState <> FormWindowState.Minimized) = True) And WindowState <> FormWindowState.Minimized Then
                ' Runs only when neither the recorded previous window state nor the current state
                ' is minimized, so restoring from minimized does not retile straight away.
                TileReset(bNative)
            End If

            ' The refresh runs even when no tiling took place, for example when the window is
            ' minimized.
            For Each oForm In System.Windows.Forms.Application.OpenForms()
                If TypeOf oForm Is frmChart Then
                    oForm.Refresh()
                End If
            Next


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub

    ''' <summary>
    ''' Re-applies the stored mnTileMode; it moves windows only when auto-arrange is on, but it
    ''' still updates the menu check marks.
    ''' </summary>
    Public Sub TileReset(ByVal bNative As Boolean)

        Const csFUNCTION As String = "TileReset"
        Dim sAns As String = String.Empty

        Try

            ' Tiling is blocked while the mode is en_Init, en_Evaluate or en_Closing, and the
            ' menus are left untouched in those modes as well.
            If goGlobals.Mode <> enuMode.en_Init And goGlobals.Mode <> enuMode.en_Evaluate And goGlobals.Mode <> enuMode.en_Closing Then

                If mbTileAuto Then
                    ' Horizontal and vertical layouts use the custom grid in TileManually; Cascade
                    ' and ArrangeIcons go straight to the built-in MDI layout.
                    If mnTileMode = System.Windows.Forms.MdiLayout.TileHorizontal Or mnTileMode = System.Windows.Forms.MdiLayout.TileVertical Then
                        TileManually(mnTileMode, bNative)
                    Else
                        Me.LayoutMdi(mnTileMode)
                    End If

                End If
                SetTileMenus(mnTileMode, mbTileAuto)
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub

    ''' <summary>
    ''' With bReset it re-applies the stored layout, and only when auto-arrange is on; otherwise it
    ''' applies nTileMode whatever the auto flag says and stores it as the new layout.
    ''' </summary>
    Public Sub Tile(ByVal nTileMode As System.Windows.Forms.MdiLayout, ByVal bNative As Boolean, ByVal bReset As Boolean)

        Const csFUNCTION As String = "Tile"
        Dim sAns As String = String.Empty

        Try

            If goGlobals.Mode <> enuMode.en_Init And goGlobals.Mode <> enuMode.en_Evaluate And goGlobals.Mode <> enuMode.en_Closing Then
                If bReset Then
                    'just reset the layout to already set tile mode
                    If mbTileAuto Then
                        'Tile the OpenForms in the proper layout or mode.
                        If mnTileMode = System.Windows.Forms.MdiLayout.TileHorizontal Or mnTileMode = System.Windows.Forms.MdiLayout.TileVertical Then
                            TileManually(mnTileMode, bNative)
                        Else
                            Me.LayoutMdi(mnTileMode)
                        End If
                    End If
                    SetTileMenus(mnTileMode, mbTileAuto)
                    ' This early return skips the focus restoration below, so a reset never moves
                    ' focus.
                    Return
                Else
                    'Tile the OpenForms in the proper layout or mode.
                    If nTileMode = System.Windows.Forms.MdiLayout.TileHorizontal Or nTileMode = System.Windows.Forms.MdiLayout.TileVertical Then
                        ' The explicit layout is applied first and stored afterwards; if tiling
                        ' throws, the exception is handled before mnTileMode and the toolbar are
                        ' updated.
                        TileManually(nTileMode, bNative)
                    Else
                        Me.LayoutMdi(nTileMode)
                    End If

                    'So we don't reset undesired mode on mdiMain activate?
                    mnTileMode = nTileMode
                    ' The toolbar keeps its own copy of the layout as an integer, so both copies
                    ' must change together.
                    goToolBars.TB.WindowsTileMode = CInt(mnTileMode)
                End If
            End If
            'restore focus back to forerunner (after tiling changes viz among other things)
            If goOTProcessCallback.FLVisible Then
                ' Also runs in the blocked modes, where nothing was tiled.
                goOTProcessCallback.FLSetFocus()
            End If
            SetTileMenus(mnTileMode, mbTileAuto)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub

    ''' <summary>
    ''' At most one of the three layout items is checked; ArrangeIcons leaves all three unchecked.
    ''' </summary>
    Private Sub SetTileMenus(ByVal mnTileMode As System.Windows.Forms.MdiLayout, ByVal bAutoArrange As Boolean)

        mnuWindowCascade.Checked = (mnTileMode = System.Windows.Forms.MdiLayout.Cascade)
        mnuWindowTileHorizontal.Checked = (mnTileMode = System.Windows.Forms.MdiLayout.TileHorizontal)
        mnuWindowTileVertical.Checked = (mnTileMode = System.Windows.Forms.MdiLayout.TileVertical)
        mnuWindowArrangeAutomatically.Checked = mbTileAuto

    End Sub

    ''' <summary>
    ''' Reading it gives mbTileAuto; writing it also copies the value to the toolbar, so the menu
    ''' and toolbar states agree.
    ''' </summary>
    Public Property TileLock() As Boolean
        Get
            Const csFUNCTION As String = "TileLock.Get"
            Dim sAns As String = String.Empty

            Try



                TileLock = mbTileAuto

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
            End Try


        End Get
        Set(ByVal bLock As Boolean)
            mbTileAuto = bLock
            goToolBars.TB.WindowsTileAuto = bLock
        End Set
    End Property


    ''' <summary>
    ''' Read-only view of the stored layout; it changes only through Tile with bReset set to False.
    ''' </summary>
    Public ReadOnly Property TileMode() As System.Windows.Forms.MdiLayout
        Get
            Const csFUNCTION As String = "TileMode.Get"
            Dim sAns As String = String.Empty

            Try

                TileMode = mnTileMode


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
                DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Arranges the visible, non-minimized charts in a grid that covers the client area of the main
    ''' form; it returns without moving anything if any chart is maximized or none are visible.
    ''' </summary>
    Private Sub TileManually(ByVal nTileMode As System.Windows.Forms.MdiLayout, ByVal bNative As Boolean)
        Const MAXCHARTS As Integer = 16
        Const CONSTNUM As Integer = 1

        ' Reset MDI children
        Dim oChart As System.Windows.Forms.Form
        ' Holds 17 slots at first (indices 0 to 16) and grows by 16 at a time when more charts are
        ' found.
        Dim aoWindows(MAXCHARTS) As frmChart
        Dim lMaximized As Integer
        Dim lNumWindows As Integer
        Dim lRowIdx As Single
        Dim lColIdx As Single
        Dim lNumColumns As Integer
        Dim lNumRows As Integer
        Dim lNumRemainingCharts As Integer
        Dim lChartIdx As Integer
        Dim lNumCols As Integer
        Dim lNumRowsRemainingCharts As Single
        Dim lChartHeight As Single
        Dim X As Single
        Dim Y As Single
        Dim Tile_OK As Boolean
        Dim lNumTile As Integer

        If nTileMode <> System.Windows.Forms.MdiLayout.TileHorizontal And nTileMode <> System.Windows.Forms.MdiLayout.TileVertical Then Exit Sub

        lMaximized = 0

        'get number of active charts in the workspace.
        For Each oChart In Application.OpenForms()
            ' Only visible frmChart forms are counted; minimized charts are skipped and are not
            ' placed.
            If TypeOf oChart Is MelveNo.frmChart And oChart.Visible Then
                If oChart.WindowState = System.Windows.Forms.FormWindowState.Maximized Then
                    lMaximized += CONSTNUM
                    ' The loop stops at the first maximized chart because the method returns
                    ' without arranging in that case.
                    Exit For
                Else
                    If oChart.WindowState = System.Windows.Forms.FormWindowState.Normal Then
                        If lNumWindows > UBound(aoWindows) Then
                            ReDim Preserve aoWindows(lNumWindows + MAXCHARTS)
                        End If
                        aoWindows(lNumWindows) = oChart
                        lNumWindows += CONSTNUM
                    End If
                End If
            End If
        Next

        ' This check also protects the later integer divisions from a zero row or column count.
        If lMaximized <> 0 Or lNumWindows = 0 Then
            Exit Sub
        End If

        'implies that one of the charts is maximized.
        'Hence don't arrange...if no charts even ?


        If bNative Then
            ' In native mode the charts are hidden while LayoutMdi runs and then shown again; the
            ' manual sizing below still runs afterwards and sets the final positions.
            For lChartIdx = 0 To lNumWindows - CONSTNUM
                aoWindows(lChartIdx).Visible = False
            Next lChartIdx

            Me.LayoutMdi(nTileMode)

            For lChartIdx = 0 To lNumWindows - CONSTNUM
                aoWindows(lChartIdx).Visible = True
            Next lChartIdx
        End If

        lChartIdx = 0

        'Now see if the tile mode is Horizaontal or Vertical.
        If nTileMode = System.Windows.Forms.MdiLayout.TileVertical Then
            'This implies that while tiling Vertically the layout goes accross horizontally
            'For a tile mode of horiztontal, The Layout goes Vertically accross the screen
            lNumRows = CInt(Fix(Math.Sqrt(lNumWindows))) 'get # rows and # columns in a perfect tiling scheme
            lNumColumns = lNumWindows \ lNumRows ' # columns that can be formed.
            lNumRemainingCharts = lNumWindows Mod lNumColumns ' Find out remaining charts.
        Else
            lNumColumns = CInt(Fix(Math.Sqrt(lNumWindows))) 'get # rows and # columns in a perfect tiling scheme
            lNumRows = lNumWindows \ lNumColumns ' # rows tha can be formed.
            lNumRemainingCharts = lNumWindows Mod lNumRows ' Find out remaining rows.
        End If

        ' Worked example with 5 charts, horizontal: columns = Fix(Sqrt(5)) = 2, rows = 5 \ 2 = 2,
        ' remainder = 5 Mod 2 = 1, so cells are Width\2 wide and Height\2 tall. Vertical with 7
        ' charts: rows = 2, columns = 7 \ 2 = 3, remainder = 7 Mod 3 = 1.
        lRowIdx = Me.Height \ lNumRows
        lColIdx = Me.Width \ lNumColumns

        ' With a remainder, one extra pass is added, and the last remainder columns use the
        ' shorter height Height \ (rows + 1), which fits one more chart into those columns.
        If lNumRemainingCharts <> 0 Then
            'The row index is now a little larger (as lnumrows does not cleanly divide the container height
            'however there are more windows to tile.
            'The difference here is the amount of space left vertically
            lNumCols = lNumRows + 1
            lNumRowsRemainingCharts = Me.Height \ lNumCols
        Else
            lNumCols = lNumRows
            lNumRowsRemainingCharts = lRowIdx
        End If

        ' Continuing the 5-chart example, the passes place the charts at (0,0) H/2, (W/2,0) H/3,
        ' (0,H/2) H/2, (W/2,H/3) H/3 and (W/2,2H/3) H/3. Column 0 is skipped on the third pass
        ' because 2 is not less than the row count.
        For lNumTile = 0 To lNumCols - 1
            For J As Integer = 0 To lNumColumns - 1

                X = J * lColIdx

                ' The last lNumRemainingCharts columns are placed on every pass, while the other
                ' columns stop once the pass index reaches lNumRows.
                If J >= (lNumColumns - lNumRemainingCharts) Then ' this implies indexing while looping already has incremented # charts.
                    lChartHeight = lNumRowsRemainingCharts 'implies you now have to make sure that the windows are centered in their new available screens.
                    Tile_OK = True
                ElseIf lNumTile < lNumRows Then
                    lChartHeight = lRowIdx
                    Tile_OK = True
                Else
                    Tile_OK = False
                End If

                If Tile_OK Then
                    ' Y is the pass index times the height of that column, so short and
                    ' full-height columns stack independently from the top.
                    Y = lNumTile * lChartHeight
                    aoWindows(lChartIdx).Size = New System.Drawing.Size(CInt(lColIdx), CInt(lChartHeight))
                    aoWindows(lChartIdx).Location = New System.Drawing.Point(CInt(X), CInt(Y))
                    lChartIdx += 1
                End If 'Tile_OK
            Next J
        Next lNumTile

    End Sub

    ''' <summary>
    ''' Sets each menu item from goGlobals.Mode and the loaded profile; VB And and Or evaluate both
    ''' sides, so every security check here is called each time.
    ''' </summary>
    Private Sub SetEnabledMenus()

        Dim lEnabled As Boolean
        Dim bIsStandardProfile As Boolean
        Dim bIsRemoteProfile As Boolean
        Dim bIsHistoricalProfile As Boolean

        'Are we in profile mode and not building on change so far.
        lEnabled = Not goProfile Is Nothing
        ' With no profile loaded, all three profile flags stay False, which disables the items
        ' that depend on a profile.
        If lEnabled Then
            bIsStandardProfile = (goProfile.ProfileMode = DrasaDex.enuProfileMode.enuEOD)
            bIsRemoteProfile = (goProfile.ProfileType = DrasaDex.enuProfileType.enuRemote)
            bIsHistoricalProfile = (goProfile.ProfileMode = DrasaDex.enuProfileMode.enuTest)
        End If

        'on the main menu
        mnuFileNew.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.en_Init Or goGlobals.Mode = enuMode.en_NewSessionCheck
        mnuFileCopy.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.en_Init Or goGlobals.Mode = enuMode.en_NewSessionCheck
        mnuFileImport.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode)
        mnuFileDelete.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.en_Init Or goGlobals.Mode = enuMode.en_NewSessionCheck
        mnuFilePrintCharts.Enabled = lEnabled And ChartHasFocus And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.en_Evaluate Or goGlobals.Mode = enuMode.TRADES_MODE)
        mnuFilePrintReports.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode)
        mnuFileImportDataFile.Visible = lEnabled And (bIsHistoricalProfile)


        mnuEditDataSettings.Enabled = Not goGlobals.Mode = enuMode.en_PaperTrade_CopyDB And Not goGlobals.Mode = enuMode.en_Optimize
        mnuEditPatterns.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Evaluate
        mnuEditStrategy.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode)
        mnuEditOmniLanguage.Enabled = goSecurity.AuthorizedPRO() And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Evaluate)
        mnuEditDataPeriods.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode)
        mnuEditExchangeInfo.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_NewSessionCheck
        mnuEditHolidayInfo.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_NewSessionCheck
        mnuEditTemplates.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Evaluate Or goGlobals.Mode = enuMode.en_NewSessionCheck
        mnuEditBrokerage.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode
        mnuEditTradeplans.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode

        mnuViewFL.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Optimize)
        mnuViewToDoList.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Optimize)
        mnuViewPortfolio.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Optimize)
        mnuViewAlerts.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.en_Optimize)
        mnuViewChartOptions.Enabled = goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode Or goGlobals.Mode = enuMode.TRADES_MODE Or goGlobals.Mode = enuMode.en_Evaluate Or goGlobals.Mode = enuMode.en_ExchangeMode

        mnuViewModeBar.Checked = goToolBars.ModeBarVis

        mnuWindows.Visible = Not goGlobals.Mode = enuMode.en_PaperTrade_CopyDB And Not goGlobals.Mode = enuMode.en_Optimize And Not goGlobals.Mode = enuMode.en_NewSessionCheck And Not goGlobals.Mode = enuMode.en_ProfileMode And Not goGlobals.Mode = enuMode.en_ExchangeMode
        mnuWindowCloseAll.Enabled = Not goGlobals.Mode = enuMode.en_Closing And Not goGlobals.Mode = enuMode.en_Evaluate

        mnuModeGame.Enabled = lEnabled
        mnuModeLab.Enabled = lEnabled And bIsStandardProfile
        mnuModeRemote.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ExchangeMode)
        ' And binds tighter than Or here, so en_ExchangeMode enables Simulation even when no
        ' profile is loaded.
        mnuModeSimulation.Enabled = lEnabled And (goGlobals.Mode = enuMode.STARTUP_MODE Or goGlobals.Mode = enuMode.en_ProfileMode) Or goGlobals.Mode = enuMode.en_ExchangeMode

        'we reserve this for OT Pros primarily man....
        mnuHelpOnlineNirvana.Visible = goSecurity.AuthorizedARM2(DrasaDex.enuSymbolType.Contract) Or goSecurity.AuthorizedARM3(DrasaDex.enuSymbolType.Contract) Or goSecurity.AuthorizedARM2(DrasaDex.enuSymbolType.RefData) Or goSecurity.AuthorizedARM3(DrasaDex.enuSymbolType.RefData) Or goSecurity.AuthorizedARM2(DrasaDex.enuSymbolType.PerformanceProfile) Or goSecurity.AuthorizedARM3(DrasaDex.enuSymbolType.PerformanceProfile)

    End Sub

    ''' <summary>
    ''' Shows the main form, logging any exception that the filter accepts.
    ''' </summary>
    Public Sub Display()

        Const csFUNCTION As String = "Display"
        Dim sAns As String = String.Empty

        Try

            Me.Show()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub

    ''' <summary>
    ''' Recomputes the menu states, caption, chart controls and status icon, in that order.
    ''' </summary>
    Public Sub Redraw()

        Const csFUNCTION As String = "Redraw"
        Dim sAns As String = String.Empty

        Try

            Dim sMsg As String = ""

            SetEnabledMenus()

            ' In en_ProfileMode the caption is left as it was.
            If goGlobals.Mode <> enuMode.en_ProfileMode Then

                ' These modes show only the application name, without profile or subscription
                ' details.
                If goGlobals.Mode = enuMode.en_NewSessionCheck Or goGlobals.Mode = enuMode.en_PaperTrade_CopyDB Or goGlobals.Mode = enuMode.en_Optimize Or goGlobals.Mode = enuMode.en_Optimize Or goGlobals.Mode = enuMode.en_Init Then
                    Me.Text = AppName()
                Else
                    If Not goProfile Is Nothing Then
                        sMsg = goProfile.Name
                    End If
                    ' With no profile loaded, sMsg stays empty and the caption ends in " - ".
                    Me.Text = AppName() & " - " & sMsg
                    Dim sFormattedSubscriptionsInfo As String = goOTProcessCallback.FormatSubscriptionsInfo()
                    If (sFormattedSubscriptionsInfo <> "") Then
                        Me.Text = Me.Text & " - " & sFormattedSubscriptionsInfo
                    End If

                End If
            End If

            goOTProcessCallback.SetupChartControls() 'Just brings up the window maing sure its permitted by the mode.

            UpdateRectangle()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try


    End Sub

    ''' <summary>
    ''' Repaints the main form right away, logging any exception that the filter accepts.
    ''' </summary>
    Public Sub RePaint()


        Const csFUNCTION As String = "RePaint"
        Dim sAns As String = String.Empty

        Try


            Me.Refresh()


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub


    ''' <summary>
    ''' Writes the queued-command count into the status-bar panel whose index is held in
    ''' mnAnalyzeCommandsQueued.
    ''' </summary>
    Public Sub AnalyzeCommandsQueued(ByVal lNumCommands As Int32)

        Const csFUNCTION As String = "AnalyzeCommandsQueued"
        Dim sAns As String = String.Empty

        Try

            ' A negative index means no panel is assigned, so the call does nothing.
            If mnAnalyzeCommandsQueued >= 0 Then
                ' The "0" format gives a plain whole number with no separators; for example, 1234
                ' appears as 1234.
                sbStatus.Items(mnAnalyzeCommandsQueued).Text = Format(lNumCommands, "0")
                sbStatus.Refresh()
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sAns)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sAns, False)
        End Try

    End Sub

End Class
