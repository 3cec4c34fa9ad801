' Toolbar of five option buttons that set how much history a chart shows: 3, 6, 9 or 12 units, or
' all. Each button's CheckedChanged handler passes its count (or -1 for All) to
' modMain.goToolbarExecute.ChartMonths. The shared mbUser flag blocks re-entry, so check changes
' made while a command runs, or made by ChartMonthsReset, send nothing. SetTimeFrame sets
' mbMinute, which switches the labels from months to bar counts (50, 100, 200, 300). PaintIt reads
' mbMinute when it draws each button's label, so InitTBControls must run first to blank the text
' and hook PaintIt.
Imports DrasaDex
Imports DrasaDex.modLocalize
Imports OTUtility2016.CPeriod
Imports OTUtility2016.modUtility
Imports DrasaDex.modOTError

Friend Class frmTBChartMonths
    Inherits frmTBBase

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returned by TBName as this toolbar's name; being Shared, every instance reports the same
    ''' value.
    ''' </summary>
    Friend Shared TOOLBARNAME As String = "Chart Months"

    Public Overrides ReadOnly Property TBName() As String
        Get
            Return TOOLBARNAME
        End Get
    End Property

    Public Overrides Sub InitTBControls()
        optAll.Font = New Font("Microsoft Sans Serif", 8.0!, FontStyle.Bold)

        ' In horizontal layouts the buttons step along the first coordinate (0, 2, 4, 6, 8), in
        ' vertical ones along the second, each taking a 2 by 2 cell; with text, the horizontal row
        ' gives lblDescription the first 4 units, so the buttons start at 4.
        With moToolBar
            ' ICON ONLY
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.opt3, 0, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.opt6, 2, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.opt9, 4, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.opt12, 6, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_HORIZ, Me.optAll, 8, 0, 2, 2)

            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.opt3, 0, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.opt6, 0, 2, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.opt9, 0, 4, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.opt12, 0, 6, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_ONLY, enuTB_Orientation.TB_VERT, Me.optAll, 0, 8, 2, 2)

            ' Text

            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.lblDescription, 0, 0, 4, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.opt3, 4, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.opt6, 6, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.opt9, 8, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.opt12, 10, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_HORIZ, Me.optAll, 12, 0, 2, 2)

            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.opt3, 0, 0, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.opt6, 0, 2, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.opt9, 0, 4, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.opt12, 0, 6, 2, 2)
            .SetPos(enuTB_Size.TB_ICON_TEXT, enuTB_Orientation.TB_VERT, Me.optAll, 0, 8, 2, 2)

            ' Game mode gets "TB" while the other listed modes get "RTB".
            .Allow(enuMode.REAL_MODE, "RTB")
            .Allow(enuMode.REMOTE_MODE, "RTB")
            .Allow(enuMode.GAME_MODE, "TB")
            .Allow(enuMode.LAB_MODE, "RTB")
            .Allow(enuMode.AUTO_MODE, "RTB")
            .Allow(enuMode.SIMULATION_MODE, "RTB")
        End With

        SetDescriptionLabel(lblDescription)

        'we paint the whole thing here
        opt3.Text = ""
        opt6.Text = ""
        opt9.Text = ""
        opt12.Text = ""
        optAll.Text = ""
        ' With Text blanked, the label comes only from PaintIt, so it can change with mbMinute
        ' without rewriting Text.
        AddHandler opt3.Paint, AddressOf PaintIt
        AddHandler opt6.Paint, AddressOf PaintIt
        AddHandler opt9.Paint, AddressOf PaintIt
        AddHandler opt12.Paint, AddressOf PaintIt
        AddHandler optAll.Paint, AddressOf PaintIt
    End Sub

    ''' <summary>
    ''' All five buttons are enabled or disabled together.
    ''' </summary>
    Public Overrides Sub SyncMenuEnabled(ByVal bEnabled As Boolean)
        opt3.Enabled = bEnabled
        opt6.Enabled = bEnabled
        opt9.Enabled = bEnabled
        opt12.Enabled = bEnabled
        optAll.Enabled = bEnabled
    End Sub

    ''' <summary>
    ''' Empty override: nothing in this toolbar reacts to a resize.
    ''' </summary>
    Public Overrides Sub ResizeTB()
    End Sub

    Public Overrides Sub HideControl(ByVal oCtrl As Control, ByRef bSkip As Boolean)
        MyBase.HideControl(oCtrl, bSkip)
        'Special control hides can be done here
    End Sub

    ''' <summary>
    ''' Empty override: a mode change needs no work here.
    ''' </summary>
    Public Overrides Sub ModeChange(ByVal nMode As enuMode)
    End Sub

    Protected Overrides Sub TranslateForm()
        lblDescription.Text = TL("Chart\nPeriods")
    End Sub

    ''' <summary>
    ''' Draws the label on top of each button at y = 5, with an x offset that moves left as the
    ''' label widens. For example, with mbMinute True opt6 shows "100" at x -0.5 in 7.5 pt; with it
    ''' False it shows "6" at x 6 in 8 pt.
    ''' </summary>
    Private Sub PaintIt(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim sNativeInfo As String = String.Empty
        Try
            Dim oFont As Font
            Dim sFmt As StringFormat
            Dim oPoint As PointF
            Dim sLabel As String

            With e.Graphics
                ' Select Case True tests each sender in turn and takes the first match; a sender
                ' that isn't one of the five buttons exits without drawing.
                Select Case True
                    Case sender Is opt3
                        sLabel = TIIf(mbMinute, "50", "3")
                        oPoint = New PointF(TIIf(mbMinute, 4, 6), 5)
                    Case sender Is opt6
                        sLabel = TIIf(mbMinute, "100", "6")
                        oPoint = New PointF(TIIf(mbMinute, -0.5F, 6.0F), 5)
                    Case sender Is opt9
                        sLabel = TIIf(mbMinute, "200", "9")
                        oPoint = New PointF(TIIf(mbMinute, 0, 6), 5)
                    Case sender Is opt12
                        sLabel = TIIf(mbMinute, "300", "12")
                        oPoint = New PointF(TIIf(mbMinute, 0, 2), 5)
                    Case sender Is optAll
                        sLabel = "All"
                        oPoint = New PointF(TIIf(mbMinute, 3, 2), 5)
                    Case Else
                        Exit Sub
                End Select
                sFmt = New StringFormat(StringFormatFlags.NoWrap)
                ' Uses the form's Font name in bold, a little smaller for intraday labels, and is
                ' disposed after the draw.
                oFont = New Drawing.Font(Font.Name, TIIf(mbMinute, 7.5F, 8.0F), FontStyle.Bold)

                .DrawString(sLabel, oFont, Brushes.Black, oPoint, sFmt)
                oFont.Dispose()
                sFmt.Dispose()
            End With
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Unchecking also raises CheckedChanged, so only the newly checked button goes on. mbUser
    ''' stays True during ChartMonths, so any check changes it causes return at once. The Finally
    ''' clears the flag even if the call throws.
    ''' </summary>
    Private Sub opt3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt3.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            If mbUser OrElse Not opt3.Checked Then Exit Sub
            Try
                mbUser = True
                modMain.goToolbarExecute.ChartMonths(3)
            Finally
                mbUser = False
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as opt3, sending 6.
    ''' </summary>
    Private Sub opt6_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt6.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            If mbUser OrElse Not opt6.Checked Then Exit Sub
            Try
                mbUser = True
                modMain.goToolbarExecute.ChartMonths(6)
            Finally
                mbUser = False
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as opt3, sending 9.
    ''' </summary>
    Private Sub opt9_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt9.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            If mbUser OrElse Not opt9.Checked Then Exit Sub
            Try
                mbUser = True
                modMain.goToolbarExecute.ChartMonths(9)
            Finally
                mbUser = False
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as opt3, sending 12.
    ''' </summary>
    Private Sub opt12_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles opt12.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            If mbUser OrElse Not opt12.Checked Then Exit Sub
            Try
                mbUser = True
                modMain.goToolbarExecute.ChartMonths(12)
            Finally
                mbUser = False
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as opt3, but sends -1 for the All choice.
    ''' </summary>
    Private Sub optAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAll.CheckedChanged
        Dim sNativeInfo As String = String.Empty
        Try
            If mbUser OrElse Not optAll.Checked Then Exit Sub
            Try
                mbUser = True
                modMain.goToolbarExecute.ChartMonths(-1)
            Finally
                mbUser = False
            End Try
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, True)
        End Try
    End Sub
    ''' <summary>
    ''' True while a ChartMonths command or a reset is running; the handlers and ChartMonthsReset
    ''' check it to avoid recursion.
    ''' </summary>
    Private mbUser As Boolean
    ''' <summary>
    ''' True for intraday or non-time-based periodicities; it picks bar counts over months in the
    ''' Tags, the painted labels and the label font size.
    ''' </summary>
    Private mbMinute As Boolean
    Public Sub SetTimeFrame(ByVal nPeriodicity As enuPeriodicity)
        ' A Static local in an instance method keeps its value per instance between calls. It
        ' starts at the enum's zero value, so a first call with that value returns early and
        ' leaves mbMinute False.
        Static nLastPeriodicity As enuPeriodicity
        If nLastPeriodicity = nPeriodicity Then Exit Sub
        nLastPeriodicity = nPeriodicity
        ' For example, an intraday periodicity sets mbMinute True, so opt3 gets the Tag "Display
        ' 50 bars" and paints "50".
        mbMinute = IsIntradayPeriodicity(nPeriodicity) OrElse IsNonTimeBased(nPeriodicity)
        opt3.Tag = CStr(IIf(mbMinute, "Display 50 bars", "Display 3 Months"))
        opt6.Tag = CStr(IIf(mbMinute, "Display 100 bars", "Display 6 Months"))
        opt9.Tag = CStr(IIf(mbMinute, "Display 200 bars", "Display 9 Months"))
        opt12.Tag = CStr(IIf(mbMinute, "Display 300 bars", "Display 12 Months"))
        ' Refresh forces a repaint so PaintIt redraws with the new mbMinute; optAll's Tag is left
        ' as it was.
        opt3.Refresh()
        opt6.Refresh()
        opt9.Refresh()
        opt12.Refresh()
    End Sub
    ''' <summary>
    ''' Unchecks every button while mbUser is held, so the handlers return early and send no
    ''' command. If a command is already in progress, the reset is skipped and the current selection
    ''' stays checked.
    ''' </summary>
    Friend Sub ChartMonthsReset()
        If mbUser Then Exit Sub
        Try
            mbUser = True
            opt3.Checked = False
            opt6.Checked = False
            opt9.Checked = False
            opt12.Checked = False
            optAll.Checked = False
        Finally
            mbUser = False
        End Try
    End Sub

End Class
