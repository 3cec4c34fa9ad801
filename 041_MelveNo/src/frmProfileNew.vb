Option Explicit On

Imports DrasaDex

' File > New: the new profile's name and mode, one of those CProfile.Create takes (the list's index is the enuProfileMode).
Public Class frmProfileNew
    Inherits frmBase

    Private ReadOnly lblName As New Label With {.Name = "lblName", .Left = 12, .Top = 15, .Width = 80}
    Private ReadOnly txtName As New TextBox With {.Name = "txtName", .Left = 96, .Top = 12, .Width = 216}
    Private ReadOnly lblMode As New Label With {.Name = "lblMode", .Left = 12, .Top = 43, .Width = 80}
    ''' <summary>
    ''' DropDownList lets the user only pick one of the listed items, so SelectedIndex always points
    ''' at an entry that TranslateForm added.
    ''' </summary>
    Private ReadOnly cmbMode As New ComboBox With {.Name = "cmbMode", .Left = 96, .Top = 40, .Width = 216, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The button's DialogResult ends ShowDialog with OK without a click handler, and Cancel does
    ''' the same with Cancel.
    ''' </summary>
    Private ReadOnly cmdOK As New Button With {.Name = "cmdOK", .Left = 126, .Top = 76, .Width = 90, .DialogResult = DialogResult.OK}
    Private ReadOnly cmdCancel As New Button With {.Name = "cmdCancel", .Left = 222, .Top = 76, .Width = 90, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Name = "frmProfileNew"
        Controls.AddRange(New Control() {lblName, txtName, lblMode, cmbMode, cmdOK, cmdCancel})
        ClientSize = New System.Drawing.Size(324, 110)
        FormBorderStyle = FormBorderStyle.FixedDialog
        ' Enter presses OK and Esc presses Cancel.
        AcceptButton = cmdOK : CancelButton = cmdCancel
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("New Profile")
        lblName.Text = TL("Name:") : lblMode.Text = TL("Mode:")
        ' Clearing first means a repeated call still lists the three modes only once.
        cmbMode.Items.Clear()
        ' Order matters: GetNewProfile casts the selected index straight to enuProfileMode, so
        ' reordering or inserting an item changes the mode that comes back.
        cmbMode.Items.AddRange(New Object() {TL("End of day"), TL("Real time"), TL("Test (imported data files)")})
        ' The selection goes back to end of day each time the texts are set.
        cmbMode.SelectedIndex = enuProfileMode.enuEOD
        cmdOK.Text = TL("&OK") : cmdCancel.Text = TL("&Cancel")
    End Sub

    ' True, with the name and mode chosen, when the dialog closes with OK
    Public Function GetNewProfile(ByRef sName As String, ByRef nMode As enuProfileMode) As Boolean
        If ShowDialog() <> DialogResult.OK Then Return False
        ' The name is only trimmed here, so a blank entry comes back as an empty name with True.
        sName = txtName.Text.Trim
        nMode = CType(cmbMode.SelectedIndex, enuProfileMode)
        Return True
    End Function

End Class
