' Shows the application's current mode as text in one label on a borderless toolbar that has no
' command buttons. ModeChange is the only code here that updates the label. It skips repeated
' modes by checking nPrevMode, then maps the mode to a display string through ConvertModeToString.
Option Strict On
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

Friend Class frmTBOnlineMode
    Inherits frmTBBase

    ''' <summary>
    ''' Starts at enuMode's default value, so a first ModeChange carrying that same value exits
    ''' early and leaves the label's existing text in place.
    ''' </summary>
    Private nPrevMode As enuMode

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides ReadOnly Property TBName As String
        Get
            Return "Current Mode"
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        moToolBar.RaisedBorder = False

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.lblMode, 0, 0.25, 10, 1.75)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.lblMode, 0, 0.25, 10, 1.75)

        ' No icon-only vertical position is set for the label, unlike the other three combinations
        ' of size and orientation.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.lblMode, 0, 0.5, 2, 2)

        SetDescriptionLabel(lblMode)

        ' STARTUP_MODE and WELCOME_MODE, which ConvertModeToString still names, get no Allow call.
        moToolBar.Allow(enuMode.REAL_MODE, "T")
        moToolBar.Allow(enuMode.REMOTE_MODE, "T")

        moToolBar.Allow(enuMode.LAB_MODE, "T")
        moToolBar.Allow(enuMode.GAME_MODE, "T")
        moToolBar.Allow(enuMode.AUTO_MODE, "T")

        moToolBar.Allow(enuMode.SIMULATION_MODE, "T")
        moToolBar.Allow(enuMode.HOT_STRATEGY_FINDER_MODE, "T")

        MyBase.cmdClose.BackColor = System.Drawing.SystemColors.Control

    End Sub

    Public Overrides Sub SyncMenuEnabled(bEnabled As Boolean)
    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(oCtrl As Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(nMode As enuMode)
        ' Comparing first avoids rewriting the label when the same mode is reported again.
        If (nPrevMode = nMode) Then Exit Sub
        nPrevMode = nMode

        lblMode.Text = ConvertModeToString(nMode)

    End Sub

    Protected Overrides Sub TranslateForm()
    End Sub

    Overrides Function ShowToolbarDots() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' These display strings are literals and are not passed through TL, unlike the text set in the
    ''' other toolbars' TranslateForm. Any unlisted value falls to Case Else, which shows its
    ''' number; for example, a value of 42 gives "Unknown Mode (42)".
    ''' </summary>
    Function ConvertModeToString(nMode As enuMode) As String

        Select Case nMode
            Case enuMode.STARTUP_MODE
                Return "Startup Mode"
            Case enuMode.REAL_MODE
                Return "Real Mode"
            Case enuMode.LAB_MODE
                Return "Lab Mode"
            Case enuMode.GAME_MODE
                Return "Game Mode"
            Case enuMode.AUTO_MODE
                Return "Auto Mode"
            Case enuMode.WELCOME_MODE
                Return "Welcome"
            Case enuMode.REMOTE_MODE
                Return "Remote Mode"
            Case enuMode.SIMULATION_MODE
                Return "Portfolio Sim."
            Case enuMode.HOT_STRATEGY_FINDER_MODE
                Return "Strategy Finder"
            Case Else
                Return "Unknown Mode (" & CStr(nMode) & ")"
        End Select

    End Function

End Class
