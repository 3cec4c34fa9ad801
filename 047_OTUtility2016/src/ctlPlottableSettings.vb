Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms
Imports DrasaDex

' The settings of one indicator or system: a row a parameter (a number, a yes/no, a text or symbol, a choice
' of the indicators) and a row a line (colour, style, width), written to the plottable as they are edited.
' A parameter whose entry is not a number stays marked (HasErrors) and is not written.
<System.Runtime.InteropServices.Guid(ctlPlottableSettings_GUID)>
Public Class ctlPlottableSettings
    Inherits UserControl

    ''' <summary>
    ''' nParam is the index of the changed parameter, or -1 after RestoreDefaultValues has changed
    ''' them all at once.
    ''' </summary>
    Public Event ParamChanged(ByVal nParam As Integer)
    Public Event SymbolChanged()
    Public Event DisplaySettingsChanged()

    Private moPlottable As CPlottableBase
    ''' <summary>
    ''' All three sections show by default; Initialize overwrites these flags before it rebuilds the
    ''' rows.
    ''' </summary>
    Private mbShowLines As Boolean = True, mbShowParameters As Boolean = True, mbShowSymbol As Boolean = True
    Private mcolIndicators As IDictionary
    ''' <summary>
    ''' This set holds the number boxes whose text did not parse, and HasErrors stays true while any
    ''' remains. It is emptied on every rebuild because the boxes themselves are replaced.
    ''' </summary>
    Private ReadOnly mcolErrors As New HashSet(Of Control)
    ''' <summary>
    ''' This flag is set while BuildRows creates and fills the controls. Handlers that check it then
    ''' write nothing back and raise no events for the initial values.
    ''' </summary>
    Private mbLoading As Boolean
    ''' <summary>
    ''' This is the vertical pitch of the rows in pixels. Row n sits at y = 4 + 26n, so the third
    ''' row (n = 2) is at y = 56.
    ''' </summary>
    Private Const ROW As Integer = 26

    Public Sub New()
        AutoScroll = True
        Name = "ctlPlottableSettings"
    End Sub

    ' Takes the place (bounds) of the label marking it on a form.
    Public Sub SetControlSize(ByVal oLabel As Label)
        Bounds = oLabel.Bounds
        ' The control is added to the label's parent only when it is not already on a form. The
        ' label stays where it is, underneath.
        If Parent Is Nothing AndAlso oLabel.Parent IsNot Nothing Then oLabel.Parent.Controls.Add(Me)
    End Sub

    ' colIndicators: the indicators by name, for parameters that name one (a choice of their names).
    Public Sub Initialize(ByVal oPlottable As CPlottableBase, ByVal bShowLines As Boolean, ByVal bShowParameters As Boolean, ByVal bShowSymbol As Boolean, ByVal colIndicators As IDictionary)
        ' The flags and the dictionary are set before Plottable, because assigning Plottable
        ' immediately runs BuildRows, which reads them.
        mbShowLines = bShowLines : mbShowParameters = bShowParameters : mbShowSymbol = bShowSymbol
        mcolIndicators = colIndicators
        Plottable = oPlottable
    End Sub

    Public Property Plottable() As CPlottableBase
        Get
            Return moPlottable
        End Get
        Set(ByVal value As CPlottableBase)
            moPlottable = value
            ' Any assignment rebuilds all the rows; assigning Nothing leaves the control empty.
            BuildRows()
        End Set
    End Property

    Public Function HasErrors() As Boolean
        Return mcolErrors.Count > 0
    End Function

    ' The parameters and lines a new plottable of the same kind has.
    Public Sub RestoreDefaultValues(ByVal oFrom As CPlottableBase)
        If moPlottable Is Nothing Then Exit Sub
        ' Without oFrom, a fresh instance of the plottable's own runtime type supplies the
        ' defaults. That requires the type to have a public parameterless constructor.
        Dim oDefault As CPlottableBase = If(oFrom, CType(Activator.CreateInstance(moPlottable.GetType), CPlottableBase))
        ' Only the indices both objects have are copied, so if the default has fewer parameters or
        ' lines, the rest keep their current values.
        For i As Integer = 0 To Math.Min(oDefault.NumParameters, moPlottable.NumParameters) - 1
            moPlottable.ParameterValue(i) = oDefault.ParameterValue(i)
            moPlottable.ParameterValueString(i) = oDefault.ParameterValueString(i)
        Next
        For i As Integer = 0 To Math.Min(oDefault.NumLines, moPlottable.NumLines) - 1
            moPlottable.LineColor(i) = oDefault.LineColor(i) : moPlottable.LineStyle(i) = oDefault.LineStyle(i) : moPlottable.LineWidth(i) = oDefault.LineWidth(i)
        Next
        ' The rows are rebuilt so the controls show the copied values. The events follow
        ' separately, because the rebuild itself raises none.
        BuildRows()
        RaiseEvent ParamChanged(-1)
        RaiseEvent DisplaySettingsChanged()
    End Sub

    Private Sub AddRow(ByVal nRow As Integer, ByVal sCaption As String, ByVal ParamArray aoFields() As Control)
        ' Each row's caption is a 140-pixel label at x = 4, and the fields start at x = 148.
        Controls.Add(New Label With {.Text = sCaption, .Bounds = New Rectangle(4, 4 + nRow * ROW, 140, 20), .TextAlign = ContentAlignment.MiddleLeft})
        Dim nX As Integer = 148
        For Each oField As Control In aoFields
            oField.Location = New Point(nX, 4 + nRow * ROW)
            Controls.Add(oField)
            ' Fields sit side by side with 4 pixels between them. In a line row the colour button
            ' is at 148, the style box at 192 (148+40+4) and the width box at 286 (192+90+4).
            nX += oField.Width + 4
        Next
    End Sub

    Private Sub BuildRows()
        mbLoading = True
        Controls.Clear()
        mcolErrors.Clear()
        ' mbLoading is also cleared on this early exit, so it never stays set when there is no
        ' plottable.
        If moPlottable Is Nothing Then mbLoading = False : Exit Sub
        Dim nRow As Integer = 0
        If mbShowSymbol Then
            Dim txtSymbol As New TextBox With {.Name = "txtSymbol", .Width = 120, .Text = moPlottable.Symbol}
            ' The symbol is written on Validated, when focus leaves the box, not on every
            ' keystroke.
            AddHandler txtSymbol.Validated, Sub()
                                                 moPlottable.SetSymbol(txtSymbol.Text.Trim)
                                                 RaiseEvent SymbolChanged()
                                             End Sub
            AddRow(nRow, TL("Symbol:"), txtSymbol) : nRow += 1
        End If
        If mbShowParameters Then
            For i As Integer = 0 To moPlottable.NumParameters - 1
                AddRow(nRow, moPlottable.ParameterName(i), ParameterField(i)) : nRow += 1
            Next
        End If
        If mbShowLines Then
            For i As Integer = 0 To moPlottable.NumLines - 1
                ' The handlers below capture n, a per-iteration copy, so each line's controls
                ' write to their own line and not to the loop's final index.
                Dim n As Integer = i
                ' Line colours are stored as Win32 colour integers, which is why FromWin32 is used
                ' here and ToWin32 when the colour changes.
                Dim btnColor As New Button With {.Name = "cmdLineColor" & i, .Width = 40, .BackColor = ColorTranslator.FromWin32(moPlottable.LineColor(i)), .FlatStyle = FlatStyle.Flat}
                AddHandler btnColor.Click, Sub()
                                               Using oDlg As New ColorDialog With {.Color = btnColor.BackColor}
                                                   ' Cancelling the dialog leaves both the button and
                                                   ' the plottable unchanged and raises no event.
                                                   If oDlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                                                   btnColor.BackColor = oDlg.Color
                                                   moPlottable.LineColor(n) = ColorTranslator.ToWin32(oDlg.Color)
                                               End Using
                                               RaiseEvent DisplaySettingsChanged()
                                           End Sub
                Dim cmbStyle As New ComboBox With {.Name = "cmbLineStyle" & i, .Width = 90, .DropDownStyle = ComboBoxStyle.DropDownList}
                cmbStyle.Items.AddRange({TL("Solid"), TL("Dash"), TL("Dot"), TL("Dash Dot"), TL("Dash Dot Dot")})
                ' The index is clamped to 0–4, the five entries, so a stored style of 7 shows as
                ' Dash Dot Dot. SelectedIndex is set before the handler is attached, so this
                ' raises nothing.
                cmbStyle.SelectedIndex = Math.Max(0, Math.Min(4, CInt(moPlottable.LineStyle(i))))
                ' The selected index is cast straight to enuLineStyle, so the list order must
                ' match the enum values 0 to 4.
                AddHandler cmbStyle.SelectedIndexChanged, Sub() If Not mbLoading Then moPlottable.LineStyle(n) = CType(cmbStyle.SelectedIndex, enuLineStyle) : RaiseEvent DisplaySettingsChanged()
                ' The width is clamped to the box's range of 1 to 10, so a stored 0 shows as 1.
                ' Value is set before the handler is attached.
                Dim updWidth As New NumericUpDown With {.Name = "updLineWidth" & i, .Width = 44, .Minimum = 1, .Maximum = 10, .Value = Math.Max(1, Math.Min(10, CInt(moPlottable.LineWidth(i))))}
                AddHandler updWidth.ValueChanged, Sub() If Not mbLoading Then moPlottable.LineWidth(n) = CShort(updWidth.Value) : RaiseEvent DisplaySettingsChanged()
                AddRow(nRow, If(String.IsNullOrEmpty(moPlottable.LineName(i)), TL("Line %1", i + 1), moPlottable.LineName(i)), btnColor, cmbStyle, updWidth) : nRow += 1
            Next
        End If
        mbLoading = False
    End Sub

    ' The entry of parameter n as its type asks: a check box, a choice of indicators (a plot), a text, or a number.
    Private Function ParameterField(ByVal n As Integer) As Control
        Select Case moPlottable.ParameterType(n)
            Case enuParamType.enuParamTypeBoolean
                ' Any non-zero value counts as checked. Checking writes 1 and unchecking writes 0.
                Dim chk As New CheckBox With {.Name = "chkParam" & n, .Checked = moPlottable.ParameterValue(n) <> 0, .Width = 20}
                AddHandler chk.CheckedChanged, Sub()
                                                    moPlottable.ParameterValue(n) = If(chk.Checked, 1, 0)
                                                    RaiseEvent ParamChanged(n)
                                                End Sub
                Return chk
            Case enuParamType.enuParamTypePlot
                Dim cmb As New ComboBox With {.Name = "cmbParam" & n, .Width = 160, .DropDownStyle = ComboBoxStyle.DropDownList}
                ' The choices are the dictionary's keys; without a dictionary the list is empty.
                If mcolIndicators IsNot Nothing Then cmb.Items.AddRange(mcolIndicators.Keys.Cast(Of Object).ToArray)
                ' A stored name that is not among the keys makes FindStringExact return -1, so
                ' nothing is selected.
                cmb.SelectedIndex = cmb.FindStringExact(If(moPlottable.ParameterValueString(n), ""))
                AddHandler cmb.SelectedIndexChanged, Sub() If Not mbLoading Then moPlottable.ParameterValueString(n) = CStr(cmb.SelectedItem) : RaiseEvent ParamChanged(n)
                Return cmb
            Case enuParamType.enuParamTypeString, enuParamType.enuParamTypeEnum
                Dim txtText As New TextBox With {.Name = "txtParam" & n, .Width = 120, .Text = moPlottable.ParameterValueString(n)}
                AddHandler txtText.Validated, Sub()
                                                   moPlottable.ParameterValueString(n) = txtText.Text
                                                   RaiseEvent ParamChanged(n)
                                               End Sub
                Return txtText
            Case Else
                Dim txt As New TextBox With {.Name = "txtParam" & n, .Width = 80, .Text = moPlottable.ParameterValue(n).ToString}
                ' TextChanged fires on every keystroke, so each partial entry is checked and
                ' written or marked as it is typed.
                AddHandler txt.TextChanged, Sub() ParameterTyped(n, txt)
                Return txt
        End Select
    End Function

    ' A number is written to the plottable (a whole one for an integer parameter); anything else is marked.
    Private Sub ParameterTyped(ByVal n As Integer, ByVal txt As TextBox)
        ' Text set while the rows are being built is ignored.
        If mbLoading Then Exit Sub
        Dim f As Single
        ' For an integer parameter, "14" is accepted but "14.5" is marked; other numeric
        ' parameters take any Single. Parsing follows the current culture.
        Dim bValid As Boolean = Single.TryParse(txt.Text, f) AndAlso (moPlottable.ParameterType(n) <> enuParamType.enuParamTypeInteger OrElse f = Math.Truncate(f))
        If bValid Then
            ' Removing a box that was never marked does nothing, so a valid entry can always take
            ' this path.
            mcolErrors.Remove(txt)
            txt.BackColor = SystemColors.Window
            moPlottable.ParameterValue(n) = f
            RaiseEvent ParamChanged(n)
        Else
            ' A bad entry leaves the plottable's previous value in place until a number is typed.
            mcolErrors.Add(txt)
            txt.BackColor = Color.MistyRose
        End If
    End Sub

End Class
