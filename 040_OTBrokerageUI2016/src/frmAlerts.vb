Imports System.Windows.Forms
Imports DrasaDex

' The alerts window of the brokerage UI in its plainest form (the library's own forms are not in the files): the alert
' manager's alerts, one row each (Delete removes the selected ones). Shown by the alert manager's ViewAlerts, closed by its HideAlerts.
Public Class frmAlerts
    Inherits Form

    Public WithEvents lvAlerts As New ListView With {.View = View.Details, .FullRowSelect = True, .Dock = DockStyle.Fill}

    Public Sub New()
        Text = TL("Alerts")
        Width = 560 : Height = 300
        For Each sColumn In {"Symbol", "Alert", "Limit", "Status", "Created", "Hit"}
            lvAlerts.Columns.Add(TL(sColumn), 90)
        Next
        Controls.Add(lvAlerts)
    End Sub

    Private moManager As IAlertManager

    Public Sub ShowAlerts(colAlerts As IEnumerable(Of IAlert), oManager As IAlertManager)
        moManager = oManager
        lvAlerts.Items.Clear()
        For Each oAlert In colAlerts
            lvAlerts.Items.Add(New ListViewItem({oAlert.Symbol, oAlert.RTField.ToString(), oAlert.Limit.ToString(), oAlert.Status.ToString(), oAlert.DateCreated.ToString(), If(oAlert.Status = IAlertManager.enuAlertStatus.Alert_Triggered, oAlert.DateHit.ToString(), "")}) With {.Tag = oAlert.AlertID})
        Next
        Show()
        BringToFront()
    End Sub

    Private Sub lvAlerts_KeyDown(sender As Object, e As KeyEventArgs) Handles lvAlerts.KeyDown
        If e.KeyCode <> Keys.Delete Then Return
        For Each nAlertID In lvAlerts.SelectedItems.Cast(Of ListViewItem).Select(Function(o) CInt(o.Tag)).ToArray()
            moManager.RemoveAlert(nAlertID, True)
        Next
    End Sub

End Class
