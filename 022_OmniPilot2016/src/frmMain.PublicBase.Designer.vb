Partial Public Class frmMain
    Inherits DrasaDex.frmBase

End Class
