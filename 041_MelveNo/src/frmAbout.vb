Option Strict Off
Option Explicit On

' Help > About: the program's name, edition and version.
Public Class frmAbout
    Inherits Form

    Friend WithEvents lblInfo As New Label
    Friend WithEvents cmdOK As New Button

    Public Sub New()
        Text = "About"
        Name = "frmAbout"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(320, 120)
        lblInfo.SetBounds(12, 12, 296, 60)
        cmdOK.SetBounds(233, 84, 75, 25)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        AcceptButton = cmdOK
        Controls.AddRange(New Control() {lblInfo, cmdOK})
    End Sub

    ' The title and version of the program's assembly (its project file names them)
    Public Sub Display(ByVal sEdition As String)
        Dim oInfo As New ApplicationServices.AssemblyInfo(GetType(frmAbout).Assembly)
        lblInfo.Text = oInfo.Title & " " & sEdition & vbCrLf & "Version " & oInfo.Version.ToString
        ShowDialog()
    End Sub

End Class
