Imports System.Windows.Forms
Imports DrasaDex

' The alerts window of the brokerage UI in its plainest form (the library's own forms are not in the files): the alert
' manager's alerts, one row each. Shown by the alert manager's ViewAlerts, closed by its HideAlerts.
Public Class frmAlerts
    Inherits Form

    Public ReadOnly lvAlerts As New ListView With {.View = View.Details, .FullRowSelect = True, .Dock = DockStyle.Fill}

    Public Sub New()
        Text = TL("Alerts")
        Width = 560 : Height = 300
        For Each sColumn In {"Symbol", "Alert", "Limit", "Status", "Created", "Hit"}
            lvAlerts.Columns.Add(TL(sColumn), 90)
        Next
        Controls.Add(lvAlerts)
    End Sub

    Public Sub ShowAlerts(colAlerts As IEnumerable(Of IAlert))
        lvAlerts.Items.Clear()
        For Each oAlert In colAlerts
            lvAlerts.Items.Add(New ListViewItem({oAlert.Symbol, oAlert.RTField.ToString(), oAlert.Limit.ToString(), oAlert.Status.ToString(), oAlert.DateCreated.ToString(), If(oAlert.Status = IAlertManager.enuAlertStatus.Alert_Triggered, oAlert.DateHit.ToString(), "")}))
        Next
        Show()
        BringToFront()
    End Sub

End Class
