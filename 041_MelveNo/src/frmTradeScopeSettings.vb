Option Explicit On

Imports System.Windows.Forms

' The chart's TradeScope dialog (CChart.EditTradeScope): the TradeScope panel (ctlTradeScopeSettings) over the
' chart's template, with OK and Cancel; OK hands the panel's values back to the template (GetValues).
Public Class frmTradeScopeSettings
    Inherits DrasaDex.frmBase

    Friend WithEvents ctlSettings As New ctlTradeScopeSettings
    ''' <summary>
    ''' These texts are fixed rather than passed through TL; each button's DialogResult closes the
    ''' dialog without a handler.
    ''' </summary>
    Friend WithEvents cmdOK As New Button With {.Text = "&OK", .DialogResult = DialogResult.OK}
    Friend WithEvents cmdCancel As New Button With {.Text = "&Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = TL("TradeScope Settings")
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False : ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        ' The client area is the panel plus 8 pixels on each side and 48 pixels of height for the
        ' margin and the buttons, e.g. a 400 by 300 panel gives 416 by 348.
        ClientSize = New Drawing.Size(ctlSettings.Width + 16, ctlSettings.Height + 48)
        ctlSettings.Location = New Drawing.Point(8, 8)
        ' Cancel sits 8 pixels in from the bottom-right corner and OK 8 pixels to its left; both
        ' read ClientSize, so they must follow the size line above.
        cmdCancel.Location = New Drawing.Point(ClientSize.Width - cmdCancel.Width - 8, ClientSize.Height - cmdCancel.Height - 8)
        cmdOK.Location = New Drawing.Point(cmdCancel.Left - cmdOK.Width - 8, cmdCancel.Top)
        Controls.AddRange({ctlSettings, cmdOK, cmdCancel})
        AcceptButton = cmdOK : CancelButton = cmdCancel
    End Sub

    Public Sub Initialize(ByVal oTemplate As CChartTemplate)
        With oTemplate
            ' The panel starts from the template's current TradeScope values.
            ctlSettings.Initialize(.TradeScope, .SymbolTradeScope, .TradeScopeLowColor, .TradeScopeMiddleColor, .TradeScopeHighColor, .TradeScopeLowColorValue, .TradeScopeMiddleColorValue, .TradeScopeHighColorValue, .HorizontalMargin, .AdjustVerticalScale, .TradeScopePlotHistorical)
        End With
    End Sub

    Public Sub GetValues(ByVal oTemplate As CChartTemplate)
        ' The panel's values are written into the template; nothing here checks how the dialog
        ' closed, so the caller decides whether to call it.
        ctlSettings.GetValues(oTemplate)
    End Sub

End Class
