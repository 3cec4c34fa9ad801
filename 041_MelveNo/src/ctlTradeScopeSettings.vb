' Provides a user control for editing a chart's trade scope settings: the scope name, symbol or
' market mode, three colours with their 0–100 threshold values, a horizontal margin and two check
' options. Initialize loads the caller's values into the controls while mbInitializing is set, so
' the change handlers stay silent during the load. After that, user edits raise
' UpdateTradeScopeTab with the full current set of values so a listener can redraw. GetValues
' copies the controls into a CChartTemplate, skipping numbers that fail its checks. The mf and mn
' fields keep the last parsed numbers as fallbacks for text that does not parse.
Option Explicit On
Imports DrasaDex.modOTError

Partial Friend Class ctlTradeScopeSettings
    Inherits DrasaDex.ctlBase

#Region "Public Declarations..."
    ''' <summary>
    ''' Every setting travels in each raise, so a listener always receives a complete snapshot
    ''' rather than only the field that changed.
    ''' </summary>
    Friend Event UpdateTradeScopeTab(ByVal sTradeScope As String, ByVal bSymbol As Boolean, ByVal nLowColor As Integer, ByVal nMiddleColor As Integer, ByVal nHighColor As Integer, ByVal fLowColorValue As Single, ByVal fMiddleColorValue As Single, ByVal fHighColorValue As Single, ByVal nHorizontalMargin As Integer, ByVal bAdjustVerticalScale As Boolean, ByVal bPlotHistorical As Boolean)
#End Region

#Region "Private Declarations..."
    ''' <summary>
    ''' True only while Initialize runs. Every handler exits at once while it is set, because
    ''' assigning SelectedItem and Checked there raises the change events handled below.
    ''' </summary>
    Private mbInitializing As Boolean
    ''' <summary>
    ''' These four fields hold the last numeric values, seeded by Initialize and refreshed by
    ''' SingleOr and IntegerOr whenever a textbox parses. They are returned in place of text that
    ''' does not parse.
    ''' </summary>
    Private mfLowColorValue As Single
    Private mfMiddleColorValue As Single
    Private mfHighColorValue As Single
    Private mnHorizontalMargin As Integer
#End Region

#Region "Public Methods..."
    Public Sub New()
        InitializeComponent()
    End Sub


    Protected Overrides Sub InitializeNSComponents()
        'Any initialization that you need performed.
    End Sub
    Protected Overrides Sub TranslateForm()
        'Language Translation
    End Sub
    ''' <summary>
    ''' Colours arrive as packed ARGB integers and thresholds as Singles. The body is bracketed by
    ''' setting and then clearing mbInitializing, so none of the assignments inside raise
    ''' UpdateTradeScopeTab.
    ''' </summary>
    Friend Sub Initialize(ByVal sScope As String, ByVal bSymbol As Boolean, ByVal nLowColor As Integer, ByVal nMiddleColor As Integer, ByVal nHighColor As Integer, ByVal fLowColorValue As Single, ByVal fMiddleColorValue As Single, ByVal fHighColorValue As Single, ByVal nHorizontalMargin As Integer, ByVal bAdjustVerticalScale As Boolean, ByVal bPlotHistorical As Boolean)
        mbInitializing = True

        ' The list is filled first so that sScope can be matched against the scopes found on disk.
        Call InitializeComboBox(sScope)

        If bSymbol = True Then
            optSymbol.Checked = True
        Else
            optMarket.Checked = True
        End If

        ' FromArgb rebuilds each colour, alpha included, from its integer; GetValues and the
        ' handlers turn it back with ToArgb.
        lblPickedLowColor.BackColor = System.Drawing.Color.FromArgb(nLowColor)
        lblPickedMiddleColor.BackColor = System.Drawing.Color.FromArgb(nMiddleColor)
        lblPickedHighColor.BackColor = System.Drawing.Color.FromArgb(nHighColor)
        txtLowColorValue.Text = fLowColorValue.ToString
        txtMiddleColorValue.Text = fMiddleColorValue.ToString
        txtHighColorValue.Text = fHighColorValue.ToString
        txtHorizontalProjection.Text = nHorizontalMargin.ToString
        mfLowColorValue = fLowColorValue
        mfMiddleColorValue = fMiddleColorValue
        mfHighColorValue = fHighColorValue
        mnHorizontalMargin = nHorizontalMargin
        chkAdjustVerticalScale.Checked = bAdjustVerticalScale
        chkPlotHistorical.Checked = bPlotHistorical

        ' Visibility depends on goSecurity.AuthorizedTradeScope2. The box still receives
        ' bPlotHistorical above, and GetValues still reads it when the box is hidden.
        chkPlotHistorical.Visible = goSecurity.AuthorizedTradeScope2()

        mbInitializing = False
    End Sub
    ''' <summary>
    ''' Builds the list as "None" followed by the base names of .otd files in AppPath\TradeScope\
    ''' whose CTradeScope reports Enabled, then selects sScope or falls back to "None".
    ''' </summary>
    Private Sub InitializeComboBox(ByVal sScope As String)
        Dim sFiles() As String
        Dim nCount As Integer
        Dim sDirectory As String
        Dim oTradeScope As OTVotingEngine2016.CTradeScope

        'Clear the combobox.
        cmbTradeScope.Items.Clear()

        'Get the trade scope directory.
        sDirectory = OTUtility2016.modAppUtils.AppPath & "\TradeScope\"

        'Add the <None> item to the combo box.
        cmbTradeScope.Items.Add("None")

        'Make sure directory exists, then get all .otd files from that directory.
        If IO.Directory.Exists(sDirectory) = True Then
            ' GetFiles returns only the files directly in the folder. A folder with no .otd files
            ' gives an empty array, so the loop below does nothing.
            sFiles = IO.Directory.GetFiles(sDirectory, "*.otd")

            'Add each item to the combobox.
            If Not (sFiles Is Nothing) Then
                For nCount = 0 To sFiles.Length - 1
                    ' Each file is opened as a CTradeScope by its base name, and its settings are
                    ' loaded only to read Enabled. Disabled scopes are left out, so a template
                    ' naming one ends up on "None".
                    oTradeScope = New OTVotingEngine2016.CTradeScope(IO.Path.GetFileNameWithoutExtension(sFiles(nCount)), "", False)
                    oTradeScope.LoadSettings()
                    If oTradeScope.Enabled Then
                        cmbTradeScope.Items.Add(IO.Path.GetFileNameWithoutExtension(sFiles(nCount)))
                    End If
                Next nCount
            End If

            ' After Clear, nothing is selected. If sScope matches no added item the selection
            ' stays at -1, and the check below picks "None".
            cmbTradeScope.SelectedItem = sScope
        End If

        'If there are items in the list, but no combo box items are selected, select the "None" item.
        If cmbTradeScope.Items.Count > 0 And cmbTradeScope.SelectedIndex = -1 Then
            cmbTradeScope.SelectedItem = "None"
        End If
    End Sub
    ''' <summary>
    ''' Writes into the caller's template. A colour value outside 0–100, or non-numeric text, leaves
    ''' that template field as it was: "150" in the low box keeps the old TradeScopeLowColorValue.
    ''' Ascending order is not checked here.
    ''' </summary>
    Friend Sub GetValues(ByRef oTemplate As CChartTemplate)
        ' This relies on InitializeComboBox having already left an item selected.
        oTemplate.TradeScope = cmbTradeScope.SelectedItem.ToString
        oTemplate.SymbolTradeScope = optSymbol.Checked
        oTemplate.TradeScopeLowColor = lblPickedLowColor.BackColor.ToArgb
        oTemplate.TradeScopeMiddleColor = lblPickedMiddleColor.BackColor.ToArgb
        oTemplate.TradeScopeHighColor = lblPickedHighColor.BackColor.ToArgb
        If IsNumeric(txtLowColorValue.Text) Then
            If (CSng(txtLowColorValue.Text) >= 0) And (CSng(txtLowColorValue.Text) <= 100) Then
                oTemplate.TradeScopeLowColorValue = CSng(txtLowColorValue.Text)
            End If
        End If
        If IsNumeric(txtMiddleColorValue.Text) Then
            If (CSng(txtMiddleColorValue.Text) >= 0) And (CSng(txtMiddleColorValue.Text) <= 100) Then
                oTemplate.TradeScopeMiddleColorValue = CSng(txtMiddleColorValue.Text)
            End If
        End If
        If IsNumeric(txtHighColorValue.Text) Then
            If (CSng(txtHighColorValue.Text) >= 0) And (CSng(txtHighColorValue.Text) <= 100) Then
                oTemplate.TradeScopeHighColorValue = CSng(txtHighColorValue.Text)
            End If
        End If
        ' The sign test uses CSng but the stored value uses CInt, which rounds to even: "2.5"
        ' stores 2 and "3.5" stores 4.
        If IsNumeric(txtHorizontalProjection.Text) Then
            If CSng(txtHorizontalProjection.Text) >= 0 Then
                oTemplate.HorizontalMargin = CInt(txtHorizontalProjection.Text)
            End If
        End If
        oTemplate.AdjustVerticalScale = chkAdjustVerticalScale.Checked
        oTemplate.TradeScopePlotHistorical = chkPlotHistorical.Checked
    End Sub
#End Region

#Region "Private Methods..."
    ''' <summary>
    ''' Parses sText and keeps the result as the new fallback, or returns the previous fallback
    ''' unchanged. With fLast = 20, "abc" returns 20, while "30" returns 30 and sets fLast to 30. No
    ''' range check is made.
    ''' </summary>
    Private Function SingleOr(ByVal sText As String, ByRef fLast As Single) As Single
        If IsNumeric(sText) Then fLast = CSng(sText)
        Return fLast
    End Function
    ''' <summary>
    ''' Same pattern as SingleOr for integers. CInt rounds fractional text, so "7.6" returns 8 and
    ''' stores 8.
    ''' </summary>
    Private Function IntegerOr(ByVal sText As String, ByRef nLast As Integer) As Integer
        If IsNumeric(sText) Then nLast = CInt(sText)
        Return nLast
    End Function
    ''' <summary>
    ''' Validates the low threshold when focus leaves its box. It must be numeric, within 0–100 and
    ''' strictly below both other values. Only then is the update raised; otherwise a message box
    ''' appears and the typed text stays in place.
    ''' </summary>
    Private Sub txtLowColorValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLowColorValue.Leave
        Dim sFunction As String = String.Empty
        Try
            If mbInitializing Then Exit Sub

            ' AndAlso short-circuits, so CSng runs only after IsNumeric has accepted the text.
            If IsNumeric(txtLowColorValue.Text) AndAlso (CSng(txtLowColorValue.Text) >= 0) AndAlso (CSng(txtLowColorValue.Text) <= 100) Then
                ' The comparisons are strict: low 10, middle 50, high 90 passes, while low 50,
                ' middle 50 shows the ordering message. Middle is not compared against high here.
                If IsNumeric(txtMiddleColorValue.Text) AndAlso CSng(txtLowColorValue.Text) < CSng(txtMiddleColorValue.Text) AndAlso IsNumeric(txtHighColorValue.Text) AndAlso CSng(txtLowColorValue.Text) < CSng(txtHighColorValue.Text) Then
                    RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, SingleOr(txtLowColorValue.Text, mfLowColorValue), SingleOr(txtMiddleColorValue.Text, mfMiddleColorValue), SingleOr(txtHighColorValue.Text, mfHighColorValue), IntegerOr(txtHorizontalProjection.Text, mnHorizontalMargin), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)
                Else
                    MsgBox("Low, Middle, and High Color Values must be in ascending numerical order.", MsgBoxStyle.OkOnly, "Invalid setting")
                End If
            Else
                MsgBox("Low Color Value must be a numerical number between zero and 100.", MsgBoxStyle.OkOnly, "Invalid setting")
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the low handler, but middle must lie strictly between low and high. For
    ''' example, low 10, middle 10, high 90 fails the ordering test.
    ''' </summary>
    Private Sub txtMiddleColorValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMiddleColorValue.Leave
        Dim sFunction As String = String.Empty
        Try
            If mbInitializing Then Exit Sub

            If IsNumeric(txtMiddleColorValue.Text) AndAlso (CSng(txtMiddleColorValue.Text) >= 0) AndAlso (CSng(txtMiddleColorValue.Text) <= 100) Then
                ' Low is checked only for being numeric before it is compared; its own 0–100 range
                ' is left to its handler.
                If IsNumeric(txtLowColorValue.Text) AndAlso CSng(txtLowColorValue.Text) < CSng(txtMiddleColorValue.Text) AndAlso IsNumeric(txtHighColorValue.Text) AndAlso CSng(txtMiddleColorValue.Text) < CSng(txtHighColorValue.Text) Then
                    RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, SingleOr(txtLowColorValue.Text, mfLowColorValue), SingleOr(txtMiddleColorValue.Text, mfMiddleColorValue), SingleOr(txtHighColorValue.Text, mfHighColorValue), IntegerOr(txtHorizontalProjection.Text, mnHorizontalMargin), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)
                Else
                    MsgBox("Low, Middle, and High Color Values must be in ascending numerical order.", MsgBoxStyle.OkOnly, "Invalid setting")
                End If
            Else
                MsgBox("Middle Color Value must be a numerical number between zero and 100.", MsgBoxStyle.OkOnly, "Invalid setting")
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow again, with high required to exceed both low and middle. With low 10, middle 50,
    ''' high 40, the second comparison fails.
    ''' </summary>
    Private Sub txtHighColorValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHighColorValue.Leave
        Dim sFunction As String = String.Empty
        Try
            If mbInitializing Then Exit Sub

            If IsNumeric(txtHighColorValue.Text) AndAlso (CSng(txtHighColorValue.Text) >= 0) AndAlso (CSng(txtHighColorValue.Text) <= 100) Then
                If IsNumeric(txtLowColorValue.Text) AndAlso CSng(txtLowColorValue.Text) < CSng(txtHighColorValue.Text) AndAlso IsNumeric(txtMiddleColorValue.Text) AndAlso (CSng(txtMiddleColorValue.Text)) < CSng(txtHighColorValue.Text) Then
                    RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, SingleOr(txtLowColorValue.Text, mfLowColorValue), SingleOr(txtMiddleColorValue.Text, mfMiddleColorValue), SingleOr(txtHighColorValue.Text, mfHighColorValue), IntegerOr(txtHorizontalProjection.Text, mnHorizontalMargin), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)
                Else
                    MsgBox("Low, Middle, and High Color Values must be in ascending numerical order.", MsgBoxStyle.OkOnly, "Invalid setting")
                End If
            Else
                MsgBox("High Color Value must be a numerical number between zero and 100.", MsgBoxStyle.OkOnly, "Invalid setting")
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
    ''' <summary>
    ''' Accepts any numeric value of zero or more, with no upper bound, before raising the full
    ''' update.
    ''' </summary>
    Private Sub txtHOrizontalMargin_Leave() Handles txtHorizontalProjection.Leave
        Dim sFunction As String = String.Empty
        Try
            If mbInitializing Then Exit Sub

            ' Zero passes the >= 0 test. A fractional entry passes as typed and is rounded by CInt
            ' inside IntegerOr.
            If IsNumeric(txtHorizontalProjection.Text) AndAlso CSng(txtHorizontalProjection.Text) >= 0 Then
                RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, SingleOr(txtLowColorValue.Text, mfLowColorValue), SingleOr(txtMiddleColorValue.Text, mfMiddleColorValue), SingleOr(txtHighColorValue.Text, mfHighColorValue), IntegerOr(txtHorizontalProjection.Text, mnHorizontalMargin), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)
            Else
                MsgBox("Horizontal Margin must be a positive number.", MsgBoxStyle.OkOnly, "Invalid setting")
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves CheckedChanged for both check boxes, and it raises without validating.
    ''' Text that does not parse is replaced by the last good numbers through SingleOr and
    ''' IntegerOr.
    ''' </summary>
    Private Sub chkAdjustVerticalScale_Leave() Handles chkAdjustVerticalScale.CheckedChanged, chkPlotHistorical.CheckedChanged
        Dim sFunction As String = String.Empty
        Try
            If mbInitializing Then Exit Sub

            RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, SingleOr(txtLowColorValue.Text, mfLowColorValue), SingleOr(txtMiddleColorValue.Text, mfMiddleColorValue), SingleOr(txtHighColorValue.Text, mfHighColorValue), IntegerOr(txtHorizontalProjection.Text, mnHorizontalMargin), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs for a scope or mode change. When the two options are grouped, switching between them
    ''' raises CheckedChanged on both, so this runs twice for one click.
    ''' </summary>
    Private Sub SettingsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTradeScope.SelectedIndexChanged, optSymbol.CheckedChanged, optMarket.CheckedChanged
        Dim sFunction As String = String.Empty
        Try
            If mbInitializing Then Exit Sub

            RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, SingleOr(txtLowColorValue.Text, mfLowColorValue), SingleOr(txtMiddleColorValue.Text, mfMiddleColorValue), SingleOr(txtHighColorValue.Text, mfHighColorValue), IntegerOr(txtHorizontalProjection.Text, mnHorizontalMargin), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)

            ' The settings event is raised before the trade scopes are rebuilt with the newly
            ' selected name and mode.
            OTUtility2016.modUtilityMain.goOTProcessCallback.InitializeTradeScopes(cmbTradeScope.SelectedItem.ToString, False, optSymbol.Checked)
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
    ''' <summary>
    ''' One handler serves all three buttons. The sender's identity picks which label seeds the
    ''' dialog and which label receives the chosen colour.
    ''' </summary>
    Private Sub cmdChangeLowColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdChangeLowColor.Click, cmdChangeHighColor.Click, cmdChangeMiddleColor.Click
        Dim sFunction As String = String.Empty
        Try
            Dim bLowColor As Boolean
            Dim bMiddleColor As Boolean
            Dim bHighColor As Boolean

            bLowColor = (sender Is cmdChangeLowColor)
            bMiddleColor = (sender Is cmdChangeMiddleColor)
            bHighColor = (sender Is cmdChangeHighColor)

            If bLowColor Then
                dlgColor.Color = lblPickedLowColor.BackColor
            ElseIf bMiddleColor Then
                dlgColor.Color = lblPickedMiddleColor.BackColor
            ElseIf bHighColor Then
                dlgColor.Color = lblPickedHighColor.BackColor
            End If

            Select Case dlgColor.ShowDialog(Me)
                Case Windows.Forms.DialogResult.OK
                    If bLowColor Then
                        lblPickedLowColor.BackColor = dlgColor.Color
                    ElseIf bMiddleColor Then
                        lblPickedMiddleColor.BackColor = dlgColor.Color
                    ElseIf bHighColor Then
                        lblPickedHighColor.BackColor = dlgColor.Color
                    End If

                    ' Unlike the other handlers, this raise converts the text directly instead of
                    ' using SingleOr and IntegerOr. Non-numeric text therefore throws here and
                    ' goes to the catch filter, and the fallback fields are not updated.
                    RaiseEvent UpdateTradeScopeTab(cmbTradeScope.SelectedItem.ToString, optSymbol.Checked, lblPickedLowColor.BackColor.ToArgb, lblPickedMiddleColor.BackColor.ToArgb, lblPickedHighColor.BackColor.ToArgb, CSng(txtLowColorValue.Text), CSng(txtMiddleColorValue.Text), CSng(txtHighColorValue.Text), CInt(txtHorizontalProjection.Text), chkAdjustVerticalScale.Checked, chkPlotHistorical.Checked)

                ' Cancel or any other result leaves the label unchanged and raises nothing.
                Case Else
                    'The user must have hit Cancel. Do nothing.
            End Select
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunction)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFunction, True)
        End Try
    End Sub
#End Region
End Class
