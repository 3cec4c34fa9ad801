Option Explicit On
Imports DrasaDex.modLocalize
Imports OTUtility2016

' Tools > Options: the program options the code reads from the INI's Options section.
Public Class frmOptions
    Inherits DrasaDex.frmBase

    Friend WithEvents chkDownloadNews As New CheckBox
    Friend WithEvents chkCrossHairsDisabled As New CheckBox
    Friend WithEvents lblMarketSymbol As New Label
    Friend WithEvents txtMarketSymbol As New TextBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Name = "frmOptions"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(340, 140)
        chkDownloadNews.SetBounds(12, 12, 316, 20)
        chkCrossHairsDisabled.SetBounds(12, 36, 316, 20)
        lblMarketSymbol.SetBounds(12, 66, 120, 20)
        txtMarketSymbol.SetBounds(140, 64, 100, 20)
        cmdOK.SetBounds(172, 104, 75, 25)
        cmdCancel.SetBounds(253, 104, 75, 25)
        ' Only Cancel closes by its DialogResult. OK sets the result in cmdOK_Click after the
        ' check, so an empty symbol keeps the dialog open.
        cmdCancel.DialogResult = DialogResult.Cancel
        ' Enter runs cmdOK_Click through AcceptButton, so the same check applies.
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        Controls.AddRange(New Control() {chkDownloadNews, chkCrossHairsDisabled, lblMarketSymbol, txtMarketSymbol, cmdOK, cmdCancel})
    End Sub

    Protected Overrides Sub TranslateForm()
        Text = TL("Options")
        chkDownloadNews.Text = TL("Download news and fundamentals")
        chkCrossHairsDisabled.Text = TL("Disable chart crosshairs")
        lblMarketSymbol.Text = TL("Market symbol:")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        With goGlobals.goIni
            ' These read the same three Options keys that cmdOK_Click writes, so the saved values
            ' reappear the next time the dialog opens.
            chkDownloadNews.Checked = .LoadData("Options", "DownloadNewsFundamentals", True)
            chkCrossHairsDisabled.Checked = .LoadData("Options", "CrossHairsDisabled", False)
            txtMarketSymbol.Text = .LoadData("Options", "MarketSymbol", "$SPX")
        End With
    End Sub

    ' Saves and closes with OK; an empty market symbol is refused.
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Trim makes a box holding only spaces count as empty, and the saved symbol is trimmed
        ' too: " $SPX " is stored as "$SPX".
        If Trim(txtMarketSymbol.Text) = "" Then
            MsgBox(TL("Enter the market symbol."), MsgBoxStyle.Exclamation, Text)
            txtMarketSymbol.Focus()
            Exit Sub
        End If
        With goGlobals.goIni
            ' The options are written only after the check passes; Cancel writes nothing.
            .SaveData("Options", "DownloadNewsFundamentals", chkDownloadNews.Checked)
            .SaveData("Options", "CrossHairsDisabled", chkCrossHairsDisabled.Checked)
            .SaveData("Options", "MarketSymbol", Trim(txtMarketSymbol.Text))
        End With
        ' Setting DialogResult closes the modal dialog with OK.
        DialogResult = DialogResult.OK
    End Sub

End Class
