' Wraps one tool bar window (a docked or floating tool strip, or a stand-alone tool form) and
' keeps its controls, position and visibility in step with the shared tool bar settings in
' goToolBars, goOTCallBack and goPersist. Initialize must run before most members, since nearly
' everything reads mfrmToolBar and mfrmTBBase. Controls are registered once through SetPos with
' grid coordinates per size and orientation, and ChangeOrientation later turns those grid cells
' into pixel positions and sizes the window to fit. Dragging runs MouseDown, MouseMove and
' MouseUp, which report to goToolBars so it can dock or float the bar. While docked, positions are
' kept relative to the owning CToolPad in mfLeft and mfTop, and CheckPosition snaps the window
' back to them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports DrasaDex
Friend Class CToolBar
Implements IDisposable

    ''' <summary>
    ''' One registered control and where it goes for one tool size and orientation; fX, fY, fWidth
    ''' and fHeight are in grid cells, not pixels, and are scaled in ChangeOrientation.
    ''' </summary>
    Private Structure tToolPos
        Dim Ctrl As Control
        Dim SIZE As enuTB_Size
        Dim Orient As enuTB_Orientation
        Dim fX As Single
        Dim fY As Single
        Dim fWidth As Single
        Dim fHeight As Single
    End Structure

    Private msName As String
    Private mnOrient As enuTB_Orientation
    ''' <summary>
    ''' Last tool size laid out; Redraw and ChangeOrientation compare it with goToolBars.SIZE to
    ''' decide whether a full relayout is needed.
    ''' </summary>
    Private mnSize As Integer = 1
    Private mnToolType As enuTB_Type = enuTB_Type.TB_TOOLBAR
    Private mbRaisedBorder As Boolean
    Private mbToolSelect As Boolean
    ''' <summary>
    ''' Allowed docking sides per mode, indexed by enuMode, each a string of the letters L, R, T and
    ''' B.
    ''' </summary>
    Private msAllowed(11) As String
    ''' <summary>
    ''' Used from index 1 to mnPositions; slot 0 is never filled by SetPos.
    ''' </summary>
    Private mtToolPos() As tToolPos
    Private mnParent As Integer
    Private mnPositions As Integer
    ''' <summary>
    ''' True between MouseDown and MouseUp; MouseMove only drags while it is set, and CheckPosition
    ''' stays out of the way.
    ''' </summary>
    Private mbIsMoving As Boolean
    Private mfXOffset As Single
    Private mfYOffset As Single
    Private mfLeft As Single
    Private mfTop As Single
    Private mfMaxWidth As Single
    Private mfMinWidth As Single

    'Form that this tool bar represents
    Private mfrmToolBar As INSfrmToolbar
    Private mfrmTBBase As frmTBBase
    Private moToolPad As CToolPad

    Friend ReadOnly Property Name() As String
        Get
            Name = msName
        End Get
    End Property

    Friend ReadOnly Property Win32Window() As System.Windows.Forms.IWin32Window
        Get
            Win32Window = mfrmTBBase
        End Get
    End Property

    'Is this tool bar currently visible
    Friend Property Visible() As Boolean
        Get
            Visible = mfrmToolBar.Visible
        End Get
        Set(ByVal Value As Boolean)
            ' Hiding is always allowed, but a hidden bar cannot be shown while the MDI window is
            ' disabled.
            If Not goOTCallBack.MDIEnabled And Not mfrmToolBar.Visible And Value Then Exit Property

            mfrmToolBar.Visible = Value
            If Value And ToolType <> enuTB_Type.TB_FORM Then mfrmToolBar.Refresh()
        End Set
    End Property

    'Gets/sets the toolpad that this toolbar is docked to
    Friend Property ToolPad() As CToolPad
        Get
            ToolPad = moToolPad
        End Get
        Set(ByVal Value As CToolPad)
            moToolPad = Value
        End Set
    End Property

    'Is this toolbar docked
    Friend ReadOnly Property Docked() As Boolean
        Get
            Docked = (moToolPad IsNot Nothing)
        End Get
    End Property

    Friend ReadOnly Property WindowState() As FormWindowState
        Get
            WindowState = mfrmToolBar.WindowState
        End Get
    End Property

    'Get top of toolbar
    Friend Property Top() As Single
        Get
            If Docked Then
                Top = (mfrmToolBar.Top - moToolPad.Top)
            Else
                Top = mfrmToolBar.Top
            End If
        End Get
        Set(ByVal Value As Single)
            ' Value is relative to the docking toolpad, so this needs moToolPad; mfTop is stored
            ' even when the window is minimized or maximized so the position can be applied later.
            If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then mfrmToolBar.Top = CInt((moToolPad.Top + Value))

            mfTop = Value
        End Set
    End Property

    'Gets absolute top of toolbar
    Friend Property AbsTop() As Single
        Get
            AbsTop = mfrmToolBar.Top
        End Get
        Set(ByVal Value As Single)
            If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then mfrmToolBar.Top = CInt(Value)
        End Set
    End Property

    'Gets top of toolbar relative to toolpad
    Friend ReadOnly Property RelTop() As Single
        Get
            RelTop = mfTop
        End Get
    End Property

    'Gets left of toolbar
    Friend Property Left() As Single
        Get
            ' Unlike Top, this always measures from the toolpad, so it needs moToolPad set.
            Left = (mfrmToolBar.Left - moToolPad.Left)
        End Get
        Set(ByVal Value As Single)
            If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then mfrmToolBar.Left = CInt((moToolPad.Left + Value))

            mfLeft = Value
        End Set
    End Property

    'Gets absolute left of toolbar
    Friend Property AbsLeft() As Single
        Get
            AbsLeft = mfrmToolBar.Left
        End Get
        Set(ByVal Value As Single)
            If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then mfrmToolBar.Left = CInt(Value)
        End Set
    End Property

    'Gets left of toolbar relative to toolpad
    Friend ReadOnly Property RelLeft() As Single
        Get
            RelLeft = mfLeft
        End Get
    End Property

    'Gets/sets the width of the toolbar
    Friend Property Width() As Single
        Get
            Width = mfrmToolBar.Width
        End Get
        Set(ByVal Value As Single)
            If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then mfrmToolBar.Width = CInt(Value)
        End Set
    End Property

    'Gets/sets the height of the toolbar
    Friend Property Height() As Single
        Get
            Height = mfrmToolBar.Height
        End Get
        Set(ByVal Value As Single)
            If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then mfrmToolBar.Height = CInt(Value)
        End Set
    End Property

    'Get/Set the minimum width the toolbar should be
    Friend Property MinWidth() As Single
        Get
            MinWidth = mfMinWidth
        End Get
        Set(ByVal Value As Single)
            mfMinWidth = Value
        End Set
    End Property

    'Get/Set the maximum width the toolbar should be
    Friend Property MaxWidth() As Single
        Get
            MaxWidth = mfMaxWidth
        End Get
        Set(ByVal Value As Single)
            mfMaxWidth = Value
        End Set
    End Property

    'Is this a raised box
    Friend Property RaisedBorder() As Boolean
        Get
            RaisedBorder = mbRaisedBorder
        End Get
        Set(ByVal Value As Boolean)
            mbRaisedBorder = Value
        End Set
    End Property

    'Should this toolbar contain the tool selection box
    Friend ReadOnly Property ToolSelect() As Boolean
        Get
            ToolSelect = mbToolSelect
        End Get
    End Property

    'Is this toolbar a form, toolbar, or a floating toolbar
    Friend ReadOnly Property ToolType() As enuTB_Type
        Get
            ToolType = mnToolType
        End Get
    End Property

    'Gets/sets the alignment of the toolbar
    Friend Property Orientation() As enuTB_Orientation
        Get
            ' An undocked bar always reports TB_FLOAT, whatever layout mnOrient last held.
            If Docked Then
                Orientation = mnOrient
            Else
                Orientation = enuTB_Orientation.TB_FLOAT
            End If
        End Get
        Set(ByVal Value As enuTB_Orientation)
            ChangeOrientation(Value)
        End Set
    End Property

    'Contains the form that this toolbar represents
    Friend ReadOnly Property TBForm() As frmTBBase
        Get
            TBForm = mfrmTBBase
        End Get
    End Property

    '******************* Methods *******************

    Public Sub New(ByVal bToolSelect As Boolean)
        MyBase.New()
        mbToolSelect = bToolSelect
        mbRaisedBorder = True
    End Sub

    Friend Sub Initialize(ByVal sName As String, ByVal nToolType As enuTB_Type, ByVal hWndMDI As Integer, ByVal fTBForm As frmTBBase, ByVal oINSForm As INSfrmToolbar)

        mfrmTBBase = fTBForm
        mfrmToolBar = oINSForm
        msName = sName
        mnToolType = nToolType
        ' Tool forms keep their own style, owner and title, so only the strip types go further.
        If ToolType = enuTB_Type.TB_FORM Then Exit Sub

        SetStyle(goToolBars.Style)
        ' Makes the MDI window the owner of this window; the earlier value is returned and kept in
        ' mnParent.
        mnParent = SetWindowLong(mfrmToolBar.Handle.ToInt32, GWW_HWNDPARENT, hWndMDI)
        mfrmTBBase.lblTitle.Text = Name

    End Sub

    Friend Sub Activate(ByVal fBottom As Single)
        ' Centres the left edge on the MDI window and lifts the bar just above fBottom; for
        ' MDILeft 100, MDIWidth 800 and fBottom 600 the point is (500, 547), since 600 - 160/3 is
        ' 546.67.
        If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then SetLocation(New System.Drawing.Point(CInt((goOTCallBack.MDILeft + goOTCallBack.MDIWidth / 2)), CInt((fBottom - 160 / 3))))
        ' Goes through ChangeOrientation, which lays out controls for floating and sizes the
        ' window before it is shown.
        Orientation = enuTB_Orientation.TB_FLOAT
        mfrmToolBar.Visible = True
        goPersist.RecordPosition(Me)
    End Sub

    Friend Sub DeActivate()
        mfrmToolBar.Visible = False
        ' Removes the saved position and tells goToolBars the bar was dropped, then unticks it in
        ' the tool bar list if that form exists.
        goPersist.Delete(Me)
        goToolBars.NotifyDrop(Me, True)
        If Not gfrmToolbars Is Nothing Then gfrmToolbars.Uncheck(Me)
    End Sub

    Friend Sub Allow(ByVal nMode As enuMode, ByVal sSides As String)
        msAllowed(nMode) = sSides
    End Sub

    ''' <summary>
    ''' In startup mode every side is accepted; otherwise the side's letter must appear in this
    ''' mode's string, so "LT" allows left and top only, and any other nSide returns False.
    ''' </summary>
    Friend Function Allowed(ByVal nSide As enuTB_Align) As Boolean
        Dim nMODE As enuMode
        nMODE = goToolBars.Mode
        If nMODE = enuMode.STARTUP_MODE Then
            Allowed = True
            Exit Function
        End If

        Select Case nSide
            Case enuTB_Align.TB_ALIGN_LEFT
                Allowed = InStr(msAllowed(nMODE), "L") <> 0
            Case enuTB_Align.TB_ALIGN_RIGHT
                Allowed = InStr(msAllowed(nMODE), "R") <> 0
            Case enuTB_Align.TB_ALIGN_TOP
                Allowed = InStr(msAllowed(nMODE), "T") <> 0
            Case enuTB_Align.TB_ALIGN_BOTTOM
                Allowed = InStr(msAllowed(nMODE), "B") <> 0
        End Select
    End Function

    Friend Sub ModeChanged(ByVal nMode As enuMode)
        mfrmToolBar.ModeChange(nMode)
    End Sub

    ''' <summary>
    ''' Every control on the base form is hidden unless HideControl reports it through bHidden,
    ''' which is reset for each control first.
    ''' </summary>
    Friend Sub HideControls()
        Dim bHidden As Boolean
        Dim nCtrl As Integer

        If ToolType = enuTB_Type.TB_FORM Then Exit Sub

        For nCtrl = 0 To mfrmTBBase.Controls.Count - 1
            bHidden = False
            mfrmTBBase.HideControl(mfrmTBBase.Controls.Item(nCtrl), bHidden)
            If Not bHidden Then mfrmTBBase.Controls.Item(nCtrl).Visible = False
        Next nCtrl
    End Sub

    'Sizes the toolbar
    Friend Sub Move(ByVal fLeft As Single, ByVal fTop As Single, ByVal fWidth As Single, ByVal fHeight As Single)
        ' Only a docked bar with a window can be moved, because the coordinates are relative to
        ' the toolpad.
        If moToolPad Is Nothing = True Or mfrmToolBar Is Nothing = True Then Exit Sub

        If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            SetLocation(New System.Drawing.Point(CInt(moToolPad.Left + fLeft), CInt(moToolPad.Top + fTop)))
            SetSize(New System.Drawing.Size(CInt(fWidth), CInt(fHeight)))
        End If

        ' The position is saved only when it really changed, the bar is shown and goToolBars is in
        ' the same mode as the host, so layout passes in another mode do not overwrite saved
        ' places.
        If Not mfLeft = fLeft Or Not mfTop = fTop Then
            If Visible Then If goToolBars.Mode = goOTCallBack.Mode Then goPersist.RecordPosition(Me)
        End If
        mfLeft = fLeft
        mfTop = fTop
    End Sub

    'Update after resize
    Friend Sub Refresh()
        If Not mfrmTBBase Is Nothing Then mfrmTBBase.Refresh()
    End Sub

    Friend Sub Redraw()
        If mfrmToolBar Is Nothing Then Exit Sub

        If mnToolType = enuTB_Type.TB_FORM Then Exit Sub
        ' A bar whose MaxWidth was never set above zero is not redrawn.
        If mfMaxWidth <= 0 Then Exit Sub

        If ToolType = enuTB_Type.TB_TOOLBAR Then
            Dim nCtrl As Integer
            For nCtrl = 1 To mnPositions
                With mtToolPos(nCtrl)
                    Dim bHidden As Boolean = False
                    mfrmTBBase.HideControl(.Ctrl, bHidden)

                    ' Shows a control only if it belongs to the current size and orientation;
                    ' floating bars reuse the horizontal layout, and controls flagged by
                    ' HideControl stay hidden.
                    If .SIZE = goToolBars.SIZE And (.Orient = mnOrient Or (mnOrient = enuTB_Orientation.TB_FLOAT And .Orient = enuTB_Orientation.TB_HORIZ)) And Not bHidden Then .Ctrl.Visible = True
                End With
            Next nCtrl
            mfrmTBBase.ResizeTB()
        End If

        ' A size change needs new positions, not just visibility, so a full relayout is forced
        ' through TB_REDRAW.
        If mnSize <> goToolBars.SIZE Then ChangeOrientation(enuTB_Orientation.TB_REDRAW)

    End Sub

    'Enables or disables text ToolTips on controls
    Friend Sub UpdateToolTips()
        ToolTips(goToolBars.ToolTips)
    End Sub

    Friend Sub ToolTips(ByVal bEnabled As Boolean)
        Dim nCtrl As Integer
        With Me
            For nCtrl = 1 To .mnPositions
                With .mtToolPos(nCtrl)
                    ' Scroll bars get no tooltip; other controls take their tooltip text from Tag,
                    ' and an empty string clears it.
                    If TypeOf .Ctrl Is HScrollBar Or TypeOf .Ctrl Is VScrollBar Then
                    Else
                        If bEnabled Then
                            mfrmTBBase.ToolTip1.SetToolTip(.Ctrl, .Ctrl.Tag)
                        Else
                            mfrmTBBase.ToolTip1.SetToolTip(.Ctrl, "")
                        End If
                    End If
                End With
            Next nCtrl
        End With
    End Sub

    Friend Sub SetPos(ByVal nSize As enuTB_Size, ByVal nOrient As enuTB_Orientation, ByVal oCtrl As Control, ByVal fX As Single, ByVal fY As Single, ByVal fWidth As Single, ByVal fHeight As Single)
        ' The current style is applied when the control is registered, and the array grows by one
        ' slot each call, so registration order gives the index.
        SetControlStyle(oCtrl, goToolBars.Style)
        mnPositions = mnPositions + 1
        ReDim Preserve mtToolPos(mnPositions)

        With mtToolPos(mnPositions)
            .SIZE = nSize
            .Orient = nOrient
            .fX = fX
            .fY = fY
            .fWidth = fWidth
            .fHeight = fHeight
            .Ctrl = oCtrl
        End With
    End Sub

    'Handles mouse down event
    Friend Sub MouseDown(ByVal X As Single, ByVal Y As Single)
        ' Docked bars cannot be dragged while goToolBars is locked; floating bars always can.
        If Docked = True And goToolBars.Locked = True Then Exit Sub
        mbIsMoving = True
        ' The grab point inside the bar, used so the bar keeps the same spot under the cursor
        ' while dragging.
        mfXOffset = X
        mfYOffset = Y
        Redraw()

    End Sub

    'Handles mouse move event
    Friend Sub MouseMove(ByVal X As Single, ByVal Y As Single)
        ' Guards against re-entry, since moving the window and NotifyMove can raise further mouse
        ' moves before this call ends.
        Static bSubLock As Boolean
        If bSubLock Then Exit Sub
        If mbIsMoving = True Then
            bSubLock = True
            Try
                ' New left is current left plus cursor X minus the grab offset; with Left 200,
                ' offset 10 and X 25 the bar moves to 215.
                SetLocation(New System.Drawing.Point(CInt(mfrmToolBar.Left + X - mfXOffset), CInt(mfrmToolBar.Top + Y - mfYOffset)))
                goToolBars.NotifyMove(Me)
            Finally
                bSubLock = False
            End Try
        End If
    End Sub

    'Handles mouse up event
    Friend Sub MouseUp(ByVal X As Single, ByVal Y As Single)
        mbIsMoving = False
        ' False marks a user drop, unlike DeActivate which passes True.
        goToolBars.NotifyDrop(Me, False)
    End Sub

    ''' <summary>
    ''' Pulls a docked bar back to its stored place on the toolpad if the window has drifted from
    ''' it, such as after the toolpad moved.
    ''' </summary>
    Friend Sub CheckPosition()
        Static bSubLock As Boolean
        If bSubLock Then Exit Sub

        If Me.mbIsMoving = True Or mfrmToolBar Is Nothing = True Then Exit Sub
        If moToolPad Is Nothing = True Then Exit Sub

        ' Minimized or maximized windows are left alone, as their Top and Left are not the docked
        ' position.
        If mfrmToolBar.WindowState <> System.Windows.Forms.FormWindowState.Normal Then Exit Sub

        ' Setting the location can fire move events that call this again, so the static flag stops
        ' the nested call.
        bSubLock = True

        Try
            If (Top <> Me.mfTop) Or (Left <> Me.mfLeft) Then
                SetLocation(New System.Drawing.Point(CInt(moToolPad.Left + mfLeft), CInt(moToolPad.Top + mfTop)))
            End If
        Finally
            bSubLock = False
        End Try
    End Sub

    '   Sync our toolbar menus with main's
    Friend Sub SyncMenuEnabled()
        If mnToolType <> enuTB_Type.TB_FORM Then mfrmTBBase.SyncMenuEnabled(goOTCallBack.MDIMenuEnabled)
    End Sub

    '   Drop from toolpad
    Friend Sub Reset()
        ' The toolpad is cleared first, so the bar counts as undocked once hidden.
        moToolPad = Nothing
        Visible = False
    End Sub

    ' remove all controls from internal object list
    Friend Sub ResetControls()
        If mnPositions = 0 Then Exit Sub
        Dim nCtrl As Integer
        For nCtrl = 0 To mnPositions - 1
            mtToolPos(mnPositions).Ctrl = Nothing
        Next nCtrl
        ' Leaves only the unused slot 0 and a count of zero, so the next SetPos fills index 1
        ' again.
        ReDim mtToolPos(0)
        mnPositions = 0
    End Sub

    ' check if we need to hide
    Friend Sub VisibilityTest()
        Dim nMODE As enuMode
        Dim nSize As enuTB_Size
        Dim bOK As Boolean
        nSize = goToolBars.SIZE
        nMODE = goToolBars.Mode
        If nMODE = enuMode.STARTUP_MODE Then Exit Sub
        If mfrmToolBar.Visible = False Then Exit Sub

        If ToolType = enuTB_Type.TB_FORM Then
            ' Tool forms depend on their own Hidden flag and on having any allowed side in this
            ' mode; strip bars depend on the saved visibility for their name, mode and size.
            bOK = (mfrmToolBar.Hidden = False) And Available()
        Else
            bOK = False
            If goPersist.ToolBarVisible(msName, nMODE, nSize) Then bOK = True
        End If

        If mfrmToolBar.Visible And bOK = False Then mfrmToolBar.Visible = False
    End Sub

    Friend Function Available() As Boolean
        Dim nPosition As Integer
        Dim nMode As enuMode
        Dim nSize As enuTB_Size
        nMode = goToolBars.Mode
        nSize = goToolBars.SIZE

        ' A tool form is available when any side is allowed in this mode; a strip bar also needs
        ' at least one control registered for the current size, otherwise the result stays False.
        If ToolType = enuTB_Type.TB_FORM Then
            Available = Len(msAllowed(nMode)) > 0
        Else
            For nPosition = 1 To mnPositions
                If mtToolPos(nPosition).SIZE = nSize Then
                    Available = Len(msAllowed(nMode)) > 0
                    Exit For
                End If
            Next nPosition
        End If
    End Function

    Friend Sub SetStyle(ByVal nStyle As enuToolbarStyle)
    End Sub

    'Sets the style of the control based on the toolbar styles
    Private Sub SetControlStyle(ByVal oCtrl As Control, ByVal nStyle As enuToolbarStyle)
        ' Classic gives standard buttons and system-coloured scroll bars, Flat gives popup buttons
        ' and tab pages and scroll bars in the base form's background colour; other styles change
        ' nothing.
        Select Case nStyle
            Case enuToolbarStyle.enuClassic
                If TypeOf oCtrl Is Button Then
                    DirectCast(oCtrl, Button).FlatStyle = FlatStyle.Standard
                ElseIf TypeOf oCtrl Is CheckBox Then
                    DirectCast(oCtrl, CheckBox).FlatStyle = FlatStyle.Standard
                ElseIf TypeOf oCtrl Is RadioButton Then
                    DirectCast(oCtrl, RadioButton).FlatStyle = FlatStyle.Standard
                ElseIf TypeOf oCtrl Is TabControl Then
                    DirectCast(oCtrl, TabControl).Appearance = TabAppearance.Normal
                ElseIf TypeOf oCtrl Is TabControl Then
                    DirectCast(oCtrl, TabControl).Appearance = TabAppearance.FlatButtons
                    Dim oPage As TabPage
                    For Each oPage In DirectCast(oCtrl, TabControl).TabPages
                        oPage.BackColor = System.Drawing.SystemColors.Control
                    Next
                ElseIf TypeOf oCtrl Is HScrollBar Then
                    oCtrl.BackColor = SystemColors.Control
                End If

            Case enuToolbarStyle.enuFlat
                If TypeOf oCtrl Is Button Then
                    DirectCast(oCtrl, Button).FlatStyle = FlatStyle.Popup
                ElseIf TypeOf oCtrl Is CheckBox Then
                    DirectCast(oCtrl, CheckBox).FlatStyle = FlatStyle.Popup
                ElseIf TypeOf oCtrl Is RadioButton Then
                    DirectCast(oCtrl, RadioButton).FlatStyle = FlatStyle.Popup
                ElseIf TypeOf oCtrl Is TabControl Then
                    DirectCast(oCtrl, TabControl).Appearance = TabAppearance.FlatButtons
                    Dim oPage As TabPage
                    For Each oPage In DirectCast(oCtrl, TabControl).TabPages
                        oPage.BackColor = mfrmTBBase.moBackColor
                    Next
                ElseIf TypeOf oCtrl Is HScrollBar Then
                    oCtrl.BackColor = mfrmTBBase.moBackColor
                End If
        End Select
    End Sub

    'Changed to the specified orientation, if orientation  = TB_REDRAW, then
    'redraw the current orientation.
    Private Sub ChangeOrientation(ByVal nOrientation As enuTB_Orientation)
        If mfrmToolBar Is Nothing = True Then Exit Sub
        ' Nothing to do when both orientation and size are unchanged; TB_REDRAW never equals
        ' mnOrient, so it always passes here.
        If nOrientation = mnOrient And mnSize = goToolBars.Size Then Exit Sub

        'Do not change orientation of the tool bar form
        If ToolType = enuTB_Type.TB_FORM Then Exit Sub

        ' TB_REDRAW means lay out again in the current orientation, typically after a size change.
        If nOrientation = enuTB_Orientation.TB_REDRAW Then nOrientation = mnOrient

        Dim bAvailable As Boolean
        Dim bHidden As Boolean
        Dim fCaptionOffset As Single
        Dim fCloseLeft As Single
        Dim fCloseTop As Single

        ' Only floating bars get the caption offset; docked bars have fCaptionOffset left at zero,
        ' which also skips the title and close button setup below.
        If nOrientation = enuTB_Orientation.TB_FLOAT Then
            fCloseLeft = 3
            fCloseTop = 3
            ' Floating toolbars draw their own caption, so controls are pushed down by
            ' CAPTION_HEIGHT + 3, about 16.3 pixels, to clear the title and close button.
            fCaptionOffset = CAPTION_HEIGHT + fCloseTop
        End If

        ' Everything is hidden first so controls for other sizes or orientations do not stay on
        ' screen.
        HideControls()

        Dim fControlIndentX As Single
        Dim fControlIndentY As Single, fWidth As Single
        Dim fHeight As Single
        Dim fControlRatioX As Single
        Dim fControlRatioY As Single
        Dim fSpacing As Single
        fControlRatioX = TOOLSIZEX
        fControlRatioY = TOOLSIZEY
        fSpacing = TB_SPACE

        ' Vertical bars swap the indents, so the style-dependent side border runs along the top
        ' instead of the left.
        If nOrientation = enuTB_Orientation.TB_VERT Then
            fControlIndentX = TB_BORDER
            fControlIndentY = Get_TB_BORDER_SIDE(goToolBars.Style)
        Else
            fControlIndentX = Get_TB_BORDER_SIDE(goToolBars.Style)
            fControlIndentY = TB_BORDER
        End If

        Dim nCtrl As Integer
        With Me
            For nCtrl = 1 To .mnPositions
                With .mtToolPos(nCtrl)
                    bHidden = False
                    mfrmTBBase.HideControl(.Ctrl, bHidden)
                    ' Floating bars use the controls laid out for horizontal.
                    bAvailable = (.Orient = nOrientation) Or ((nOrientation = enuTB_Orientation.TB_FLOAT) And (mtToolPos(nCtrl).Orient = enuTB_Orientation.TB_HORIZ))
                    If Not bHidden Then
                        If .SIZE = goToolBars.SIZE Then
                            If bAvailable = True Then
                                .Ctrl.Visible = True
                                ' Each grid cell is one tool plus one spacing wide, so a control
                                ' at fX 2 starts two tools and two spacings in from the indent.
                                .Ctrl.Location = New System.Drawing.Point(CInt(.fX * (fControlRatioX + fSpacing) + fControlIndentX), CInt(.fY * (fControlRatioY + fSpacing) + fControlIndentY + fCaptionOffset))

                                If TypeOf .Ctrl Is ComboBox Then
                                    ' Combo boxes get only a width, since their height follows
                                    ' their font; a span of 3 cells is three tools plus two
                                    ' spacings, as the trailing spacing is removed.
                                    .Ctrl.Width = CInt(.fWidth * (fControlRatioX + fSpacing) - fSpacing)
                                Else
                                    .Ctrl.Size = New System.Drawing.Size(CInt(.fWidth * (fControlRatioX + fSpacing) - fSpacing), CInt(.fHeight * (fControlRatioY + fSpacing) - fSpacing))
                                End If

                                If Not (TypeOf .Ctrl Is HScrollBar) And Not (TypeOf .Ctrl Is VScrollBar) Then
                                    If goToolBars.ToolTips Then
                                        mfrmTBBase.ToolTip1.SetToolTip(.Ctrl, .Ctrl.Tag)
                                    Else
                                        mfrmTBBase.ToolTip1.SetToolTip(.Ctrl, "")
                                    End If
                                End If

                                ' fWidth and fHeight track the furthest right and bottom edges
                                ' placed, with 3 extra below combo boxes, to size the window
                                ' afterwards.
                                fWidth = MaxVal(.Ctrl.Left + .Ctrl.Width, fWidth)
                                If TypeOf .Ctrl Is ComboBox Then
                                    fHeight = MaxVal(.Ctrl.Top + .Ctrl.Height + 3, fHeight)
                                Else
                                    fHeight = MaxVal(.Ctrl.Top + .Ctrl.Height, fHeight)
                                End If
                            End If
                        End If
                    End If
                End With
            Next nCtrl
        End With

        ' If no control was placed, the window is left as it is and mnOrient and mnSize are not
        ' updated, so a later call tries again.
        If fWidth <= 0 Or fHeight <= 0 Then Exit Sub

        If mfrmToolBar.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            mfrmTBBase.Location = New System.Drawing.Point(CInt(mfrmToolBar.Left), CInt(mfrmToolBar.Top))
            ' The extents already include the left and top indents; half the X indent and a full Y
            ' indent are added as the right and bottom margins.
            mfrmTBBase.Size = New System.Drawing.Size(CInt(fWidth + fControlIndentX / 2), CInt(fHeight + fControlIndentY))
        End If

        If fCaptionOffset <> 0 Then
            With mfrmTBBase
                ' The close button is sized from the title height minus the margins, and the title
                ' spans the width less a margin on each side.
                .cmdClose.Size = New System.Drawing.Size(CInt(.lblTitle.Height - fCloseLeft), CInt(.lblTitle.Height - fCloseTop))
                .lblTitle.Location = New System.Drawing.Point(CInt(fCloseLeft), CInt(fCloseTop))
                .lblTitle.Size = New System.Drawing.Size(CInt(Width - fCloseLeft * 2), TITLEHEIGHT)
                .lblTitle.Visible = True
                ' The close button sits at the right edge inside the margin, at a top of 3.75,
                ' which CInt rounds to 4.
                .cmdClose.Location = New System.Drawing.Point(CInt(Width - fCloseLeft - .cmdClose.Width), CInt(fCloseTop * 1.25))
                .cmdClose.Visible = True
            End With
        End If

        ' Stored only after a successful layout, so the early exit at the top of this method works
        ' on the next call.
        mnOrient = nOrientation
        mnSize = goToolBars.SIZE

        Refresh()
    End Sub

    ''' <summary>
    ''' Tool forms move their own window; strip bars move the base form inside the MDI host.
    ''' </summary>
    Private Sub SetLocation(ByVal oPoint As System.Drawing.Point)
        'Set toolbar position for toolbar forms (non-mdi forms)
        If mnToolType = enuTB_Type.TB_FORM Then
            mfrmToolBar.Left = oPoint.X
            mfrmToolBar.Top = oPoint.Y
        Else
            'Set toolbar position for toolbar sub-forms of main mdi form
            mfrmTBBase.Location = oPoint
        End If
    End Sub

    ''' <summary>
    ''' Same split as SetLocation, for size.
    ''' </summary>
    Private Sub SetSize(ByVal oSize As System.Drawing.Size)
        If mnToolType = enuTB_Type.TB_FORM Then
            mfrmToolBar.Width = oSize.Width
            mfrmToolBar.Height = oSize.Height
        Else
            mfrmTBBase.Size = oSize
        End If
    End Sub
#Region "IDisposable Support"

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose

        ' The base form is closed and disposed only when a tool bar form was set up; both
        ' references are cleared either way.
        If Not mfrmToolBar Is Nothing Then
            mfrmTBBase.Close()
            mfrmTBBase.Dispose()
        End If
        mfrmToolBar = Nothing
        moToolPad = Nothing

    End Sub

#End Region

End Class
