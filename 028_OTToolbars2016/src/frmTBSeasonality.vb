' Builds a toolbar with one command, shown as a small or a large button, that opens the
' seasonality display through goToolbarExecute. The base frmTBBase calls the overrides:
' InitTBControls lays out a button for each size and orientation, while SyncMenuEnabled and
' TranslateForm keep both buttons in step. Each click runs the same action.
Imports System.Windows.Forms
Imports DrasaDex


Friend Class frmTBSeasonality
    Inherits frmTBBase

    ''' <summary>
    ''' Shared across instances and returned by TBName, so every seasonality toolbar reports the
    ''' same name.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Seasonality"

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()


        ' Both buttons get the same Win32 colour value as their transparent colour, so the two
        ' sizes are treated alike.
        Call MakeTransparent(cmdSeasonalitySmall, System.Drawing.ColorTranslator.FromWin32(12632256))
        Call MakeTransparent(cmdSeasonalityLarge, System.Drawing.ColorTranslator.FromWin32(12632256))

        ' Of the four size and orientation layouts, only the horizontal icon-with-text one uses
        ' the large button, with 7.5 in place of the first 2. The other three reuse the small
        ' button at 2 by 2.
        Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdSeasonalitySmall, 0, 0, 2, 2)

        Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdSeasonalitySmall, 0, 0, 2, 2)

        Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdSeasonalityLarge, 0, 0, 7.5, 2)

        Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdSeasonalitySmall, 0, 0, 2, 2)

        Call moToolBar.Allow(enuMode.REAL_MODE, "RTB")

    End Sub


    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        ' Both variants are set together, because either one may be the button shown in the
        ' current layout.
        cmdSeasonalitySmall.Enabled = bEnabled
        cmdSeasonalityLarge.Enabled = bEnabled

    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)

        MyBase.HideControl(oCtrl, bSkip)

    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)


    End Sub

    Protected Overrides Sub TranslateForm()
        cmdSeasonalityLarge.Tag = TL("Show the Seasonality Tool.")
        cmdSeasonalitySmall.Tag = TL("Show the Seasonality Tool.")
    End Sub

    ''' <summary>
    ''' The display call runs before HideFocus, so if it throws, HideFocus is skipped. The When
    ''' filter runs before the stack unwinds, which is why the native exception pointers can still
    ''' be read there. Exceptions the filter rejects pass on to the caller uncaught.
    ''' </summary>
    Private Sub cmdSeasonalitySmall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeasonalitySmall.Click
        Dim sCallStack As String = String.Empty

        Try
            goToolbarExecute.SeasonalityDisplay()

            HideFocus()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same body as the small button's handler, so a change to one should be made to both.
    ''' </summary>
    Private Sub cmdSeasonalityLarge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeasonalityLarge.Click
        Dim sCallStack As String = String.Empty

        Try
            goToolbarExecute.SeasonalityDisplay()

            HideFocus()

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sCallStack)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbNewLine + vbNewLine + "NATIVE EXCEPTION INFO/STACK:" + vbNewLine + sCallStack, True)
        End Try

    End Sub
End Class
