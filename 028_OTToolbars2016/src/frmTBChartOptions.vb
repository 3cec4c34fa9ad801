''' <summary>
''' Hosts a toolbar with a small and a large button, and both open the chart options through
''' goToolbarExecute.ViewChartOptions. InitTBControls makes the button images transparent, registers
''' each button's position for every size and orientation pair through moToolBar.SetPos, and lists
''' the modes in which the toolbar is allowed. SyncMenuEnabled switches both buttons together, and
''' TranslateForm stores localized text in their Tag. The other overrides are empty or pass straight
''' to the base class.
''' </summary>
Friend Class frmTBChartOptions
    Inherits OTToolbars2016.frmTBBase

    '************************************************************************************************
    ' Declarations
    '************************************************************************************************

    Friend Shared TOOLBARNAME As String = "Chart Options"

    '************************************************************************************************
    ' Constructor
    '************************************************************************************************
    Public Sub New()
        InitializeComponent()
    End Sub

    '************************************************************************************************
    ' Toolbar Interface
    '************************************************************************************************

    Public Overrides ReadOnly Property TBName As String
        Get
            TBName = TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        ' Both buttons are given the same Win32 color value, converted by
        ' ColorTranslator.FromWin32, so their images are treated alike.
        MakeTransparent(Me.cmdChartOptSmall, System.Drawing.ColorTranslator.FromWin32(12632256))
        MakeTransparent(Me.cmdChartOptLarge, System.Drawing.ColorTranslator.FromWin32(12632256))

        ' The icon-only size places the small button with identical values in both orientations.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdChartOptSmall, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdChartOptSmall, 0, 0, 2, 2)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdChartOptLarge, 0, 0, 9, 2)
        ' In the vertical orientation the icon-and-text size also uses the small button with the
        ' icon-only values. Only the horizontal icon-and-text layout uses the large button, with a
        ' width value of 9.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdChartOptSmall, 0, 0, 2, 2)

        ' AUTO_MODE is not among the allowed modes here, unlike on the Chart Periods toolbar.
        moToolBar.Allow(DrasaDex.enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(DrasaDex.enuMode.REMOTE_MODE, "RTB")
        moToolBar.Allow(DrasaDex.enuMode.GAME_MODE, "RTB")
        moToolBar.Allow(DrasaDex.enuMode.LAB_MODE, "RTB")
        moToolBar.Allow(DrasaDex.enuMode.SIMULATION_MODE, "RTB")
    End Sub

    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        cmdChartOptSmall.Enabled = bEnabled
        cmdChartOptLarge.Enabled = bEnabled
    End Sub

    Public Overrides Sub ResizeTB()
    End Sub

    ''' <summary>
    ''' Passes the control and the ByRef bSkip flag unchanged to the base class.
    ''' </summary>
    Public Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As DrasaDex.enuMode)
    End Sub

    Protected Overrides Sub TranslateForm()
        cmdChartOptLarge.Tag = DrasaDex.modLocalize.TL("View chart options.")
        cmdChartOptSmall.Tag = DrasaDex.modLocalize.TL("View chart options.")
    End Sub

    ''' <summary>
    ''' Both buttons run the same action. HideFocus runs only after ViewChartOptions returns without
    ''' throwing.
    ''' </summary>
    Private Sub cmdChartOptSmall_Click(sender As System.Object, e As System.EventArgs) Handles cmdChartOptSmall.Click
        Dim sNativeStackInfo As String = String.Empty

        Try

            goToolbarExecute.ViewChartOptions()
            HideFocus()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            ' Reached only when FilterNativeException returns True for the exception. The string
            ' handed to that filter is appended after the managed stack trace in the logged text.
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the small button handler, so both buttons behave the same.
    ''' </summary>
    Private Sub cmdChartOptLarge_Click(sender As System.Object, e As System.EventArgs) Handles cmdChartOptLarge.Click
        Dim sNativeStackInfo As String = String.Empty

        Try

            goToolbarExecute.ViewChartOptions()
            HideFocus()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, True)
        End Try
    End Sub

End Class
