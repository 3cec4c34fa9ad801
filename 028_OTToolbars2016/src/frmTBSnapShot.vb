' Provides a toolbar with two screen-capture commands, whole window and dragged region, each as a
' small and a large button. A click sets up the CWindowsHook instance and records the mode in
' mbRegion. The hook's mouse events, wired in the constructor, then track the pointer: MouseDown
' records the start point and MouseMove follows a left-button drag in region mode. MouseUp turns
' the points, or the window under the pointer, into a screen rectangle, copies that area into a
' bitmap, saves it and passes the saved path to goToolbarExecute. The layout, enable and
' translation overrides follow the same pattern as the seasonality toolbar.
#Region "IMPORTS"
Imports System.Windows.Forms
Imports DrasaDex
Imports OTWindowsHook2016
#End Region


Partial Friend Class frmTBSnapShot
    Inherits frmTBBase

#Region "CONSTANTS"
    ''' <summary>
    ''' Shared across instances and returned by TBName.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "ScreenShot"
    Private Const INI_SECT_SCREENCAPTURE As String = "Screen Capture"
    Private Const INI_ITEM_IMGTOOMNINET As String = "Image to Omninet"
#End Region

#Region "PRIVATEMEMBERS"
    ''' <summary>
    ''' Created with the form. Its MouseUp, MouseMove and MouseDown events are connected by
    ''' AddHandler in New, because the handlers below have no Handles clause.
    ''' </summary>
    Private WithEvents moWindowsHook As New CWindowsHook


    ''' <summary>
    ''' True for region capture and False for window capture. The click handlers set it, and the
    ''' hook's move and up handlers read it.
    ''' </summary>
    Private mbRegion As Boolean
    Private moImage As Image
    ''' <summary>
    ''' Cleared when a capture starts and set once the bitmap has been filled, so it stays False
    ''' when a release produces no rectangle.
    ''' </summary>
    Private mbImageCaptured As Boolean
    ''' <summary>
    ''' Start corner of the drag, set on the hook's MouseDown. mCurPt is the opposite corner,
    ''' updated while dragging and again on release.
    ''' </summary>
    Private mPrevPt As Point
    Private mCurPt As Point
    ''' <summary>
    ''' Last capture area in screen coordinates, as passed to CopyFromScreen.
    ''' </summary>
    Private mtRect As Rectangle
#End Region

    Public Sub New()
        InitializeComponent()

        AddHandler moWindowsHook.MouseUp, AddressOf moWindowsHook_MouseUp
        AddHandler moWindowsHook.MouseMove, AddressOf moWindowsHook_MouseMove
        AddHandler moWindowsHook.MouseDown, AddressOf moWindowsHook_MouseDown
    End Sub


    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()

        Call MakeTransparent(cmdCaptureWindowSmall, System.Drawing.ColorTranslator.FromWin32(12632256))
        Call MakeTransparent(cmdCaptureWindowLarge, System.Drawing.ColorTranslator.FromWin32(12632256))
        Call MakeTransparent(cmdCaptureRegionSmall, System.Drawing.ColorTranslator.FromWin32(12632256))
        Call MakeTransparent(cmdCaptureRegionLarge, System.Drawing.ColorTranslator.FromWin32(12632256))

        ' In the icon-only layouts the second small button sits at offset 2 in the first
        ' coordinate when horizontal and in the second coordinate when vertical.
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdCaptureWindowSmall, 0, 0, 2, 2)
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdCaptureRegionSmall, 2, 0, 2, 2)

        Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdCaptureWindowSmall, 0, 0, 2, 2)
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdCaptureRegionSmall, 0, 2, 2, 2)

        ' The vertical icon-with-text layout still uses the small buttons. Only the horizontal one
        ' uses the large buttons, with 6.25 in place of 2.
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdCaptureWindowSmall, 0, 0, 2, 2)
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdCaptureRegionSmall, 0, 2, 2, 2)
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdCaptureWindowLarge, 0, 0, 6.25, 2)
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdCaptureRegionLarge, 6.25, 0, 6.25, 2)


        Call moToolBar.Allow(enuMode.REAL_MODE, "RTB")

    End Sub


    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

        ' Both sizes of each command are set together, since the layout decides which one is
        ' shown.
        cmdCaptureWindowSmall.Enabled = bEnabled
        cmdCaptureWindowLarge.Enabled = bEnabled

        cmdCaptureRegionSmall.Enabled = bEnabled
        cmdCaptureRegionLarge.Enabled = bEnabled


    End Sub

    Public Overrides Sub ResizeTB()


    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)

        MyBase.HideControl(oCtrl, bSkip)


    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)


    End Sub

    Protected Overrides Sub TranslateForm()

        cmdCaptureWindowSmall.Tag = TL("Take a screen capture of a complete window.")
        cmdCaptureWindowLarge.Tag = TL("Take a screen capture of a complete window.")

        cmdCaptureRegionSmall.Tag = TL("Take a screen capture of a region.")
        cmdCaptureRegionLarge.Tag = TL("Take a screen capture of a region.")

    End Sub

    ''' <summary>
    ''' Handled, Region and the top-level window handle are all given to the hook before Install.
    ''' Only window mode then calls BeforeClipRegion and CreateBrush.
    ''' </summary>
    Private Sub cmdCaptureWindow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCaptureWindowLarge.Click, cmdCaptureWindowSmall.Click
        Dim sCallStack As String = String.Empty

        Try
            mbRegion = False
            mbImageCaptured = False

            moWindowsHook.Handled = True
            moWindowsHook.Region = mbRegion
            moWindowsHook.Capture(Me.TopLevelControl.Handle.ToInt32)
            moWindowsHook.Install()


            mbImageCaptured = False

            moWindowsHook.BeforeClipRegion(Me.TopLevelControl.Handle)
            moWindowsHook.CreateBrush()

            HideFocus()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' A WinForms button raises Click before MouseUp, so by the time this runs the click handler
    ''' has already installed the hook. Window buttons set the cursor with SetTargetCur, and region
    ''' buttons with SetCrossCur.
    ''' </summary>
    Private Sub cmdCaptureWindow_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCaptureWindowSmall.MouseUp, cmdCaptureWindowLarge.MouseUp
        Dim sCallStack As String = String.Empty

        Try
            moWindowsHook.SetTargetCur()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try

    End Sub

    Private Sub cmdCaptureRegion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCaptureRegionSmall.Click, cmdCaptureRegionLarge.Click
        Dim sCallStack As String = String.Empty

        Try
            ' Unlike window mode, region mode installs the hook without BeforeClipRegion or
            ' CreateBrush.
            mbRegion = True
            mbImageCaptured = False


            moWindowsHook.Handled = True
            moWindowsHook.Region = mbRegion
            moWindowsHook.Capture(Me.TopLevelControl.Handle.ToInt32)
            moWindowsHook.Install()

            HideFocus()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try

    End Sub

    Private Sub cmdCaptureRegion_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdCaptureRegionSmall.MouseUp, cmdCaptureRegionLarge.MouseUp
        Dim sCallStack As String = String.Empty

        Try
            moWindowsHook.SetCrossCur()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try

    End Sub
    ''' <summary>
    ''' Normalises the two drag points into a rectangle with a top-left corner and a non-negative
    ''' size. Example: a start of (100,50) and an end of (40,80) give X 40, Y 50, Width 60, Height
    ''' 30. When the points share a coordinate, the Else branch takes mCurPt, which is equal, and
    ''' that side's size is 0.
    ''' </summary>
    Private Function ReArrangeRect() As Rectangle
        Dim pRect As New Rectangle(0, 0, 0, 0)

        If mPrevPt.X < mCurPt.X Then
            pRect.X = mPrevPt.X
        Else
            pRect.X = mCurPt.X
        End If

        If mPrevPt.Y < mCurPt.Y Then
            pRect.Y = mPrevPt.Y
        Else
            pRect.Y = mCurPt.Y
        End If

        pRect.Width = System.Math.Abs(mCurPt.X - mPrevPt.X)
        pRect.Height = System.Math.Abs(mCurPt.Y - mPrevPt.Y)

        ReArrangeRect = pRect
    End Function


    Private Sub moWindowsHook_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Both corners start at the press point, so releasing without moving gives a zero-size
        ' region.
        mPrevPt = e.Location
        mCurPt = e.Location
    End Sub

    Private Sub moWindowsHook_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Only a left-button drag in region mode moves the second corner. In window mode, only the
        ' release point is used.
        If mbRegion And e.Button = MouseButtons.Left Then mCurPt = e.Location
    End Sub

    ' The button is up: take the dragged region (or the window under the mouse), keep it as the
    ' next _NsImg file and hand that file to the host.
    Private Sub moWindowsHook_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim sCallStack As String = String.Empty
        Try
            Cursor.Current = Cursors.Default
            ' The release point is always the final corner, even if no move event arrived.
            mCurPt = e.Location
            If mbRegion Then
                mtRect = ReArrangeRect()
            Else
                mtRect = WindowRectAt(mCurPt)
            End If
            ' A zero-size drag, or a point where WindowRectAt finds no window, ends here with no
            ' image saved.
            If mtRect.Width <= 0 Or mtRect.Height <= 0 Then Exit Sub
            ' moImage is replaced on each capture. CopyFromScreen reads mtRect as screen
            ' coordinates, so the hook's mouse locations are used as screen coordinates
            ' throughout.
            moImage = New Bitmap(mtRect.Width, mtRect.Height)
            Using oGraphics As Graphics = Graphics.FromImage(moImage)
                oGraphics.CopyFromScreen(mtRect.Location, Point.Empty, mtRect.Size)
            End Using
            mbImageCaptured = True
            Dim sPath As String = SaveImage(moImage)
            ' If SaveImage returns Nothing, no path is handed on, but the bitmap stays in moImage.
            If sPath IsNot Nothing Then goToolbarExecute.ScreenCaptureFrom(sPath)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try
    End Sub

    ' Screen bounds of the program's window under the point: an MDI child before its frame.
    Private Function WindowRectAt(ByVal oPt As Point) As Rectangle
        ' Forms are tested in Application.OpenForms order, and the first match wins. For a visible
        ' form containing the point, a visible MDI child whose client area contains it returns
        ' that client area in screen coordinates, without the child's border. Otherwise the form's
        ' own bounds are returned, unless the form is an MDI child or a toolbar derived from
        ' frmTBBase; in that case the search moves on to the next form.
        For Each oForm As Form In Application.OpenForms
            If oForm.Visible AndAlso oForm.Bounds.Contains(oPt) Then
                For Each oChild As Form In oForm.MdiChildren
                    If oChild.Visible AndAlso oChild.RectangleToScreen(oChild.ClientRectangle).Contains(oPt) Then Return oChild.RectangleToScreen(oChild.ClientRectangle)
                Next
                If Not oForm.IsMdiChild And Not TypeOf oForm Is frmTBBase Then Return oForm.Bounds
            End If
        Next
        ' Empty has zero width and height, which MouseUp treats as nothing to capture.
        Return Rectangle.Empty
    End Function

End Class
