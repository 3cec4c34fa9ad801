Imports DrasaDex
Imports OTUtility2016

Friend Class frmTBAdvancedCycleTrader
Inherits frmTBBase
    Friend Shared TOOLBARNAME As String = "Advanced Cycle Trader"

    Public Sub New()
        InitializeComponent()
    End Sub

Public Overrides ReadOnly Property TBName() As String
    Get
        Return TOOLBARNAME
    End Get
End Property

    Public Overloads Overrides Sub InitTBControls()

        ' ColorTranslator.FromWin32(255) is pure red, which is passed to MakeTransparent as the
        ' colour to drop from the button image.
        MakeTransparent(cmdSineWave, ColorTranslator.FromWin32(255))

        '' TB_ICON_ONLY'

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdSineWave, 0, 0, 2, 2)

        ' The button gets the same cell and span in every size and orientation, so it stays in the
        ' same place in every layout.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdSineWave, 0, 0, 2, 2)

        '' TB_ICON_TEXT'

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdSineWave, 0, 0, 2, 2)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdSineWave, 0, 0, 2, 2)

        ' The toolbar is allowed in all four of these modes, each with the same "RTB" argument.
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        moToolBar.Allow(enuMode.GAME_MODE, "RTB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")

    End Sub
       
    ''' '***************************************************************************
    ''' ' Routine   : SyncMenuEnabled ()
    ''' ' Purpose   : This procedure enables the button based on bEnabled.
    ''' '
    ''' ' Accepts   : Boolean -- bEnabled
    ''' ' Returns   : N/A
    ''' '***************************************************************************
    Public Overloads Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

        Dim nMode As enuMode = goOTCallBack.Mode
        'Enable the sine wave button.
        cmdSineWave.Enabled = bEnabled

    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overloads Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        Call MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overloads Overrides Sub ModeChange(ByVal nMode As enuMode)


    End Sub


    ''' '***************************************************************************
    ''' ' Routine   : TranslateForm
    ''' ' Purpose   : This routine takes all the keys with a Key ("Text") and
    ''' '             translates to the current set Localization language.  It
    ''' '             will translate all controls objects within this form and
    ''' '             also the toolbar tooltips/texts.
    ''' '***************************************************************************
    Protected Overrides Sub TranslateForm()

        ' The button shows only an image, so the translated description goes into Tag and Text
        ' stays unchanged.
        cmdSineWave.Tag = TL("Draw a sine wave.")

        Exit Sub


    End Sub

    Private Sub cmdSineWave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSineWave.Click
        ''' For error handling
        Dim nLastError As String = String.Empty

        ''' Do error handling
        Try

            ' HideFocus runs only after DrawCommand returns without throwing.
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawSineWave)

            Call HideFocus()

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), nLastError)

            ' The filter runs before the stack unwinds, so GetExceptionPointers still sees this
            ' exception. Exceptions the filter rejects are not caught here and pass to the caller.
            ' nLastError holds whatever native detail the filter wrote.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & nLastError, True)

        End Try


    End Sub

End Class
