' Builds a Patterns toolbar form: a button that opens pattern editing, plus six check boxes that
' pick a minimum pattern strength (1 to 5) or turn patterns off. InitTBControls lays out the
' controls for each size and orientation, clears the check box captions and hooks PaintIt to draw
' their labels instead. A check box click goes through ChangePower, which redraws the boxes with
' UpdateUI and then passes the level to goToolbarExecute. UpdateUI sets the shared mbUser flag
' while it changes check states, so the CheckedChanged events it raises are ignored rather than
' re-entering ChangePower.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports DrasaDex.modOTError
Imports OTUtility2016
Imports System.Runtime.InteropServices

Friend Class frmTBPatternPower
    Inherits frmTBBase
    'local variable(s) to hold property value(s)
    Private mnPatternPower As enuPatternPower 'local copy
    ''' <summary>
    ''' True only while UpdateUI is setting Checked values. ChangePower reads it to ignore the
    ''' CheckedChanged events those assignments raise.
    ''' </summary>
    Private mbUser As Boolean

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    ''' <summary>
    ''' Positions the controls once for each size and orientation pair. Captions are then cleared
    ''' and PaintIt is hooked up, so the labels come only from custom drawing.
    ''' </summary>
    Public Overrides Sub InitTBControls()
        With Me

            Call SetDescriptionLabel(.lblDescription)

            MakeTransparent(.cmdPatterns, ColorTranslator.FromWin32(vbMagenta))
            MakeTransparent(.cmdPatternsSmall, ColorTranslator.FromWin32(vbMagenta))

            ' layout buttons

            'horiz setup -----------------------------------------

            Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .cmdPatternsSmall, 0, 0, 2, 2)

            ' The six power boxes are placed only when one of the two security flags is set;
            ' otherwise only the patterns button gets a position. Or is not short-circuiting, so
            ' both flags are always read.
            If goSecurity.AuthorizedPatterns Or goSecurity.AuthorizedCPRM3 Then
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .chkPower1, 2, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .chkPower2, 4, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .chkPower3, 6, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .chkPower4, 8, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .chkPower5, 10, 0, 2, 2)
                ' Off gets a wider 2.5 slot in both horizontal layouts, but 2 in the vertical
                ' ones; PaintIt shifts its label to match.
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, .chkPowerOff, 12, 0, 2.5, 2)
            End If

            Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .cmdPatterns, 0, 0, 5.9, 2)

            If goSecurity.AuthorizedPatterns Or goSecurity.AuthorizedCPRM3 Then
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .chkPower1, 6, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .chkPower2, 8, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .chkPower3, 10, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .chkPower4, 12, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .chkPower5, 14, 0, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, .chkPowerOff, 16, 0, 2.5, 2)
            End If

            'vert setup -----------------------------------------
            Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .cmdPatternsSmall, 0, 0, 2, 2)

            If goSecurity.AuthorizedPatterns Or goSecurity.AuthorizedCPRM3 Then
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .chkPower1, 0, 2, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .chkPower2, 0, 4, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .chkPower3, 0, 6, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .chkPower4, 0, 8, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .chkPower5, 0, 10, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, .chkPowerOff, 0, 12, 2, 2)
            End If

            ' The icon-and-text vertical layout reuses cmdPatternsSmall, so both vertical layouts
            ' show the small button rather than cmdPatterns.
            Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .cmdPatternsSmall, 0, 0, 2, 2)

            If goSecurity.AuthorizedPatterns Or goSecurity.AuthorizedCPRM3 Then
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .chkPower1, 0, 2, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .chkPower2, 0, 4, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .chkPower3, 0, 6, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .chkPower4, 0, 8, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .chkPower5, 0, 10, 2, 2)
                Call moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, .chkPowerOff, 0, 12, 2, 2)
            End If

            Call moToolBar.Allow(enuMode.REAL_MODE, "RTB")
            Call moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
            Call moToolBar.Allow(enuMode.GAME_MODE, "TB")
            Call moToolBar.Allow(enuMode.LAB_MODE, "RTB")

            ' Captions are blanked so the default check box text does not overlap the label that
            ' PaintIt draws.
            .chkPower1.Text = ""
            .chkPower2.Text = ""
            .chkPower3.Text = ""
            .chkPower4.Text = ""
            .chkPower5.Text = ""
            .chkPowerOff.Text = ""

            AddHandler .chkPower1.Paint, AddressOf PaintIt
            AddHandler .chkPower2.Paint, AddressOf PaintIt
            AddHandler .chkPower3.Paint, AddressOf PaintIt
            AddHandler .chkPower4.Paint, AddressOf PaintIt
            AddHandler .chkPower5.Paint, AddressOf PaintIt
            AddHandler .chkPowerOff.Paint, AddressOf PaintIt

        End With
    End Sub

    ''' <summary>
    ''' Shared Paint handler for the six power boxes. It chooses the label and drawing point by
    ''' matching the sender, and returns early for any other control. The label is drawn in black,
    ''' 8-point bold, using the form's font name.
    ''' </summary>
    Private Sub PaintIt(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim sNativeException As String = String.Empty

        Try
            Dim sText As String
            Dim bVert As Boolean
            Dim oFont As Font
            Dim oSF As StringFormat
            Dim oPT As PointF

            Select Case True
                Case sender Is Me.chkPower1
                    sText = "1"
                    oPT = New PointF(6, 5)
                Case sender Is Me.chkPower2
                    sText = "2"
                    oPT = New PointF(6, 5)
                Case sender Is Me.chkPower3
                    sText = "3"
                    oPT = New PointF(6, 5)
                Case sender Is Me.chkPower4
                    sText = "4"
                    oPT = New PointF(6, 5)
                Case sender Is Me.chkPower5
                    sText = "5"
                    oPT = New PointF(6, 5)
                Case sender Is Me.chkPowerOff
                    sText = "Off"
                    ' The orientation test is skipped when moToolBar is Nothing, and the label
                    ' then uses the horizontal offset. Vertical gives x = 1.5 instead of 5, which
                    ' suits the narrower width-2 vertical slot for "Off".
                    bVert = (Not (moToolBar Is Nothing)) AndAlso (moToolBar.Orientation = enuTB_Orientation.TB_VERT)
                    oPT = New PointF(TIIf(bVert, 1.5, 5), 5)
                Case Else
                    Exit Sub
            End Select


            ' NoWrap keeps "Off" on one line even when the narrow vertical slot cannot fit it at
            ' the normal spacing.
            oSF = New StringFormat(StringFormatFlags.NoWrap)
            oFont = New Font(Me.Font.Name, 8, FontStyle.Bold)

            e.Graphics.DrawString(sText, oFont, Brushes.Black, oPT, oSF)

            oFont.Dispose()
            oSF.Dispose()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables only the six power boxes. The two patterns buttons are left as they are.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        With Me
            .chkPowerOff.Enabled = bEnabled
            .chkPower1.Enabled = bEnabled
            .chkPower2.Enabled = bEnabled
            .chkPower3.Enabled = bEnabled
            .chkPower4.Enabled = bEnabled
            .chkPower5.Enabled = bEnabled
        End With
    End Sub

    Public Overrides Sub ResizeTB()

    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)


    End Sub

    ''' <summary>
    ''' Each tooltip text matches the cascade in UpdateUI. Level n also checks every box above n, so
    ''' 1 means all patterns and 5 means only strength 5.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        With Me
            .chkPower1.Tag = TL("Display all patterns.")
            .chkPower2.Tag = TL("Display patterns with a strength of 2 and higher.")
            .chkPower3.Tag = TL("Display patterns with a strength of 3 and higher.")
            .chkPower4.Tag = TL("Display patterns with a strength of 4 and higher.")
            .chkPower5.Tag = TL("Display patterns with a strength of 5.")
            .chkPowerOff.Tag = TL("Hide all patterns.")
        End With
    End Sub

    ''' <summary>
    ''' Setting this property only redraws the boxes through UpdateUI. Unlike a click, it does not
    ''' call PatternsSetPower, so it suits syncing the toolbar to a level already set elsewhere.
    ''' </summary>
    Friend Property PatternPower() As enuPatternPower
        Get
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: Debug.Print X.PatternPower
            PatternPower = mnPatternPower
        End Get
        Set(ByVal Value As enuPatternPower)
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: X.PatternPower = 5
            UpdateUI(Value)
        End Set
    End Property

    Private Sub cmdPatterns_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatterns.Click
        Dim sNativeException As String = String.Empty

        Try


            ' Both patterns buttons run the same PatternsEdit action; only their layout differs.
            goToolbarExecute.PatternsEdit()

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub cmdPatternsSmall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPatternsSmall.Click
        Dim sNativeException As String = String.Empty

        Try
            goToolbarExecute.PatternsEdit()
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking any power box routes here, whether it becomes checked or unchecked. Unchecking an
    ''' already checked box still calls ChangePower with that box's level, and UpdateUI then checks
    ''' it again.
    ''' </summary>
    Private Sub chkPower1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPower1.CheckedChanged
        Dim sNativeException As String = String.Empty

        Try

            ChangePower(enuPatternPower.enuPatternPower1)


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub chkPower2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPower2.CheckedChanged
        Dim sNativeException As String = String.Empty

        Try

            ChangePower(enuPatternPower.enuPatternPower2)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub chkPower3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPower3.CheckedChanged
        Dim sNativeException As String = String.Empty

        Try

            ChangePower(enuPatternPower.enuPatternPower3)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub chkPower4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPower4.CheckedChanged
        Dim sNativeException As String = String.Empty

        Try

            ChangePower(enuPatternPower.enuPatternPower4)


        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub chkPower5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPower5.CheckedChanged
        Dim sNativeException As String = String.Empty

        Try

            ChangePower(enuPatternPower.enuPatternPower5)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    Private Sub chkPowerOff_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPowerOff.CheckedChanged
        Dim sNativeException As String = String.Empty

        Try

            ChangePower(enuPatternPower.enuPatternPowerOff)

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers, sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeException, True)
        End Try
    End Sub

    ''' <summary>
    ''' Ignores events raised while UpdateUI is changing check states. The UI is updated before the
    ''' new level is sent to goToolbarExecute.
    ''' </summary>
    Private Sub ChangePower(ByVal nPatternPower As enuPatternPower)

        If mbUser Then Exit Sub

        UpdateUI(nPatternPower)
        goToolbarExecute.PatternsSetPower(nPatternPower)

    End Sub

    ''' <summary>
    ''' Applies a level to all six boxes as a cascade. For example, with level 3: Off false, 1
    ''' false, 2 false, 3 true, then 4 is true because 3 is checked, and 5 is true because 4 is.
    ''' With level 1, boxes 1 to 5 are all checked. With Off, only Off is checked, since no box
    ''' chains from it.
    ''' </summary>
    Private Sub UpdateUI(ByVal nPatternPower As enuPatternPower)

        mnPatternPower = nPatternPower

        Try
            ' Every Checked assignment below can raise CheckedChanged. Without this flag, each one
            ' would call ChangePower again, re-enter UpdateUI and repeat the PatternsSetPower
            ' call.
            mbUser = True

            ' Off is never included in the cascade, so enuPatternPowerOff leaves only Off checked.
            chkPowerOff.Checked = (nPatternPower = enuPatternPower.enuPatternPowerOff)
            ' The order matters: each box from 2 up reads the Checked value of the box before it,
            ' as just assigned, so 1 must be set first.
            chkPower1.Checked = (nPatternPower = enuPatternPower.enuPatternPower1)

            chkPower2.Checked = (nPatternPower = enuPatternPower.enuPatternPower2) Or chkPower1.Checked
            chkPower3.Checked = (nPatternPower = enuPatternPower.enuPatternPower3) Or chkPower2.Checked
            chkPower4.Checked = (nPatternPower = enuPatternPower.enuPatternPower4) Or chkPower3.Checked
            chkPower5.Checked = (nPatternPower = enuPatternPower.enuPatternPower5) Or chkPower4.Checked

        Finally
            ' Cleared in Finally so a failed assignment cannot leave clicks ignored for good.
            mbUser = False
        End Try

        Call HideFocus()

        ' Forces an immediate repaint of every box so PaintIt redraws the labels over the new
        ' check states.
        chkPowerOff.Refresh()
        chkPower5.Refresh()
        chkPower4.Refresh()
        chkPower3.Refresh()
        chkPower2.Refresh()
        chkPower1.Refresh()
    End Sub

    ''' <summary>
    ''' Shared name returned by TBName; the same value is used for every instance.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Patterns"
End Class
