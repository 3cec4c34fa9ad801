Option Strict Off
Option Explicit On

Imports DrasaDex

' ctlChart's side towards its window (frmChart) and the chart book: the chart (CChart) drawn on this
' canvas, the symbol it shows, its period and bars, the mouse and keys handed to the chart, printing.
Partial Public Class ctlChart

  Public Event TitleChanged(ByVal sTitle As String)

  Private WithEvents moChart As CChart
  Private moSymbol As OTProcess2016.CSymbol
  Private moSID As ctlSID
  Private msPureName As String = "", msSector As String = "", msGroup As String = "", msSubGroup As String = ""

  Public ReadOnly Property Chart() As CChart
    Get
      If moChart Is Nothing Then
        moChart = New CChart
        moChart.Initialize(Me, Nothing, Nothing)
        moChart.SetMenuEvent(Me)
      End If
      Return moChart
    End Get
  End Property

  Private Sub moChart_TitleChanged(ByVal sTitle As String) Handles moChart.TitleChanged
    RaiseEvent TitleChanged(sTitle)
  End Sub

  ' The symbol the chart shows; setting it loads its data into the chart.
  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property SymbolObject() As OTProcess2016.CSymbol
    Get
      Return moSymbol
    End Get
    Set(ByVal oSymbol As OTProcess2016.CSymbol)
      moSymbol = oSymbol
      If oSymbol Is Nothing Then Exit Property
      Dim oInfo As INSSymbol = oSymbol
      Dim t As New tSymbol With {.sSymbol = oInfo.Symbol, .sCountry = oInfo.Country, .sExchange = oInfo.Exchange, .nSymbolType = oInfo.SymbolType}
      Chart.LoadSymbol(t)
    End Set
  End Property

  ' The symbol shown in place of a sector or group symbol whose data the chart draws.
  Public Sub SetPureSymbolInfo(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sName As String, ByVal sSector As String, ByVal sGroup As String, ByVal sSubGroup As String)
    Chart.SymbolInfoPureSymbol = New tSymbol With {.sSymbol = sSymbol, .sCountry = sCountry, .sExchange = sExchange, .nSymbolType = nSymbolType}
    msPureName = If(sName, "") : msSector = If(sSector, "") : msGroup = If(sGroup, "") : msSubGroup = If(sSubGroup, "")
  End Sub

  Public ReadOnly Property Symbol() As String
    Get
      Return If(Chart.SymbolInfoPureSymbol.sSymbol, "")
    End Get
  End Property

  Public ReadOnly Property Country() As String
    Get
      Return If(Chart.SymbolInfoPureSymbol.sCountry, "")
    End Get
  End Property

  Public ReadOnly Property Exchange() As String
    Get
      Return If(Chart.SymbolInfoPureSymbol.sExchange, "")
    End Get
  End Property

  Public ReadOnly Property SymbolType() As enuSymbolType
    Get
      Return Chart.SymbolInfoPureSymbol.nSymbolType
    End Get
  End Property

  ' The trading periods of the symbol at the chart's period.
  Public ReadOnly Property TP() As INSTradePeriodPC
    Get
      If moSymbol Is Nothing Then Return Nothing
      Return moSymbol.TPObject(Chart.Periodicity, Chart.Compression)
    End Get
  End Property

  Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
    Chart.PeriodicityCompression(nPeriodicity, nCompression)
  End Sub

  Public ReadOnly Property Periodicity() As enuPeriodicity
    Get
      Return Chart.Periodicity
    End Get
  End Property

  Public ReadOnly Property Compression() As Short
    Get
      Return Chart.Compression
    End Get
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property NumBarsDisplayed() As Integer
    Get
      Return Chart.NumBarsDisplayed
    End Get
    Set(ByVal value As Integer)
      Chart.NumBarsDisplayed = value
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)>
  Public Property RightDate() As Date
    Get
      Return Chart.RightDate
    End Get
    Set(ByVal value As Date)
      Chart.RightDate = value
    End Set
  End Property

  ' The number of bars the chart holds.
  Public ReadOnly Property NumBars() As Integer
    Get
      Return Chart.NumRec
    End Get
  End Property

  ' The first bar drawn: its record and its date.
  Public ReadOnly Property FirstDateOffset() As Integer
    Get
      Return Chart.StartRec
    End Get
  End Property

  Public ReadOnly Property FirstDate() As Date
    Get
      If Chart.DP Is Nothing OrElse Chart.DP.NumRec = 0 Then Return Nothing
      Return Chart.DP.Date(Math.Max(0, Chart.StartRec))
    End Get
  End Property

  Public ReadOnly Property LastBarDate() As Date
    Get
      If Chart.DP Is Nothing OrElse Chart.DP.NumRec = 0 Then Return Nothing
      Return Chart.DP.Date(Chart.DP.NumRec - 1)
    End Get
  End Property

  ' The signals and indicators tree beside the chart.
  Public ReadOnly Property oSID() As ctlSID
    Get
      If moSID Is Nothing Then moSID = New ctlSID
      Return moSID
    End Get
  End Property

  ' Loads the symbol's data again.
  Public Sub ReLoad()
    If moChart Is Nothing Then Exit Sub
    Dim t As tSymbol = moChart.SymbolInfo
    If Not String.IsNullOrEmpty(t.sSymbol) AndAlso OTProcess2016.goDataServer IsNot Nothing Then moChart.LoadSymbol(t) Else moChart.Draw()
  End Sub

  ' The chart options of the Options section (crosshairs colour) taken again.
  Public Sub ApplyChartOptions()
    Chart.ColorCrossHairs = OTUtility2016.modUtilityMain.goGlobals.goIni.LoadData("Options", "CrossHairsColor", Chart.ColorCrossHairs)
    Chart.Draw()
  End Sub

  ' Prints the chart's picture on one page, through the print dialog when asked.
  Public Sub PrintChart(ByVal bShowDialog As Boolean)
    Using oDoc As New System.Drawing.Printing.PrintDocument
      oDoc.DocumentName = Symbol
      oDoc.DefaultPageSettings.Landscape = True
      If bShowDialog Then
        Using oDlg As New PrintDialog With {.Document = oDoc, .UseEXDialog = True}
          If oDlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        End Using
      End If
      AddHandler oDoc.PrintPage, AddressOf PrintPage
      oDoc.Print()
    End Using
  End Sub

  Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
    Dim r As Rectangle = e.MarginBounds
    Dim f As Single = Math.Min(r.Width / CSng(Math.Max(1, Picture.Width)), r.Height / CSng(Math.Max(1, Picture.Height)))
    e.Graphics.DrawImage(Picture, r.Left, r.Top, Picture.Width * f, Picture.Height * f)
    e.HasMorePages = False
  End Sub

  ' The window is closing: the chart lets go of its data.
  Public Sub Destruct()
    If moChart IsNot Nothing Then moChart.Dispose()
    moChart = Nothing
    If moSID IsNot Nothing Then moSID.Dispose()
    moSID = Nothing
    moSymbol = Nothing
  End Sub

  '--- the mouse and keys go to the chart -----------------------------------------------------------------

  Private Shared Function MouseButton(ByVal nButton As MouseButtons) As enuMouseButtons
    Select Case nButton
      Case MouseButtons.Left : Return enuMouseButtons.enuLeftButton
      Case MouseButtons.Right : Return enuMouseButtons.enuRightButton
      Case MouseButtons.Middle : Return enuMouseButtons.enuMiddleButton
    End Select
    Return enuMouseButtons.enuNoButton
  End Function

  Private Shared Function KeyMask() As enuKeyMasks
    Dim n As enuKeyMasks = 0
    If (ModifierKeys And Keys.Shift) <> 0 Then n = n Or enuKeyMasks.enuShiftMask
    If (ModifierKeys And Keys.Control) <> 0 Then n = n Or enuKeyMasks.enuCtrlMask
    If (ModifierKeys And Keys.Alt) <> 0 Then n = n Or enuKeyMasks.enuAltMask
    Return n
  End Function

  Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
    MyBase.OnMouseDown(e)
    If moChart IsNot Nothing Then moChart.MouseDown(MouseButton(e.Button), KeyMask(), e.X, e.Y)
  End Sub

  Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
    MyBase.OnMouseMove(e)
    If moChart IsNot Nothing Then moChart.MouseMove(MouseButton(e.Button), KeyMask(), e.X, e.Y)
  End Sub

  Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
    MyBase.OnMouseUp(e)
    If moChart IsNot Nothing Then moChart.MouseUp(MouseButton(e.Button), KeyMask(), e.X, e.Y)
  End Sub

  Protected Overrides Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
    MyBase.OnMouseDoubleClick(e)
    If moChart IsNot Nothing Then CType(moChart, IOTGraphManager).DoubleClick(e.X, e.Y)
  End Sub

  Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
    MyBase.OnMouseWheel(e)
    If moChart IsNot Nothing Then moChart.MouseScroll(e.Delta > 0, 0, e.X, e.Y, 0, 0)
  End Sub

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    MyBase.OnKeyDown(e)
    If moChart IsNot Nothing Then e.Handled = moChart.KeyDown(CShort(e.KeyCode), KeyMask())
  End Sub

  Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
    MyBase.OnSizeChanged(e)
    If moChart IsNot Nothing Then moChart.Draw()
  End Sub

End Class
