Public Class frmBase
    Inherits System.Windows.Forms.Form
End Class
