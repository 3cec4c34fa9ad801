' Hosts a vertical bar of mode buttons for the MDI main window. Each checkbox button asks
' goToolbarExecute to switch to its mode, and UpdateMode shows the active mode as the single
' checked button. Which buttons appear depends on goSecurity checks, which NUMBUTTONS reads for
' spacing and Redraw reads for placement. Load and Resize both end in Redraw, which works out a
' slot height from the form height and hands each button in turn to PositionModeButton, passing a
' ByRef slot counter through the calls. Every event handler logs exceptions through the same
' native-aware filter.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DrasaDex

Friend Class frmTBModeBar
    Inherits frmBase

    ''' <summary>
    ''' CMDWIDTH refers to CMDHEIGHT, which is declared below it; VB constants may do this, so
    ''' buttons are 40 by 40.
    ''' </summary>
    Const CMDWIDTH As Integer = CMDHEIGHT
    Const CMDHEIGHT As Integer = 40
    Const LBLHEIGHT As Integer = 15
    Const LBLOFFSET As Integer = 0
    ''' <summary>
    ''' Index of the first slot shown; slots before it are hidden and tops are measured from it.
    ''' Nothing in this class changes it from 0, so the first slot sits at the top.
    ''' </summary>
    Private mnButtonPos As Integer = 0

    ''' <summary>What mode buttons can be displayed on the toolbar?</summary>
    Private ReadOnly Property NUMBUTTONS As Integer
        Get
            ' Divisor for Redraw's slot height, and OTXpress is tested first so it wins over the
            ' other checks. Outside that branch the count equals the buttons Redraw places: Real,
            ' Game, Lab, Auto and Simulation, plus Remote with PRO and Strategy Finder with its
            ' own authorisation, giving 5, 6 or 7.
            If goSecurity.OTXpress() Then
                Return 2
            ElseIf goSecurity.AuthorizedPRO() And goSecurity.AuthorizedHotStrategyFinder() Then
                Return 7
            ElseIf goSecurity.AuthorizedPRO() Or goSecurity.AuthorizedHotStrategyFinder() Then
                Return 6
            Else
                Return 5
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sizes the title and close buttons to the 15-pixel label height, removes a key colour from
    ''' each button image, then lays out the mode buttons.
    ''' </summary>
    Private Sub frmTBModeBar_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim sNative As String = String.Empty

        Try
            ' Set window height and width.
            cmdTitle.Height = LBLHEIGHT
            cmdClose.Width = LBLHEIGHT
            cmdClose.Height = LBLHEIGHT

            'Make buttons transparent
            MakeTransparent(chkRealMode, ColorTranslator.FromWin32(0))
            MakeTransparent(chkGameMode, ColorTranslator.FromWin32(65535))
            MakeTransparent(chkLabMode, ColorTranslator.FromWin32(vbMagenta))
            MakeTransparent(chkAutoMode, ColorTranslator.FromWin32(12632256))
            MakeTransparent(chkRemoteMode, ColorTranslator.FromWin32(65535))
            MakeTransparent(chkSimulationMode, ColorTranslator.FromWin32(12632256))
            MakeTransparent(chkHotStrategyFinderMode, ColorTranslator.FromWin32(12632256))
            ' The close button goes through the Button overload; the mode buttons use the CheckBox
            ' one.
            MakeTransparent(cmdClose, ColorTranslator.FromWin32(&HFFFFFF))

            Redraw()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            ' Reached only when FilterNativeException returns True. The filter runs before the
            ' stack unwinds, so GetExceptionPointers still describes this exception, and whatever
            ' the filter leaves in sNative is appended under the native heading. The same pattern
            ' guards every handler below.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    ''' <summary>
    ''' Stretches the title across the top, pins the close button to the right edge, then re-spaces
    ''' the mode buttons for the new height.
    ''' </summary>
    Private Sub frmTBModeBar_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Dim sNative As String = String.Empty

        Try
            Me.Refresh()

            ' Set position of objects on form.
            cmdTitle.Location = New Point(0, 0)
            cmdTitle.Width = Me.Width
            ' With the 15-pixel close button on a 60-wide form, Left is 60 - 15 + 1 = 46, one
            ' pixel past the flush position.
            cmdClose.Location = New Point(Me.Width - cmdClose.Width + 1, 0)

            ' Keeps the full-width title behind the close button it overlaps.
            cmdTitle.SendToBack()

            Redraw()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    ''' <summary>
    ''' Only clears the shared visibility flag and reports it to the MDI callback; this handler does
    ''' not hide the form itself.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Dim sNative As String = String.Empty

        Try
            goToolBars.ModeBarVis = False
            goOTCallBack.MDISetModeBarStatus(goToolBars.ModeBarVis)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub cmdTitle_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTitle.GotFocus
        Dim sNative As String = String.Empty

        Try
            ' Passes focus from the title button to the Simulation button when that button can
            ' take it; in OTXpress, Redraw hides it, so focus stays on the title.
            If Me.Visible And Me.Enabled And chkSimulationMode.Visible And chkSimulationMode.Enabled Then
                chkSimulationMode.Focus()
            End If

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub chkRealMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRealMode.Click
        Dim sNative As String = String.Empty

        Try
            ' Each mode button only requests the switch; the checked states across the bar are set
            ' by UpdateMode, not by these handlers.
            goToolbarExecute.SwitchMode(enuMode.REAL_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub chkGameMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGameMode.Click
        Dim sNative As String = String.Empty

        Try
            goToolbarExecute.SwitchMode(enuMode.GAME_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub chkLabMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLabMode.Click
        Dim sNative As String = String.Empty

        Try
            goToolbarExecute.SwitchMode(enuMode.LAB_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub chkAutoMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAutoMode.Click
        Dim sNative As String = String.Empty

        Try
            goToolbarExecute.SwitchMode(enuMode.AUTO_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub chkRemoteMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRemoteMode.Click
        Dim sNative As String = String.Empty

        Try
            goToolbarExecute.SwitchMode(enuMode.REMOTE_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    Private Sub chkSimulationMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkSimulationMode.Click
        Dim sNative As String = String.Empty

        Try
            goToolbarExecute.SwitchMode(enuMode.SIMULATION_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)
        End Try
    End Sub

    ''' <summary>
    ''' The handler name differs from its control, chkHotStrategyFinderMode; the Handles clause is
    ''' what wires them together.
    ''' </summary>
    Private Sub chkStrategyFinderMode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHotStrategyFinderMode.Click
        Dim sNative As String = String.Empty

        Try
            goToolbarExecute.SwitchMode(enuMode.HOT_STRATEGY_FINDER_MODE)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, True)

        End Try
    End Sub

    ''' <summary>
    ''' Passes the MDI window handle to SetWindowLong for this form's window at index -8; reading
    ''' Me.Handle creates the window first if it does not exist yet.
    ''' </summary>
    Friend Sub Initialize(ByVal hWndMDI As Integer)
        SetWindowLong(Me.Handle.ToInt32, -8, hWndMDI)
    End Sub

    Private Sub Redraw()
        Dim nButtonOffset As Integer
        Dim nWelcomeOffset As Integer = 23
        Dim nPosition As Integer
        Dim nMaxPos As Integer

        ' Skips layout while the form has no area, is minimized or is hidden.
        If Me.Width <= 0 Or Me.Height <= 0 Or Me.WindowState = FormWindowState.Minimized Or Not Me.Visible Then Exit Sub

        ' Slot height is (Height - 18) \ NUMBUTTONS - 5, with \ binding before the minus. At
        ' Height 527 with 7 buttons that is 509 \ 7 - 5 = 67. It is then clamped to between button
        ' height + 20 and button height + 35; once chkSimulationMode is 40 tall that range is 60
        ' to 75, so 67 stands.
        nButtonOffset = Me.Height - 18
        nButtonOffset = nButtonOffset \ NUMBUTTONS - 5
        nButtonOffset = IIf(nButtonOffset > chkSimulationMode.Height + LBLHEIGHT + 5, nButtonOffset, chkSimulationMode.Height + LBLHEIGHT + 5)
        nButtonOffset = IIf(nButtonOffset < chkSimulationMode.Height + LBLHEIGHT + 20, nButtonOffset, chkSimulationMode.Height + LBLHEIGHT + 20)
        ' First slot index that no longer fits, counted from the first shown slot; 509 \ 75 = 6
        ' slots fit, so nMaxPos is mnButtonPos + 6.
        nMaxPos = mnButtonPos + Fix((Me.Height - 18) \ nButtonOffset)

        ' Call order fixes the top-to-bottom order: Real, Remote, Game, Lab, Auto, Simulation,
        ' Strategy Finder. Skipped buttons take no slot, so the rest close up.
        nPosition = 0
        PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkRealMode, lblRealMode)
        If goSecurity.AuthorizedPRO Then
            PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkRemoteMode, lblRemoteMode)
        Else
            chkRemoteMode.Visible = False
            lblRemoteMode.Visible = False
        End If
        PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkGameMode, lblGameMode)
        If Not goSecurity.OTXpress Then
            PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkLabMode, lblLabMode)
            PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkAutoMode, lblAutoMode)
            PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkSimulationMode, lblSimulationMode)
        Else
            chkLabMode.Visible = False
            lblLabMode.Visible = False
            chkAutoMode.Visible = False
            lblAutoMode.Visible = False
            chkSimulationMode.Visible = False
            lblSimulationMode.Visible = False
        End If

        If goSecurity.AuthorizedHotStrategyFinder() Then
            PositionModeButton(nButtonOffset, nWelcomeOffset, nPosition, nMaxPos, chkHotStrategyFinderMode, lblHotStrategyFinderMode)
        Else
            chkHotStrategyFinderMode.Visible = False
            lblHotStrategyFinderMode.Visible = False
        End If

        ' Must run after the PositionModeButton calls, which set every label to 15 tall at x 0;
        ' moved earlier, these values would be overwritten.
        lblSimulationMode.Height = 30
        lblSimulationMode.Left = -2
        lblHotStrategyFinderMode.Height = 30
        lblHotStrategyFinderMode.Left = -2
    End Sub

    ''' <summary>
    ''' Places one button and its label in slot nPosition and advances the ByRef counter, so
    ''' successive calls stack downward.
    ''' </summary>
    Private Sub PositionModeButton(ByVal nButtonOffset As Integer, ByVal nWelcomeOffset As Integer, ByRef nPosition As Integer, ByVal nMaxPos As Integer, ByVal oChk As System.Windows.Forms.CheckBox, ByVal oLbl As System.Windows.Forms.Label)
        ' Centres the button horizontally: a 60-wide form gives (60 - 40) \ 2 = 10.
        Dim nLeft As Integer = (Me.Width - CMDWIDTH) \ 2
        ' Top is 23 pixels down plus one slot height per index. With 67-pixel slots the third
        ' button (nPosition 2) sits at 2 * 67 + 23 = 157.
        Dim nTop As Integer = (nPosition - mnButtonPos) * nButtonOffset + nWelcomeOffset

        ' Buttons before mnButtonPos or at or past nMaxPos are hidden together with their labels
        ' but still take a slot index.
        oChk.Visible = nPosition >= mnButtonPos And nPosition < nMaxPos
        oLbl.Visible = oChk.Visible

        ' Location and size are set whether or not the button is visible.
        oChk.Location = New Point(nLeft, nTop)
        oChk.Size = New Size(CMDWIDTH, CMDHEIGHT)

        ' The label spans the full form width directly under its 40-pixel button.
        oLbl.Location = New Point(LBLOFFSET, oChk.Top + CMDHEIGHT + LBLOFFSET)
        oLbl.Size = New Size(Me.Width, LBLHEIGHT)

        nPosition = nPosition + 1
    End Sub

    ''' <summary>
    ''' Checks only the button matching nMode and clears the others; a mode with no button here
    ''' leaves all of them unchecked.
    ''' </summary>
    Friend Sub UpdateMode(ByVal nMode As enuMode)
        chkRealMode.Checked = (nMode = enuMode.REAL_MODE)
        chkGameMode.Checked = (nMode = enuMode.GAME_MODE)
        chkLabMode.Checked = (nMode = enuMode.LAB_MODE)
        chkAutoMode.Checked = (nMode = enuMode.AUTO_MODE)
        chkRemoteMode.Checked = (nMode = enuMode.REMOTE_MODE)
        chkSimulationMode.Checked = (nMode = enuMode.SIMULATION_MODE)
        chkHotStrategyFinderMode.Checked = (nMode = enuMode.HOT_STRATEGY_FINDER_MODE)
    End Sub

    ''' <summary>
    ''' Copies the image into a new Bitmap, makes the given colour transparent in the copy and
    ''' assigns the copy back.
    ''' </summary>
    Private Sub MakeTransparent(ByVal oButton As System.Windows.Forms.Button, ByVal oTransparency As System.Drawing.Color)
        Dim Img As New System.Drawing.Bitmap(oButton.Image)

        Img.MakeTransparent(oTransparency)
        oButton.Image = Img
    End Sub

    ''' <summary>
    ''' Same steps as the Button overload, applied to a CheckBox image.
    ''' </summary>
    Private Sub MakeTransparent(ByVal oCheckbox As System.Windows.Forms.CheckBox, ByVal oTransparency As System.Drawing.Color)
        Dim Img As New System.Drawing.Bitmap(oCheckbox.Image)

        Img.MakeTransparent(oTransparency)
        oCheckbox.Image = Img
    End Sub

    ''' <summary>
    ''' Puts translated captions on the labels and a translated switch prompt in each mode button's
    ''' Tag; the close button gets neither.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        cmdTitle.Text = TL("MODE")
        lblRealMode.Text = TL("Real")
        lblGameMode.Text = TL("Game")
        lblLabMode.Text = TL("Lab")
        lblAutoMode.Text = TL("Auto")
        lblRemoteMode.Text = TL("Remote")
        lblSimulationMode.Text = TL("Portfolio Simulation")
        lblHotStrategyFinderMode.Text = TL("Strategy Finder")

        chkRealMode.Tag = TL("Switch to Real mode.")
        chkGameMode.Tag = TL("Switch to Game mode.")
        chkLabMode.Tag = TL("Switch to Lab mode.")
        chkAutoMode.Tag = TL("Switch to Auto mode.")
        chkRemoteMode.Tag = TL("Switch to Remote mode.")
        chkHotStrategyFinderMode.Tag = TL("Switch to Hot Strategy Finder.")
        chkSimulationMode.Tag = TL("Switch to Portfolio Simulation mode.")
    End Sub

End Class
