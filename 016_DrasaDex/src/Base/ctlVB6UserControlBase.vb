' A user control hosted in a window of the older part of the program, known only by its handle.
Public Class ctlVB6UserControlBase
    Inherits System.Windows.Forms.UserControl

    ' Places the control in the window hWndParent (when that window belongs to this program).
    Public Sub Initialize(ByVal hWndParent As IntPtr)
        Dim oParent As Control = Control.FromHandle(hWndParent)
        If oParent IsNot Nothing AndAlso Parent IsNot oParent Then oParent.Controls.Add(Me)
    End Sub

    Public Sub SetPosition(ByVal nLeft As Integer, ByVal nTop As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer)
        SetBounds(nLeft, nTop, Math.Max(0, nWidth), Math.Max(0, nHeight))
    End Sub

    ' Leaves the host window and frees the control.
    Public Overloads Sub Dispose()
        If Parent IsNot Nothing Then Parent.Controls.Remove(Me)
        MyBase.Dispose()
    End Sub

End Class
