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

End Module
