' Lays out an Option Finder toolbar with three draw buttons and a description label. Each button's
' click is sent to goToolbarExecute.DrawCommand with its matching enuDrawCommand value.
' InitTBControls computes the label's span first, because the horizontal icon-with-text layout
' shifts all three buttons right by that amount. SyncMenuEnabled switches only the three buttons.
' TranslateForm sets the label's text and stores the button captions in Tag.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016

Friend Class frmTBOptionFinder
    Inherits frmTBBase

    Friend Shared TOOLBARNAME As String = "Option Finder"

    Public Overrides ReadOnly Property TBName As String
        Get
            Return TOOLBARNAME
        End Get
    End Property


    Public Overrides Sub InitTBControls()
        SetDescriptionLabel(Me.lblDescription)

        ' sng is the label's width in layout units, where one button is two units wide, plus one
        ' unit of gap. With a 150-pixel label and 30-pixel buttons it is 150 / 30 * 2 + 1 = 11, so
        ' the buttons start at 11, 13 and 15. Both widths are read when this line runs, so a later
        ' change to either width is not reflected in the layout.
        Dim sng As Single
        sng = CSng(lblDescription.Width / cmdInRange.Width * 2 + 1)

        ' In each layout the buttons sit two units apart: along the first coordinate when
        ' horizontal and along the second when vertical.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.cmdTarget, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.cmdInRange, 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.cmdOutRange, 4, 0, 2, 2)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdTarget, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdInRange, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdOutRange, 0, 4, 2, 2)

        ' Only the horizontal icon-with-text layout places the label. It starts 0.3 down and is
        ' 1.7 high, so it ends at the same two units as the buttons' height.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3, sng, 1.7)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdTarget, sng + 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdInRange, sng + 2, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdOutRange, sng + 4, 0, 2, 2)

        ' The vertical icon-with-text layout repeats the icon-only vertical positions and leaves
        ' the label out.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdTarget, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdInRange, 0, 2, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdOutRange, 0, 4, 2, 2)


        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        ' GAME_MODE gets a different flag string from the other three modes.
        moToolBar.Allow(enuMode.GAME_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")

        ' Applies a transparent colour to the close button inherited from frmTBBase.
        MyBase.MakeTransparent(MyBase.cmdClose, Drawing.ColorTranslator.FromWin32(&HFF))

    End Sub

    Public Overrides Sub SyncMenuEnabled(bEnabled As Boolean)
        cmdTarget.Enabled = bEnabled
        cmdInRange.Enabled = bEnabled
        cmdOutRange.Enabled = bEnabled
    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(oCtrl As Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(nMode As enuMode)


    End Sub

    Protected Overrides Sub TranslateForm()
        lblDescription.Text = TL("Option Finder:")
        cmdTarget.Tag = TL("Profit Target")
        cmdInRange.Tag = TL("Inside Range")
        cmdOutRange.Tag = TL("Double Ranges")
    End Sub

    ''' <summary>
    ''' As in the other two handlers, the When filter runs before the stack unwinds, so
    ''' GetExceptionPointers sees the live exception. sNativeException starts empty so the log text
    ''' can still be built if the filter leaves it unchanged. Any exception the filter rejects
    ''' propagates to the caller.
    ''' </summary>
    Private Sub cmdTarget_Click(sender As Object, e As EventArgs) Handles cmdTarget.Click
        Dim sNativeException As String

        sNativeException = ""

        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawTarget)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub cmdinRange_Click(sender As Object, e As EventArgs) Handles cmdInRange.Click
        Dim sNativeException As String

        sNativeException = ""

        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawInRange)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub cmdOutRange_Click(sender As Object, e As EventArgs) Handles cmdOutRange.Click
        Dim sNativeException As String

        sNativeException = ""

        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawOutRange)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try

    End Sub

End Class
