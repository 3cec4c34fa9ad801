Imports System.Drawing
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTGraphs2016.cSystemPlot
Imports OTUtility2016.modAppUtils
Imports OTUtility2016.modColors

''' <summary>
''' Holds the alert texture location and the bar/date conversions that go through the current data
''' pane.
''' </summary>
Module modGraphMain

  ''' <summary>
  ''' Appended straight to AppPath with no separator added, so it keeps its leading backslash.
  ''' </summary>
  Public Const BITMAPPATH As String = "\Textures\AlertGraph.bmp"
  Public Const BITMAPSIZE As Short = 32

  Public Sub Main()

    Dim sNativeExceptionInfo As String = String.Empty

    Try

    Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
      ' The When filter runs before the stack unwinds, so the native exception pointers are still
      ' valid there; only exceptions the filter accepts reach this log, with sNativeExceptionInfo
      ' filled in by it.
      LogError(ex, Err.Number, Err.Description, ex.StackTrace + vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo, True)

    End Try

  End Sub

  ''' <summary>
  ''' Initializes the theme's texture.
  ''' </summary>
  ''' <param name="oPicture">The IOTPicture instance.</param>
  ''' <param name="lTexture">The texture reference.</param>
  Public Sub InitTexture(ByVal oPicture As DrasaDex.IOTPicture, ByRef lTexture As Integer)

    'init only once
    If lTexture = -1 Then

      ' A value of -1 means not loaded yet; the handle goes back through ByRef so later calls skip
      ' loading. Magenta gives &H00FF00FF from ToOle, and the Or sets the top byte, passing
      ' &HFFFF00FF.
      lTexture = oPicture.LoadTexture(AppPath + BITMAPPATH, BITMAPSIZE, ColorTranslator.ToOle(Color.Magenta) Or &HFF000000)

    End If

  End Sub

  ''' <summary>
  ''' Converts the fractal TBO into a date/time.
  ''' </summary>
  ''' <param name="fTBO">The TBO.</param>
  ''' <param name="oDp">The current Datapane.</param>
  ''' <param name="bShowAcrossTimeframes">Draw the object across different timeframes.</param>
  ''' <param name="nPeriodInSettings">The Periodicity.</param>
  ''' <param name="nCompressionInSettings">The Compression.</param>
  ''' <returns>The date.</returns>
  Friend Function ConvertTBOToDate(ByVal fTBO As Single, ByVal oDp As IOTDP, _
                                   ByVal bShowAcrossTimeframes As Boolean, _
                                   ByVal nPeriodInSettings As enuPeriodicity, ByVal nCompressionInSettings As Short) As Date
    'converting to long will fail - rounding return value is passed
    Return oDp.ConvertTBOToDate(CInt(fTBO), oDp.Periodicity, oDp.Compression)

  End Function

  ''' <summary>
  ''' Converts the date to the fractal TBO.
  ''' </summary>
  ''' <param name="dDate">The date/time.</param>
  ''' <param name="oDp">The current Datapane.</param>
  ''' <param name="bShowAcrossTimeframes">Draw the object across different timeframes.</param>
  ''' <param name="nPeriodInSettings">The Periodicity.</param>
  ''' <param name="nCompressionInSettings">The Compression.</param>
  ''' <returns>The TBO.</returns>
  Friend Function ConvertDateToTBO(ByVal dDate As Date, ByVal oDp As IOTDP, _
                                   ByVal bShowAcrossTimeframes As Boolean, _
                                   ByVal nPeriodInSettings As Integer, ByVal nCompressionInSettings As Short) As Single
    ' The result follows the pane's own Periodicity and Compression.
    ConvertDateToTBO = oDp.ConvertDateToTBO(dDate, oDp.Periodicity, oDp.Compression)

  End Function

  ' True when (fX, fY) lies inside or on the triangle (fX1, fY1)-(fX2, fY2)-(fX3, fY3): the three edge
  ' cross products do not change sign.
  Public Function PointInsideTriangle(ByVal fX As Single, ByVal fY As Single, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single, ByVal fX3 As Single, ByVal fY3 As Single) As Boolean
    Dim d1 As Double = (fX - fX2) * (fY1 - fY2) - (fX1 - fX2) * (fY - fY2)
    Dim d2 As Double = (fX - fX3) * (fY2 - fY3) - (fX2 - fX3) * (fY - fY3)
    Dim d3 As Double = (fX - fX1) * (fY3 - fY1) - (fX3 - fX1) * (fY - fY1)
    Return Not ((d1 < 0 Or d2 < 0 Or d3 < 0) And (d1 > 0 Or d2 > 0 Or d3 > 0))
  End Function

  ' Puts both ends of a line on whole bars, so ends dropped between bars land on a bar; prices stay.
  Public Sub RoundLineX(ByRef fX1 As Single, ByRef fY1 As Single, ByRef fX2 As Single, ByRef fY2 As Single)
    fX1 = CSng(Math.Round(fX1))
    fX2 = CSng(Math.Round(fX2))
  End Sub

End Module
