Option Explicit On

' The chart's right-click menu: the chart asks for it (INSChartMenuEvents.RightClick), it is built by the chart
' (CreateChartMenus) and opened where the mouse is, and the item clicked goes back to the chart.
Partial Public Class ctlChart
  Implements INSChartMenuEvents

  Private WithEvents moChartMenu As New OTUtility2016.CContextMenu

  Private Sub RightClick(ByVal nMenu As INSChartMenuEvents.enuChartRightClick, ByVal fX As Single, ByVal fY As Single) Implements INSChartMenuEvents.RightClick
    Chart.CreateChartMenus(moChartMenu)
    moChartMenu.Show(Me, CInt(fX), CInt(fY))
  End Sub

  Private Sub moChartMenu_Click(ByVal sParentId As String, ByVal sId As String) Handles moChartMenu.Click
    Chart.ChartMenuClick(sParentId, sId)
  End Sub

End Class
