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

    ' The same for a control that is no ctlBase (041 frmAddQuickIndicator's editor).
    Public Shared Sub SetControlSize(ByVal oControl As System.Windows.Forms.Control, ByVal oPlaceholder As System.Windows.Forms.Control)
        oControl.Bounds = oPlaceholder.Bounds
        oControl.Anchor = oPlaceholder.Anchor
        If oControl.Parent IsNot oPlaceholder.Parent AndAlso oPlaceholder.Parent IsNot Nothing Then oPlaceholder.Parent.Controls.Add(oControl)
        oControl.BringToFront()
    End Sub

End Class
