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

  ' The printer the charts print on (Print Setup of the chart print dialog).
  Public Shared PrinterSettings As New System.Drawing.Printing.PrinterSettings
  Private moPrint As Bitmap, mnPrintPages As Integer, mnPrintPage As Integer, mbPrintColor As Boolean

  ' Prints the chart, after the chart print dialog (frmChartPrint) when asked: the choices it saves under "Chart Printing"
  ' (chart and signals sections, colour; with the dialog also the range of bars and the pages wide) are used.
  Public Sub PrintChart(ByVal bShowDialog As Boolean)
    If bShowDialog Then
      Using frm As New frmChartPrint
        If Not frm.Edit(frmChartPrint.enuPrintMode.enuPMODE_SINGLE_CHART, Symbol, Periodicity, Compression, FirstDate, RightDate) Then Exit Sub
      End Using
    End If
    Dim oIni As OTUtility2016.CIni = OTUtility2016.modUtilityMain.goGlobals.goIni, s As String = frmChartPrint.INI_SECT_CHART_PRINT
    Dim nBars As Integer = NumBarsDisplayed, dRight As Date = RightDate, bRange As Boolean = bShowDialog AndAlso Not oIni.LoadData(s, frmChartPrint.INI_ITEM_RANGEVIS, True)
    Try
      If bRange Then
        Dim bAbs As Boolean = oIni.LoadData(s, frmChartPrint.INI_ITEM_RANGEABS, False), dBeg As Date = oIni.LoadData(s, frmChartPrint.INI_ITEM_RANGEBEG, FirstDate)
        RightDate = If(bAbs, oIni.LoadData(s, frmChartPrint.INI_ITEM_RANGEEND, LastBarDate), Date.MaxValue)
        NumBarsDisplayed = If(bAbs, Enumerable.Range(0, NumBars).Count(Function(i) Chart.DP.Date(i) >= dBeg AndAlso Chart.DP.Date(i) <= RightDate), CInt(oIni.LoadData(s, frmChartPrint.INI_ITEM_RANGELEN, 90)))
      End If
      Dim bPCD As Boolean = oIni.LoadData(s, frmChartPrint.INI_ITEM_PRINTPCD, True)
      Dim nSID As Integer = If(oIni.LoadData(s, frmChartPrint.INI_ITEM_PRINTSID, True) AndAlso moSID IsNot Nothing AndAlso moSID.Visible, moSID.Height, 0)
      mbPrintColor = oIni.LoadData(s, frmChartPrint.INI_ITEM_PRINTINCOLOR, False)
      mnPrintPages = If(Not bShowDialog, 1, If(oIni.LoadData(s, frmChartPrint.INI_ITEM_WIDTHOPT, False), 0, Math.Max(1, CInt(oIni.LoadData(s, frmChartPrint.INI_ITEM_WIDTHPGS, 1)))))
      If Not bPCD AndAlso nSID = 0 Then Exit Sub
      moPrint = New Bitmap(Picture.Width, If(bPCD, Picture.Height, 0) + nSID)
      Using g As Graphics = Graphics.FromImage(moPrint)
        g.Clear(Color.White)
        If bPCD Then g.DrawImageUnscaled(Picture, 0, 0)
      End Using
      If nSID > 0 Then moSID.DrawToBitmap(moPrint, New Rectangle(0, moPrint.Height - nSID, Math.Min(moSID.Width, moPrint.Width), nSID))
      Using oDoc As New System.Drawing.Printing.PrintDocument With {.PrinterSettings = PrinterSettings, .DocumentName = Symbol}
        oDoc.DefaultPageSettings.Landscape = True
        mnPrintPage = 0
        AddHandler oDoc.PrintPage, AddressOf PrintPage
        oDoc.Print()
      End Using
    Finally
      If moPrint IsNot Nothing Then moPrint.Dispose()
      moPrint = Nothing
      If bRange Then NumBarsDisplayed = nBars : RightDate = dRight
    End Try
  End Sub

  ' One page: its part of the chart (pages wide; 0 pages: as many as print the chart at its size on screen), in grey
  ' unless printed in colour. The part is cut out first: Mono's printer drawing scales a part of an image wrongly.
  Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
    Dim r As Rectangle = e.MarginBounds
    If mnPrintPages = 0 Then
      Using gScreen As Graphics = CreateGraphics()
        mnPrintPages = Math.Max(1, CInt(Math.Ceiling(moPrint.Width * 100 / gScreen.DpiX / r.Width)))
      End Using
    End If
    Dim w As Integer = moPrint.Width \ mnPrintPages
    Dim f As Single = Math.Min(r.Width / CSng(w), r.Height / CSng(moPrint.Height))
    Using oPart As New Bitmap(w, moPrint.Height), oAttr As New Imaging.ImageAttributes
      If Not mbPrintColor Then oAttr.SetColorMatrix(New Imaging.ColorMatrix({New Single() {0.3F, 0.3F, 0.3F, 0, 0}, New Single() {0.59F, 0.59F, 0.59F, 0, 0}, New Single() {0.11F, 0.11F, 0.11F, 0, 0}, New Single() {0, 0, 0, 1, 0}, New Single() {0, 0, 0, 0, 1}}))
      Using g As Graphics = Graphics.FromImage(oPart)
        g.DrawImage(moPrint, New Rectangle(0, 0, w, moPrint.Height), mnPrintPage * w, 0, w, moPrint.Height, GraphicsUnit.Pixel, oAttr)
      End Using
      e.Graphics.DrawImage(oPart, r.Left, r.Top, w * f, moPrint.Height * f)
    End Using
    mnPrintPage += 1
    e.HasMorePages = mnPrintPage < mnPrintPages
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
    Focus()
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
