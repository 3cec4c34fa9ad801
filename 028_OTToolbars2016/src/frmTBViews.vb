' A toolbar form with two commands, each shown as a small icon-only button and a large
' icon-and-text button: one pair toggles the focus list and the other shows the to-do list.
' InitTBControls sets the starting images, registers grid positions for each size and orientation
' with moToolbar, and allows the toolbar in four modes under "RTB". Each click passes the request
' to goToolbarExecute and then calls HideFocus, with native exceptions filtered and logged.
' SetToDoStatus picks the to-do images from its two flags and each button's current Enabled state.
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016
#Region "frmTBViews - Data views toolbar"
Friend Class frmTBViews
    Inherits frmTBBase
    ''' <summary>
    ''' Shared and not read-only, so any change here applies to every instance through TBName.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Primary Views"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        ' The to-do buttons get their images on the next line. Passing neither flag selects the
        ' gray pair: index 2 when enabled, 3 when disabled.
        cmdFocusLarge.Image = ImageListLarge.Images(6)
        SetToDoStatus(False, False)

        'Toolbar buttons

        'subitem (cmd), x, y, width, height, justR, justT, justW, justH)
        'Positioning for small buttons...
        moToolbar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdFocusSmall, 0, 0, 2, 2)
        ' Small buttons occupy 2x2 grid cells, so the second button starts at x=2 horizontally and
        ' at y=2 vertically.
        moToolbar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdToDoSmall, 2, 0, 2, 2)

        moToolbar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdFocusSmall, 0, 0, 2, 2)
        moToolbar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdToDoSmall, 0, 2, 2, 2)

        'Positioning for large buttons...
        moToolbar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdFocusLarge, 0, 0, 7, 2)
        ' Large horizontal buttons are 7 cells wide, so the to-do button starts at x=7.
        moToolbar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdToDoLarge, 7, 0, 7, 2)

        ' The icon-and-text vertical layout reuses the small buttons at the icon-only positions,
        ' so a vertical toolbar shows icons only at either size.
        moToolbar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdFocusSmall, 0, 0, 2, 2)
        moToolbar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdToDoSmall, 0, 2, 2, 2)

        'Component could be in any available window...
        moToolbar.Allow((enuMode.REAL_MODE), "RTB")
        moToolbar.Allow((enuMode.REMOTE_MODE), "RTB")
        moToolbar.Allow((enuMode.GAME_MODE), "RTB")
        moToolbar.Allow((enuMode.LAB_MODE), "RTB")

    End Sub

    ''' <summary>
    ''' Only Enabled changes here. The to-do images keep the enabled or disabled variant chosen by
    ''' the last SetToDoStatus call.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdFocusSmall.Enabled = bEnabled
        cmdToDoSmall.Enabled = bEnabled
        cmdFocusLarge.Enabled = bEnabled
        cmdToDoLarge.Enabled = bEnabled
    End Sub
    Public Overrides Sub ResizeTB()
        ' Nothing to do (using static bmps)
    End Sub
    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)

        MyBase.HideControl(oCtrl, bSkip)

        '  Free to mix and match controls here. Just make sure to allow all childen in InitTbControls.

    End Sub
    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
        ' Do nothing
    End Sub
    Protected Overrides Sub TranslateForm()
        ' The translated text goes into Tag, not Text. Both sizes of a command share the same
        ' string.
        cmdFocusLarge.Tag = TL("Show/Hide the FocusList.")
        cmdFocusSmall.Tag = TL("Show/Hide the FocusList.")
        cmdToDoLarge.Tag = TL("Show the ToDo list.")
        cmdToDoSmall.Tag = TL("Show the ToDo list.")
    End Sub

    Private Sub cmdFocusSmall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFocusSmall.Click
        Dim sMsg As String = String.Empty
        ' The When filter runs FilterNativeException before the stack unwinds, and the sMsg it
        ' receives is appended to the logged trace. An exception the filter rejects is not caught
        ' here and propagates. HideFocus runs only if the view call returns without throwing.
        Try
            goToolbarExecute.ViewFocuslist()
            HideFocus()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            ' Log and display error message if we have them.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same behavior as the small focus button.
    ''' </summary>
    Private Sub cmdFocusLarge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFocusLarge.Click
        Dim sMsg As String = String.Empty
        Try
            goToolbarExecute.ViewFocuslist()
            HideFocus()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            ' Log and display error message if we have them.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' The to-do buttons follow the same pattern as the focus buttons, but call ViewToDo.
    ''' </summary>
    Private Sub cmdToDoSmall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToDoSmall.Click
        Dim sMsg As String = String.Empty
        Try
            goToolbarExecute.ViewToDo()
            HideFocus()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            ' Log and display error message if we have them.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    Private Sub cmdToDoLarge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToDoLarge.Click
        Dim sMsg As String = String.Empty
        Try
            goToolbarExecute.ViewToDo()
            HideFocus()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMsg)
            ' Log and display error message if we have them.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub
    ''' <summary>
    ''' bRT takes priority over bExclamation. Each state uses an even image index when the button is
    ''' enabled and the next odd index when it is disabled. For example, bRT False, bExclamation
    ''' True and a disabled large button gives index 5. The Refresh calls redraw both buttons
    ''' immediately.
    ''' </summary>
    Friend Overloads Sub SetToDoStatus(ByVal bRT As Boolean, ByVal bExclamation As Boolean)
        If bRT Then
            ' IIf evaluates both arguments and returns Object, hence the CInt. The large and small
            ' lists are indexed alike.
            cmdToDoLarge.Image = ImageListLarge.Images(CInt(IIf(cmdToDoLarge.Enabled, 0, 1)))  ' Blue on
            cmdToDoSmall.Image = ImageListSmall.Images(CInt(IIf(cmdToDoSmall.Enabled, 0, 1)))
        ElseIf bExclamation Then
            cmdToDoLarge.Image = ImageListLarge.Images(CInt(IIf(cmdToDoLarge.Enabled, 4, 5)))
            cmdToDoSmall.Image = ImageListSmall.Images(CInt(IIf(cmdToDoSmall.Enabled, 4, 5)))
        Else
            cmdToDoLarge.Image = ImageListLarge.Images(CInt(IIf(cmdToDoLarge.Enabled, 2, 3)))   ' Gray on/off
            cmdToDoSmall.Image = ImageListSmall.Images(CInt(IIf(cmdToDoSmall.Enabled, 2, 3)))
        End If
        cmdToDoLarge.Refresh()
        cmdToDoSmall.Refresh()
    End Sub
End Class
#End Region
