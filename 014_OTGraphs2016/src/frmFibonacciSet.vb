' Presents a settings dialog for a Fibonacci retracement drawing held by an IOTGraph, copying each
' property into form controls and back. Initialize stores the graph and its owning picture and
' calls ReadSettings to fill the controls. OK and Apply run CheckInput, then WriteSettings, which
' snapshots the graph's serialized settings before and after SetGraphSettings to decide whether
' anything changed. The picture is told about the change and refreshed only when that comparison
' finds a difference. Set As Default applies the same controls to a fresh graph object and hands
' its settings to the picture, leaving the edited graph untouched. Colours travel as OLE integers
' whose top byte is cleared on read and set on write.
Option Strict Off
Option Explicit On

Friend Class frmFibonacciSet
    Inherits DrasaDex.frmBase

    ''' <summary>
    ''' The graph whose properties the dialog reads and writes. Only Initialize sets it, so every
    ''' handler that touches it depends on Initialize having run first.
    ''' </summary>
    Private moGraph As DrasaDex.IOTGraph
    ''' <summary>
    ''' The picture that owns the graph. It receives GraphChange and Refresh after an effective
    ''' edit, and it stores the defaults passed by Set As Default.
    ''' </summary>
    Private moPicture As DrasaDex.IOTPicture
    ''' <summary>
    ''' True when the last WriteSettings found that the graph's serialized settings differ from
    ''' their state before the write; exposed through SettingsChanged.
    ''' </summary>
    Private mbSettingsChanged As Boolean

    ''' <summary>
    ''' Builds the controls, fills the style list and gives the colour swatches a starting blue.
    ''' ReadSettings later overwrites these values once Initialize supplies a graph.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.cboStyle.Items.Add("Solid")
        Me.cboStyle.Items.Add("Dash")
        Me.cboStyle.Items.Add("Dot")
        Me.cboStyle.Items.Add("Dash Dot")
        Me.cboStyle.Items.Add("Dash Dot Dot")
        Me.cboStyle.SelectedIndex = 0 ' Solid

        ' RGB(0, 0, 255) packs red in the low byte and blue in the third, giving &HFF0000, which
        ' FromOle reads as pure blue.
        Me.lblColor1.BackColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 255))
        Me.lblColor2.BackColor = Me.lblColor1.BackColor
        Me.lblColor4.BackColor = Me.lblColor1.BackColor
        Me.lblColor5.BackColor = Me.lblColor1.BackColor
        Me.lblColor6.BackColor = Me.lblColor1.BackColor
        Me.lblColor7.BackColor = Me.lblColor1.BackColor
        Me.lblColor8.BackColor = Me.lblColor1.BackColor
        Me.lblColor9.BackColor = Me.lblColor1.BackColor
        Me.lblColor10.BackColor = Me.lblColor1.BackColor

        ' No edit has been written to the graph yet.
        mbSettingsChanged = False

    End Sub

	Protected Overrides Sub InitializeNSComponents()
		'This is where non-standard initialization goes.

    End Sub

    ''' <summary>
    ''' Each caption goes through TL with its English text as the lookup key. The ampersand marks
    ''' the access-key letter, so translations should keep one.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.lblWidth.Text = DrasaDex.modLocalize.TL("&Width:")
        Me.lblStyle.Text = DrasaDex.modLocalize.TL("&Style:")
        Me.optExtendLinesToLastBar.Text = DrasaDex.modLocalize.TL("&Extend Lines to Last Bar")
        Me.optExtendLinesBy.Text = DrasaDex.modLocalize.TL("E&xtend Lines By")
        Me.lblBars.Text = DrasaDex.modLocalize.TL("bars")

        Me.cmdOK.Text = DrasaDex.modLocalize.TL("OK")
        Me.cmdCancel.Text = DrasaDex.modLocalize.TL("Cancel")
        Me.cmdApply.Text = DrasaDex.modLocalize.TL("Appl&y")
        Me.cmdSetAsDefault.Text = DrasaDex.modLocalize.TL("Set As &Default")

    End Sub
    ''' <summary>
    ''' Reports the result of the most recent WriteSettings, so a caller can check after the dialog
    ''' closes whether the graph was actually altered.
    ''' </summary>
    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            SettingsChanged = mbSettingsChanged
        End Get
    End Property


    ''' <summary>
    ''' Must be called before the form is used. The flag is cleared after ReadSettings so that
    ''' loading the controls never counts as a change.
    ''' </summary>
    Public Sub Initialize(ByRef oGraph As DrasaDex.IOTGraph, ByRef oPicture As DrasaDex.IOTPicture)
        moGraph = oGraph
        moPicture = oPicture
        ReadSettings()
        mbSettingsChanged = False

    End Sub
    ''' <summary>
    ''' Copies every graph property into its control. Colours are masked with &amp;HFFFFFF because
    ''' SetGraphSettings stores them with the top byte set. For example, a stored &amp;HFFFF0000
    ''' becomes &amp;HFF0000, which FromOle shows as blue.
    ''' </summary>
    Private Sub ReadSettings()
        Me.lblBaseLineColor.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciBaseLineColor)) And &HFFFFFF)

        ' The stored style is used directly as a list index. A value above 4 makes the
        ' SelectedIndex setter throw.
        Me.cboStyle.SelectedIndex = CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidLineStyle))
        Me.UdLineWidth.Value = CDec(moGraph.GetProperties(DrasaDex.ePropertyID.epidLineWidth))
        ' With Option Strict Off, 1 and 0 convert to CheckState.Checked and CheckState.Unchecked.
        Me.chkShowAccrossTimeframes.CheckState = IIf(CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidDrawLineOnAllTimeframes)), 1, 0)
        Me.chkDrawBaseLine.CheckState = IIf(CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciDrawBaseLine)), 1, 0)
        Me.chkDrawLabels.CheckState = IIf(CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciDrawLabels)), 1, 0)
        Me.txtNumExtendBars.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciExtendLineBardCount))
        Me.optExtendLinesToLastBar.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciExtendLineToLastBar))
        ' The two option buttons form a pair, so exactly one ends up checked from the single
        ' stored flag.
        Me.optExtendLinesBy.Checked = Not Me.optExtendLinesToLastBar.Checked
        Me.fraEights.Visible = True
        ' The ten level rows each have an enabled flag, a ratio shown as text and a colour swatch,
        ' read in that order.
        Me.chkLevel1.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel1enabled))
        Me.chkLevel2.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel2enabled))
        Me.chkLevel3.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel3enabled))
        Me.chkLevel4.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel4enabled))
        Me.chkLevel5.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel5enabled))
        Me.chkLevel6.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel6enabled))
        Me.chkLevel7.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel7enabled))
        Me.chkLevel8.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel8enabled))
        Me.chkLevel9.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel9enabled))
        Me.chkLevel10.Checked = CBool(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel10enabled))
        ' Ratios are shown through CStr, so the text follows the current culture's number format,
        ' the same format CSng parses back in SetGraphSettings.
        Me.txtLevel1.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel1pct))
        Me.txtLevel2.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel2pct))
        Me.txtLevel3.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel3pct))
        Me.txtLevel4.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel4pct))
        Me.txtLevel5.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel5pct))
        Me.txtLevel6.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel6pct))
        Me.txtLevel7.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel7pct))
        Me.txtLevel8.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel8pct))
        Me.txtLevel9.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel9pct))
        Me.txtLevel10.Text = CStr(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel10pct))
        Me.lblColor1.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel1color)) And &HFFFFFF)
        Me.lblColor2.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel2color)) And &HFFFFFF)
        Me.lblColor3.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel3color)) And &HFFFFFF)
        Me.lblColor4.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel4color)) And &HFFFFFF)
        Me.lblColor5.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel5color)) And &HFFFFFF)
        Me.lblColor6.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel6color)) And &HFFFFFF)
        Me.lblColor7.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel7color)) And &HFFFFFF)
        Me.lblColor8.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel8color)) And &HFFFFFF)
        Me.lblColor9.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel9color)) And &HFFFFFF)
        Me.lblColor10.BackColor = System.Drawing.ColorTranslator.FromOle( _
            CInt(moGraph.GetProperties(DrasaDex.ePropertyID.epidFibonacciLevel10color)) And &HFFFFFF)
    End Sub
    ''' <summary>
    ''' Validates first and returns without touching the graph or mbSettingsChanged if input is
    ''' rejected. Otherwise it compares byte snapshots of GetSettings taken before and after
    ''' SetGraphSettings. A different length, or any differing byte, sets the flag. For example,
    ''' changing only the width from 1 to 2 alters some byte, so the flag becomes True. Pressing
    ''' Apply with nothing edited leaves identical arrays and the flag False.
    ''' </summary>
    Private Sub WriteSettings()
        Dim vSettings1 As Object
        Dim vSettings2 As Object
        Dim bSettings1() As Byte
        Dim bSettings2() As Byte
        Dim nIdx As Integer
        If CheckInput() = False Then
            Exit Sub
        End If

        ' The snapshot must be taken before SetGraphSettings writes; otherwise both arrays would
        ' hold the new state and no change could be detected.
        vSettings1 = moGraph.GetSettings
        SetGraphSettings(moGraph)
        vSettings2 = moGraph.GetSettings

        mbSettingsChanged = False
        ' With Option Strict Off, the Object returned by GetSettings is converted to a byte array
        ' at run time, so it must actually hold bytes.
        bSettings1 = vSettings1
        bSettings2 = vSettings2
        If UBound(bSettings1) = UBound(bSettings2) Then
            ' Stops at the first differing byte, since one difference is enough.
            For nIdx = 0 To UBound(bSettings1)
                If bSettings2(nIdx) <> bSettings1(nIdx) Then
                    mbSettingsChanged = True
                    Exit For
                End If
            Next
        Else
            mbSettingsChanged = True
        End If

    End Sub

    ''' <summary>
    ''' Validates, writes, closes, and only then notifies the picture if the write changed
    ''' something. An unchanged graph causes no redraw.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim sProcName As String
        Dim s As String = String.Empty

		sProcName = "cmdOK_Click"

        Try


            With moPicture
                With moGraph
                    ' A rejected input leaves the dialog open so the user can correct it;
                    ' CheckInput has already shown the message.
                    If CheckInput() = False Then Exit Sub
                    Call WriteSettings()
                    Me.Close()
                    If mbSettingsChanged = True Then
                        ' GraphChange and Refresh go through the field references, which remain
                        ' set after Close.
                        moPicture.GraphChange(moGraph)
                        moPicture.Refresh()
                    End If
                End With
            End With

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), s)
			Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & s, True)

		End Try
		
	End Sub

    ''' <summary>
    ''' Closes without writing. Edits already applied through Apply stay on the graph.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Dim sProcName As String
        Dim s As String = String.Empty


        sProcName = "cmdCancel_Click"

        Try

            Me.Close()

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), s)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & s, True)

        End Try
    End Sub

    ''' <summary>
    ''' Follows the same write-and-notify path as OK but keeps the dialog open, so the user can try
    ''' several settings in turn.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click
        Dim sProcName As String

        Dim s As String = String.Empty


        sProcName = "cmdApply_Click"

        Try

            Call WriteSettings()
            If mbSettingsChanged = True Then
                moPicture.GraphChange(moGraph)
                moPicture.Refresh()
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), s)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & s, True)

        End Try
    End Sub

    ''' <summary>
    ''' Writes the form's values into a new retracement graph rather than moGraph. It then passes
    ''' that graph's type and serialized settings to the picture as defaults, so the graph being
    ''' edited is not changed.
    ''' </summary>
    Private Sub cmdSetAsDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSetAsDefault.Click
        Dim sProcName As String
        Dim oGraph As DrasaDex.IOTGraph
        Dim s As String = String.Empty


        sProcName = "cmdSetAsDefault_Click"

        Try


            If CheckInput() = False Then Exit Sub

            oGraph = New OTGraphs2016.CDrawFibonacciRetracements
            SetGraphSettings(oGraph)

            Call moPicture.SetDefaultSettings(oGraph.Type, oGraph.GetSettings)
            oGraph = Nothing

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), s)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & s, True)

        End Try
    End Sub
    ''' <summary>
    ''' Resets only the ten level rows in the form. Style, width, base line, extend options and the
    ''' other checkboxes keep their values, and nothing reaches the graph until OK or Apply.
    ''' </summary>
    Private Sub cmdRestoreDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRestoreDefault.Click
        Dim sProcName As String
        Dim s As String = String.Empty

        sProcName = "cmdRestoreDefault_Click"

        Try

            ' Each row gets its enabled flag, ratio text and colour. Levels 4, 7, 9 and 10 start
            ' unchecked.
            Me.chkLevel1.Checked = True
            Me.txtLevel1.Text = "0"
            Me.lblColor1.BackColor = System.Drawing.Color.Blue
            Me.chkLevel2.Checked = True
            Me.txtLevel2.Text = "0.25"
            Me.lblColor2.BackColor = System.Drawing.Color.LawnGreen
            Me.chkLevel3.Checked = True
            Me.txtLevel3.Text = "0.382"
            Me.lblColor3.BackColor = System.Drawing.Color.DeepPink
            Me.chkLevel4.Checked = False
            Me.txtLevel4.Text = "0.48"
            Me.lblColor4.BackColor = System.Drawing.Color.SlateGray
            Me.chkLevel5.Checked = True
            Me.txtLevel5.Text = "0.5"
            Me.lblColor5.BackColor = System.Drawing.Color.MediumPurple
            Me.chkLevel6.Checked = True
            Me.txtLevel6.Text = "0.618"
            Me.lblColor6.BackColor = System.Drawing.Color.Green
            Me.chkLevel7.Checked = False
            Me.txtLevel7.Text = "0.786"
            Me.lblColor7.BackColor = System.Drawing.Color.Brown
            Me.chkLevel8.Checked = True
            Me.txtLevel8.Text = "1"
            Me.lblColor8.BackColor = System.Drawing.Color.Black
            Me.chkLevel9.Checked = False
            Me.txtLevel9.Text = "1.382"
            Me.lblColor9.BackColor = System.Drawing.Color.Purple
            Me.chkLevel10.Checked = False
            Me.txtLevel10.Text = "1.618"
            Me.lblColor10.BackColor = System.Drawing.Color.DarkGreen

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), s)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & s, True)

        End Try
    End Sub

    ''' <summary>
    ''' One handler serves all eleven swatches by taking the last character of the sender's name.
    ''' "lblColor7" gives "7", and "lblColor10" gives "0", which maps to level 10.
    ''' "lblBaseLineColor" gives "r", which is not numeric and selects the base-line swatch.
    ''' </summary>
    Private Sub lblColor1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor1.Click, lblColor2.Click, lblColor3.Click, lblColor4.Click, lblColor5.Click, lblColor6.Click, lblColor7.Click, lblColor8.Click, lblColor9.Click, lblColor10.Click, lblBaseLineColor.Click
        Dim sProcName As String
        Dim l As System.Windows.Forms.Label
        Dim sLabel As String
        Dim nIdx As Integer
        Dim s As String = String.Empty

        sProcName = "lblColor1_Click"

        Try

            sLabel = CType(sender, System.Windows.Forms.Label).Name
            sLabel = sLabel.Substring(sLabel.Length - 1)
            If IsNumeric(sLabel) = False Then
                l = Me.lblBaseLineColor
            Else
                nIdx = CInt(sLabel)
                Select Case nIdx  'get label
                    Case 1 : l = Me.lblColor1
                    Case 2 : l = Me.lblColor2
                    Case 3 : l = Me.lblColor3
                    Case 4 : l = Me.lblColor4
                    Case 5 : l = Me.lblColor5
                    Case 6 : l = Me.lblColor6
                    Case 7 : l = Me.lblColor7
                    Case 8 : l = Me.lblColor8
                    Case 9 : l = Me.lblColor9
                    Case 0 : l = Me.lblColor10
                End Select

            End If

            ' Seeding the dialog with the current colour means Cancel leaves the swatch as it was;
            ' only OK replaces it.
            Me.dlgColor.Color = l.BackColor
            If Me.dlgColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                l.BackColor = Me.dlgColor.Color
            End If

        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), s)
            Call DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & s, True)

        End Try
    End Sub

    ''' <summary>
    ''' Writes every control into the given graph. It serves both the edited graph and the fresh one
    ''' built by Set As Default. It assumes CheckInput has passed, since the CShort and CSng
    ''' conversions throw on non-numeric text.
    ''' </summary>
    Private Sub SetGraphSettings(ByVal oGraph As DrasaDex.IOTGraph)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidLineStyle, Me.cboStyle.SelectedIndex)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidLineWidth, CShort(Me.UdLineWidth.Value))
        ' Or &HFF000000 sets the top byte of the OLE value, and ReadSettings strips it again with
        ' And &HFFFFFF. For example, blue's &HFF0000 is stored as &HFFFF0000.
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciBaseLineColor, System.Drawing.ColorTranslator.ToOle(Me.lblBaseLineColor.BackColor) Or &HFF000000)

        ' Only the last-bar choice is stored as a flag. The bar count below is written whichever
        ' option is selected.
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciExtendLineToLastBar, Me.optExtendLinesToLastBar.Checked)
        ' CheckInput only guarantees numeric text with a value from 1 to Short.MaxValue. CShort rounds, so
        ' "2.5" is stored as 2.
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciExtendLineBardCount, CShort(Me.txtNumExtendBars.Text))
        ' CBool of a CheckState gives False only for Unchecked (0); Checked and Indeterminate both
        ' give True.
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel1enabled, CBool(Me.chkLevel1.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel2enabled, CBool(Me.chkLevel2.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel3enabled, CBool(Me.chkLevel3.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel4enabled, CBool(Me.chkLevel4.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel5enabled, CBool(Me.chkLevel5.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel6enabled, CBool(Me.chkLevel6.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel7enabled, CBool(Me.chkLevel7.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel8enabled, CBool(Me.chkLevel8.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel9enabled, CBool(Me.chkLevel9.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel10enabled, CBool(Me.chkLevel10.CheckState))
        ' Ratios are stored as Single, so "0.382" is kept as the nearest Single value to 0.382.
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel1pct, CSng(Me.txtLevel1.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel2pct, CSng(Me.txtLevel2.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel3pct, CSng(Me.txtLevel3.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel4pct, CSng(Me.txtLevel4.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel5pct, CSng(Me.txtLevel5.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel6pct, CSng(Me.txtLevel6.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel7pct, CSng(Me.txtLevel7.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel8pct, CSng(Me.txtLevel8.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel9pct, CSng(Me.txtLevel9.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel10pct, CSng(Me.txtLevel10.Text))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel1color, System.Drawing.ColorTranslator.ToOle(Me.lblColor1.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel2color, System.Drawing.ColorTranslator.ToOle(Me.lblColor2.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel3color, System.Drawing.ColorTranslator.ToOle(Me.lblColor3.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel4color, System.Drawing.ColorTranslator.ToOle(Me.lblColor4.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel5color, System.Drawing.ColorTranslator.ToOle(Me.lblColor5.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel6color, System.Drawing.ColorTranslator.ToOle(Me.lblColor6.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel7color, System.Drawing.ColorTranslator.ToOle(Me.lblColor7.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel8color, System.Drawing.ColorTranslator.ToOle(Me.lblColor8.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel9color, System.Drawing.ColorTranslator.ToOle(Me.lblColor9.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciLevel10color, System.Drawing.ColorTranslator.ToOle(Me.lblColor10.BackColor) Or &HFF000000)
        oGraph.SetProperties(DrasaDex.ePropertyID.epidDrawLineOnAllTimeframes, CBool(Me.chkShowAccrossTimeframes.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciDrawBaseLine, CBool(Me.chkDrawBaseLine.CheckState))
        oGraph.SetProperties(DrasaDex.ePropertyID.epidFibonacciDrawLabels, CBool(Me.chkDrawLabels.CheckState))

    End Sub

    ''' <summary>
    ''' Checks fields in a fixed order and stops at the first bad one, so the user sees only one
    ''' message per attempt. The bar count must be numeric and, after CInt rounding, lie between 1
    ''' and Short.MaxValue, which keeps the later CShort from overflowing. For example, "0", "0.4"
    ''' and "40000" are rejected, while "12" passes. The level ratios only have to be numeric, and
    ''' any sign or size is accepted.
    ''' </summary>
    Private Function CheckInput() As Boolean
        If IsNumeric(Me.txtNumExtendBars.Text) = False OrElse CInt(Me.txtNumExtendBars.Text) < 1 OrElse CInt(Me.txtNumExtendBars.Text) > Short.MaxValue Then
            MsgBox("Number of bars to Extend Lines must be a positive number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel1.Text) = False Then
            MsgBox("Fibonacci Retracement Level 1 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel2.Text) = False Then
            MsgBox("Fibonacci Retracement Level 2 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel3.Text) = False Then
            MsgBox("Fibonacci Retracement Level 3 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel4.Text) = False Then
            MsgBox("Fibonacci Retracement Level 4 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel5.Text) = False Then
            MsgBox("Fibonacci Retracement Level 5 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel6.Text) = False Then
            MsgBox("Fibonacci Retracement Level 6 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel7.Text) = False Then
            MsgBox("Fibonacci Retracement Level 7 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel8.Text) = False Then
            MsgBox("Fibonacci Retracement Level 8 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel9.Text) = False Then
            MsgBox("Fibonacci Retracement Level 9 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If
        If IsNumeric(Me.txtLevel10.Text) = False Then
            MsgBox("Fibonacci Retracement Level 10 must be a number.", MsgBoxStyle.Exclamation, Me.Text)
            Return False
        End If

        Return True

    End Function
    ''' <summary>
    ''' On Error turns a failed CShort into False. Text that does not fit a Short, such as "40000"
    ''' or "abc", returns False, while "2.5" returns True because CShort rounds rather than fails.
    ''' </summary>
    Private Function IsInteger(ByVal sNumber As String) As Boolean
        On Error GoTo L0

        Dim nTest As Short

        nTest = CShort(sNumber)
        IsInteger = True
        Exit Function
L0:
        IsInteger = False
    End Function
    ''' <summary>
    ''' Uses the same pattern as IsInteger with CSng: any text CSng can convert returns True.
    ''' </summary>
    Private Function IsSingle(ByVal sNumber As String) As Boolean
        On Error GoTo L0

        Dim nTest As Single

        nTest = CSng(sNumber)
        IsSingle = True
        Exit Function
L0:
        IsSingle = False
    End Function

    ''' <summary>
    ''' Returns True only for text that converts to a Short between nMin and nMax inclusive.
    ''' Otherwise it shows a message naming the range and moves focus to the control. For nMin 1 and
    ''' nMax 100, "150" fails and "50" passes.
    ''' </summary>
    Public Function CheckInteger(ByRef txtEdit As System.Windows.Forms.Control, ByVal nMin As Short, ByVal nMax As Short) As Boolean
        Dim bNoError As Boolean
        If IsInteger(txtEdit.Text.ToString) = False Then
            bNoError = False
        Else
            bNoError = CType(txtEdit.Text, Short) >= nMin And CType(txtEdit.Text, Short) <= nMax
        End If
        If bNoError = False Then
            MsgBox("Please enter a valid number between " & nMin & " and " & nMax & ".", MsgBoxStyle.Exclamation)
            txtEdit.Focus()
        End If
        CheckInteger = bNoError
    End Function
    ''' <summary>
    ''' Single-valued counterpart of CheckInteger, with the same message and focus behaviour. For
    ''' fMin 0 and fMax 1, "1.2" fails and "0.618" passes.
    ''' </summary>
    Public Function CheckSingle(ByRef txtEdit As System.Windows.Forms.Control, ByVal fMin As Single, ByVal fMax As Single) As Boolean
        Dim bNoError As Boolean
        If IsSingle(txtEdit.Text) = False Then
            bNoError = False
        Else
            bNoError = CType(txtEdit.Text, Single) >= fMin And CType(txtEdit.Text, Single) <= fMax
        End If

        If bNoError = False Then
            MsgBox("Please enter a valid number between " & fMin & " and " & fMax & ".", MsgBoxStyle.Exclamation)
            txtEdit.Focus()

        End If
        CheckSingle = bNoError
    End Function

End Class
