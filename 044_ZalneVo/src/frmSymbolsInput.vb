Option Explicit On

Imports DrasaDex

' Asks for a symbol.
Public Class frmSymbolsInput
    Inherits Form

    ''' <summary>
    ''' A small dialog that asks for a symbol, starting from sInitialSymbol. Typed letters are
    ''' upper-cased, Enter and Escape act as OK and Cancel, and the caller reads Symbol after
    ''' ShowDialog returns.
    ''' </summary>
    Private ReadOnly txtSymbol As New TextBox With {.Dock = DockStyle.Top, .CharacterCasing = CharacterCasing.Upper}

    Public Sub New(ByVal sInitialSymbol As String)
        Text = TL("Enter Symbol")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(260, 64)
        Dim cmdOK As New Button With {.Text = TL("OK"), .DialogResult = DialogResult.OK, .Location = New Point(90, 32)}
        Dim cmdCancel As New Button With {.Text = TL("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Point(172, 32)}
        Controls.AddRange(New Control() {txtSymbol, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
        txtSymbol.Text = sInitialSymbol
    End Sub

    ''' <summary>
    ''' The text as it stands in the box, read when the dialog returned OK.
    ''' </summary>
    Public ReadOnly Property Symbol() As String
        Get
            Return txtSymbol.Text
        End Get
    End Property

End Class
