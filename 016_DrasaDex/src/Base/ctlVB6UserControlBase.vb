Public Class ctlVB6UserControlBase
    Inherits System.Windows.Forms.UserControl
End Class
