Option Explicit On

' Picks the country of the symbols database: the two-letter folders under SymbolsDB beside the program, and US.
Friend Class frmSelectCountryDB
    Inherits Form

    ''' <summary>
    ''' DropDownList means SelectedItem is always one of the listed codes, never free text.
    ''' </summary>
    Private ReadOnly cboCountry As New ComboBox With {.Left = 10, .Top = 30, .Width = 200, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' OK and Cancel close the dialog through their DialogResult and have no handlers of their own.
    ''' </summary>
    Private ReadOnly cmdOK As New Button With {.Text = "OK", .Left = 50, .Top = 65, .DialogResult = DialogResult.OK}
    Private ReadOnly cmdCancel As New Button With {.Text = "Cancel", .Left = 135, .Top = 65, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Symbols Database Country"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(220, 100)
        Controls.Add(New Label With {.Text = "Country of the symbols database:", .Left = 10, .Top = 8, .Width = 200})
        Controls.AddRange(New Control() {cboCountry, cmdOK, cmdCancel})
        AcceptButton = cmdOK : CancelButton = cmdCancel
    End Sub

    ' Shows the choice with sCountry selected; on OK sCountry is the one chosen.
    Public Function SelectCountry(ByRef sCountry As String) As Boolean
        ' When gsAppPath is Nothing, the path is just "SymbolsDB", relative to the current
        ' directory.
        Dim sDir As String = IO.Path.Combine(If(gsAppPath, ""), "SymbolsDB")
        If IO.Directory.Exists(sDir) Then
            For Each sSub As String In IO.Directory.GetDirectories(sDir)
                ' Only folder names exactly two characters long are taken, upper-cased; for
                ' example, "de" becomes "DE".
                If IO.Path.GetFileName(sSub).Length = 2 Then cboCountry.Items.Add(IO.Path.GetFileName(sSub).ToUpper)
            Next
        End If
        ' US is added when missing, so the list is never empty and index 0 is always valid.
        If Not cboCountry.Items.Contains("US") Then cboCountry.Items.Add("US")
        ' FindStringExact returns -1 when sCountry is not listed; Math.Max then selects the first
        ' item instead.
        cboCountry.SelectedIndex = Math.Max(0, cboCountry.FindStringExact(sCountry))
        ' On Cancel, sCountry is left as it was passed in.
        If ShowDialog() <> DialogResult.OK Then Return False
        sCountry = CStr(cboCountry.SelectedItem)
        Return True
    End Function

End Class
