Imports DrasaDex
Imports OTWindowsHook2016

''' <summary>
''' The frmTBBase.frm form is the base form for all tool bars. The
''' base form provides the General look for the tool bar and allows for
''' full dragging.
''' </summary>
Friend Class frmTBBase

    Implements INSfrmToolbar

    '========================================================================================
    ' CLASS:    frmTBBase
    ' FILE:     frmTBBase.frm
    ' PURPOSE:  Base class for all toolbar forms
    '========================================================================================

    '****************************************************************
    ' Declares
    '****************************************************************
    ' Objects
    Protected moToolBar                         As CToolBar
    ' Variables
    Private mbHidden                            As Boolean
    ' LoseFocus offsets (used for controls that surrender focus when the mouse button releases
    Private mnDeltaX                            As Integer
    ''' <summary>
    ''' Together with mnDeltaX, this holds the label's Left and Top from the last mouse down on a
    ''' description label. It is shared by every label passed to SetDescriptionLabel.
    ''' </summary>
    Private mnDeltaY                            As Integer
    ' Public Variables
    Friend moBackColor             As System.Drawing.Color = System.Drawing.SystemColors.Control


    '****************************************************************
    ' Methods
    '****************************************************************
    ' InitTB - Called after the form is created by the toolbar object
    Public Sub InitTB(ByVal oToolbar As CToolBar)

        ' NOTE:  If you set the lblTitle.Height, you can move the cmdClose.Top
        '        to (TB.Height - cmdClose.Height) / 2.  This puts the close button
        '        on a plane with the title text

        ' Store the toolbar object
        moToolBar = oToolbar

        ' Setup lblTitle
        lblTitle.BackColor = System.Drawing.SystemColors.ActiveCaption
        ' The title follows the system caption colors. Below, the close button is sized from the
        ' title height: a 16 pixel title gives a 24 x 16 button.
        lblTitle.ForeColor = System.Drawing.SystemColors.ActiveCaptionText

        ' Setup Close button
        cmdClose.Size = New System.Drawing.Size(CInt(lblTitle.Height * 1.5F), lblTitle.Height)

        ' Make the close button image transparent
        MakeTransparent(cmdClose, System.Drawing.ColorTranslator.FromWin32(16777215))

        ' Move cmdFocus off the visible screen
        cmdFocus.Top = -500

    End Sub

    ' ToolBar - Window Manager
    ReadOnly Property ToolBar() As CToolBar
        Get
            ' This is Nothing until InitTB runs.
            ToolBar = moToolBar
        End Get
    End Property

    ' SetDescription - call to set the proper event handlers on the toolbar label
    Sub SetDescriptionLabel(ByVal oLabel As Label)
        ' Each call adds another set of handlers. Calling this twice for the same label sends
        ' every mouse event to the toolbar twice.
        AddHandler oLabel.MouseDown, AddressOf lblDescription_MouseDown
        AddHandler oLabel.MouseMove, AddressOf lblDescription_MouseMove
        AddHandler oLabel.MouseUp, AddressOf lblDescription_MouseUp
    End Sub

    ' PaintBorder - Handles painting lines, etc.
    Private Sub PaintBorder(ByVal oGraphics As System.Drawing.Graphics)

        ' Only an ExternalException with this one error code is swallowed here. Any other
        ' exception goes on to the filter in the Paint handler.
        Try

            ' Detect floating toolbar
            If moToolBar.Orientation = enuTB_Orientation.TB_FLOAT Then
                ' Floating toolbar - different from the Locked mode drawing code
                ' Cover the raised rectangle drawn around the control area
                oGraphics.Clear(Me.BackColor)
                ' Draw box around form
                oGraphics.DrawLine(System.Drawing.SystemPens.WindowFrame, 0, Me.Height - 1, Me.Width - 1, Me.Height - 1)
                ' The Width - 1 and Height - 1 positions are the last visible column and row; on a
                ' 273 pixel wide form, that is x 272. Dark lines go on the bottom and right edges
                ' and light lines on the top and left, with a second dark line one pixel inside.
                oGraphics.DrawLine(System.Drawing.SystemPens.WindowFrame, Me.Width - 1, Me.Height - 1, Me.Width - 1, 0)
                oGraphics.DrawLine(System.Drawing.SystemPens.ControlDark, 1, Me.Height - 2, Me.Width - 2, Me.Height - 2)
                oGraphics.DrawLine(System.Drawing.SystemPens.ControlDark, Me.Width - 2, Me.Height - 2, Me.Width - 2, 1)
                oGraphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 1, 1, 1, Me.Height - 3)
                oGraphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 1, 1, Me.Width - 3, 1)
                ' A floating toolbar stops here, so the style checks, rounded edges and dots below
                ' never apply to it.
                Exit Sub
            End If

            ' Paint the background control color
            If goToolBars.Style = enuToolbarStyle.enuClassic Then
                ' Classic style fills the whole form with BackColor. Other styles fill with
                ' ControlLight first, so the rounded shape shows against it.
                oGraphics.Clear(Me.BackColor)
            Else
                ' Draw roundedEdges
                oGraphics.Clear(SystemColors.ControlLight)
                DrawRoundedEdges(oGraphics)
            End If

            ' If in classic mode
            If goToolBars.Style = enuToolbarStyle.enuClassic Then

                ' XML EDITOR
                If Not goSecurity.OTXpress() AndAlso goToolBars.Locked Then
                    ' In classic style, a locked toolbar gets no border when OTXpress returns
                    ' False.
                    Exit Sub
                End If

                ' Raised: light lines on the top and left, dark lines on the bottom and right.
                ' Otherwise, only a single dark line is drawn on the right edge.
                If moToolBar.RaisedBorder Then
                    ' Draw Raised box
                    oGraphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 0, 0, Me.Width, 0)
                    oGraphics.DrawLine(System.Drawing.SystemPens.ControlLightLight, 0, 0, 0, Me.Height - 1)
                    oGraphics.DrawLine(System.Drawing.SystemPens.ControlDark, 0, Me.Height - 1, Me.Width, Me.Height - 1)
                    oGraphics.DrawLine(System.Drawing.SystemPens.ControlDark, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
                Else
                    oGraphics.DrawLine(System.Drawing.SystemPens.WindowFrame, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
                End If

            Else
                ' Dots appear only in non-classic, docked toolbars, and only when ShowToolbarDots
                ' returns True.
                If ShowToolbarDots() Then
                    DrawToolbarDots(oGraphics)
                End If
            End If
            ' End If classic

        Catch ex As Runtime.InteropServices.ExternalException When ex.ErrorCode = -2147467259
            ' Floating toolbar throws error when invalid parameter passed (i.e., 0 width)
            'GENERIC ERROR INVALIDATE PAINT ERROR
            ' ignore this error/don't display a message
        End Try

    End Sub

    ''' <summary>
    ''' The shape spans the full form size with a 4 pixel radius, so each corner arc sits in an 8 x
    ''' 8 square. On a 273 x 43 form, the top edge runs from x 4 to 265 and the top right arc fills
    ''' x 265 to 273.
    ''' </summary>
    Private Sub DrawRoundedEdges(ByVal oGraphics As System.Drawing.Graphics)
        ' Displays a painted toolbar with rounded edges
        Dim x As Single, y As Single, nWidth As Single, nHeight As Single, nRad As Single
        Dim shadowBrush As System.Drawing.SolidBrush
        Dim oPath As New System.Drawing.Drawing2D.GraphicsPath

        ' The fill uses the form's BackColor. Only the corners outside the path keep the
        ' ControlLight color cleared by PaintBorder.
        shadowBrush = New System.Drawing.SolidBrush(Me.BackColor)
        x = 0
        y = 0
        nRad = 4 'Radius of the rounded corners
        nWidth = Me.Width
        nHeight = Me.Height
        oPath.AddLine(x + nRad, y, x + nWidth - (nRad * 2), y) ' Line
        oPath.AddArc(x + nWidth - (nRad * 2), y, nRad * 2, nRad * 2, 270, 90) ' Corner
        oPath.AddLine(x + nWidth, y + nRad, x + nWidth, y + nHeight - (nRad * 2)) ' Line
        oPath.AddArc(x + nWidth - (nRad * 2), y + nHeight - (nRad * 2), nRad * 2, nRad * 2, 0, 90) ' Corner
        oPath.AddLine(x + nWidth - (nRad * 2), y + nHeight, x + nRad, y + nHeight) ' Line
        oPath.AddArc(x, y + nHeight - (nRad * 2), nRad * 2, nRad * 2, 90, 90) ' Corner
        oPath.AddLine(x, y + nHeight - (nRad * 2), x, y + nRad) ' Line
        oPath.AddArc(x, y, nRad * 2, nRad * 2, 180, 90) ' Corner
        oPath.CloseFigure()
        oGraphics.FillPath(CType(shadowBrush, System.Drawing.Brush), oPath)
        shadowBrush.Dispose()
        oPath.Dispose()

    End Sub

    ''' <summary>
    ''' DrawRectangle with a 1 x 1 rectangle covers 2 x 2 pixels. The highlight dots sit one pixel
    ''' right and down of the shadow dots, and successive dots are 5 pixels apart. A horizontal
    ''' toolbar gets a column of dots at the left edge (highlights at y 7, 12, 17, 22); a vertical
    ''' one gets a row along the top.
    ''' </summary>
    Private Sub DrawToolbarDots(ByVal oGraphics As System.Drawing.Graphics)
        ' Displays 4 rows of "dots" indicating that the tool bar can be relocated in unlocked mode
        Dim nRow As Integer
        Dim oDotRect As System.Drawing.Rectangle

        ' Dot edges - horizontal toolbar
        If moToolBar.Orientation = enuTB_Orientation.TB_HORIZ Then

            ' Draw highlight dots - horizontal toolbar
            oDotRect = New System.Drawing.Rectangle(3, 7, 1, 1)
            For nRow = 0 To 3
                oGraphics.DrawRectangle(System.Drawing.SystemPens.ControlLightLight, oDotRect)
                oDotRect.Y = oDotRect.Y + 5
            Next
            ' Draw shadow dots - horizontal toolbar
            oDotRect = New System.Drawing.Rectangle(2, 6, 1, 1)
            For nRow = 0 To 3
                oGraphics.DrawRectangle(System.Drawing.SystemPens.ControlDark, oDotRect)
                oDotRect.Y = oDotRect.Y + 5
            Next

            ' Dot edges - vertical toolbar
        Else
            ' Draw highlight dots - vertical toolbar
            oDotRect = New System.Drawing.Rectangle(6, 3, 1, 1)
            For nRow = 0 To 3
                oGraphics.DrawRectangle(System.Drawing.SystemPens.ControlLightLight, oDotRect)
                oDotRect.X = oDotRect.X + 5
            Next
            ' Draw shadow dots - vertical toolbar
            oDotRect = New System.Drawing.Rectangle(5, 2, 1, 1)
            For nRow = 0 To 3
                oGraphics.DrawRectangle(System.Drawing.SystemPens.ControlDark, oDotRect)
                oDotRect.X = oDotRect.X + 5
            Next
        End If

    End Sub

    ' MakeTransparent - some objects don't convert transparent colors,
    '   so this function is used (only when required) to manually convert a bitmap
    Friend Sub MakeTransparent(ByVal oButton As System.Windows.Forms.Button, ByVal oTransparency As System.Drawing.Color)
        ' The control must already have an Image. A new bitmap is built from it and replaces it,
        ' so each call converts the image again.
        Dim oBitmap As New System.Drawing.Bitmap(oButton.Image)
        oBitmap.MakeTransparent(oTransparency)
        oButton.Image = CType(oBitmap, System.Drawing.Image)
    End Sub
    Friend Sub MakeTransparent(ByVal oRadioButton As System.Windows.Forms.RadioButton, ByVal oTransparency As System.Drawing.Color)
        Dim oBitmap As New System.Drawing.Bitmap(oRadioButton.Image)
        oBitmap.MakeTransparent(oTransparency)
        oRadioButton.Image = CType(oBitmap, System.Drawing.Image)
    End Sub
    Friend Sub MakeTransparent(ByVal oCheckbox As System.Windows.Forms.CheckBox, ByVal oTransparency As System.Drawing.Color)
        Dim oBitmap As New System.Drawing.Bitmap(oCheckbox.Image)
        oBitmap.MakeTransparent(oTransparency)
        oCheckbox.Image = CType(oBitmap, System.Drawing.Image)
    End Sub
    Friend Sub MakeTransparent(ByVal oPanel As System.Windows.Forms.Panel, ByVal oTransparency As System.Drawing.Color)
        Dim oBitmap As New System.Drawing.Bitmap(oPanel.BackgroundImage)
        oBitmap.MakeTransparent(oTransparency)
        oPanel.BackgroundImage = CType(oBitmap, System.Drawing.Image)
    End Sub

    ' HideFocus - puts focus on an invisible button off screen in order to hide the focus drawing
    '             that happens when the mouse hovers over some buttons
    Friend Sub HideFocus()
        ' cmdFocus stays visible but is placed off screen (Top -500 in InitTB), because Focus only
        ' succeeds on a visible, enabled control. The result is not used.
        Dim bFocused As Boolean = cmdFocus.Focus()
    End Sub

    '****************************************************************
    ' Events
    '****************************************************************
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        Dim sStackTrace As String = String.Empty

        Try
            ' Turn the toolbar off
            moToolBar.DeActivate()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            ' Reached only when FilterNativeException returns True; otherwise the exception leaves
            ' the handler. The filter runs before the stack unwinds, which is why the exception
            ' pointers are read inside the When clause.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub frmTBBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        Dim sStackTrace As String = String.Empty

        ' The border, rounded edges and dots all depend on the current Width and Height.
        ' Repainting the whole form on each resize stops lines drawn at the old size from staying
        ' on screen.
        Try
            '-> keep this line
            Me.Refresh()

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub frmTBBase_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        Dim sStackTrace As String = String.Empty

        ' Paint can arrive before InitTB stores the toolbar. In that case nothing is drawn beyond
        ' the default background.
        Try
            ' Ignore if there is no toolbar object
            If moToolBar Is Nothing Then Exit Sub

            Try
                ' Draw the border
                PaintBorder(e.Graphics)
                Exit Sub
            Catch exPaint As Runtime.InteropServices.ExternalException When exPaint.ErrorCode = -2147467259
                'GENERIC ERROR INVALIDATE PAINT ERROR
                Exit Sub            ' ignore this error/don't display a message
            End Try

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub frmTBBase_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Dim sStackTrace As String = String.Empty

        ' Any mouse button, not only the left one, is forwarded to the toolbar. The coordinates
        ' are relative to the form.
        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Move the toolbar
            moToolBar.MouseDown(e.X, e.Y)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub frmTBBase_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        Dim sStackTrace As String = String.Empty

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Move the toolbar
            moToolBar.MouseMove(e.X, e.Y)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub frmTBBase_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        Dim sStackTrace As String = String.Empty

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Move the toolbar
            moToolBar.MouseUp(e.X, e.Y)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' These coordinates are relative to the title label and are passed unchanged, unlike in the
    ''' description label handlers.
    ''' </summary>
    Private Sub lblTitle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseDown

        Dim sStackTrace As String = String.Empty

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Move the toolbar
            moToolBar.MouseDown(e.X, e.Y)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub lblTitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseMove

        Dim sStackTrace As String = String.Empty

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Move the toolbar
            moToolBar.MouseMove(e.X, e.Y)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub lblTitle_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblTitle.MouseUp

        Dim sStackTrace As String = String.Empty

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Move the toolbar
            moToolBar.MouseUp(e.X, e.Y)

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Attached only through SetDescriptionLabel. A sender that is not a Label makes the CType
    ''' below throw, and that exception goes to the filter.
    ''' </summary>
    Private Sub lblDescription_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Handles all mouse down events

        Dim sStackTrace As String = String.Empty
        Dim oLabel As System.Windows.Forms.Label

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Typecast the label
            oLabel = CType(sender, System.Windows.Forms.Label)

            ' Set up the deltas
            mnDeltaX = oLabel.Left
            ' The deltas are captured from the same label whose position is read below, so this
            ' first call always passes an offset of zero. Later move and up events add how far the
            ' label has shifted inside its parent since this mouse down. For example, Left 40
            ' here, Left 52 at a move, and e.X 10 pass 22.
            mnDeltaY = oLabel.Top

            ' Move the toolbar
            moToolBar.MouseDown(e.X + (oLabel.Left - mnDeltaX), e.Y + (oLabel.Top - mnDeltaY))

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try
    End Sub

    Private Sub lblDescription_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Handles all mouse move events

        Dim sStackTrace As String = String.Empty
        Dim oLabel As System.Windows.Forms.Label

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Typecast the label
            oLabel = CType(sender, System.Windows.Forms.Label)

            ' Move the toolbar
            moToolBar.MouseMove(e.X + (oLabel.Left - mnDeltaX), e.Y + (oLabel.Top - mnDeltaY))

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    Private Sub lblDescription_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Handles all mouse Up events

        Dim sStackTrace As String = String.Empty
        Dim oLabel As System.Windows.Forms.Label

        Try
            ' If no mouse press
            If e.Button = Windows.Forms.MouseButtons.None Then Exit Sub

            ' Typecast the label
            oLabel = CType(sender, System.Windows.Forms.Label)

            ' Move the toolbar
            moToolBar.MouseUp(e.X + (oLabel.Left - mnDeltaX), e.Y + (oLabel.Top - mnDeltaY))

        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)   '6/11/2013
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
        End Try

    End Sub

    ' TBName - used to locate the registry section containing Left, Top, Width, Height settings
    Public Overridable ReadOnly Property TBName() As String
        Get
            ' The base toolbar returns an empty name; derived toolbars override this to name their
            ' own settings section.
            TBName = ""
        End Get
    End Property

    ' InitTBControls - perform any specific form initializations below (i.e., titles on buttons, etc.)
    Public Overridable Sub InitTBControls()
    End Sub

    ' SyncMenuEnabled - force search button (and other controls) enabled settings to match the menu
    Public Overridable Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
    End Sub

    ' ResizeTB - used to resize the toolbar (ie: Activate)
    Public Overridable Sub ResizeTB()
    End Sub

    ' HideControl - called when loading the toolbar (in lock mode), allows developer to hide controls in the toolbar
    Public Overridable Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        ' The base version only ever sets bSkip to True, and only for cmdFocus. An override that
        ' does not call MyBase loses this.
        If oCtrl Is cmdFocus Then bSkip = True
    End Sub

    ' ModeChange - Called when the mode changes (New Tax Form, etc)
    Public Overridable Sub ModeChange(ByVal nMode As enuMode)
    End Sub

    ' ShowToolbarDots - called to determine if the dotted background can be shown
    Public Overridable Function ShowToolbarDots() As Boolean
        ' Derived toolbars return False to suppress the dots.
        ShowToolbarDots = True
    End Function

#Region "INSfrmToolbar Members"

    Private Property _Left() As Single Implements INSfrmToolbar.Left
        Get
            Return Me.Left
        End Get
        Set(ByVal Value As Single)
            ' CInt rounds to the nearest integer, with halves going to the even number: 10.5 gives
            ' 10 and 11.5 gives 12.
            Me.Left = CInt(Value)
        End Set
    End Property

    Private Property _Top() As Single Implements INSfrmToolbar.Top
        Get
            Return Me.Top
        End Get
        Set(ByVal Value As Single)
            Me.Top = CInt(Value)
        End Set
    End Property

    Private Property _Width() As Single Implements INSfrmToolbar.Width
        Get
            Return Me.Width
        End Get
        Set(ByVal Value As Single)
            Me.Width = CInt(Value)
        End Set
    End Property

    Private Property _Height() As Single Implements INSfrmToolbar.Height
        Get
            Return Me.Height
        End Get
        Set(ByVal Value As Single)
            Me.Height = CInt(Value)
        End Set
    End Property

    Private Sub ModeChange1(ByVal nMode As DrasaDex.enuMode) Implements INSfrmToolbar.ModeChange
        ModeChange(nMode)
    End Sub

    Private Sub Refresh1() Implements INSfrmToolbar.Refresh
        Me.Refresh()
    End Sub

    Private ReadOnly Property _Handle() As IntPtr Implements INSfrmToolbar.Handle
        Get
            Return Me.Handle
        End Get
    End Property

    Private ReadOnly Property _WindowState() As Integer Implements INSfrmToolbar.WindowState
        Get
            ' Returned as the FormWindowState value: 0 is Normal, 1 is Minimized, 2 is Maximized.
            Return CInt(Me.WindowState)
        End Get
    End Property

    Private Property _Visible() As Boolean Implements INSfrmToolbar.Visible
        Get
            Return Me.Visible
        End Get
        Set(ByVal Value As Boolean)
            Me.Visible = Value
        End Set
    End Property

    ''' <summary>
    ''' Hidden is only a stored flag. Setting it does not change Visible.
    ''' </summary>
    Private Property _Hidden() As Boolean Implements INSfrmToolbar.Hidden
        Get
            Return mbHidden
        End Get
        Set(ByVal Value As Boolean)
            mbHidden = Value
        End Set
    End Property

#End Region

End Class
