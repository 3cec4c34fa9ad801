' Keeps the toolbars docked along one edge of the MDI window in a Collection keyed by toolbar
' name, and sizes a host box (INSToolPad) to hold them. Dock inserts a toolbar in position order
' along the pad. Redraw then lays the docked toolbars out in that order and grows the host box
' across the pad to fit the largest one. Dock and UnDock hold goToolBars.Docking True while they
' change the pad and clear it in Finally. Left, Top, Width and Height compute the pad's area from
' goOTCallBack window metrics and gaoPicToolPad, and Overlap tests a toolbar's position against
' that area.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError

Friend Class CToolPad
    Implements IDisposable
    'Added variables for toolpad and multiple rows
    Private mcolToolBars As New Collection
    ''' <summary>
    ''' Set once by the constructor from the side: top and bottom pads are horizontal, left and
    ''' right pads are vertical. It decides whether Dock orders toolbars by Left or by Top, and
    ''' whether Redraw sets the host box's Height or its Width.
    ''' </summary>
    Private mnOrientation As enuTB_Orientation
    ''' <summary>
    ''' Redraw, CleanUp and Reset change this box's Width, Height and Visible directly; the Visible
    ''' property reads and writes it too. Dispose sets it to Nothing.
    ''' </summary>
    Private mpicBox As INSToolPad
    Private mnSide As enuTB_Align

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Friend Sub New(ByVal nSide As enuTB_Align, _
                    ByVal oPictureBox As INSToolPad)

        mpicBox = oPictureBox
        mnSide = nSide

        ' A side value not matched here leaves the orientation at the enum default.
        Select Case nSide

            Case enuTB_Align.TB_ALIGN_TOP
                mnOrientation = enuTB_Orientation.TB_HORIZ
            Case enuTB_Align.TB_ALIGN_BOTTOM
                mnOrientation = enuTB_Orientation.TB_HORIZ
            Case enuTB_Align.TB_ALIGN_LEFT
                mnOrientation = enuTB_Orientation.TB_VERT
            Case enuTB_Align.TB_ALIGN_RIGHT
                mnOrientation = enuTB_Orientation.TB_VERT
        End Select

    End Sub

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Sub Dispose() Implements IDisposable.Dispose

        ' Unlike Reset, this drops the collection without calling each toolbar's Reset and leaves
        ' the host box's visibility unchanged.
        mcolToolBars = New Collection
        mpicBox = Nothing

    End Sub

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Sub CheckPosition()

        Dim oToolBar As CToolBar

        ' Forwards to each docked toolbar in collection order, which is the position order Dock
        ' keeps.
        For Each oToolBar In mcolToolBars
            oToolBar.CheckPosition()
        Next

    End Sub

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Function ModeBarHeight() As Single

        ' Starts from the host box height, or 0 when the box is hidden, then subtracts the pad's
        ' Height if any toolbars are docked. Example: visible with box height 400 and Height 380
        ' gives 20; the same box with no toolbars gives 400.
        If Visible Then
            ModeBarHeight = mpicBox.Height
        Else
            ModeBarHeight = 0
        End If

        If mcolToolBars.Count > 0 Then
            ModeBarHeight -= Height
        End If

    End Function

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Function Overlap(ByVal oToolBar As CToolBar) As Boolean

        Dim nToolBarLeft As Single
        Dim nToolBarTop As Single
        Dim nToolPadLeft As Single
        Dim nToolPadRight As Single
        Dim nToolPadTop As Single
        Dim nToolPadBottom As Single

        ' The toolbar's absolute corner is shifted 6.6666665 right and down, so the point tested
        ' lies a little inside the toolbar.
        nToolBarLeft = oToolBar.AbsLeft + 6.6666665!
        nToolBarTop = oToolBar.AbsTop + 6.6666665!
        nToolPadLeft = Left
        nToolPadRight = Left + Width
        nToolPadTop = Top
        nToolPadBottom = Top + Height

        ' Top and bottom pads test a strip the pad's full width and 25 tall from Top; left and
        ' right pads test a strip 24 wide from Left and the pad's full height. Example: a top pad
        ' with Left 10, Width 800 and Top 50, and a toolbar at AbsLeft 100, AbsTop 50, gives the
        ' point 106.67, 56.67, which is inside because 56.67 < 75. At AbsTop 40 the point is
        ' 46.67, so there is no overlap. An unmatched side returns False.
        Select Case mnSide

            Case enuTB_Align.TB_ALIGN_TOP
                Overlap = (((nToolBarLeft >= nToolPadLeft) And (nToolBarLeft < nToolPadRight)) And ((nToolBarTop >= nToolPadTop) And (nToolBarTop < (nToolPadTop + 25))))
            Case enuTB_Align.TB_ALIGN_BOTTOM
                Overlap = (((nToolBarLeft >= nToolPadLeft) And (nToolBarLeft < nToolPadRight)) And ((nToolBarTop >= nToolPadTop) And (nToolBarTop < (nToolPadTop + 25))))
            Case enuTB_Align.TB_ALIGN_RIGHT
                Overlap = (((nToolBarLeft >= nToolPadLeft) And (nToolBarLeft < (nToolPadLeft + 24))) And ((nToolBarTop >= nToolPadTop) And (nToolBarTop < nToolPadBottom)))
            Case enuTB_Align.TB_ALIGN_LEFT
                Overlap = (((nToolBarLeft >= nToolPadLeft) And (nToolBarLeft < (nToolPadLeft + 24))) And ((nToolBarTop >= nToolPadTop) And (nToolBarTop < nToolPadBottom)))
        End Select

    End Function

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Sub UnDock(ByVal oToolBar As CToolBar)

        ' Does nothing unless the toolbar is currently docked to this pad.
        If oToolBar.ToolPad Is Me Then
            goToolBars.Docking = True
            Try
                ' Removes by Name, the key Dock used when adding, so the toolbar's name must not
                ' have changed since it was docked.
                mcolToolBars.Remove(oToolBar.Name)
                oToolBar.ToolPad = Nothing
                oToolBar.Refresh()
                ' Redraw lays out the remaining toolbars again. Finally clears Docking even if
                ' Remove, Refresh or Redraw throws.
                Redraw()
            Finally
                goToolBars.Docking = False
            End Try
        End If

    End Sub

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Sub Dock(ByVal oToolBar As CToolBar, ByVal bReDraw As Boolean)

        Dim oDockedToolBar As CToolBar
        Dim bDocked As Boolean

        goToolBars.Docking = True
        Try
            ' A toolbar already on this pad is not added again, but the alignment refresh and the
            ' optional Redraw below still run.
            If oToolBar.ToolPad Is Me Then
            Else
                oToolBar.ToolPad = Me
                ' Docking a form-type toolbar deactivates every toolbar already on the pad.
                If oToolBar.ToolType = enuTB_Type.TB_FORM Then
                    For Each oDockedToolBar In mcolToolBars
                        oDockedToolBar.DeActivate()
                    Next
                End If
                'Inserting before the next toolbar in the collection
                For Each oDockedToolBar In mcolToolBars
                    ' Puts the new toolbar before the first docked toolbar that lies further along
                    ' the pad, so the collection stays sorted by Top (vertical) or Left
                    ' (horizontal). Example: on a horizontal pad with docked Lefts 0, 200 and 400,
                    ' a toolbar at Left 250 goes before the one at 400. A name already used as a
                    ' key makes Add raise.
                    Select Case mnOrientation
                        Case enuTB_Orientation.TB_VERT
                            If oToolBar.Top < oDockedToolBar.Top Then
                                mcolToolBars.Add(oToolBar, oToolBar.Name, oDockedToolBar.Name, Nothing)
                                bDocked = True
                                Exit For
                            End If
                        Case enuTB_Orientation.TB_HORIZ
                            If oToolBar.Left < oDockedToolBar.Left Then
                                mcolToolBars.Add(oToolBar, oToolBar.Name, oDockedToolBar.Name, Nothing)
                                bDocked = True
                                Exit For
                            End If
                    End Select
                Next
                'Adding at end in collection
                If Not bDocked Then
                    ' No docked toolbar lies further along, so the new one is appended at the end.
                    mcolToolBars.Add(oToolBar, oToolBar.Name, Nothing, Nothing)
                End If
            End If
            'Refreshing aligns
            If mnOrientation = enuTB_Orientation.TB_HORIZ Then
                ' Assigning the property to itself runs the toolbar's setter again with its
                ' current value on the pad's own axis.
                oToolBar.Left = oToolBar.Left
            Else
                oToolBar.Top = oToolBar.Top
            End If
            'Refreshing sizes
            If bReDraw Then
                ' When bReDraw is False, the host box size and the toolbar layout stay as they
                ' were until a later Redraw.
                Redraw()
            End If
        Finally
            goToolBars.Docking = False
        End Try

    End Sub

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Sub Reset()

        Dim oToolBar As CToolBar

        ' Each toolbar is reset before the collection is replaced; the host box is then hidden
        ' even if it was showing.
        For Each oToolBar In mcolToolBars
            oToolBar.Reset()
        Next
        mcolToolBars = New Collection
        mpicBox.Visible = False

    End Sub

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Sub Redraw()
        Dim bVisible As Boolean
        Dim nStart As Single

        ' While the MDI window is minimized nothing is laid out or resized.
        If goOTCallBack.MDIWindowState = FormWindowState.Minimized Then Exit Sub

        nStart = 0
        bVisible = True
        ' On the left pad with the mode bar visible, layout starts after goToolBars.ModeBarOffset
        ' so that space is left free.
        If goToolBars.ModeBarVis And mnSide = enuTB_Align.TB_ALIGN_LEFT Then
            nStart = goToolBars.ModeBarOffset
        End If
        ' A vertical pad's box width becomes start + widest shown toolbar + 3, and a horizontal
        ' pad's box height becomes start + tallest + 3. Example: left pad with ModeBarOffset 30
        ' and widest toolbar 60 gives a width of 93.
        If mcolToolBars.Count > 0 Then
            Select Case mnOrientation
                Case enuTB_Orientation.TB_VERT
                    nStart = nStart + CalculateMaxWidth() + 3
                    mpicBox.Width = nStart
                Case enuTB_Orientation.TB_HORIZ
                    nStart = nStart + CalculateMaxHeight() + 3
                    mpicBox.Height = nStart
            End Select
        Else
            ' An empty left pad stays as a strip ModeBarOffset + 3 wide while the mode bar shows.
            ' In every other empty case bVisible only stops the box being shown; this method does
            ' not hide it.
            If goToolBars.ModeBarVis And mnSide = enuTB_Align.TB_ALIGN_LEFT Then
                mpicBox.Width = nStart + 3
            Else
                bVisible = False
            End If
        End If

        ' Runs before the box is made visible, so for a bottom pad that was hidden it takes effect
        ' only on a later Redraw.
        UpdateStatusBarVisibility()

        If bVisible And (Not Visible) Then
            mpicBox.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Stacks the vertical pad's toolbars top to bottom in collection order and returns the widest
    ''' width among those left visible.
    ''' </summary>
    Private Function CalculateMaxWidth() As Single

        Dim oToolBar As CToolBar
        Dim nWidth As Single
        Dim nHeight As Single
        Dim nTop As Single
        Dim nLastTop As Single
        Dim nFirstLeft As Single

        Dim nMaxWidth As Single

        nFirstLeft = 0
        ' Toolbars on the right pad are placed at x = 4, and on the left pad at x = 0.
        If Side = enuTB_Align.TB_ALIGN_RIGHT Then nFirstLeft = 4
        nMaxWidth = 0
        For Each oToolBar In mcolToolBars
            ' A toolbar with MaxWidth set gets a fixed height of MaxWidth * 33. Otherwise it is
            ' redrawn in TB_REDRAW orientation and its own Height is used.
            If oToolBar.MaxWidth > 0 Then
                nHeight = oToolBar.MaxWidth * 33
            Else
                oToolBar.Orientation = enuTB_Orientation.TB_REDRAW
                oToolBar.Redraw()
                nHeight = oToolBar.Height
            End If
            nWidth = oToolBar.Width
            ' nLastTop is the bottom edge of the previous toolbar and starts at 0. A toolbar whose
            ' Top is above that edge is pushed down to it; otherwise it keeps RelTop. Example: the
            ' previous toolbar at Top 0 with Height 100 gives 100, so a next toolbar at Top 80 is
            ' placed at 100.
            If oToolBar.Top < nLastTop Then
                nTop = nLastTop
            Else
                nTop = oToolBar.RelTop
            End If

            ' A toolbar that runs past the pad is cut to the space left, but not below MinWidth *
            ' 24. If it still overflows, its height becomes 0 and it is hidden, except "Focus
            ' List", which keeps the overflowing height. Example: Height 500, nTop 450 and nHeight
            ' 200 give 50, raised to 72 for MinWidth 3. Since 522 > 500, the height becomes 0.
            If nTop + nHeight > Height Then
                nHeight = Height - nTop
                nHeight = MaxVal(nHeight, oToolBar.MinWidth * 24)
                If (nTop + nHeight > Height) And (oToolBar.Name <> "Focus List") Then
                    nHeight = 0
                End If
            End If

            ' Hidden toolbars do not count toward the returned width.
            If nTop > Height Or nHeight <= 0 Then
                oToolBar.Visible = False
            Else
                oToolBar.Visible = True
                oToolBar.Move(nFirstLeft, nTop, nWidth, nHeight)
                ' Toolbars with a fixed MaxWidth are redrawn again after Move, at their new size.
                If oToolBar.MaxWidth > 0 Then
                    oToolBar.Redraw()
                End If
                nMaxWidth = MaxVal(nWidth, nMaxWidth)
            End If
            ' Uses the toolbar's Top and Height after any Move; a hidden toolbar contributes its
            ' unchanged values.
            nLastTop = oToolBar.Top + oToolBar.Height
        Next

        CalculateMaxWidth = nMaxWidth

    End Function

    ''' <summary>
    ''' Mirrors CalculateMaxWidth for horizontal pads: toolbars run left to right, fixed widths use
    ''' MaxWidth * 34, the minimum uses MinWidth * 25, and no toolbar name is exempt from hiding.
    ''' Example: Width 1000, nLeft 900 and nWidth 300 give 100, and MaxVal(100, 50) for MinWidth 2
    ''' keeps 100. Since 900 + 100 is not over 1000, the toolbar is shown.
    ''' </summary>
    Private Function CalculateMaxHeight() As Single

        Dim oToolBar As CToolBar
        Dim nWidth As Single
        Dim nHeight As Single
        Dim nLastLeft As Single
        Dim nLeft As Single

        Dim nMaxHeight As Single
        Dim nFirstTop As Single

        nMaxHeight = 0
        nFirstTop = 0
        ' Toolbars on the bottom pad are placed at y = 4, and on the top pad at y = 0.
        If Side = enuTB_Align.TB_ALIGN_BOTTOM Then nFirstTop = 4
        For Each oToolBar In mcolToolBars
            If oToolBar.MaxWidth > 0 Then
                nWidth = oToolBar.MaxWidth * 34
            Else
                oToolBar.Orientation = enuTB_Orientation.TB_REDRAW
                oToolBar.Redraw()
                nWidth = oToolBar.Width
            End If
            nHeight = oToolBar.Height

            If oToolBar.Left < nLastLeft Then
                nLeft = nLastLeft
            Else
                nLeft = oToolBar.RelLeft
            End If

            If nLeft + nWidth > Width Then
                nWidth = Width - nLeft
                nWidth = MaxVal(nWidth, oToolBar.MinWidth * 25)
                If nLeft + nWidth > Width Then
                    nWidth = 0
                End If
            End If

            If nLeft > Width Or nWidth <= 0 Then
                oToolBar.Visible = False
            Else
                oToolBar.Visible = True
                oToolBar.Move(nLeft, nFirstTop, nWidth, nHeight)
                If oToolBar.MaxWidth > 0 Then
                    oToolBar.Redraw()
                End If
                nMaxHeight = MaxVal(nHeight, nMaxHeight)
            End If
            nLastLeft = oToolBar.Left + oToolBar.Width
        Next

        CalculateMaxHeight = nMaxHeight

    End Function

    ''' <summary>
    ''' Acts only on a visible bottom pad. It moves the box to Top 0 and shows the status bar only
    ''' while the box height is at most MDIHeight / 2.25; with MDIHeight 900 the limit is 400. If
    ''' that changes the status bar's visibility, Redraw runs again, because the bottom pad's Top
    ''' depends on StatusHeight.
    ''' </summary>
    Private Sub UpdateStatusBarVisibility()
        If Side = enuTB_Align.TB_ALIGN_BOTTOM And mpicBox.Visible Then
            mpicBox.Top = 0
            Dim wasVisible As Boolean = goOTCallBack.MDISTBStatusBarVisible

            goOTCallBack.MDISTBStatusBarVisible = (mpicBox.Height <= (goOTCallBack.MDIHeight / 2.25))

            If (wasVisible <> goOTCallBack.MDISTBStatusBarVisible) Then Me.Redraw()
        End If
    End Sub


    ''' <summary>
    ''' Gives the bottom pad's Top the status bar height to sit above, or 0 when the status bar is
    ''' hidden.
    ''' </summary>
    Private Function StatusHeight() As Single
        If goOTCallBack.MDISTBStatusBarVisible Then
            StatusHeight = goOTCallBack.MDISTBStatusBarHeight
        Else
            StatusHeight = 0
        End If
    End Function

    '----------------------------------------------------------------------------------
    'Added toolpad class
    '----------------------------------------------------------------------------------
    Public Function CleanUp() As Boolean

        ' Acts only on a visible, empty pad. A left pad with the mode bar showing shrinks to
        ' ModeBarOffset + 3; any other pad is hidden. Returns True only when it acted, and
        ' otherwise the default False.
        If mpicBox.Visible And mcolToolBars.Count = 0 Then
            If mnSide = enuTB_Align.TB_ALIGN_LEFT And goToolBars.ModeBarVis Then
                mpicBox.Width = goToolBars.ModeBarOffset + 3
            Else
                mpicBox.Visible = False
            End If
            CleanUp = True
        End If

    End Function

    Friend ReadOnly Property Orientation() As enuTB_Orientation
        Get
            Orientation = mnOrientation
        End Get
    End Property

    Friend ReadOnly Property Side() As enuTB_Align
        Get
            Side = mnSide
        End Get
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public Property Visible() As Boolean
        Get
            ' Reads and writes the host box's visibility directly, with no state of its own.
            Visible = mpicBox.Visible
        End Get
        Set(ByVal bVisible As Boolean)
            mpicBox.Visible = bVisible
        End Set
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public ReadOnly Property Left() As Single
        Get
            ' Top, bottom and left pads start inside the MDI border, and the left pad moves right
            ' by ModeBarOffset while the mode bar shows. The right pad sits TOOLPADSIZEX in from
            ' the inner right edge. An unmatched side gives 0.
            Left = 0
            Select Case mnSide
                Case enuTB_Align.TB_ALIGN_TOP
                    Left = goOTCallBack.MDILeft + goOTCallBack.MDIBorderWidth
                Case enuTB_Align.TB_ALIGN_BOTTOM
                    Left = goOTCallBack.MDILeft + goOTCallBack.MDIBorderWidth
                Case enuTB_Align.TB_ALIGN_LEFT
                    Left = goOTCallBack.MDILeft + goOTCallBack.MDIBorderWidth
                    If goToolBars.ModeBarVis Then
                        Left += goToolBars.ModeBarOffset
                    End If
                Case enuTB_Align.TB_ALIGN_RIGHT
                    Left = goOTCallBack.MDILeft + goOTCallBack.MDIWidth - goOTCallBack.MDIBorderWidth - TOOLPADSIZEX
            End Select
        End Get
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public ReadOnly Property LeftAbs() As Single
        Get
            ' Unlike Left, the left pad ignores the mode bar here, and the right pad uses its host
            ' box's Left + 6.
            LeftAbs = 0
            Select Case mnSide
                Case enuTB_Align.TB_ALIGN_TOP
                    LeftAbs = goOTCallBack.MDILeft + goOTCallBack.MDIBorderWidth
                Case enuTB_Align.TB_ALIGN_BOTTOM
                    LeftAbs = goOTCallBack.MDILeft + goOTCallBack.MDIBorderWidth
                Case enuTB_Align.TB_ALIGN_LEFT
                    LeftAbs = goOTCallBack.MDILeft + goOTCallBack.MDIBorderWidth
                Case enuTB_Align.TB_ALIGN_RIGHT
                    LeftAbs = goOTCallBack.MDILeft + gaoPicToolPad(mnSide).Left + 6
            End Select
        End Get
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public ReadOnly Property Top() As Single
        Get

            ' Top and bottom pads return at once. The bottom pad sits above the border,
            ' TOOLPADSIZEY and the status bar height. Left and right pads start below the title
            ' and move down by TOOLPADSIZEY while the top pad's box is visible.
            Top = 0
            Select Case mnSide
                Case enuTB_Align.TB_ALIGN_TOP
                    Return goOTCallBack.MDITop + goOTCallBack.MDITitleHeight
                Case enuTB_Align.TB_ALIGN_BOTTOM
                    Return goOTCallBack.MDITop + goOTCallBack.MDIHeight - goOTCallBack.MDIBorderWidth - TOOLPADSIZEY - StatusHeight()
                Case enuTB_Align.TB_ALIGN_LEFT
                    Top = goOTCallBack.MDITop + goOTCallBack.MDITitleHeight
                    If gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Visible Then
                        Top += TOOLPADSIZEY
                    End If
                Case enuTB_Align.TB_ALIGN_RIGHT
                    Top = goOTCallBack.MDITop + goOTCallBack.MDITitleHeight
                    If gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Visible Then
                        Top += TOOLPADSIZEY
                    End If
            End Select
        End Get
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public ReadOnly Property TopAbs() As Single
        Get
            ' Unlike Top, side pads move down by the top pad box's actual Height, and the bottom
            ' pad adds its host box's Top plus the title height.
            TopAbs = 0
            Select Case mnSide
                Case enuTB_Align.TB_ALIGN_TOP
                    TopAbs = goOTCallBack.MDITop + goOTCallBack.MDITitleHeight
                Case enuTB_Align.TB_ALIGN_BOTTOM
                    TopAbs = goOTCallBack.MDITop + gaoPicToolPad(mnSide).Top + goOTCallBack.MDITitleHeight
                Case enuTB_Align.TB_ALIGN_LEFT
                    TopAbs = goOTCallBack.MDITop + goOTCallBack.MDITitleHeight
                    If gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Visible Then
                        TopAbs += gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Height
                    End If
                Case enuTB_Align.TB_ALIGN_RIGHT
                    TopAbs = goOTCallBack.MDITop + goOTCallBack.MDITitleHeight
                    If gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Visible Then
                        TopAbs += gaoPicToolPad(enuTB_Align.TB_ALIGN_TOP).Height
                    End If
            End Select
        End Get
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public ReadOnly Property Width() As Single
        Get
            ' Top and bottom pads span the MDI width less both borders; left and right pads use
            ' their host box's width.
            Width = 0
            Select Case mnSide
                Case enuTB_Align.TB_ALIGN_TOP
                    Width = goOTCallBack.MDIWidth - goOTCallBack.MDIBorderWidth * 2
                Case enuTB_Align.TB_ALIGN_BOTTOM
                    Width = goOTCallBack.MDIWidth - goOTCallBack.MDIBorderWidth * 2
                Case enuTB_Align.TB_ALIGN_LEFT
                    Width = gaoPicToolPad(enuTB_Align.TB_ALIGN_LEFT).Width
                Case enuTB_Align.TB_ALIGN_RIGHT
                    Width = gaoPicToolPad(enuTB_Align.TB_ALIGN_RIGHT).Width
            End Select
        End Get
    End Property

    '----------------------------------------------------------------------------------
    'Adapted from toolpad class
    '----------------------------------------------------------------------------------
    Public ReadOnly Property Height() As Single
        Get
            ' Top and bottom pads have the fixed height TOOLPADSIZEY; left and right pads use
            ' their host box's height less TOOLPADBORDER.
            Height = 0
            Select Case mnSide
                Case enuTB_Align.TB_ALIGN_TOP
                    Height = TOOLPADSIZEY
                Case enuTB_Align.TB_ALIGN_BOTTOM
                    Height = TOOLPADSIZEY
                Case enuTB_Align.TB_ALIGN_LEFT
                    Height = gaoPicToolPad(enuTB_Align.TB_ALIGN_LEFT).Height - TOOLPADBORDER
                Case enuTB_Align.TB_ALIGN_RIGHT
                    Height = gaoPicToolPad(enuTB_Align.TB_ALIGN_RIGHT).Height - TOOLPADBORDER
            End Select
            ' A host box shorter than TOOLPADBORDER gives 0 rather than a negative height.
            If Height < 0 Then Height = 0
        End Get
    End Property

End Class
