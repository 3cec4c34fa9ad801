' Builds the Drawing toolbar and turns clicks on its buttons and context-menu items into
' enuDrawCommand values passed to goToolbarExecute.DrawCommand. InitTBControls fills the layout
' tables for icon-only and icon-with-text sizes in both orientations, restricts sizes per mode,
' and sets the default sub-tool and icon for the trendline, eights and signal buttons. Buttons
' that stand for a group either resend the last tool chosen from their menu when
' goToolBars.DrawingTBQuickClick is on, or only open that menu. The menu handlers write the choice
' into a field and send it at once, and for three groups they also swap the button icon. Every
' handler wraps its call in the same filtered Try/Catch that logs native exception details.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTToolbars2016.modMain

''' <summary>
''' Fills in the overridable members of frmTBBase. This class supplies only the layout tables,
''' captions, transparency colors and the draw command each control sends; moToolBar,
''' SetDescriptionLabel and MakeTransparent are not declared here.
''' </summary>
Friend Class frmTBDrawings
    Inherits OTToolbars2016.frmTBBase

    ''' <summary>
    ''' Shared and not ReadOnly, so one value serves every instance and TBName. Code elsewhere in
    ''' the assembly can read it through the class name without a form instance.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Drawing"
    Dim mbUser As Boolean
    ''' <summary>
    ''' Last trendline variant chosen from ctxtMenuTrendline (ray, segment or line), which a quick
    ''' click on optTrendLine resends. InitTBControls starts it at enuDrawRay to match the
    ''' RayGraphMenu icon it sets.
    ''' </summary>
    Dim mnTrendline As enuDrawCommand
    ''' <summary>
    ''' Same role for optEights: holds enuDrawEights or enuDrawFibonacciRetracement, is set by the
    ''' two eights menu handlers and starts at enuDrawEights in InitTBControls.
    ''' </summary>
    Dim mnEights As enuDrawCommand
    ''' <summary>
    ''' Last advanced tool chosen: pitchfork, regression, Tirone levels, cycle lines, Fibonacci
    ''' extension, Gann fan or Fibonacci arc. Nothing in InitTBControls assigns it, so it keeps the
    ''' enum's default value until one of those menu handlers runs. optAdvanced_Click resends it on
    ''' a quick click.
    ''' </summary>
    Dim mnAdvanced As enuDrawCommand
    ''' <summary>
    ''' Last shape chosen from the drawing-tools menu: ellipse, arc, parallel lines, vertical line,
    ''' arrow or rectangle. Like mnAdvanced it gets no starting value here, and
    ''' optDrawingTools_Click resends it.
    ''' </summary>
    Dim mnDrawingTool As enuDrawCommand
    ''' <summary>
    ''' Last signal kind chosen. The four signal menu handlers set it together with the matching
    ''' optSignal image, and InitTBControls starts it at enuDrawLongSignal.
    ''' </summary>
    Dim mnDrawSignal As enuDrawCommand

    Public Overrides ReadOnly Property TBName() As String
        Get
            ' Returns the shared field, so every instance reports the same name, and any
            ' assignment to TOOLBARNAME changes the name for all of them.
            TBName = TOOLBARNAME
        End Get
    End Property

    ''' <summary>
    ''' Sets up the form in a fixed sequence: layout tables for every size and orientation pair,
    ''' per-mode size allowances, the description label, default sub-tools with their icons, then
    ''' transparency colors. The eleven controls appear in the same order in every table, pointer
    ''' first and properties last.
    ''' </summary>
    Public Overrides Sub InitTBControls()
        Dim snButtonWidth As Single = 5.0#

        ' Converts the description label's width into button units. A button spans 2.0 in the
        ' tables below, so the pixel ratio is doubled and then 0.5 is added. Example: a 60-pixel
        ' label and a 24-pixel pointer button give 60 / 24 * 2 + 0.5 = 5.5. The / operator divides
        ' as floating point, so a zero-width pointer button yields Infinity rather than an
        ' exception.
        snButtonWidth = lblDescription.Width / optPointer.Width * 2 + 0.5


        ' Icon-only, horizontal: one row of 2.0 by 2.0 controls. The first coordinate steps by
        ' 2.0, from 0.0 for the pointer to 20.0 for the properties button, so the row spans 22.0.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optPointer, 0.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optSupport, 2.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optTrendLine, 4.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optAlert, 6.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optEights, 8.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optRewardRisk, 10.0#, 0.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optText, 12.0#, 0.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optSignal, 14.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, optDelete, 16.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, chkPriceMagnet, 18.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdProperties, 20.0#, 0.0#, 2.0#, 2.0#)

        ' Icon-only, vertical: the same eleven controls in the same order. Here the second
        ' coordinate steps by 2.0 instead, giving one column 22.0 tall.
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optPointer, 0.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optSupport, 0.0#, 2.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optTrendLine, 0.0#, 4.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optAlert, 0.0#, 6.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optEights, 0.0#, 8.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optRewardRisk, 0.0#, 10.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optText, 0.0#, 12.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optSignal, 0.0#, 14.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, optDelete, 0.0#, 16.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, chkPriceMagnet, 0.0#, 18.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, cmdProperties, 0.0#, 20.0#, 2.0#, 2.0#)

        ' Icon-with-text, horizontal: the label comes first, 0.3 down and 1.7 tall, so its bottom
        ' lines up with the 2.0 buttons, and it is snButtonWidth wide. Every button is then
        ' shifted right by snButtonWidth; with the 5.5 from the example above, the pointer sits at
        ' 5.5 and the properties button at 25.5.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0.0#, 0.3, snButtonWidth, 1.7)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optPointer, snButtonWidth + 0.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optSupport, snButtonWidth + 2.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optTrendLine, snButtonWidth + 4.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optAlert, snButtonWidth + 6.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optEights, snButtonWidth + 8.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optRewardRisk, snButtonWidth + 10.0#, 0.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optText, snButtonWidth + 12.0#, 0.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optSignal, snButtonWidth + 14.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, optDelete, snButtonWidth + 16.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, chkPriceMagnet, snButtonWidth + 18.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdProperties, snButtonWidth + 20.0#, 0.0#, 2.0#, 2.0#)

        ' Icon-with-text, vertical: identical to the icon-only vertical table and has no entry for
        ' lblDescription. In this orientation the label gets no position from this method.
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optPointer, 0.0#, 0.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optSupport, 0.0#, 2.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optTrendLine, 0.0#, 4.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optAlert, 0.0#, 6.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optEights, 0.0#, 8.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optRewardRisk, 0.0#, 10.0#, 2.0#, 2.0#)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optText, 0.0#, 12.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optSignal, 0.0#, 14.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, optDelete, 0.0#, 16.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, chkPriceMagnet, 0.0#, 18.0#, 2.0#, 2.0#)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, cmdProperties, 0.0#, 20.0#, 2.0#, 2.0#)

        'Kill all but the smallest toolbar
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        ' Game mode receives a different allowance string from the real, remote and lab modes,
        ' which all share one.
        moToolBar.Allow(enuMode.GAME_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")

        SetDescriptionLabel(lblDescription)


        ' Default sub-tools for the three grouped buttons whose icons change. Each value must
        ' match the image set just below and the image set by the matching menu handler
        ' (mnuRay_Click, mnuEightsTool_Click, mnuLongSignal_Click); otherwise the icon would show
        ' one tool while a quick click sends another.
        mnTrendline = enuDrawCommand.enuDrawRay
        mnEights = enuDrawCommand.enuDrawEights
        mnDrawSignal = enuDrawCommand.enuDrawLongSignal
        ' Images are fetched from the image lists by key, and the menu handlers use the same keys.
        ' Renaming an image therefore means changing it here and in those handlers.
        optTrendLine.Image = imgTrendline.Images("RayGraphMenu.bmp")
        optEights.Image = imgEights.Images("EightGraphMenu.bmp")
        optSignal.Image = imgSignals.Images("SignalLongGraphMenu.bmp")

        ' RGB builds a Win32 COLORREF, and ColorTranslator.FromWin32 turns it into a Color. Pure
        ' red (255, 0, 0) is passed for the close button and most tool buttons.
        MakeTransparent(cmdClose, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))

        MakeTransparent(optPointer, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))
        MakeTransparent(optSupport, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))
        MakeTransparent(optRewardRisk, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))
        MakeTransparent(optAlert, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))
        MakeTransparent(optText, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))
        MakeTransparent(optDelete, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))
        ' The price magnet checkbox is the only control given magenta (255, 0, 255) instead of
        ' red. optTrendLine, optEights and optSignal are not passed to MakeTransparent; their
        ' images come from the image lists above and in the menu handlers.
        MakeTransparent(chkPriceMagnet, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 255)))
        MakeTransparent(cmdProperties, System.Drawing.ColorTranslator.FromWin32(RGB(255, 0, 0)))

    End Sub

    ''' <summary>
    ''' Enables or disables all eleven drawing controls together and leaves lblDescription and
    ''' cmdClose unchanged. Because cmdProperties is included, this replaces any value set earlier
    ''' through PropertiesButtonEnabled.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        optPointer.Enabled = bEnabled
        optSupport.Enabled = bEnabled
        optTrendLine.Enabled = bEnabled
        optAlert.Enabled = bEnabled
        optEights.Enabled = bEnabled
        optRewardRisk.Enabled = bEnabled
        optText.Enabled = bEnabled
        optSignal.Enabled = bEnabled
        optDelete.Enabled = bEnabled
        chkPriceMagnet.Enabled = bEnabled
        cmdProperties.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Empty override: a resize runs no code of its own in this form.
    ''' </summary>
    Public Overrides Sub ResizeTB()
    End Sub

    ''' <summary>
    ''' Passes straight through to the base. bSkip is ByRef, so whatever the base writes to it
    ''' reaches the caller unchanged.
    ''' </summary>
    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    ''' <summary>
    ''' Empty override: a mode change triggers nothing here. The per-mode Allow calls in
    ''' InitTBControls are made once, during setup.
    ''' </summary>
    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
    End Sub

    ''' <summary>
    ''' Puts the translated caption on the label and the translated help text into each control's
    ''' Tag, passing every string through modLocalize.TL separately. Tag is the only place this form
    ''' stores these texts, so a new button needs its own line here.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        lblDescription.Text = DrasaDex.modLocalize.TL("Drawings:")
        optPointer.Tag = DrasaDex.modLocalize.TL("Reset drawing tools back to pointer.")
        optSupport.Tag = DrasaDex.modLocalize.TL("Draw support/resistance lines.")
        optTrendLine.Tag = DrasaDex.modLocalize.TL("Draw trendlines.")
        optAlert.Tag = DrasaDex.modLocalize.TL("Draw trendline alerts.")
        optEights.Tag = DrasaDex.modLocalize.TL("Draw eights/fibonacci.")
        optRewardRisk.Tag = DrasaDex.modLocalize.TL("Draw reward/risk.")
        optText.Tag = DrasaDex.modLocalize.TL("Draw text.")
        optSignal.Tag = DrasaDex.modLocalize.TL("Draw Signals.")
        optDelete.Tag = DrasaDex.modLocalize.TL("Delete.")
        chkPriceMagnet.Tag = DrasaDex.modLocalize.TL("Snap to price.")
        cmdProperties.Tag = DrasaDex.modLocalize.TL("Edit properties.")
    End Sub

    ''' <summary>
    ''' Sends enuDrawPointer directly. This button and the other single-tool buttons never check
    ''' DrawingTBQuickClick.
    ''' </summary>
    Private Sub optPointer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optPointer.Click
        ' Declared outside the Try so both the When filter and the Catch body can reach it. It
        ' starts empty on every click.
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawPointer)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            ' The When clause runs FilterNativeException in the filter stage, before the stack
            ' unwinds, which is when Marshal.GetExceptionPointers has something to return.
            ' strException goes to the filter and is then appended after the native-stack heading.
            ' If the filter returns False, the exception passes on to the caller. Err.Number and
            ' Err.Description are read from the VB Err object, which the Catch fills from oEx.
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Single-tool button: always sends enuDrawSupport, with the same filtered Catch as
    ''' optPointer_Click.
    ''' </summary>
    Private Sub optSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSupport.Click
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawSupport)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Grouped button. With DrawingTBQuickClick on, it resends mnTrendline: the variant last
    ''' chosen, or the ray default. Otherwise it only opens ctxtMenuTrendline and sends nothing
    ''' until a menu item is chosen. Example: after mnuSegment_Click, a quick click sends
    ''' enuDrawSegment.
    ''' </summary>
    Private Sub optTrendLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTrendLine.Click
        Dim strException As String = String.Empty
        Try
            If goToolBars.DrawingTBQuickClick = True Then
                goToolbarExecute.DrawCommand(mnTrendline)
            Else
                ' The cast requires the sender to be a RadioButton. Any other control throws
                ' InvalidCastException, which then goes through the same When filter.
                Dim ctl As RadioButton = CType(sender, RadioButton)
                ' Point(0, 0) is relative to the button, so the menu opens at the button's
                ' top-left corner.
                ctxtMenuTrendline.Show(ctl, New System.Drawing.Point(0, 0))
            End If
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Single-tool button: always sends enuDrawAlert, whatever the quick-click setting.
    ''' </summary>
    Private Sub optAlert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAlert.Click
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawAlert)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as optTrendLine_Click for the eights group. A quick click resends mnEights
    ''' (enuDrawEights by default); otherwise only ctxtMenuEights opens.
    ''' </summary>
    Private Sub optEights_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optEights.Click
        Dim strException As String = String.Empty
        Try
            If goToolBars.DrawingTBQuickClick = True Then
                goToolbarExecute.DrawCommand(mnEights)
            Else
                Dim ctl As RadioButton = CType(sender, RadioButton)
                ctxtMenuEights.Show(ctl, New System.Drawing.Point(0, 0))
            End If
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Single-tool button: always sends enuDrawRewardRisk.
    ''' </summary>
    Private Sub optRewardRisk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRewardRisk.Click
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawRewardRisk)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub


    ''' <summary>
    ''' Single-tool button: always sends enuDrawText.
    ''' </summary>
    Private Sub optText_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optText.Click
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawText)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub


    ''' <summary>
    ''' Same grouped pattern for signals. mnDrawSignal starts as enuDrawLongSignal and changes only
    ''' through the four signal menu handlers.
    ''' </summary>
    Private Sub optSignal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSignal.Click
        Dim strException As String = String.Empty
        Try
            If goToolBars.DrawingTBQuickClick = True Then
                goToolbarExecute.DrawCommand(mnDrawSignal)
            Else
                Dim ctl As RadioButton = CType(sender, RadioButton)
                ctxtMenuSignals.Show(ctl, New System.Drawing.Point(0, 0))
            End If
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Single-tool button: always sends enuDrawDelete.
    ''' </summary>
    Private Sub optDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles optDelete.Click
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawDelete)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Handles CheckedChanged rather than Click, so enuDrawPriceMagnet is sent on every change of
    ''' chkPriceMagnet.Checked, including changes made in code through PriceMagnet. The command
    ''' carries no on/off value, so whatever receives it sees only that the state changed.
    ''' </summary>
    Private Sub chkMagnet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPriceMagnet.CheckedChanged
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawPriceMagnet)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sends enuDrawProp. Both SyncMenuEnabled and PropertiesButtonEnabled decide whether this
    ''' button can be clicked.
    ''' </summary>
    Private Sub cmdProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProperties.Click
        Dim strException As String = String.Empty
        Try
            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawProp)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Trendline menu choice: swaps the optTrendLine icon, stores the choice in mnTrendline for
    ''' later quick clicks, and sends the command at once. Choosing from the menu therefore both
    ''' selects the tool and starts it.
    ''' </summary>
    Private Sub mnuSegment_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSegment.Click
        Dim strException As String = String.Empty
        Try
            optTrendLine.Image = imgTrendline.Images("SegGraphMenu.bmp")
            ' Stored before the send, so if DrawCommand throws, the new icon and choice stay in
            ' place.
            mnTrendline = enuDrawCommand.enuDrawSegment

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawSegment)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Restores the ray variant, using the same image and command that InitTBControls sets as the
    ''' default.
    ''' </summary>
    Private Sub mnuRay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRay.Click
        Dim strException As String = String.Empty
        Try
            optTrendLine.Image = imgTrendline.Images("RayGraphMenu.bmp")
            mnTrendline = enuDrawCommand.enuDrawRay

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawRay)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Line variant: after this, quick clicks on optTrendLine send enuDrawLine and the button shows
    ''' LineGraphMenu.bmp.
    ''' </summary>
    Private Sub mnuLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLine.Click
        Dim strException As String = String.Empty
        Try
            optTrendLine.Image = imgTrendline.Images("LineGraphMenu.bmp")
            mnTrendline = enuDrawCommand.enuDrawLine

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawLine)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Eights variant; it matches the default set in InitTBControls, so choosing it undoes an
    ''' earlier Fibonacci choice.
    ''' </summary>
    Private Sub mnuEightsTool_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEightsTool.Click
        Dim strException As String = String.Empty
        Try
            optEights.Image = imgEights.Images("EightGraphMenu.bmp")
            mnEights = enuDrawCommand.enuDrawEights

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawEights)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Fibonacci retracement variant: after this, quick clicks on optEights send
    ''' enuDrawFibonacciRetracement and the button shows FibonacciMenu.bmp.
    ''' </summary>
    Private Sub mnuFibonacci_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFibonacci.Click
        Dim strException As String = String.Empty
        Try
            optEights.Image = imgEights.Images("FibonacciMenu.bmp")
            mnEights = enuDrawCommand.enuDrawFibonacciRetracement

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawFibonacciRetracement)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Grouped-button handler for ctxtMenuDrawingTools. With no Handles clause, it runs only for
    ''' controls attached to it by AddHandler. A quick click sends mnDrawingTool, which holds the
    ''' enum's default value until a drawing-tool menu item has been chosen.
    ''' </summary>
    Private Sub optDrawingTools_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strException As String = String.Empty
        Try
            If goToolBars.DrawingTBQuickClick = True Then
                goToolbarExecute.DrawCommand(mnDrawingTool)
            Else
                Dim ctl As RadioButton = CType(sender, RadioButton)
                ctxtMenuDrawingTools.Show(ctl, New System.Drawing.Point(0, 0))
            End If
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub


    ''' <summary>
    ''' Grouped-button handler for ctxtMenuAdvanced. It also has no Handles clause and follows the
    ''' same quick-click rule, resending mnAdvanced.
    ''' </summary>
    Private Sub optAdvanced_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim strException As String = String.Empty
        Try
            If goToolBars.DrawingTBQuickClick = True Then
                goToolbarExecute.DrawCommand(mnAdvanced)
            Else
                Dim ctl As RadioButton = CType(sender, RadioButton)
                ctxtMenuAdvanced.Show(ctl, New System.Drawing.Point(0, 0))
            End If
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub


    ''' <summary>
    ''' The advanced menu handlers only store mnAdvanced and send it. Unlike the trendline, eights
    ''' and signal handlers, they change no button image.
    ''' </summary>
    Private Sub menuPitchfork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles menuPitchfork.Click
        Dim strException As String = String.Empty
        Try
            ' Assigned first and then sent from the field, so this send and a later quick click
            ' use the same value.
            mnAdvanced = enuDrawCommand.enuPitchfork
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Regression channel choice, stored in mnAdvanced in the same way as the pitchfork.
    ''' </summary>
    Private Sub MenuRegression_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRegression.Click
        Dim strException As String = String.Empty
        Try
            mnAdvanced = enuDrawCommand.enuRegressionChannel
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Tirone levels choice, stored in mnAdvanced and sent at once.
    ''' </summary>
    Private Sub MenuTironeLevels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTironeLevels.Click
        Dim strException As String = String.Empty
        Try
            mnAdvanced = enuDrawCommand.enuTironeLevels
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Cycle lines choice, stored in mnAdvanced and sent at once.
    ''' </summary>
    Private Sub MenuCycleLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCycleLines.Click
        Dim strException As String = String.Empty
        Try
            mnAdvanced = enuDrawCommand.enuDrawCycleLines
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub
    ''' <summary>
    ''' Fibonacci extension choice. It is kept in mnAdvanced, separately from mnEights, so it does
    ''' not change what optEights resends.
    ''' </summary>
    Private Sub MenuFibExt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFibExt.Click
        Dim strException As String = String.Empty
        Try
            mnAdvanced = enuDrawCommand.enuDrawFibonacciExt
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Gann fan choice, stored in mnAdvanced and sent at once.
    ''' </summary>
    Private Sub MenuGannFan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuGannFan.Click
        Dim strException As String = String.Empty
        Try
            mnAdvanced = enuDrawCommand.enuGannFan
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub


    ''' <summary>
    ''' The drawing-tool menu handlers follow the advanced pattern but write to mnDrawingTool, which
    ''' optDrawingTools_Click resends on a quick click. No icon is changed.
    ''' </summary>
    Private Sub MenuEllipe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuEllipe.Click
        Dim strException As String = String.Empty
        Try
            mnDrawingTool = enuDrawCommand.enuDrawEllipse
            goToolbarExecute.DrawCommand(mnDrawingTool)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Arc choice, stored in mnDrawingTool and sent at once.
    ''' </summary>
    Private Sub MenuArc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuArc.Click
        Dim strException As String = String.Empty
        Try
            mnDrawingTool = enuDrawCommand.enuDrawArc
            goToolbarExecute.DrawCommand(mnDrawingTool)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Parallel lines choice, stored in mnDrawingTool and sent at once.
    ''' </summary>
    Private Sub MenuParallelLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuParallelLines.Click
        Dim strException As String = String.Empty
        Try
            mnDrawingTool = enuDrawCommand.enuDrawParallelLines
            goToolbarExecute.DrawCommand(mnDrawingTool)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Vertical line choice, stored in mnDrawingTool and sent at once.
    ''' </summary>
    Private Sub MenuVLine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuVLine.Click
        Dim strException As String = String.Empty
        Try
            mnDrawingTool = enuDrawCommand.enuDrawVLine
            goToolbarExecute.DrawCommand(mnDrawingTool)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Arrow choice, stored in mnDrawingTool and sent at once.
    ''' </summary>
    Private Sub MenuArrow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuArrow.Click
        Dim strException As String = String.Empty
        Try
            mnDrawingTool = enuDrawCommand.enuDrawArrow
            goToolbarExecute.DrawCommand(mnDrawingTool)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rectangle choice, stored in mnDrawingTool and sent at once.
    ''' </summary>
    Private Sub MenuRectangle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuRectangle.Click
        Dim strException As String = String.Empty
        Try
            mnDrawingTool = enuDrawCommand.enuDrawRectangle
            goToolbarExecute.DrawCommand(mnDrawingTool)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Placed after the drawing-tool handlers, but it writes mnAdvanced. A Fibonacci arc is
    ''' therefore resent by the advanced button, not by the drawing-tools button.
    ''' </summary>
    Private Sub MenuFibonacciArc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuFibonacciArc.Click
        Dim strException As String = String.Empty
        Try
            mnAdvanced = enuDrawCommand.enuFibonacciArc
            goToolbarExecute.DrawCommand(mnAdvanced)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try
    End Sub

    ''' <summary>
    ''' The signal menu handlers set the optSignal image, store the kind in mnDrawSignal and send it
    ''' at once. Long matches the InitTBControls default.
    ''' </summary>
    Private Sub mnuLongSignal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLongSignal.Click
        Dim strException As String = String.Empty
        Try
            optSignal.Image = imgSignals.Images("SignalLongGraphMenu.bmp")
            mnDrawSignal = enuDrawCommand.enuDrawLongSignal

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawLongSignal)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Short signal: quick clicks on optSignal then send enuDrawShortSignal and the button shows
    ''' SignalShortGraphMenu.bmp.
    ''' </summary>
    Private Sub mnuShortSignal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuShortSignal.Click
        Dim strException As String = String.Empty
        Try
            optSignal.Image = imgSignals.Images("SignalShortGraphMenu.bmp")
            mnDrawSignal = enuDrawCommand.enuDrawShortSignal

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawShortSignal)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reinforcing long signal, following the same image, field and send steps as the other signal
    ''' handlers.
    ''' </summary>
    Private Sub mnuReinfLongSignal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReinfLongSignal.Click
        Dim strException As String = String.Empty
        Try
            optSignal.Image = imgSignals.Images("SignalReinforcingLongGraphMenu.bmp")
            mnDrawSignal = enuDrawCommand.enuDrawReinforcingLongSignal

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawReinforcingLongSignal)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reinforcing short signal, following the same image, field and send steps as the other signal
    ''' handlers.
    ''' </summary>
    Private Sub mnuReinfShortSignal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReinfShortSignal.Click
        Dim strException As String = String.Empty
        Try
            optSignal.Image = imgSignals.Images("SignalReinforcingShortGraphMenu.bmp")
            mnDrawSignal = enuDrawCommand.enuDrawReinforcingShortSignal

            goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawReinforcingShortSignal)
        Catch oEx As Exception When DrasaDex.modOTError.FilterNativeException(Marshal.GetExceptionPointers, strException)
            DrasaDex.modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strException, True)
        End Try

    End Sub

    Friend Property PriceMagnet() As Boolean
        Get
            ' Reads the checkbox directly; no separate field holds the magnet state.
            PriceMagnet = chkPriceMagnet.Checked
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning the value the box already has raises no CheckedChanged and sends nothing.
            ' Assigning a different value sends enuDrawPriceMagnet through chkMagnet_Click.
            chkPriceMagnet.Checked = Value
        End Set
    End Property

    ''' <summary>
    ''' Only affects cmdProperties. A later SyncMenuEnabled call overwrites whatever is set here.
    ''' </summary>
    Friend Property PropertiesButtonEnabled() As Boolean
        Get
            PropertiesButtonEnabled = cmdProperties.Enabled
        End Get
        Set(ByVal Value As Boolean)
            cmdProperties.Enabled = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the toolbar to pointer mode from code. Setting Checked raises CheckedChanged, not
    ''' Click, so optPointer_Click does not run and the command is sent here instead, even when the
    ''' pointer was already checked.
    ''' </summary>
    Friend Sub SwitchToPointer()
        optPointer.Checked = True
        ' Not wrapped in the filtered Try/Catch the click handlers use, so an exception from
        ' DrawCommand reaches the caller.
        goToolbarExecute.DrawCommand(enuDrawCommand.enuDrawPointer)
    End Sub

End Class
