' A drawing toolbar with two buttons, each tied to a context menu of drawing commands. Picking a
' menu item stores that command in mnAdvanced or mnDrawingTool, switches the button's ImageKey to
' that item's bitmap, and runs the command through goToolbarExecute.DrawCommand. Clicking a button
' then depends on the shared goToolBars.DrawingTBQuickClick flag: when set, it reruns the stored
' command at once; otherwise it opens the button's menu. InitTBControls sets the grid positions
' for each size and orientation and the per-mode allow strings.
Option Strict On
Option Explicit On

Imports DrasaDex

Friend Class frmTBDrawings2

    Inherits OTToolbars2016.frmTBBase

    ''' <summary>
    ''' TBName returns this shared value for every instance.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Drawing2"

    Private mbUser As Boolean
    ''' <summary>
    ''' Last command picked from ctxtMenuAdvanced, which optAdvanced reruns on a quick click; before
    ''' any pick it holds the default enuDrawCommand value.
    ''' </summary>
    Private mnAdvanced As enuDrawCommand
    ''' <summary>
    ''' Last command picked from ctxtMenuDrawingTools, which optDrawingTools reruns on a quick
    ''' click.
    ''' </summary>
    Private mnDrawingTool As enuDrawCommand

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()

        ' The starting value is replaced on the next statement.
        Dim mlBtnWidth As Single = 5

        'Horizontal button spacing
        mlBtnWidth = CSng(lblDescription.Width / optAdvanced.Width * 2 + 0.5)

        ' SetPos takes size, orientation, control, then x, y, width and height on a grid where
        ' each button fills 2 by 2 units; horizontal layouts put the buttons side by side at x 0
        ' and 2.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optAdvanced, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optDrawingTools, 2, 0, 2, 2)

        ' Vertical layouts stack the same two buttons at y 0 and 2 instead.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optAdvanced, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optDrawingTools, 0, 2, 2, 2)

        'Description label
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0.3F, mlBtnWidth, 1.7F)

        ' With text shown horizontally, both buttons shift right by the label width so they sit
        ' after it; with 5.5 they start at 5.5 and 7.5.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optAdvanced, mlBtnWidth + 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optDrawingTools, mlBtnWidth + 2, 0, 2, 2)
        ' No vertical position is set for lblDescription, so only the horizontal icon-and-text
        ' layout includes the label.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optAdvanced, 0, 0, 2, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optDrawingTools, 0, 2, 2, 2)

        ' REAL_MODE, REMOTE_MODE and LAB_MODE get the same allow string.
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        ' GAME_MODE is given a different allow string from the other modes.
        moToolBar.Allow(enuMode.GAME_MODE, "TB")

        moToolBar.Allow(enuMode.LAB_MODE, "RTB")

        ' Registers the label with the base form so it is treated as this toolbar's description
        ' text.
        SetDescriptionLabel(lblDescription)
        ' FromWin32 reads 255 as a COLORREF with red in the low byte, so pure red is the color
        ' made transparent on the close button.
        MakeTransparent(cmdClose, System.Drawing.ColorTranslator.FromWin32(255))

    End Sub

    ''' <summary>
    ''' Only the two drawing buttons follow the flag; the label and close button are left as they
    ''' are.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

        optDrawingTools.Enabled = bEnabled
        optAdvanced.Enabled = bEnabled

    End Sub

    ''' <summary>
    ''' Takes no action on resize; layout comes only from the SetPos entries above.
    ''' </summary>
    Public Overrides Sub ResizeTB()

    End Sub


    ''' <summary>
    ''' Adds nothing to the base behaviour; bSkip is passed straight through by reference.
    ''' </summary>
    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)

    End Sub

    ''' <summary>
    ''' Mode changes are ignored here.
    ''' </summary>
    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
    End Sub

    ''' <summary>
    ''' The label gets translated visible text, while the button descriptions are stored in Tag and
    ''' their Text is left alone.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        lblDescription.Text = DrasaDex.TL("Drawings:")
        optAdvanced.Tag = DrasaDex.TL("Draw advanded line studies")
        optDrawingTools.Tag = DrasaDex.TL("Draw tools")
    End Sub

    ''' <summary>
    ''' Either reruns mnDrawingTool directly or opens the tools menu, whose handlers set
    ''' mnDrawingTool and run it.
    ''' </summary>
    Private Sub optDrawingTools_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDrawingTools.Click

        ' Filled by FilterNativeException during the exception filter, so it is ready for the log
        ' message in the Catch.
        Dim sNativeInfo As String = String.Empty

        Try

            ' In quick-click mode the menu never opens, so the button repeats whatever tool was
            ' last chosen.
            If goToolBars.DrawingTBQuickClick Then
                goToolbarExecute.DrawCommand(mnDrawingTool)
            Else
                ' CType throws if sender is not a RadioButton; such an exception is caught only if
                ' FilterNativeException returns True.
                Dim obj As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
                ' Point (0, 0) is in the button's client coordinates, so the menu opens at the
                ' button's top-left corner.
                Me.ctxtMenuDrawingTools.Show(obj, New System.Drawing.Point(0, 0))
            End If


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            ' Err.Number and Err.Description reflect the caught exception, and the native info
            ' from the filter is appended after the managed stack trace.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try


    End Sub


    ''' <summary>
    ''' Same pattern as the drawing tools button, but for mnAdvanced and ctxtMenuAdvanced.
    ''' </summary>
    Private Sub optAdvanced_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAdvanced.Click

        Dim sNativeInfo As String = String.Empty

        Try

            If goToolBars.DrawingTBQuickClick Then
                goToolbarExecute.DrawCommand(mnAdvanced)
            Else
                Dim obj As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
                Me.ctxtMenuAdvanced.Show(obj, New System.Drawing.Point(0, 0))
            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub


    ''' <summary>
    ''' Each advanced menu handler stores its command before running it, so a later quick click on
    ''' optAdvanced repeats this choice even if DrawCommand throws.
    ''' </summary>
    Private Sub menuPitchfork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuPitchfork.Click

        Dim sNativeInfo As String = String.Empty

        Try
            mnAdvanced = enuDrawCommand.enuPitchfork
            ' The button icon follows the last selection, showing which command a quick click will
            ' run.
            optAdvanced.ImageKey = "PitchforkMenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub


    ''' <summary>
    ''' Same steps as the pitchfork item, selecting the regression channel command.
    ''' </summary>
    Private Sub MenuRegression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRegression.Click

        Dim sNativeInfo As String = String.Empty

        Try

            mnAdvanced = enuDrawCommand.enuRegressionChannel
            optAdvanced.ImageKey = "RegChanMenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps, selecting the Tirone levels command for optAdvanced.
    ''' </summary>
    Private Sub MenuTironeLevels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTironeLevels.Click

        Dim sNativeInfo As String = String.Empty

        Try

            mnAdvanced = enuDrawCommand.enuTironeLevels
            optAdvanced.ImageKey = "TironeMenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub


    ''' <summary>
    ''' Same steps, selecting the cycle lines command for optAdvanced.
    ''' </summary>
    Private Sub MenuCycleLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCycleLines.Click

        Dim sNativeInfo As String = String.Empty

        Try

            mnAdvanced = enuDrawCommand.enuDrawCycleLines
            optAdvanced.ImageKey = "CycleMenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same steps, selecting the Fibonacci extension command for optAdvanced.
    ''' </summary>
    Private Sub MenuFibExt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFibExt.Click

        Dim sNativeInfo As String = String.Empty

        Try

            mnAdvanced = enuDrawCommand.enuDrawFibonacciExt
            optAdvanced.ImageKey = "FibExtMenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub


    ''' <summary>
    ''' Same steps, selecting the Gann fan command for optAdvanced.
    ''' </summary>
    Private Sub MenuGannFan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuGannFan.Click

        Dim sNativeInfo As String = String.Empty

        Try

            mnAdvanced = enuDrawCommand.enuGannFan
            optAdvanced.ImageKey = "GannFanMenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try


    End Sub



    ''' <summary>
    ''' Drawing tools handlers update the icon before storing the command; nothing reads either
    ''' value in between, so the order has no effect.
    ''' </summary>
    Private Sub MenuEllipe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEllipe.Click

        Dim sNativeInfo As String = String.Empty

        Try

            optDrawingTools.ImageKey = "EllipseMenu.bmp"
            mnDrawingTool = enuDrawCommand.enuDrawEllipse
            goToolbarExecute.DrawCommand(mnDrawingTool)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the arc command for optDrawingTools and runs it.
    ''' </summary>
    Private Sub MenuArc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuArc.Click

        Dim sNativeInfo As String = String.Empty

        Try

            optDrawingTools.ImageKey = "ArcMenu.bmp"
            mnDrawingTool = enuDrawCommand.enuDrawArc
            goToolbarExecute.DrawCommand(mnDrawingTool)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the arrow command for optDrawingTools and runs it.
    ''' </summary>
    Private Sub MenuArrow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuArrow.Click

        Dim sNativeInfo As String = String.Empty

        Try

            optDrawingTools.ImageKey = "ArrowMenu.bmp"
            mnDrawingTool = enuDrawCommand.enuDrawArrow
            goToolbarExecute.DrawCommand(mnDrawingTool)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the parallel lines command for optDrawingTools and runs it.
    ''' </summary>
    Private Sub MenuParallelLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuParallelLines.Click

        Dim sNativeInfo As String = String.Empty

        Try

            optDrawingTools.ImageKey = "ParallelMenu.bmp"
            mnDrawingTool = enuDrawCommand.enuDrawParallelLines
            goToolbarExecute.DrawCommand(mnDrawingTool)


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try


    End Sub

    ''' <summary>
    ''' Stores the vertical line command for optDrawingTools and runs it.
    ''' </summary>
    Private Sub MenuVLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuVLine.Click

        Dim sNativeInfo As String = String.Empty

        Try

            optDrawingTools.ImageKey = "VLineMenu.bmp"
            mnDrawingTool = enuDrawCommand.enuDrawVLine
            goToolbarExecute.DrawCommand(mnDrawingTool)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the rectangle command for optDrawingTools and runs it.
    ''' </summary>
    Private Sub MenuRectangle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRectangle.Click

        Dim sNativeInfo As String = String.Empty

        Try
            mnDrawingTool = enuDrawCommand.enuDrawRectangle
            optDrawingTools.ImageKey = "RectangleMenu.bmp"
            goToolbarExecute.DrawCommand(mnDrawingTool)


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Although listed after the drawing tools items, this one updates mnAdvanced and optAdvanced,
    ''' so it belongs to the advanced button.
    ''' </summary>
    Private Sub MenuFibonacciArc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFibonacciArc.Click

        Dim sNativeInfo As String = String.Empty

        Try
            mnAdvanced = enuDrawCommand.enuFibonacciArc
            optAdvanced.ImageKey = "fibarcmenu.bmp"
            goToolbarExecute.DrawCommand(mnAdvanced)


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

End Class
