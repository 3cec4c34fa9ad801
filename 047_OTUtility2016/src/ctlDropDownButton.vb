Option Explicit On

' A button that opens its ContextMenuStrip below itself when clicked.
Public Class ctlDropDownButton
    Inherits Button

    Public Property ButtonText() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        If ContextMenuStrip IsNot Nothing Then ContextMenuStrip.Show(Me, New Point(0, Height))
    End Sub

End Class
