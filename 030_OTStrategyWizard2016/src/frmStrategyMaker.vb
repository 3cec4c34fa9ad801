' Declares a form button WithEvents so Handles clauses can receive its events.
Partial Class frmStrategyMaker
    Inherits DrasaDex.frmBase
    Public WithEvents cmdEditSettings As System.Windows.Forms.Button
End Class
