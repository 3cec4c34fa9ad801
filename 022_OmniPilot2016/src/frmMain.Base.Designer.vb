Partial Class frmMain
    Inherits DrasaDex.frmBase

End Class
