Imports System.Drawing
Imports System.Windows.Forms
Imports DrasaDex

' Settings dialog of a fulcrum line (CDrawFulcrum.DoSettings): width, colour and style of the fulcrum line and of
' its two cushions, the cushion sizes and the ATR periods, read and written through the tool's properties
' (enuFulcrumProp ids).
Friend Class frmFulcrumLineSet
    Inherits DrasaDex.frmBase

    Private moGraph As IOTGraph
    Private moPicture As IOTPicture
    Private mbSettingsChanged As Boolean
    ''' <summary>
    ''' Each row is one line the dialog edits and holds the property ids of width, colour and style
    ''' in that order. Initialize and cmdOK_Click read columns 0, 1 and 2 that way, and row i
    ''' matches masRowNames(i) and the controls at index i.
    ''' </summary>
    Private ReadOnly maRows()() As Short = {
        New Short() {enuFulcrumProp.enuLinePropFulcrumWidth, enuFulcrumProp.enuLinePropFulcrumColor, enuFulcrumProp.enuLinePropFulcrumStyle},
        New Short() {enuFulcrumProp.enuLinePropFulcrumCushionWidth, enuFulcrumProp.enuLinePropFulcrumCushionColor, enuFulcrumProp.enuLinePropFulcrumCushionStyle},
        New Short() {enuFulcrumProp.enuLinePropTradingCushionWidth, enuFulcrumProp.enuLinePropTradingCushionColor, enuFulcrumProp.enuLinePropTradingCushionStyle}}
    Private ReadOnly masRowNames() As String = {"Fulcrum Line", "Fulcrum Cushion", "Trading Cushion"}
    ''' <summary>
    ''' Three controls of each kind, at indices 0 to 2, filled by the constructor's loop.
    ''' </summary>
    Private ReadOnly maudWidth(2) As NumericUpDown, maColor(2) As Button, macboStyle(2) As ComboBox
    Private ReadOnly malblRow(2) As Label
    Private ReadOnly txtFulcrumCushion As New TextBox, txtTradingCushion As New TextBox, udATRPeriods As New NumericUpDown
    Private ReadOnly lblFulcrumCushion As New Label, lblTradingCushion As New Label, lblATRPeriods As New Label
    ''' <summary>
    ''' WithEvents lets cmdOK_Click use Handles. The colour buttons are wired with AddHandler
    ''' instead.
    ''' </summary>
    Private WithEvents cmdOK As New Button, cmdCancel As New Button

    Public Sub New()
        MyBase.New()
        FormBorderStyle = FormBorderStyle.FixedDialog : MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent : ClientSize = New Size(430, 230) : Text = "Fulcrum Line Settings"
        ' Row i sits at y = 10 + 30i, so the rows are at 10, 40 and 70. Each label sits 4 pixels
        ' lower to line up with the text of its inputs.
        For i As Integer = 0 To 2
            malblRow(i) = New Label With {.Location = New Point(10, 14 + i * 30), .AutoSize = True}
            ' The range 1 to 10 matches the clamp in Initialize. A NumericUpDown throws when Value
            ' is set outside Minimum and Maximum.
            maudWidth(i) = New NumericUpDown With {.Location = New Point(130, 10 + i * 30), .Width = 50, .Minimum = 1, .Maximum = 10}
            maColor(i) = New Button With {.Location = New Point(190, 10 + i * 30), .Size = New Size(60, 23), .FlatStyle = FlatStyle.Flat}
            macboStyle(i) = New ComboBox With {.Location = New Point(260, 10 + i * 30), .Width = 150, .DropDownStyle = ComboBoxStyle.DropDownList}
            ' There are five styles, so the stored style index is clamped to 0 to 4 and is written
            ' back as the selected index.
            macboStyle(i).Items.AddRange(New Object() {"Solid", "Dash", "Dot", "Dash Dot", "Dash Dot Dot"})
            AddHandler maColor(i).Click, AddressOf cmdColor_Click
            Controls.AddRange(New Control() {malblRow(i), maudWidth(i), maColor(i), macboStyle(i)})
        Next
        lblFulcrumCushion.Location = New Point(10, 114) : lblFulcrumCushion.AutoSize = True : txtFulcrumCushion.Location = New Point(130, 110)
        lblTradingCushion.Location = New Point(10, 144) : lblTradingCushion.AutoSize = True : txtTradingCushion.Location = New Point(130, 140)
        lblATRPeriods.Location = New Point(260, 114) : lblATRPeriods.AutoSize = True
        udATRPeriods.Location = New Point(360, 110) : udATRPeriods.Width = 50 : udATRPeriods.Minimum = 1 : udATRPeriods.Maximum = 500
        cmdOK.Location = New Point(250, 190) : cmdCancel.Location = New Point(335, 190)
        ' Cancel closes the dialog through its DialogResult alone and leaves SettingsChanged
        ' False. OK has no DialogResult of its own, so cmdOK_Click runs and sets it.
        cmdCancel.DialogResult = DialogResult.Cancel : AcceptButton = cmdOK : CancelButton = cmdCancel
        Controls.AddRange(New Control() {lblFulcrumCushion, txtFulcrumCushion, lblTradingCushion, txtTradingCushion, lblATRPeriods, udATRPeriods, cmdOK, cmdCancel})
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = modLocalize.TL(Text)
        For i As Integer = 0 To 2 : malblRow(i).Text = modLocalize.TL(masRowNames(i)) : Next
        lblFulcrumCushion.Text = modLocalize.TL("Fulcrum Cushion:")
        lblTradingCushion.Text = modLocalize.TL("Trading Cushion:")
        lblATRPeriods.Text = modLocalize.TL("ATR Periods:")
        cmdOK.Text = modLocalize.TL("OK")
        cmdCancel.Text = modLocalize.TL("Cancel")
    End Sub

    Public ReadOnly Property SettingsChanged() As Boolean
        Get
            Return mbSettingsChanged
        End Get
    End Property

    ''' <summary>
    ''' Fills every control from the graph's current properties. cmdOK_Click writes back to the
    ''' graph kept here.
    ''' </summary>
    Public Sub Initialize(ByVal oGraph As IOTGraph, ByVal oPicture As IOTPicture)
        moGraph = oGraph : moPicture = oPicture
        For i As Integer = 0 To 2
            ' Values are clamped before assignment: a stored width of 0 shows as 1, and a width of
            ' 15 shows as 10.
            maudWidth(i).Value = Math.Max(1, Math.Min(10, CInt(moGraph.GetProperties(maRows(i)(0)))))
            ' Only the low 24 bits are kept, so a high byte such as the one in &H80000000 is
            ' dropped before the OLE colour becomes a Color.
            maColor(i).BackColor = ColorTranslator.FromOle(CInt(moGraph.GetProperties(maRows(i)(1))) And &HFFFFFF)
            macboStyle(i).SelectedIndex = Math.Max(0, Math.Min(4, CInt(moGraph.GetProperties(maRows(i)(2)))))
        Next
        txtFulcrumCushion.Text = CStr(moGraph.GetProperties(enuFulcrumProp.enuLinePropFulcrumCushion))
        txtTradingCushion.Text = CStr(moGraph.GetProperties(enuFulcrumProp.enuLinePropTradingCushion))
        udATRPeriods.Value = Math.Max(1, Math.Min(500, CInt(moGraph.GetProperties(enuFulcrumProp.enuLinePropATRPeriods))))
    End Sub

    ''' <summary>
    ''' The chosen colour only changes the button. The graph receives it when OK is pressed.
    ''' </summary>
    Private Sub cmdColor_Click(ByVal sender As Object, ByVal e As EventArgs)
        Using dlg As New ColorDialog With {.Color = CType(sender, Button).BackColor}
            If dlg.ShowDialog(Me) = DialogResult.OK Then CType(sender, Button).BackColor = dlg.Color
        End Using
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        For i As Integer = 0 To 2
            ' The width goes back as a Short, the colour through ToOle and the style as the combo
            ' index.
            moGraph.SetProperties(maRows(i)(0), CShort(maudWidth(i).Value))
            moGraph.SetProperties(maRows(i)(1), ColorTranslator.ToOle(maColor(i).BackColor))
            moGraph.SetProperties(maRows(i)(2), macboStyle(i).SelectedIndex)
        Next
        ' Val reads the leading number of the text, so "1.5x" gives 1.5 and text with no leading
        ' number gives 0.
        moGraph.SetProperties(enuFulcrumProp.enuLinePropFulcrumCushion, Val(txtFulcrumCushion.Text))
        moGraph.SetProperties(enuFulcrumProp.enuLinePropTradingCushion, Val(txtTradingCushion.Text))
        moGraph.SetProperties(enuFulcrumProp.enuLinePropATRPeriods, CInt(udATRPeriods.Value))
        mbSettingsChanged = True
        ' The picture is told of the change only when one was passed to Initialize.
        If moPicture IsNot Nothing Then moPicture.GraphChange(moGraph)
        DialogResult = DialogResult.OK
    End Sub

End Class
