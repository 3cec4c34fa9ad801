Imports DrasaDex

' One chart of the page as the Charts table holds it, and the window showing it (1-based, as the page counts).
Partial Public Class CPage

  Friend Structure tChart
    Dim sSymbol As String
    Dim sCountry As String
    Dim sExchange As String
    Dim nSymbolType As enuSymbolType
    Dim nLockType As enuLockType
    Dim bLockTimeFrame As Boolean
    Dim nSynchronizationIndex As Integer
    Dim sTemplate As String
    Dim dRightDate As Date
    Dim nPeriodicity As enuPeriodicity
    Dim nCompression As Short
    Dim fTop As Single
    Dim fLeft As Single
    Dim fWidth As Single
    Dim fHeight As Single
    Dim nWindowState As System.Windows.Forms.FormWindowState
    Dim nChartDays As Integer
    Dim fChart As frmChart
    Dim colGraphs As List(Of tGraph)
  End Structure

  ' A drawing kept with its chart (a ChartGraphs row): its class, its chart area and the settings it wrote of itself.
  Friend Structure tGraph
    Dim sKind As String
    Dim nArea As Integer
    Dim abySettings() As Byte
  End Structure

  Private matCharts(1) As tChart

End Class
