' Dialog that edits the line style, width and color of a chart drawing object behind IOTGraph,
' plus options that apply only to some drawing types. Initialize stores the graph and the picture,
' then ReadSettings copies the object's properties into the controls and reshapes the form for the
' graph type. OK and Apply validate with CheckInput. WriteSettings then pushes control values back
' through SetGraphSettings and compares byte snapshots from GetSettings taken before and after, to
' decide whether the picture must be told and redrawn. Set As Default writes the same control
' values into a new object of the matching class and passes its settings to the picture as the
' default for that type. TranslateForm and ReadSettings both read moGraph, so Initialize must have
' run before either of them.
Imports DrasaDex

Friend Class frmTrendLineSet
    Inherits DrasaDex.frmBase


    ''' <summary>
    ''' The drawing object being edited. Properties are read from it on load and written back to it
    ''' on OK or Apply.
    ''' </summary>
    Private moGraph As DrasaDex.IOTGraph
    ''' <summary>
    ''' Receives GraphChange and Refresh after an edit that changed something, and
    ''' SetDefaultSettings from the Set As Default button.
    ''' </summary>
    Private moPicture As DrasaDex.IOTPicture
    ''' <summary>
    ''' True only after WriteSettings finds that the settings bytes differ. It is cleared by the
    ''' constructor, by Initialize and at the start of each WriteSettings, and callers read it
    ''' through SettingsChanged.
    ''' </summary>
    Private mbSettingsChanged As Boolean

    ''' <summary>
    ''' The combo index is written directly as the style property by SetGraphSettings and read back
    ''' by ReadSettings, so the order of these five entries defines the stored style numbers.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Listenfeldelemente hinzufügen
        cboStyle.Items.Add("Solid")
        cboStyle.Items.Add("Dash")
        cboStyle.Items.Add("Dot")
        cboStyle.Items.Add("Dash Dot")
        cboStyle.Items.Add("Dash Dot Dot")
        cboStyle.SelectedIndex = 0

        ' Blue is only a placeholder color until ReadSettings replaces it with the graph's own
        ' color.
        txtColor.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 255))
        mbSettingsChanged = False

    End Sub

    Protected Overrides Sub InitializeNSComponents()

    End Sub

    ''' <summary>
    ''' TranslateForm reads moGraph.Type to choose between reward-risk and eights captions, so it
    ''' needs Initialize to have set moGraph first.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        fraLine.Text = DrasaDex.modLocalize.TL("Line Properties")
        lblColor.Text = DrasaDex.modLocalize.TL("Color:")
        cmdChangeColor.Text = DrasaDex.modLocalize.TL("&Change...")
        lblWidth.Text = DrasaDex.modLocalize.TL("&Width:")
        chkAlert.Text = DrasaDex.modLocalize.TL("A&lert Line")
        lblStyle.Text = DrasaDex.modLocalize.TL("&Style:")
        If moGraph.Type = DrasaDex.enuGraphType.enuGraphTypeRewardRisk Then
            fraEights.Text = DrasaDex.modLocalize.TL("Reward Risk Properties")
            lblDivideBy.Text = DrasaDex.modLocalize.TL("&Reward Risk Ratio:")
        Else
            fraEights.Text = DrasaDex.modLocalize.TL("Eights Properties")
            lblDivideBy.Text = DrasaDex.modLocalize.TL("&Divide By:")
        End If
        chkPriceLabels.Text = DrasaDex.modLocalize.TL("Show &Price Labels")
        optExtendLinesToLastBar.Text = DrasaDex.modLocalize.TL("&Extend Lines to Last Bar")
        optExtendLinesBy.Text = DrasaDex.modLocalize.TL("E&xtend Lines By")
        lblBars.Text = DrasaDex.modLocalize.TL("bars")
        cmdOK.Text = DrasaDex.modLocalize.TL("OK")
        cmdCancel.Text = DrasaDex.modLocalize.TL("Cancel")
        cmdApply.Text = DrasaDex.modLocalize.TL("Appl&y")
        cmdSetAsDefault.Text = DrasaDex.modLocalize.TL("Set As &Default")

    End Sub

    Public ReadOnly Property SettingsChanged() As Boolean

        Get
            SettingsChanged = mbSettingsChanged
        End Get
    End Property

    ''' <summary>
    ''' Both arguments are only stored. ReadSettings fills the controls, and the flag is then
    ''' cleared so that a freshly opened dialog reports no change until WriteSettings runs.
    ''' </summary>
    Public Sub Initialize(ByRef oGraph As DrasaDex.IOTGraph, ByRef oPicture As DrasaDex.IOTPicture)

        moGraph = oGraph
        moPicture = oPicture
        ReadSettings()
        mbSettingsChanged = False

    End Sub

    ''' <summary>
    ''' Uses three property-index layouts for color, style and width. Pitchfork and Fibonacci
    ''' extension use 0 = width, 1 = color, 2 = style. Outside range uses 0 = style, 1 = width, 2 =
    ''' color. All other types use enuTrendlineProp. SetGraphSettings must use the same layouts.
    ''' </summary>
    Private Sub ReadSettings()

        If moGraph.Type = DrasaDex.enuGraphType.enuGraphTypePitchfork OrElse moGraph.Type = DrasaDex.enuGraphType.enuGraphTypeFibonacciExt Then
            ' The mask drops the top byte that SetGraphSettings sets with Or &HFF000000. For
            ' example, blue stored as &HFFFF0000 is read back as OLE &HFF0000, which FromOle turns
            ' into RGB(0, 0, 255).
            txtColor.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(moGraph.GetProperties(1)) And &HFFFFFF)
            cboStyle.SelectedIndex = moGraph.GetProperties(2)
            UdLineWidth.Value = CDec(moGraph.GetProperties(0))
            lblSlash.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
            lblDivisor.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
        ElseIf moGraph.Type = enuGraphType.enuGraphTypeOutsideRange Then
            txtColor.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(moGraph.GetProperties(2)) And &HFFFFFF)
            cboStyle.SelectedIndex = moGraph.GetProperties(0)
            UdLineWidth.Value = CDec(moGraph.GetProperties(1))
            lblSlash.Visible = False
            lblDivisor.Visible = False
        Else
            txtColor.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(moGraph.GetProperties(enuTrendlineProp.enuLinePropColor)) And &HFFFFFF)
            cboStyle.SelectedIndex = moGraph.GetProperties(enuTrendlineProp.enuLinePropStyle)
            UdLineWidth.Value = CDec(moGraph.GetProperties(enuTrendlineProp.enuLinePropWidth))
            lblSlash.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
            lblDivisor.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
        End If

        ' This flag is read for every graph type, outside the per-type Select below.
        chkShowAccrossTimeframes.CheckState = IIf(CBool(moGraph.GetProperties(enuGraphProp.enuGraphPropShowAcrossAllTimeframes)), CheckState.Checked, CheckState.Unchecked)

        ' Each group of types decides whether the alert box, the divide-by row and the eights
        ' frame are shown, and resizes the form to match.
        Select Case moGraph.Type

            ' Eights and square root share the frame for extension, price labels and scale. The
            ' divide-by field belongs to Eights only. Properties 51, 52 and 53 hold
            ' extend-to-last-bar, price labels and the bar count.
            Case DrasaDex.enuGraphType.enuGraphTypeEights, DrasaDex.enuGraphType.enuGraphTypeSquareRoot

                'chkAlert sichtbar oder nicht
                chkAlert.Visible = False

                lblDivideBy.Enabled = moGraph.Type = enuGraphType.enuGraphTypeEights
                txtDivideBy.Enabled = moGraph.Type = enuGraphType.enuGraphTypeEights

                txtNumExtendBars.Text = moGraph.GetProperties(53)
                optExtendLinesToLastBar.Checked = moGraph.GetProperties(51)
                optExtendLinesBy.Checked = Not optExtendLinesToLastBar.Checked
                chkPriceLabels.CheckState = IIf(CBool(moGraph.GetProperties(52)), CheckState.Checked, CheckState.Unchecked)

                fraEights.Visible = True

                lblDivideBy.Visible = moGraph.Type = enuGraphType.enuGraphTypeEights
                txtDivideBy.Visible = moGraph.Type = enuGraphType.enuGraphTypeEights
                optAbsValues.Visible = True
                optPercentage.Visible = True
                ' Each option is checked only when its property returns its own index, 11 or 12.
                ' This pairs with SetGraphSettings, which writes only the index of the selected
                ' option.
                optAbsValues.Checked = CInt(moGraph.GetProperties(11)) = 11
                optPercentage.Checked = CInt(moGraph.GetProperties(12)) = 12
                ' The scale options are usable only while price labels are on.
                ' chkPriceLabels_CheckStateChanged keeps this rule when the user toggles the box.
                optAbsValues.Enabled = chkPriceLabels.CheckState = CheckState.Checked
                optPercentage.Enabled = chkPriceLabels.CheckState = CheckState.Checked

                ' Square root has no divide-by row, so the inner frame ends at that row's top. For
                ' example, with lblDivideBy.Top 60 and Height 20, the frame is 90 high for Eights
                ' and 70 for square root.
                If moGraph.Type <> enuGraphType.enuGraphTypeEights Then
                    fraExtn.Height = lblDivideBy.Top + 10
                Else
                    fraExtn.Height = lblDivideBy.Top + lblDivideBy.Height + 10
                End If

                ' Each outer size is derived from the one inside it: the eights frame wraps
                ' fraExtn plus a 10 margin, and the form wraps the eights frame.
                fraEights.Height = fraExtn.Top + fraExtn.Height + 10
                Me.Height = (Me.Top + fraEights.Top + fraEights.Height) + 20

            ' Plain line types. The eights frame is hidden and the form is cut off just above it,
            ' and only these types offer the alert checkbox, loaded from the alert property.
            Case DrasaDex.enuGraphType.enuGraphTypeSegment, DrasaDex.enuGraphType.enuGraphTypeReturnLine, DrasaDex.enuGraphType.enuGraphTypeBranchLine

                lblDivideBy.Visible = False
                txtDivideBy.Visible = False
                fraEights.Visible = False
                Me.Height = (Me.Top + fraEights.Top) + 10
                chkAlert.Visible = True
                chkAlert.Enabled = True
                chkAlert.CheckState = IIf(CBool(moGraph.GetProperties(enuTrendlineProp.enuLinePropAlert)), CheckState.Checked, CheckState.Unchecked)

            ' Shapes and studies that use only the color, style and width controls, so the alert
            ' box and the eights frame are hidden.
            Case DrasaDex.enuGraphType.enuGraphTypeArrow, DrasaDex.enuGraphType.enuGraphTypeInsideRange, DrasaDex.enuGraphType.enuGraphTypeOutsideRange, DrasaDex.enuGraphType.enuGraphTypeTarget, DrasaDex.enuGraphType.enuGraphTypeRectangle, DrasaDex.enuGraphType.enuGraphTypeRegressionChannel, DrasaDex.enuGraphType.enuGraphTypeGannFan, DrasaDex.enuGraphType.enuGraphTypePitchfork, DrasaDex.enuGraphType.enuGraphTypeFibonacciArc, DrasaDex.enuGraphType.enuGraphTypeEllipse, DrasaDex.enuGraphType.enuGraphTypeArc, DrasaDex.enuGraphType.enuGraphTypeFibonacciExt, DrasaDex.enuGraphType.enuGraphTypeCycleLines, DrasaDex.enuGraphType.enuGraphTypeParallelLines, DrasaDex.enuGraphType.enuGraphTypeVLine, DrasaDex.enuGraphType.enuGraphTypeTironeLevels, DrasaDex.enuGraphType.enuGraphTypeSineWave
                lblDivideBy.Visible = False
                txtDivideBy.Visible = False
                fraEights.Visible = False
                Me.Height = (Me.Top + fraEights.Top) + 10
                chkAlert.Visible = False

            Case DrasaDex.enuGraphType.enuGraphTypeELine, DrasaDex.enuGraphType.enuGraphTypeHLine, DrasaDex.enuGraphType.enuGraphTypeOutsideBar, DrasaDex.enuGraphType.enuGraphTypeText
                lblDivideBy.Visible = False
                txtDivideBy.Visible = False
                fraEights.Visible = False
                Me.Height = (Me.Top + fraEights.Top) + 10
                chkAlert.Visible = False
                ' Text and outside bar have no case in cmdSetAsDefault_Click, which would exit
                ' without doing anything, so the button is hidden for them.
                cmdSetAsDefault.Visible = moGraph.Type <> enuGraphType.enuGraphTypeText And moGraph.Type <> enuGraphType.enuGraphTypeOutsideBar

            ' Reward-risk reuses the eights frame. txtDivideBy holds the ratio read from property
            ' 1, shown next to lblDivisor as "ratio / 1".
            Case DrasaDex.enuGraphType.enuGraphTypeRewardRisk
                chkAlert.Visible = False

                'lblDivideBy, txtDivideBy immer enabled
                lblDivideBy.Enabled = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
                txtDivideBy.Enabled = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
                lblSlash.Enabled = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
                lblDivisor.Enabled = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk

                ' Replaces the caption that TranslateForm set, this time without the access-key
                ' ampersand or the colon.
                lblDivideBy.Text = DrasaDex.modLocalize.TL("Reward Risk Ratio")
                txtNumExtendBars.Text = moGraph.GetProperties(53)
                optExtendLinesToLastBar.Checked = moGraph.GetProperties(51)
                optExtendLinesBy.Checked = Not optExtendLinesToLastBar.Checked
                chkPriceLabels.CheckState = IIf(CBool(moGraph.GetProperties(52)), CheckState.Checked, CheckState.Unchecked)

                optAbsValues.Visible = True
                optPercentage.Visible = True
                optAbsValues.Checked = CInt(moGraph.GetProperties(11)) = 11
                optPercentage.Checked = CInt(moGraph.GetProperties(12)) = 12
                optAbsValues.Enabled = chkPriceLabels.CheckState = CheckState.Checked
                optPercentage.Enabled = chkPriceLabels.CheckState = CheckState.Checked

                fraEights.Visible = True
                fraEights.Text = DrasaDex.modLocalize.TL("Reward Risk Properties")
                lblDivideBy.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
                txtDivideBy.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
                txtDivideBy.Visible = moGraph.Type = enuGraphType.enuGraphTypeRewardRisk
                txtDivideBy.Text = moGraph.GetProperties(1)

                lblDivisor.Text = "1"

                'fraEights, fraPrice entsprechend positionieren
                fraExtn.Height = lblDivideBy.Top + lblDivideBy.Height + 10
                fraEights.Height = fraExtn.Top + fraExtn.Height + 10
                Me.Height = (Me.Top + fraEights.Top + fraEights.Height) + 20

        End Select

    End Sub

    ''' <summary>
    ''' Does nothing if validation fails. Otherwise it snapshots GetSettings, writes the controls
    ''' into moGraph, snapshots again and compares. Snapshots of different lengths count as a change
    ''' at once. Snapshots of equal length count as a change at the first differing byte. Identical
    ''' bytes leave the flag False.
    ''' </summary>
    Private Sub WriteSettings()

        Dim ObtainedOldSettings() As Byte
        Dim CurrentSettings() As Byte
        Dim Index As Integer
        Dim vOldSettings As Object
        Dim vCurrentSettings As Object

        If Not CheckInput() Then
            Exit Sub
        End If

        vOldSettings = moGraph.GetSettings
        SetGraphSettings(moGraph)
        vCurrentSettings = moGraph.GetSettings

        ' The flag is reset before comparing, so pressing Apply twice without edits reports a
        ' change only the first time.
        mbSettingsChanged = False

        ' The Object results are converted to Byte arrays so they can be compared element by
        ' element.
        ObtainedOldSettings = vOldSettings
        CurrentSettings = vCurrentSettings

        If UBound(CurrentSettings) = UBound(ObtainedOldSettings) Then
            For Index = 0 To UBound(ObtainedOldSettings)
                If CurrentSettings(Index) <> ObtainedOldSettings(Index) Then
                    mbSettingsChanged = True
                    Exit For
                End If
            Next
        Else
            mbSettingsChanged = True
        End If

    End Sub

    ''' <summary>
    ''' Invalid input keeps the dialog open. The form closes before the picture is notified, so the
    ''' redraw happens after the dialog is gone, and only if a byte actually changed.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim sStacktrace As String = String.Empty

        Try
            If Not CheckInput() Then Exit Sub
            WriteSettings()
            Me.Close()
            If mbSettingsChanged Then
                moPicture.GraphChange(moGraph)
                moPicture.Refresh()
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStacktrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStacktrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Closes without writing anything. Changes already pushed by an earlier Apply stay on the
    ''' graph.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Dim sStacktrace As String = String.Empty

        Try
            Me.Close()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStacktrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStacktrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Needs no separate CheckInput call because WriteSettings validates first and returns without
    ''' writing if a field is invalid.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click

        Dim sStacktrace As String = String.Empty

        Try
            WriteSettings()
            If mbSettingsChanged Then
                moPicture.GraphChange(moGraph)
                moPicture.Refresh()
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStacktrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStacktrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh object of the class that matches moGraph's type, fills it from the controls
    ''' and registers its settings as the picture's default for that type. The edited graph itself
    ''' is not changed.
    ''' </summary>
    Private Sub cmdSetAsDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetAsDefault.Click

        Dim sStacktrace As String = String.Empty
        Dim oGraph As DrasaDex.IOTGraph

        Try
            If Not CheckInput() Then Exit Sub

            Select Case moGraph.Type

                ' These line types share CDrawTrendline, so the specific type is set explicitly on
                ' the new object.
                Case DrasaDex.enuGraphType.enuGraphTypeSegment, DrasaDex.enuGraphType.enuGraphTypeELine, DrasaDex.enuGraphType.enuGraphTypeReturnLine, DrasaDex.enuGraphType.enuGraphTypeBranchLine
                    oGraph = New CDrawTrendline
                    oGraph.SetProperties(enuGraphProp.enuGraphType, moGraph.Type)

                Case DrasaDex.enuGraphType.enuGraphTypeHLine
                    oGraph = New CDrawAlert

                ' Eights and square root share CDrawEights, told apart by the subtype property.
                Case DrasaDex.enuGraphType.enuGraphTypeEights, DrasaDex.enuGraphType.enuGraphTypeSquareRoot
                    oGraph = New CDrawEights
                    oGraph.SetProperties(CDrawEights.enuEightsProp.enuEightsPropSubtype, moGraph.Type)

                Case DrasaDex.enuGraphType.enuGraphTypeRewardRisk
                    oGraph = New CDrawRewardRisk

                Case DrasaDex.enuGraphType.enuGraphTypeEllipse, DrasaDex.enuGraphType.enuGraphTypeArc
                    oGraph = New CDrawEllipse
                    ' Ellipse and arc share a class, and the Arc flag selects the variant.
                    If moGraph.Type = enuGraphType.enuGraphTypeArc Then CType(oGraph, CDrawEllipse).Arc = True

                Case DrasaDex.enuGraphType.enuGraphTypeCycleLines
                    oGraph = New CDrawCycleLines

                Case DrasaDex.enuGraphType.enuGraphTypeFibonacciArc
                    oGraph = New CDrawFibonacciArc

                Case DrasaDex.enuGraphType.enuGraphTypeFibonacciExt
                    oGraph = New CDrawFibonacciExt

                Case DrasaDex.enuGraphType.enuGraphTypeGannFan
                    oGraph = New CDrawGannFan

                Case DrasaDex.enuGraphType.enuGraphTypeParallelLines
                    oGraph = New CDrawParallelLines

                Case DrasaDex.enuGraphType.enuGraphTypePitchfork
                    oGraph = New CDrawPitchfork

                Case DrasaDex.enuGraphType.enuGraphTypeRectangle
                    oGraph = New CDrawRectangle

                Case DrasaDex.enuGraphType.enuGraphTypeRegressionChannel
                    oGraph = New CDrawRegressionChannel

                Case DrasaDex.enuGraphType.enuGraphTypeTironeLevels
                    oGraph = New CDrawTironeLevels

                Case DrasaDex.enuGraphType.enuGraphTypeVLine
                    oGraph = New CDrawVLine

                Case DrasaDex.enuGraphType.enuGraphTypeArrow
                    oGraph = New CDrawArrow

                ' Inside range is a CDrawRectangle with InRange set.
                Case DrasaDex.enuGraphType.enuGraphTypeInsideRange
                    oGraph = New CDrawRectangle
                    CType(oGraph, CDrawRectangle).InRange = True

                Case DrasaDex.enuGraphType.enuGraphTypeOutsideRange
                    oGraph = New CDrawOutsideRange

                Case DrasaDex.enuGraphType.enuGraphTypeTarget
                    oGraph = New CDrawTarget

                Case DrasaDex.enuGraphType.enuGraphTypeSineWave
                    oGraph = New CDrawSineWave

                ' Any other type, including text and outside bar, gets no default.
                Case Else
                    Exit Sub
            End Select

            ' SetGraphSettings picks its property layout from oGraph.Type, so the subtype or flag
            ' set above must already be in place.
            Call SetGraphSettings(oGraph)
            moPicture.SetDefaultSettings(oGraph.Type, oGraph.GetSettings)
            oGraph = Nothing

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStacktrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStacktrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' The dialog opens on the current swatch color. On Cancel the swatch stays as it was, and the
    ''' new color reaches the graph only on the next write.
    ''' </summary>
    Private Sub cmdChangeColor_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChangeColor.Click

        Dim sStacktrace As String = String.Empty

        Try
            dlgColor.Color = txtColor.BackColor
            If dlgColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                txtColor.BackColor = dlgColor.Color
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStacktrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStacktrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Mirror of ReadSettings: the same index layouts, with values taken from the controls. It is
    ''' used for both the edited graph and the Set As Default object.
    ''' </summary>
    Private Sub SetGraphSettings(ByVal oGraph As DrasaDex.IOTGraph)

        If oGraph.Type = enuGraphType.enuGraphTypePitchfork OrElse oGraph.Type = enuGraphType.enuGraphTypeFibonacciExt Then
            oGraph.SetProperties(2, cboStyle.SelectedIndex)
            oGraph.SetProperties(0, CShort(UdLineWidth.Value))
            ' Setting the top byte to FF is what ReadSettings masks away again when loading.
            oGraph.SetProperties(1, System.Drawing.ColorTranslator.ToOle(txtColor.BackColor) Or &HFF000000)
        ElseIf (oGraph.Type = enuGraphType.enuGraphTypeOutsideRange) Then
            oGraph.SetProperties(0, cboStyle.SelectedIndex)
            oGraph.SetProperties(1, CShort(UdLineWidth.Value))
            oGraph.SetProperties(2, System.Drawing.ColorTranslator.ToOle(txtColor.BackColor) Or &HFF000000)
        Else
            oGraph.SetProperties(enuTrendlineProp.enuLinePropStyle, cboStyle.SelectedIndex)
            oGraph.SetProperties(enuTrendlineProp.enuLinePropWidth, CShort(UdLineWidth.Value))
            oGraph.SetProperties(enuTrendlineProp.enuLinePropColor, System.Drawing.ColorTranslator.ToOle(txtColor.BackColor) Or &HFF000000)
        End If

        Select Case oGraph.Type
            ' Numeric conversions here depend on CheckInput having passed, which every caller
            ' ensures first.
            Case DrasaDex.enuGraphType.enuGraphTypeEights, DrasaDex.enuGraphType.enuGraphTypeRewardRisk, DrasaDex.enuGraphType.enuGraphTypeSquareRoot
                If oGraph.Type = enuGraphType.enuGraphTypeEights Then
                    ' CheckInput has limited this to 1..16, so CShort cannot overflow.
                    oGraph.SetProperties(50, CShort(txtDivideBy.Text))
                    oGraph.SetProperties(enuTrendlineProp.enuLinePropAlert, CBool(chkAlert.CheckState))
                Else
                    If oGraph.Type = enuGraphType.enuGraphTypeRewardRisk Then
                        ' The ratio is stored as a Single. CheckInput only requires that it
                        ' parses.
                        oGraph.SetProperties(1, CSng(txtDivideBy.Text))
                    End If
                End If

                ' Only the selected option's property is written, with its enum value. If neither
                ' option is checked, both properties are left as they were.
                If optAbsValues.Checked Then
                    oGraph.SetProperties(11, CDrawEights.enuScaleType.enuScaleTypeAbsValue)
                ElseIf optPercentage.Checked Then
                    oGraph.SetProperties(12, CDrawEights.enuScaleType.enuScaleTypePercentage)
                End If

                oGraph.SetProperties(51, optExtendLinesToLastBar.Checked)
                oGraph.SetProperties(52, CBool(chkPriceLabels.CheckState))
                ' CheckInput has limited the bar count to 1..32000.
                oGraph.SetProperties(53, CShort(txtNumExtendBars.Text))

            Case DrasaDex.enuGraphType.enuGraphTypeSegment, DrasaDex.enuGraphType.enuGraphTypeReturnLine, DrasaDex.enuGraphType.enuGraphTypeBranchLine
                oGraph.SetProperties(enuTrendlineProp.enuLinePropAlert, CBool(chkAlert.CheckState))
        End Select

        ' Written for every type, matching the unconditional read in ReadSettings.
        oGraph.SetProperties(enuGraphProp.enuGraphPropShowAcrossAllTimeframes, CBool(chkShowAccrossTimeframes.CheckState))

    End Sub

    ''' <summary>
    ''' Checks the bar count first, then the divide-by field. It stops at the first failure, after
    ''' that check has shown its message and moved focus. Types without numeric fields always pass.
    ''' </summary>
    Private Function CheckInput() As Boolean

        CheckInput = False

        ' Only eighths, square root and reward lines have numeric fields to check. For reward
        ' lines the bar count and the ratio are checked here.
        If moGraph.Type = enuGraphType.enuGraphTypeEights Or moGraph.Type = enuGraphType.enuGraphTypeSquareRoot Or moGraph.Type = enuGraphType.enuGraphTypeRewardRisk Then
            If Not CheckInteger(CType(txtNumExtendBars, Control), 1, 32000) Then
                Exit Function
            End If

            If moGraph.Type = enuGraphType.enuGraphTypeEights Then
                If Not CheckInteger(CType(txtDivideBy, Control), 1, 16) Then
                    Exit Function
                End If
            End If

            If moGraph.Type = enuGraphType.enuGraphTypeRewardRisk Then
                ' The full Single range is allowed, so only text that fails to parse is rejected;
                ' zero and negative ratios pass.
                If Not CheckSingle(CType(txtDivideBy, Control), Single.MinValue, Single.MaxValue) Then
                    Exit Function
                End If
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' "Integer" here means convertible with CShort, so the range is -32768..32767 and "40000"
    ''' fails. Decimal text is rounded, so "3.7" passes and is checked as 4.
    ''' </summary>
    Private Function IsInteger(ByVal sNumber As String) As Boolean

        On Error GoTo ErrHandler
        Dim nTemp As Short

        nTemp = CShort(sNumber)

        IsInteger = True
        Exit Function

ErrHandler:
        IsInteger = False

    End Function
    ''' <summary>
    ''' Same pattern as IsInteger, but with CSng, so any text that converts to a Single passes.
    ''' </summary>
    Private Function IsSingle(ByVal sNumber As String) As Boolean

        On Error GoTo ErrHandler
        Dim nTemp As Single

        nTemp = CSng(sNumber)

        IsSingle = True
        Exit Function

ErrHandler:
        IsSingle = False

    End Function

    ''' <summary>
    ''' Both bounds are inclusive: with 1..32000, "0" and "32001" fail while "1" passes. On failure
    ''' the user gets a message box and focus returns to the field.
    ''' </summary>
    Public Function CheckInteger(ByRef txtEdit As Control, ByVal nMin As Short, ByVal nMax As Short) As Boolean

        If Not IsInteger(txtEdit.Text.ToString) Then
            CheckInteger = False
        Else
            CheckInteger = (CShort(txtEdit.Text) >= nMin) And (CShort(txtEdit.Text) <= nMax)
        End If

        If Not CheckInteger Then
            MsgBox("Please enter a valid number between " & nMin & " and " & nMax & ".", MsgBoxStyle.Exclamation)
            txtEdit.Focus()
        End If

    End Function

    ''' <summary>
    ''' Same flow as CheckInteger, using Single parsing and inclusive bounds.
    ''' </summary>
    Public Function CheckSingle(ByRef txtEdit As Control, ByVal fMin As Single, ByVal fMax As Single) As Boolean

        If Not IsSingle(txtEdit.Text) Then
            CheckSingle = False
        Else
            CheckSingle = (CSng(txtEdit.Text) >= fMin) And (CSng(txtEdit.Text) <= fMax)
        End If

        If Not CheckSingle Then
            MsgBox("Please enter a valid number between " & fMin & " and " & fMax & ".", MsgBoxStyle.Exclamation)
            txtEdit.Focus()
        End If

    End Function

    ''' <summary>
    ''' Keeps the scale options usable only while price labels are checked, the same rule
    ''' ReadSettings applies on load.
    ''' </summary>
    Private Sub chkPriceLabels_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPriceLabels.CheckStateChanged

        Dim sStacktrace As String = String.Empty

        Try
            optAbsValues.Enabled = chkPriceLabels.CheckState = CheckState.Checked
            optPercentage.Enabled = chkPriceLabels.CheckState = CheckState.Checked
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sStacktrace)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sStacktrace, True)
        End Try

    End Sub

End Class
