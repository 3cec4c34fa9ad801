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

  ' The signal colours of one colour scheme.
  Friend Structure PALLETTE
    Public crSigLong As Integer
    Public crSigShort As Integer
    Public crSigExit As Integer
  End Structure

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

End Class
