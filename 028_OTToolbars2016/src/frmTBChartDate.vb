' A toolbar that lets the user set the chart date by typing a date into a modal input dialog or by
' moving a horizontal or vertical scroll bar whose integer position is the TBO. Outside code calls
' Initialize to set the scroll range, then SetTBO to push the current position and date text. Both
' set mbUser so that the control changes they cause are not reported back to goToolbarExecute.
' When the user moves either bar, the new value is reported along with whether it is at the
' maximum. A typed date is sent together with the horizontal bar's value and range. Large scroll
' steps are widened by 14 and kept within the range.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

Friend Class frmTBChartDate
    Inherits OTToolbars2016.frmTBBase
    ''' <summary>
    ''' TBName returns this shared name. Because it is Friend Shared, other code in the assembly can
    ''' read or change it without an instance.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Chart Date"
    ''' <summary>
    ''' True only while Initialize or SetTBO are setting control values. Every handler exits early
    ''' while it is set, so only user-driven changes reach goToolbarExecute.
    ''' </summary>
    Private mbUser As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property
    ''' <summary>
    ''' Registers a grid position for each size and orientation. With icon and text, the button and
    ''' horizontal bar move three columns right to make room for the description label. Vertical
    ''' layouts place only vscDate.
    ''' </summary>
    Public Overrides Sub InitTBControls()

        SetDescriptionLabel(lblDescription)

        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, cmdDate, 0, 0, 10, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.hscDate, 10, 0, 10, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.vscDate, 0, 0, 2, 10)

        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, lblDescription, 0, 0, 4, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, cmdDate, 3, 0, 10, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.hscDate, 13, 0, 10, 2)
        moToolBar.SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.vscDate, 0, 0, 2, 10)

        ' GAME_MODE gets a different flag string from the other five modes.
        moToolBar.Allow(enuMode.REAL_MODE, "RTB")
        moToolBar.Allow(enuMode.REMOTE_MODE, "RTB")
        moToolBar.Allow(enuMode.GAME_MODE, "TB")
        moToolBar.Allow(enuMode.LAB_MODE, "RTB")
        moToolBar.Allow(enuMode.AUTO_MODE, "RTB")
        moToolBar.Allow(enuMode.SIMULATION_MODE, "RTB")

    End Sub
    ''' <summary>
    ''' Enables or disables the three input controls together. The description label is not changed.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)

        Me.cmdDate.Enabled = bEnabled
        Me.hscDate.Enabled = bEnabled
        Me.vscDate.Enabled = bEnabled

    End Sub

    Public Overrides Sub ResizeTB()
        '---------------------------------------------------------------------------------------
        ' procedure : ResizeTB
        '---------------------------------------------------------------------------------------


    End Sub


    Public Overrides Sub HideControl(ByVal oCtrl As System.Windows.Forms.Control, ByRef bSkip As Boolean)
        '---------------------------------------------------------------------------------------
        ' procedure : HideControl
        '---------------------------------------------------------------------------------------
        MyBase.HideControl(oCtrl, bSkip)


    End Sub

    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
        '---------------------------------------------------------------------------------------
        ' procedure : ModeChange
        '---------------------------------------------------------------------------------------


    End Sub

    Protected Overrides Sub TranslateForm()


        Me.lblDescription.Text = TL("Chart\nDate")

        ' All three controls share the same translated prompt in their Tag.
        Me.cmdDate.Tag = TL("Select the chart date.")
        Me.hscDate.Tag = TL("Select the chart date.")
        Me.vscDate.Tag = TL("Select the chart date.")

    End Sub

    ''' <summary>
    ''' Gives both bars the same bounds so they cover the same positions. Any ValueChanged raised
    ''' while the range changes is ignored because mbUser is set.
    ''' </summary>
    Public Sub Initialize(ByVal nTBOMin As Integer, ByVal nTBOMax As Integer)
        '---------------------------------------------------------------------------------------
        ' procedure : Initialize
        '---------------------------------------------------------------------------------------

        mbUser = True

        Me.hscDate.Minimum = nTBOMin
        Me.hscDate.Maximum = nTBOMax
        Me.vscDate.Minimum = nTBOMin
        Me.vscDate.Maximum = nTBOMax

        mbUser = False


    End Sub
    ''' <summary>
    ''' nTBO must lie within the range from Initialize, or the ScrollBar.Value setter throws.
    ''' Setting both bars keeps them in step. Refresh repaints the new date text at once rather than
    ''' waiting for the next paint.
    ''' </summary>
    Public Sub SetTBO(ByVal nTBO As Integer, ByVal sDate As String)
        '---------------------------------------------------------------------------------------
        ' procedure : SetTBO
        '---------------------------------------------------------------------------------------

        mbUser = True

        Me.hscDate.Value = nTBO
        Me.vscDate.Value = nTBO
        Me.cmdDate.Text = sDate
        Me.cmdDate.Refresh()

        mbUser = False


    End Sub

    ''' <summary>
    ''' Reads only the horizontal bar. For example, with range 0..100 and value 100 it returns True.
    ''' </summary>
    Public Function IsAtMaximum() As Boolean
        '---------------------------------------------------------------------------------------
        ' procedure : IsAtMaximum
        '---------------------------------------------------------------------------------------

        Return (Me.hscDate.Value = Me.hscDate.Maximum)

    End Function

    ''' <summary>
    ''' Opens the input dialog pre-filled with the current date text. Cancel or empty input ends
    ''' quietly, and unparseable input shows a warning. A valid date is passed on with the
    ''' horizontal bar's position and range.
    ''' </summary>
    Private Sub cmdDate_Click(sender As System.Object, e As System.EventArgs) Handles cmdDate.Click
        '---------------------------------------------------------------------------------------
        ' procedure : cmdDate_Click
        '---------------------------------------------------------------------------------------
        Dim sMessage As String = String.Empty

        Try

            Dim sNewDate As String
            Dim dNewDate As Date
            Dim objDateForm As New frmUserInput

            HideFocus()

            objDateForm.Initialize(TL("Chart Date"), TL("Date:"), Me.cmdDate.Text)
            ' Puts the dialog directly above the toolbar: its top is the toolbar's top minus the
            ' dialog's height.
            objDateForm.Location = New Point(Me.Left, Me.Top - objDateForm.Height)

            If objDateForm.ShowDialog() <> DialogResult.OK Then
                objDateForm.Dispose()
                Exit Sub
            End If

            sNewDate = objDateForm.GetData()
            objDateForm.Close()
            objDateForm.Dispose()
            objDateForm = Nothing

            ' An empty entry is treated like a cancel, with no message.
            If sNewDate.Length = 0 Then
                Exit Sub
            End If

            If Not IsDate(sNewDate) Then
                MsgBox(TL("Please enter a valid date"), MsgBoxStyle.Exclamation, TL("Invalid value"))
                Exit Sub
            End If

            ' The string is converted implicitly to Date; IsDate has already accepted it.
            dNewDate = sNewDate

            goToolbarExecute.ChartDateSetDate(dNewDate, Me.hscDate.Value, Me.hscDate.Minimum, Me.hscDate.Maximum)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMessage)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMessage, True)
        End Try

    End Sub

    ''' <summary>
    ''' Reports user moves of the horizontal bar. Values set during Initialize or SetTBO are
    ''' skipped.
    ''' </summary>
    Private Sub hscDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hscDate.ValueChanged
        '---------------------------------------------------------------------------------------
        ' procedure : hscDate_ValueChanged
        '---------------------------------------------------------------------------------------
        Dim sMessage As String = String.Empty

        Try

            If mbUser Then
                Exit Sub
            End If


            ' The second argument flags the last position. For example, with range 0..500 and
            ' value 500 it is True.
            goToolbarExecute.ChartDateSetTBO(Me.hscDate.Value, Me.hscDate.Value = Me.hscDate.Maximum)


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMessage)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMessage, True)
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors the horizontal handler but uses only the vertical bar's own value and maximum.
    ''' </summary>
    Private Sub vscDate_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles vscDate.ValueChanged
        '---------------------------------------------------------------------------------------
        ' procedure : vscDate_ValueChanged
        '---------------------------------------------------------------------------------------
        Dim sMessage As String = String.Empty

        Try

            If mbUser Then
                Exit Sub
            End If


            goToolbarExecute.ChartDateSetTBO(Me.vscDate.Value, Me.vscDate.Value = Me.vscDate.Maximum)


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMessage)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMessage, True)
        End Try

    End Sub

    ''' <summary>
    ''' Scroll is raised before the bar takes e.NewValue, so LargeScroll can change where the bar
    ''' lands.
    ''' </summary>
    Private Sub hscDate_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles hscDate.Scroll
        '---------------------------------------------------------------------------------------
        ' procedure : hscDate_Scroll
        '---------------------------------------------------------------------------------------
        Dim sMessage As String = String.Empty

        Try

            LargeScroll(e, Me.hscDate.Minimum, Me.hscDate.Maximum)


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMessage)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMessage, True)
        End Try

    End Sub
    Private Sub vscDate_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles vscDate.Scroll
        '---------------------------------------------------------------------------------------
        ' procedure : vscDate_Scroll
        '---------------------------------------------------------------------------------------
        Dim sMessage As String = String.Empty

        Try

            LargeScroll(e, Me.vscDate.Minimum, Me.vscDate.Maximum)


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMessage)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMessage, True)
        End Try


    End Sub

    ''' <summary>
    ''' Changes e.NewValue in place for page-style scrolling only. NewValue already includes the
    ''' bar's own large step, and 14 more is added or subtracted. Other scroll types pass through
    ''' unchanged.
    ''' </summary>
    Private Sub LargeScroll(ByVal e As System.Windows.Forms.ScrollEventArgs, ByVal nMinimum As Integer, ByVal nMaximum As Integer)
        '---------------------------------------------------------------------------------------
        ' procedure : LargeScroll
        '---------------------------------------------------------------------------------------
        Dim sMessage As String = String.Empty

        Try

            If mbUser Then
                Exit Sub
            End If

            Select Case e.Type

                Case ScrollEventType.LargeDecrement

                    ' Clamps to the minimum instead of going below it. For example, NewValue 10
                    ' with minimum 0 gives 10 - 14 = -4, so NewValue becomes 0.
                    If (e.NewValue - 14) < nMinimum Then
                        e.NewValue = nMinimum
                        Exit Sub
                    End If

                    ' For example, NewValue 40 becomes 26.
                    e.NewValue -= 14

                Case ScrollEventType.LargeIncrement

                    ' For example, NewValue 495 with maximum 500 would reach 509, so NewValue
                    ' becomes 500.
                    If (e.NewValue + 14) > nMaximum Then
                        e.NewValue = nMaximum
                        Exit Sub
                    End If

                    e.NewValue += 14


            End Select


        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sMessage)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMessage, True)
        End Try

    End Sub

End Class
