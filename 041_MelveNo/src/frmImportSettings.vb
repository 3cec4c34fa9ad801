Option Explicit On

Imports DrasaDex

' Asks which settings to import: the settings ticked in the list when the dialog closes with OK.
Public Class frmImportSettings
    Inherits frmBase

    Private ReadOnly lblPrompt As New Label With {.Name = "lblPrompt", .Left = 12, .Top = 12, .Width = 300}
    ''' <summary>
    ''' CheckOnClick makes a single click tick or untick an item, instead of first selecting it.
    ''' </summary>
    Private ReadOnly lstSettings As New CheckedListBox With {.Name = "lstSettings", .Left = 12, .Top = 36, .Width = 300, .Height = 120, .CheckOnClick = True}
    ''' <summary>
    ''' The OK and Cancel results close the dialog with no click handler of its own.
    ''' </summary>
    Private ReadOnly cmdOK As New Button With {.Name = "cmdOK", .Left = 126, .Top = 166, .Width = 90, .DialogResult = DialogResult.OK}
    Private ReadOnly cmdCancel As New Button With {.Name = "cmdCancel", .Left = 222, .Top = 166, .Width = 90, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Controls.AddRange(New Control() {lblPrompt, lstSettings, cmdOK, cmdCancel})
        ClientSize = New System.Drawing.Size(324, 200)
        FormBorderStyle = FormBorderStyle.FixedDialog
        AcceptButton = cmdOK : CancelButton = cmdCancel
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Import Settings")
        lblPrompt.Text = TL("Settings to import:")
        ' Clearing first keeps a repeated TranslateForm from doubling the entries, but it also
        ' drops any ticks. Because the items are translated text, their position (templates,
        ' strategies, focus lists, options) is what tells them apart.
        lstSettings.Items.Clear()
        lstSettings.Items.AddRange(New Object() {TL("Chart templates"), TL("Strategies"), TL("Focus lists"), TL("Options")})
        cmdOK.Text = TL("&OK") : cmdCancel.Text = TL("&Cancel")
    End Sub

End Class
