' Puts a single Money Zone command on a toolbar built on frmTBBase. The command is shown as a
' small icon button or a larger icon-with-text button, depending on the toolbar's size and
' orientation. InitTBControls registers the layout positions and the allowed mode with moToolBar.
' SyncMenuEnabled switches both buttons together. Either button's click asks goToolbarExecute to
' display the Money Zone and logs any exception the filter accepts.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports DrasaDex
Imports OTUtility2016

Friend Class frmTBMoneyZone
    Inherits frmTBBase

    ''' <summary>
    ''' Shared so the name can be read without a form instance; TBName returns this field.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Money Zone"

    Public Overrides ReadOnly Property TBName As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        ' Both buttons get the same Win32 colour value as their transparent colour.
        Me.MakeTransparent(cmdMoneyZoneSmall, Drawing.ColorTranslator.FromWin32(12632256))
        Me.MakeTransparent(cmdMoneyZoneLarge, Drawing.ColorTranslator.FromWin32(12632256))

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.cmdMoneyZoneSmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.cmdMoneyZoneSmall, 0, 0, 2, 2)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.cmdMoneyZoneLarge, 0, 0, 7.5, 2)
        ' In vertical orientation the small button is used at both sizes, so the large button is
        ' only placed for the horizontal icon-with-text layout.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.cmdMoneyZoneSmall, 0, 0, 2, 2)

        moToolBar.Allow(enuMode.REAL_MODE, "RTB")

    End Sub

    Public Overrides Sub SyncMenuEnabled(bEnabled As Boolean)
        cmdMoneyZoneSmall.Enabled = bEnabled
        cmdMoneyZoneLarge.Enabled = bEnabled
    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(oCtrl As Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(nMode As enuMode)


    End Sub

    Protected Overrides Sub TranslateForm()
        cmdMoneyZoneLarge.Tag = TL("Show the MoneyZone Tool.")
        cmdMoneyZoneSmall.Tag = TL("Show the MoneyZone Tool.")
    End Sub

    ''' <summary>
    ''' The When filter runs before the stack unwinds, so GetExceptionPointers still refers to the
    ''' live exception; any exception the filter rejects propagates to the caller. HideFocus is
    ''' skipped when MoneyZoneDisplay throws.
    ''' </summary>
    Private Sub cmdMoneyZoneSmall_Click(sender As Object, e As EventArgs) Handles cmdMoneyZoneSmall.Click
        Dim sNativeException As String
        sNativeException = ""

        Try
            goToolbarExecute.MoneyZoneDisplay()

            HideFocus()

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try

    End Sub

    ''' <summary>
    ''' This handler has the same body as the small button's handler, so a change to one needs the
    ''' same change in the other.
    ''' </summary>
    Private Sub cmdMoneyZoneLarge_Click(sender As Object, e As EventArgs) Handles cmdMoneyZoneLarge.Click
        Dim sNativeException As String
        sNativeException = ""

        Try
            goToolbarExecute.MoneyZoneDisplay()

            HideFocus()

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try

    End Sub

End Class
