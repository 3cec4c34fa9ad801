Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

' ctlSID's records and enums, and the GDI calls it makes, done here in managed code over the control's
' own fonts (a handle stands for a System.Drawing.Font kept in a table; device contexts are the
' picture's and need no selection).
Partial Public Class ctlSID

  Public Enum enuSIDItemType
    None = 0
    Strategy = 1
    StrategyBlock = 2
    System = 3
    Filter = 4
  End Enum

  Public Enum enuSIDArea
    SIDTreeView = 0
    SIDVoteLine = 1
    SIDXLeft = 2
  End Enum

  <StructLayout(LayoutKind.Sequential)>
  Friend Structure RECT
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
  End Structure

  ' The colours of one colour scheme (InitializePallette fills four).
  Friend Structure PALLETTE
    Public crSigLong As Integer
    Public crSigShort As Integer
    Public crSigExit As Integer
    Public price, Volume, scalePal, background, gridlines, asstlines, asstbuytag, asstselltag, overlayplot As Integer
    Public sysplot1, sysplot2, sysplot3, sysplot4, sysplot5, BORDER, crSidTxt, crSidTxtSel, crPcdMarkBT As Integer
    Public crGraphText, crGraphLine, crGraphAlert, crGraphEights, crSysGenEntry, crSysGenExit As Integer
    Public crSysConfirmEntry, crSysConfirmExit, crFilterText, crFilterBackground, crSysBlue As Integer
  End Structure

  Friend Enum enuItemStates
    enuNoSign = 0
    enuCollapsed = 1
    enuExpanded = 2
  End Enum

  ' Where an item's sign and caption were last drawn (tree coordinates).
  Friend Structure SIDItemBound
    Public nLeft, nTop, nWidth, nHeight As Integer
    Public nCaptionLeft, nCaptionWidth, nCaptionHeight As Integer
    Public tSignRect As System.Drawing.Rectangle
  End Structure

  ' A strategy's, block's or system's signals by bar (TBO), and its orders.
  Friend Structure SIDSystemData
    Public lNumSignals As Integer
    Public anSignals() As Integer
    Public alTBO() As Integer
    Public bHaveOrders As Boolean
    Public lNumOrders As Integer
    Public atOrderRecs() As TypeOrderRec
    Public nSystemPeriodicity As DrasaDex.enuPeriodicity
    Public nSystemCompression As Short
  End Structure

  ' A filter's state by bar: bit 1 long allowed, bit 2 short allowed.
  Friend Structure SIDFilterData
    Public nNumRecs As Integer
    Public anFilter() As Integer
    Public alTBO() As Integer
    Public nSystemPeriodicity As DrasaDex.enuPeriodicity
    Public nSystemCompression As Short
  End Structure

  ' One row of the tree, kept in its node's Tag.
  Partial Friend Structure SIDItem
    Public nType As enuSIDItemType
    Public sKey, sPKey, sName, sCaption, sUniqueID As String
    Public BackColor As System.Drawing.Color
    Public bPermanentHide, bPlotted, bCapHighLight, bNodeHighLight As Boolean
    Public nState As enuItemStates
    Public nBuffer As Integer
    Public tBound As SIDItemBound
    Public tSystemData As SIDSystemData
    Public tFilterData As SIDFilterData
  End Structure

  Private Const ROOT_KEY As String = "RSID"
  ' The vote strip above the tree, in pixels.
  Private Const VOTELINEHEIGHT As Integer = 20
  Private Const SHORTSIGCOLOR As Integer = 255
  ' A signal arrow is this many times as tall as wide, and as wide as this part of a bar.
  Private Const SIG_ASPECT_RATIO As Single = 1.5F
  Private Const SIG_WIDTH_INC As Single = 0.8F

  Private moDP As DrasaDex.IOTDP
  Private mtPalleteTable(3) As PALLETTE
  Private mnCurIdx As Short
  Private matSIDScale() As TypeUserScale
  Private mlSIDScale, mlTreeViewScale, mlVoteLineBuffer As Integer
  Private mlFont, mlOldFont As Integer
  Private mnTreeWidth, mnMinTreeWidth, mnMinVoteWidth, mnScrollBarWidth, mnChevronWidth, mnPixelOffset, mnSignalStartX As Integer
  Private mnItemHeight, mnTreeIndentation, mnDigitWidth, mnDigitHeight As Short
  Private mlLeftMargin, mlRightMargin As Integer
  Private mbLeftScale, mbTreeVisible, mbAutoAdjustMargin, mbScaleDirty, mbRender, mbPrinting, mbHighLightPrint As Boolean
  Private mbShowEntryDelays, mbShowExitDelays, mbShowExitCodes, mbShowReinforcedSig As Boolean
  ' The vote line: its signals and orders by bar, and the bars shown (mfNumDays + 1 ending at mlRightTBO).
  Private mlNumSignals, mlNumOrders As Integer
  Private malSignals(), malTBO() As Integer
  Private matOrderRecs() As TypeOrderRec
  Private mbHaveOrders As Boolean
  Private mlRightTBO, mnStartTBO, mnEndTBO As Integer
  Private mfNumDays As Single
  Private mtRect As RECT
  Private mlCrosshairsX, mlCrosshairsPrevX As Integer
  Private mbCrosshairsVisible, mbCrosshairsPrevVisible As Boolean
  Private mnNumStrategies As Integer
  Private msOldStrategy As String = ""
  ' Rows counted by a highlighted print (every other one banded).
  Private ag As Integer

  Private Shared Function SignalEnum(ByVal lSig As Integer) As DrasaDex.enuSignals
    Return OTUtility2016.modSignals.ConvertSignalToSignalEnum(lSig, True)
  End Function

  ' The control is put into its parent window (a control of this program).
  Private Shared Sub SetParentAPI(ByVal hWnd As Integer, ByVal hWndParent As Integer)
    Dim oParent As Control = Control.FromHandle(New IntPtr(hWndParent))
    Dim oChild As Control = Control.FromHandle(New IntPtr(hWnd))
    If oParent IsNot Nothing AndAlso oChild IsNot Nothing AndAlso oChild.Parent IsNot oParent Then oParent.Controls.Add(oChild)
  End Sub

  ' An OLE colour (a system colour when its high byte is &H80) as an RGB colour; 0 on success.
  Private Shared Function OleTranslateColor(ByVal lOleColor As Long, ByVal lPalette As Long, ByRef lColor As Long) As Integer
    lColor = System.Drawing.ColorTranslator.ToWin32(System.Drawing.ColorTranslator.FromOle(CInt(lOleColor)))
    Return 0
  End Function

  ' How signals are drawn: sizes, alignment, pens and brushes (colours here).
  Friend Structure DSS
    Public nSigW As Integer
    Public nSigH As Integer
    Public nChrW As Integer
    Public nChrH As Integer
    Public nSigAlign As Integer
    Public nConfirmTDOs As Integer
    Public bUseStopNumbers As Boolean
    Public crExit As Integer
    Public lhpnLong As Integer
    Public lhpnShort As Integer
    Public lhpnExit As Integer
    Public lPenLong2 As Integer
    Public lPenShort2 As Integer
    Public lPenOrderLong As Integer
    Public lPenOrderShort As Integer
    Public lPenOrderExit As Integer
    Public lhbrLong As Integer
    Public lhbrShort As Integer
    Public lhbrExit As Integer
  End Structure

  ' A user-to-device mapping: origin and extent in both, and device units per user unit.
  Friend Structure RCM
    Public fUsrOrgX As Single
    Public fUsrOrgY As Single
    Public fUsrExtX As Single
    Public fUsrExtY As Single
    Public nDevOrgX As Integer
    Public nDevOrgY As Integer
    Public nDevExtX As Integer
    Public nDevExtY As Integer
    Public fDPUX As Single
    Public fDPUY As Single
  End Structure

  Partial Friend Structure LOGFONT
    Public lfHeight As Integer
    Public lfWidth As Integer
    Public lfWeight As Integer
    Public lfItalic As Byte
    Public lfUnderline As Byte
    Public lfStrikeOut As Byte
    Public lfFaceName() As Byte
  End Structure

  Private Shared ReadOnly moFonts As New Dictionary(Of Integer, System.Drawing.Font)
  Private Shared mnNextFont As Integer = &H10000

  Private Shared Function FontOf(ByVal hFont As Long) As System.Drawing.Font
    Dim oFont As System.Drawing.Font = Nothing
    If moFonts.TryGetValue(CInt(hFont), oFont) Then Return oFont
    Return Nothing
  End Function

  ' A handle in the table for a font (a GDI handle does not fit the Integer the control keeps on 64 bits).
  Private Shared Function FontHandle(ByVal oFont As System.Drawing.Font) As Integer
    mnNextFont += 1
    moFonts(mnNextFont) = CType(oFont.Clone, System.Drawing.Font)
    Return mnNextFont
  End Function

  Private Shared Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
    Select Case nIndex
      Case 2 : Return System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
      Case 3 : Return System.Windows.Forms.SystemInformation.HorizontalScrollBarHeight
      Case 0 : Return System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Width
      Case 1 : Return System.Windows.Forms.SystemInformation.PrimaryMonitorSize.Height
    End Select
    Return 0
  End Function

  ' The print caller hands a RECT by its address.
  Private Shared Sub CopyMemory(ByRef tRect As RECT, ByVal lAddress As Long, ByVal nBytes As Integer)
    If lAddress <> 0 Then tRect = CType(Marshal.PtrToStructure(New IntPtr(lAddress), GetType(RECT)), RECT)
  End Sub

  Private Shared Function SelectObject(ByVal hDC As Long, ByVal hObject As Long) As Long
    Return hObject
  End Function

  Private Shared Function DeleteObject(ByVal hObject As Long) As Integer
    Dim oFont As System.Drawing.Font = FontOf(hObject)
    If oFont Is Nothing Then Return 0
    moFonts.Remove(CInt(hObject))
    oFont.Dispose()
    Return 1
  End Function

  Private Shared Function GetDeviceCaps(ByVal hDC As Long, ByVal nIndex As Integer) As Integer
    If nIndex <> 90 AndAlso nIndex <> 88 Then Return 0
    Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
      Return CInt(If(nIndex = 90, g.DpiY, g.DpiX))
    End Using
  End Function

  Private Shared Function MulDiv(ByVal nNumber As Integer, ByVal nNumerator As Integer, ByVal nDenominator As Integer) As Integer
    If nDenominator = 0 Then Return -1
    Return CInt(Math.Round(CLng(nNumber) * nNumerator / nDenominator))
  End Function

  ' Fills the LOGFONT of a font handle (height in pixels, as GDI gives it). Returns 0 for an unknown handle.
  Private Shared Function GetObject(ByVal hFont As Long, ByVal nSize As Integer, ByRef tLF As LOGFONT) As Integer
    Dim oFont As System.Drawing.Font = FontOf(hFont)
    If oFont Is Nothing Then Return 0
    tLF.lfHeight = CInt(oFont.SizeInPoints)
    tLF.lfWeight = If(oFont.Bold, 700, 400)
    tLF.lfItalic = CByte(If(oFont.Italic, 1, 0))
    tLF.lfUnderline = CByte(If(oFont.Underline, 1, 0))
    tLF.lfStrikeOut = CByte(If(oFont.Strikeout, 1, 0))
    tLF.lfFaceName = System.Text.Encoding.ASCII.GetBytes(oFont.Name)
    Return nSize
  End Function

  Private Shared Function CreateFontIndirect(ByRef tLF As LOGFONT) As Long
    Dim nStyle As System.Drawing.FontStyle = If(tLF.lfWeight >= 700, System.Drawing.FontStyle.Bold, System.Drawing.FontStyle.Regular)
    If tLF.lfItalic <> 0 Then nStyle = nStyle Or System.Drawing.FontStyle.Italic
    If tLF.lfUnderline <> 0 Then nStyle = nStyle Or System.Drawing.FontStyle.Underline
    Dim sName As String = If(tLF.lfFaceName Is Nothing, "", System.Text.Encoding.ASCII.GetString(tLF.lfFaceName).TrimEnd(ChrW(0)))
    Dim oFont As New System.Drawing.Font(If(sName = "", System.Drawing.SystemFonts.DefaultFont.Name, sName), Math.Max(1, Math.Abs(tLF.lfHeight)), nStyle, System.Drawing.GraphicsUnit.Pixel)
    mnNextFont += 1
    moFonts(mnNextFont) = oFont
    Return mnNextFont
  End Function

  ' The area the host gives the control is the SID's: the vote strip on top, the tree below.
  Protected Overrides Sub OnResize(ByVal e As EventArgs)
    MyBase.OnResize(e)
    If matSIDScale IsNot Nothing Then SetSIDSize(0, 0, Width, Height)
  End Sub

  ' The profile's strategies over the chart's bars (oDP): one row each with the signals it votes, the
  ' vote line showing the best strategy's; the nNumDays bars the chart draws are shown (NumDays + 1 slots), ending at the chart's date (its last bar drawn).
  Public Sub ListStrategies(ByVal oDP As DrasaDex.IOTDP, ByVal nNumDays As Integer)
    Dim oVote As OTUtility2016.IStrategyManager = OTUtility2016.modUtilityMain.goVote
    Clear()
    mnNumStrategies = 0
    DP = oDP
    If oDP Is Nothing OrElse oVote Is Nothing OrElse TypeOf oDP IsNot DrasaDex.CNSDPBase Then Exit Sub
    Dim nRight As Integer = Math.Max(0, oDP.FindRecordByDate(If(TypeOf Parent Is frmChart, CType(Parent, frmChart).ChartDate, Date.MaxValue)))
    RightTBO = oDP.TBO(nRight)
    NumDays = Math.Max(0, Math.Min(nNumDays - 1, nRight))
    For n As Integer = 0 To oVote.NumStrategies - 1
      Dim sStrategy As String = oVote.Strategy(n)
      Dim oSignals As DrasaDex.CSignalsBase = oVote.GetSignals(sStrategy, CType(oDP, DrasaDex.CNSDPBase), New OTIndi2016.CIndicatorLib)
      If oSignals Is Nothing Then Continue For
      Dim alSig(Math.Max(0, oSignals.NumSignals - 1)) As Integer, alTBO(Math.Max(0, oSignals.NumSignals - 1)) As Integer
      For i As Integer = 0 To oSignals.NumSignals - 1
        alSig(i) = oSignals.Signal(i).nSignal
        alTBO(i) = oDP.TBO(oSignals.Signal(i).nRec)
      Next
      AddStrategy(sStrategy, sStrategy, "", sStrategy, oSignals.NumSignals, alSig, alTBO, oDP.Periodicity, oDP.Compression, System.Drawing.Color.White, 0, Nothing)
      If StrComp(sStrategy, oVote.BestStrategy, CompareMethod.Text) = 0 Then SetSignals(oSignals.NumSignals, alSig, alTBO, 0, Nothing)
    Next
    MaxLenOfTextInTree()
    ' The strip ends where the chart's last bar ends: the tree (no narrower than its captions) takes the chart's price scale.
    If TypeOf Parent Is frmChart Then SetTreeWidthOffset(CShort(Width - CType(CType(Parent, frmChart).Chart, DrasaDex.IOTPicture).XUserToDev(RightTBO + 0.5F, enuChartArea.enuChartAreaPrice) - mlRightMargin - mlLeftMargin))
    RefreshSID()
  End Sub

End Class
