Option Explicit On

Imports System.Reflection
Imports DrasaDex

' The group trader's settings, one page for the groups and one for the ETFs: a control for each setting of
' TypeGroupTraderSettings (the sort and calculation fields chosen among the fields handed in by caption).
Public Class frmGroupTraderSettings
    Inherits Form

    ''' <summary>
    ''' Edits two TypeGroupTraderSettings values, one for groups and one for ETFs. It builds a
    ''' control for each public field through reflection and reads the controls back into new
    ''' values. Initialize must run first: it keeps the first nNumFields field names and captions,
    ''' which must be parallel arrays, and builds both pages. String fields are picked by caption
    ''' from a combo box but stored as the field name at the same index; booleans use check boxes,
    ''' enums their names, and other fields a number box. GetSettings then returns the edited values
    ''' from macControls.
    ''' </summary>
    Private ReadOnly tabPages As New TabControl With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Index 0 holds the Groups page's controls and index 1 the ETFs page's, each keyed by the
    ''' field it edits.
    ''' </summary>
    Private ReadOnly macControls(1) As Dictionary(Of FieldInfo, Control)
    Private masField() As String
    Private masCaption() As String

    Public Sub New()
        Text = TL("Group Trader Settings")
        ClientSize = New Size(420, 560)
        StartPosition = FormStartPosition.CenterParent
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
        Dim cmdCancel As New Button With {.Text = TL("Cancel"), .DialogResult = DialogResult.Cancel}
        Dim cmdOK As New Button With {.Text = TL("OK"), .DialogResult = DialogResult.OK}
        ' When the form is shown modally, the OK button's DialogResult closes it; when shown
        ' modeless it is only hidden, so its controls can still be read.
        AddHandler cmdOK.Click, Sub() If Not Modal Then Hide()
        pnlButtons.Controls.AddRange(New Control() {cmdCancel, cmdOK})
        Controls.AddRange(New Control() {tabPages, pnlButtons})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public Sub Initialize(ByVal asField() As String, ByVal asCaption() As String, ByVal nNumFields As Integer, ByVal tGroupSettings As TypeGroupTraderSettings, ByVal tETFSettings As TypeGroupTraderSettings)
        masField = asField.Take(nNumFields).ToArray
        masCaption = asCaption.Take(nNumFields).ToArray
        tabPages.TabPages.Clear()
        AddPage(0, TL("Groups"), tGroupSettings)
        AddPage(1, TL("ETFs"), tETFSettings)
    End Sub

    Private Sub AddPage(ByVal nPage As Integer, ByVal sTitle As String, ByVal tSettings As TypeGroupTraderSettings)
        Dim oPage As New TabPage(sTitle)
        Dim tblSettings As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        macControls(nPage) = New Dictionary(Of FieldInfo, Control)
        For Each oField As FieldInfo In GetType(TypeGroupTraderSettings).GetFields
            Dim vValue As Object = oField.GetValue(tSettings)
            Dim oControl As Control
            If oField.FieldType Is GetType(String) Then
                Dim cbo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
                cbo.Items.AddRange(masCaption)
                ' IndexOf gives -1 for a value not among the field names, which leaves the combo
                ' box with no selection.
                cbo.SelectedIndex = Array.IndexOf(masField, CStr(vValue))
                oControl = cbo
            ElseIf oField.FieldType Is GetType(Boolean) Then
                oControl = New CheckBox With {.Checked = CBool(vValue)}
            ElseIf oField.FieldType.IsEnum Then
                Dim cbo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
                cbo.Items.AddRange([Enum].GetNames(oField.FieldType))
                cbo.SelectedItem = [Enum].GetName(oField.FieldType, vValue)
                oControl = cbo
            Else
                ' Any other field type is taken as a number from 0 to 100000, with two decimals
                ' only for Single.
                oControl = New NumericUpDown With {.Maximum = 100000, .DecimalPlaces = If(oField.FieldType Is GetType(Single), 2, 0), .Value = CDec(vValue)}
            End If
            ' The label is the field's name without its first character.
            tblSettings.Controls.Add(New Label With {.Text = oField.Name.Substring(1), .AutoSize = True})
            tblSettings.Controls.Add(oControl)
            macControls(nPage).Add(oField, oControl)
        Next
        oPage.Controls.Add(tblSettings)
        tabPages.TabPages.Add(oPage)
    End Sub

    Private Function ReadPage(ByVal nPage As Integer) As TypeGroupTraderSettings
        ' Held as Object so that, should the type be a value type, every SetValue writes into the
        ' one boxed copy that is returned.
        Dim oSettings As Object = New TypeGroupTraderSettings
        For Each kv As KeyValuePair(Of FieldInfo, Control) In macControls(nPage)
            Dim oField As FieldInfo = kv.Key
            If oField.FieldType Is GetType(String) Then
                Dim n As Integer = CType(kv.Value, ComboBox).SelectedIndex
                ' No selection reads back as the empty string, so a stored name missing from the
                ' list becomes empty after OK.
                oField.SetValue(oSettings, If(n < 0, "", masField(n)))
            ElseIf oField.FieldType Is GetType(Boolean) Then
                oField.SetValue(oSettings, CType(kv.Value, CheckBox).Checked)
            ElseIf oField.FieldType.IsEnum Then
                oField.SetValue(oSettings, [Enum].Parse(oField.FieldType, CStr(CType(kv.Value, ComboBox).SelectedItem)))
            Else
                oField.SetValue(oSettings, Convert.ChangeType(CType(kv.Value, NumericUpDown).Value, oField.FieldType))
            End If
        Next
        Return CType(oSettings, TypeGroupTraderSettings)
    End Function

    Public Sub GetSettings(ByRef tGroupSettings As TypeGroupTraderSettings, ByRef tETFSettings As TypeGroupTraderSettings)
        tGroupSettings = ReadPage(0)
        tETFSettings = ReadPage(1)
    End Sub

End Class
