Imports DrasaDex.modLocalize

Friend Class frmUserInput
    Inherits DrasaDex.frmBase

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' TranslateForm sets only the button captions, so title and label stay as passed.
    ''' </summary>
    Public Sub Initialize(ByVal sTitle As String, ByVal sLabel As String, ByVal sDefaultValue As String)
        '
        ' Called to set the title, the label and the default value
        '
        Me.Text = sTitle
        lblInput.Text = sLabel
        txtInput.Text = sDefaultValue
    End Sub

    ''' <summary>
    ''' Returns the text as typed, even after Cancel. Callers must check DialogResult.
    ''' </summary>
    Public Function GetData() As String
        GetData = txtInput.Text
    End Function
    Protected Overrides Sub TranslateForm()
        cmdCancel.Text = TL("&Cancel")
        cmdOK.Text = TL("&OK")
    End Sub
End Class
