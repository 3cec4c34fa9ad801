' Base of the program's user controls: on loading, a control sets up its own components and then translates its texts.
Public Class ctlBase
    Inherits System.Windows.Forms.UserControl

    Protected Overridable Sub InitializeNSComponents()
    End Sub

    Protected Overridable Sub TranslateForm()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        InitializeNSComponents()
        TranslateForm()
        MyBase.OnLoad(e)
    End Sub

    ' Takes the place, size and anchoring of the hidden placeholder label on its form.
    Public Sub SetControlSize(ByVal oPlaceholder As System.Windows.Forms.Control)
        Bounds = oPlaceholder.Bounds
        Anchor = oPlaceholder.Anchor
        If Parent IsNot oPlaceholder.Parent AndAlso oPlaceholder.Parent IsNot Nothing Then oPlaceholder.Parent.Controls.Add(Me)
        BringToFront()
    End Sub

End Class
