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

End Class
