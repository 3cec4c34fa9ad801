Imports System.Windows.Forms
Imports DrasaDex

' The order notifications window of the brokerage UI in its plainest form (the library's own forms are not in the files):
' a broker's open notifications (a position's profit and loss stops), one row each. Shown by the broker's ShowNotifications.
Public Class frmNotifications
    Inherits Form

    Public ReadOnly lvNotifications As New ListView With {.View = View.Details, .FullRowSelect = True, .Dock = DockStyle.Fill}

    Public Shared Function ShowNotifications(sBroker As String, colNotifications As IEnumerable(Of IOrderNotification)) As frmNotifications
        Dim frm As New frmNotifications With {.Text = TL("Notifications") & " - " & sBroker, .Width = 520, .Height = 300}
        For Each sColumn In {"Account", "Symbol", "Date", "Profit Stop", "Loss Stop"}
            frm.lvNotifications.Columns.Add(TL(sColumn), 95)
        Next
        For Each o In colNotifications
            frm.lvNotifications.Items.Add(New ListViewItem({o.AccountName, o.Symbol, o.Date.ToString(), o.ProfitStopLevel.ToString(), o.LossStopLevel.ToString()}))
        Next
        frm.Controls.Add(frm.lvNotifications)
        frm.Show()
        Return frm
    End Function

End Class
