Public Class ctlBase
    Inherits System.Windows.Forms.UserControl
End Class
