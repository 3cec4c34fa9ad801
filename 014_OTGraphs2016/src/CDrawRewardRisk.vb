Option Strict On
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Reward/risk drawing made of two user-placed points (X from ConvertDateToTBO, Y as price), a
''' ratio point derived from them and fRatio, and horizontal lines from each to a common right end.
''' Points are kept as dates in moSettings, so they can be redrawn on other timeframes.
''' </summary>
<ComClass("DDEE7274-68C2-4706-BC9D-CE51A9B08F53", "CC9F0897-DB58-4829-B598-AF7DB05C6C80")> _
Public Class CDrawRewardRisk
  Inherits CGraphBase

#Region "Declarations"
  Private moPCD As IOTPicture
  ''' <summary>
  ''' False until the first left click places both points. While it is False, DoSelection always
  ''' reports point 2.
  ''' </summary>
  Private mbRealLine As Boolean
  Private mbMouseIn As Boolean
  ''' <summary>
  ''' Part picked at MouseDown. It drives MouseMove and is cleared on MouseUp.
  ''' </summary>
  Private mnSelect As enuSelect
  Private mbSelected As Boolean
  Private mfX1 As Single
  Private mfX2 As Single
  Private mfY1 As Single
  Private mfY2 As Single
  ''' <summary>
  ''' Ratio point in user units. It is recomputed by each Draw and read by hit testing and width
  ''' dragging.
  ''' </summary>
  Private mfXR As Single
  Private mfYR As Single
  Private mfX1Orig As Single
  Private mfX2Orig As Single
  Private mfY1Orig As Single
  Private mfY2Orig As Single
  Private mfWidthOrig As Single
  '
  Private mfX As Single
  Private mfY As Single
  ''' <summary>
  ''' Plot rectangle from the last Draw or MouseDown, reused by the redraws in MouseMove and
  ''' MouseUp.
  ''' </summary>
  Private mfOri_X As Single
  Private mfOri_Y As Single
  Private mfWidth As Single
  Private mfHeight As Single
  '
  Private moSettings As New CDrawSettingsRewardRisk

  Private Enum enuSelect
    enuSelectNone = 0
    enuSelectPoint1 = 1
    enuSelectPoint2 = 2
    enuSelectPointEnd = 3
    enuSelectRatioPoint = 4
    enuSelectWidth1 = 5
    enuSelectWidth2 = 6
    enuSelectAll = 7
  End Enum
  '
  Public Enum enuRewardRiskProp
    enuRewardRiskPropRatio = 1
  End Enum

#End Region

#Region "Implementation of CGraphBase"
  '
  'Get the name of this graph object.
  '
  Public Overrides ReadOnly Property Name As String
    Get

      Dim sFunctionName As String = String.Empty
      Dim sName As String

      Try

        sName = "CDrawRewardRisk: "
        If moDP IsNot Nothing Then _
          sName &= moDP.Symbol

        Return sName

      Catch ex As Exception
        'Filter exception

        If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
          'Log exception data
          LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
        End If
      End Try

    End Get
  End Property
  '
  'This function is used for multiple properties that are not part of the graph
  'manager standard. It is customizable for each individual graph.
  '
  Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
    Dim sFunctionName As String = String.Empty

    Try
      Select Case nPropId
        Case enuTrendlineProp.enuLinePropStyle 'Line style
          GetProperties = moSettings.lLineStyle
        Case enuTrendlineProp.enuLinePropWidth 'Line Width
          GetProperties = moSettings.lLineWidth
        Case enuTrendlineProp.enuLinePropColor 'Color
          GetProperties = moSettings.lColor
        Case enuTrendlineProp.enuLinePropTag 'Tag
          GetProperties = moSettings.lTag
        Case enuTrendlineProp.enuLinePropDate1 'X1
          If moDP IsNot Nothing Then
            ' X values are returned as dates. Without a data pack the current time is returned.
            GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          Else
            GetProperties = Now
          End If
        Case enuTrendlineProp.enuLinePropDate2 'X2
          If moDP IsNot Nothing Then
            GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          Else
            GetProperties = Now
          End If
        Case enuTrendlineProp.enuLinePropPrice1 'Y1
          GetProperties = mfY1
        Case enuTrendlineProp.enuLinePropPrice2 'Y2
          GetProperties = mfY2
        Case CDrawSettingsBase.enuGraphPropID.enuChartZone ' moPCD chartzone
          GetProperties = moSettings.nChartZone
        Case CDrawSettingsBase.enuGraphPropID.enuPeriod 'Periodicity
          GetProperties = moSettings.nPeriod
        Case CDrawSettingsBase.enuGraphPropID.enuCompression 'Compression
          GetProperties = moSettings.nCompression
        Case CDrawSettingsBase.enuGraphPropID.enuTPExchange 'Trade period exchange
          GetProperties = moSettings.sTPExchange
        Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes 'Show across timeframes
          GetProperties = moSettings.bShowAcrossTimeframes
        Case 51 'Extended Lines
          GetProperties = moSettings.bExtendLines
        Case 52 'Price labels
          GetProperties = moSettings.bPriceLabels
        Case 53 'Width
          GetProperties = moSettings.fWidth
        ' The ratio id is 1, in the same id space as the numeric ids above.
        Case CShort(enuRewardRiskProp.enuRewardRiskPropRatio)
          GetProperties = moSettings.fRatio
        Case 11, 12 'Scale type, forced scale type
          'Note: we do not differentiate forced and unforced scale IDs in settings, so treat both as
          '      the "forced" scale ID. With this trick, GetSettings returns the 'last' set scale ID
          GetProperties = moSettings.nScaleType
        Case Else
          ' Unknown ids return 0 instead of raising.
          GetProperties = 0
      End Select

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'This function is used for multiple properties that are not part of the graph
  'manager standard. It is customizable for each individual graph.
  '
  Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
    Dim sFunctionName As String = String.Empty
    Dim bChanged As Boolean

    Try

      Select Case nPropID
        Case enuTrendlineProp.enuLinePropStyle 'Line style
          moSettings.lLineStyle = CInt(Value)
        Case enuTrendlineProp.enuLinePropWidth 'Line width
          moSettings.lLineWidth = CInt(Value)
        Case enuTrendlineProp.enuLinePropColor 'Color
          moSettings.lColor = CInt(Value)
        Case enuTrendlineProp.enuLinePropTag 'Tag
          moSettings.lTag = CInt(Value)
        Case enuTrendlineProp.enuLinePropDate1 'X1
          ' X values arrive as dates and are ignored without a data pack.
          If moDP IsNot Nothing Then mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        Case enuTrendlineProp.enuLinePropDate2 'X2
          If moDP IsNot Nothing Then mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        Case enuTrendlineProp.enuLinePropPrice1 'Y1
          mfY1 = CSng(Value)
        Case enuTrendlineProp.enuLinePropPrice2 'Y2
          mfY2 = CSng(Value)
        Case CDrawSettingsBase.enuGraphPropID.enuChartZone ' moPCD.ChartZone
          moSettings.nChartZone = CType(Value, enuPCDChartZone)
        Case CDrawSettingsBase.enuGraphPropID.enuPeriod 'Periodicity
          moSettings.nPeriod = CType(Value, enuPeriodicity)
        Case CDrawSettingsBase.enuGraphPropID.enuCompression 'Compression
          moSettings.nCompression = CShort(Value)
        Case CDrawSettingsBase.enuGraphPropID.enuTPExchange 'Trade period exchange
          moSettings.sTPExchange = CStr(Value)
        Case 51 'Extended Lines
          moSettings.bExtendLines = CBool(Value)
        Case 52 'Price labels
          moSettings.bPriceLabels = CBool(Value)
        Case 53 'Width
          moSettings.fWidth = CSng(Value)
        Case CShort(enuRewardRiskProp.enuRewardRiskPropRatio)
          moSettings.fRatio = CSng(Value)
        Case 11 'Scale type
          moSettings.nScaleType = CInt(Value)
        Case 12 'Forced scale type
          moSettings.nScaleType = CInt(Value)
        Case CDrawSettingsBase.enuGraphPropID.enuShowAcrossTimeframes 'Show across timeframes
          moSettings.bShowAcrossTimeframes = CBool(Value)
          bChanged = True
        Case Else
          'Ignore
      End Select

      ' Only the across-timeframes switch is reported through GraphChange here.
      If bChanged And Not (moPCD Is Nothing) Then moPCD.GraphChange(Me)

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Sub
  '
  'Get the tag of this graph object.
  '
  Public Overrides Function GetTag() As Object
    Dim sFunctionName As String = String.Empty

    Try

      GetTag = moSettings.lTag

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'Set the tag of this graph object.
  '
  Public Overrides Sub SetTag(ByVal Value As Object)
    Dim sFunctionName As String = String.Empty

    Try
      moSettings.lTag = CInt(Value)
    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Sub
  '
  'Get the type of this graph object.
  '
  Public Overrides ReadOnly Property Type() As enuGraphType
    Get
      Dim sFunctionName As String = String.Empty

      Try
        Return moSettings.GraphType
      Catch ex As Exception
        'Filter exception

        If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
          'Log exception data
          LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
        End If

      End Try
    End Get
  End Property
  '
  'Get whether this graph object is selected or not. It is always assumed that no graph
  'objects are selected when this function is called for the first time.
  '
  Public Overrides Property Selected() As Boolean
    Get
      Dim sFunctionName As String = String.Empty

      Try

        Return Not (mnSelect = enuSelect.enuSelectNone)

      Catch ex As Exception
        'Filter exception

        If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
          'Log exception data
          LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
        End If

      End Try
    End Get
    Set(ByVal Value As Boolean)

      Dim bChanged As Boolean

      ' The getter reports mnSelect, which is set while a part is picked. This setter tracks
      ' mbSelected, which drives highlight drawing in Draw and the IsEmpty check. Highlights are
      ' redrawn only when the value changes.
      bChanged = Not (mbSelected = Value)

      'Set the new value
      mbSelected = Value

      'Redraw if status changed only
      If bChanged Then DrawSelection()

    End Set
  End Property
  '
  'Retrieve the settings for this graph object in a byte array.
  'The settings will be used to:
  '1. When a settings dialog is asked for in the picture control
  '2. When a graph is saved to the database
  '3. When objects on the clipboard are pasted in the picture control.
  'Support settings structures of variable length. The first integer
  'is ALWAYS the length of the total array.
  '
  Public Overrides Function GetSettings() As Byte()
    Dim sFunctionName As String = String.Empty

    Try

      If IsEmpty Then
        GetSettings = Nothing
        Exit Function
      End If

      ' Without a data pack the stored dates and prices are written as they are.
      If moDP IsNot Nothing Then
        If moDP.Periodicity = moSettings.nPeriod And _
           moDP.Compression = moSettings.nCompression Then
          'only in the same periodicity and compression can we safe dates
          moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        End If
        moSettings.fY1 = mfY1
        moSettings.fY2 = mfY2
      End If

      ' CByte(True) is 255. SetSettings treats any nonzero value as a placed object.
      moSettings.nRealLine = CByte(mbRealLine)

      GetSettings = moSettings.WriteToBinary

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'Import the settings for this graph object in a byte array.
  '
  Public Overrides Sub SetSettings(ByVal Value() As Byte)
    Dim sFunctionName As String = String.Empty

    Try

      moSettings.LoadFromBinary(Value)

      mbRealLine = _
        moSettings.nRealLine <> 0 ' Value is 0 initially, then nonzero when actual points are set

      ' A zero OADate in either date means the points were never stored. The X and Y fields then
      ' keep their current values.
      If mbRealLine And moDP IsNot Nothing And Not moSettings.dX1 = Date.FromOADate(0) And Not moSettings.dX2 = Date.FromOADate(0) Then
        mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
        mfY1 = moSettings.fY1
        mfY2 = moSettings.fY2
      End If

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Sub
  '
  'Determine whether the object is empty. An object is empty when a
  'trendline has not yet been drawn.
  '
  Public Overrides ReadOnly Property IsEmpty As Boolean
    Get
      Dim sFunctionName As String = String.Empty

      Try

        ' Never empty without a data pack, and never while selected. Otherwise the object is empty
        ' when either X is at or below 0 or both points coincide, and GetSettings then returns
        ' Nothing.
        Return moDP IsNot Nothing _
               And _
               (Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2)))

      Catch ex As Exception
        'Filter exception

        If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
          'Log exception data
          LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
        End If

      End Try
    End Get
  End Property
  '
  'Initialize this graph object before you draw and before you set
  'scale and zoom start/end.
  '
  Public Overrides Sub Initialize( _
    ByVal oPicture As IOTPicture, _
    ByVal oGraphManager As IOTGraphManager, _
    ByVal oDP As COTDPBase _
  )
    Dim sFunctionName As String = String.Empty
    Dim vSettings As Object

    Try

      moDP = oDP
      moPCD = oPicture

      ' References are kept even without a data pack, and Draw, the mouse handlers and Delete then
      ' return early.
      If moDP Is Nothing Then Exit Sub

      If Not mbRealLine Then
        'Not an actual line at this time,
        'so only need to set the color and the dot position
        If moPCD.GetDefaultSettings(enuGraphType.enuGraphTypeRewardRisk, vSettings) Then
          SetDefaultSettings(CType(vSettings, Byte()))
        Else
          moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
        End If
        'line width is set when the first line is actually drawn
        moSettings.nPeriod = moDP.Periodicity
        moSettings.nCompression = moDP.Compression
        moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
      Else
        ' An object restored with unset dates goes back to not placed, so the next click places it
        ' anew.
        If Not moSettings.dX1 = Date.FromOADate(0) And Not moSettings.dX2 = Date.FromOADate(0) Then
          mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
          mfY1 = moSettings.fY1
          mfY2 = moSettings.fY2
        Else
          mbRealLine = False
        End If
      End If

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Sub
  '
  'Unitialize this graph object after you have stopped drawing, but
  'before you lose your last reference to it.
  '
  Public Overrides Sub Terminate()
    Dim sFunctionName As String = String.Empty

    Try
      ' After this, Draw, the mouse handlers and Delete return early.
      moDP = Nothing
      moPCD = Nothing
    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Sub
  '
  'Delete is called when the user clicks Delete from the drop down menu.
  'Use the provided coordinates to find out whether you have to respond.
  '
  Public Overrides Function Delete( _
    ByVal fX As Single, _
    ByVal fY As Single, _
    ByVal fOri_X As Single, _
    ByVal fOri_Y As Single, _
    ByVal fWidth As Single, _
    ByVal fHeight As Single _
  ) As Boolean
    Dim sFunctionName As String = String.Empty

    Dim nSel As enuSelect

    Try

      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      ' Handle boxes are skipped, so only a hit on a line deletes.
      nSel = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
      Return nSel <> enuSelect.enuSelectNone
    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'Draw the graph object.
  'Note that you have to draw the graph object itself selected if
  'gbSelected is True. Also draw yourself in the special mouse-in
  'case if gbMouseIn is True. See the Visio-like drawing functions
  '(DrawBorder, DrawMovePoint) to see how to do this.
  'Note that when you draw yourself selected or mouse-in, you
  'should still draw the complete image of yourself. Only add
  'the indicators to the image.
  '
  Public Overrides Sub Draw( _
    ByVal fOri_X As Single, _
    ByVal fOri_Y As Single, _
    ByVal fWidth As Single, _
    ByVal fHeight As Single, _
    ByVal nStartRec As Integer, _
    ByVal nEndRec As Integer _
  )
    Dim sFunctionName As String = String.Empty

    Dim fTargetX, fRiskX As Single
    Dim fRatioPointX As Single
    Dim fRatioPointY As Single
    Dim fDirX, fDirY As Single
    Dim nMouseIn, nNotMouseIn As Integer
    Dim nDrawMode, nDMX As enuPCDDrawMode
    Dim nExtendedWidth As Single

    Try

      If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
      mfOri_X = fOri_X
      mfOri_Y = fOri_Y
      mfWidth = fWidth
      mfHeight = fHeight

      If mbSelected Then DrawSelection()
      ' With equal prices the ratio point is undefined, so only the selection handles are drawn.
      If mfY1 = mfY2 Then Exit Sub

      'Save old drawmode and set new one
      nDMX = moPCD.DrawMode
      ' Lines below are in user coordinates at mlScale. DrawScale goes back to 0 at the end.
      moPCD.DrawScale = mlScale

      ' XOR while mouse-in, so drawing the same image twice removes it. MouseMove and MouseUp rely
      ' on this.
      nDrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)

      moPCD.ForeColor = moSettings.lColor
      moPCD.DrawMode = nDrawMode
      moPCD.LineStyle = CType(moSettings.lLineStyle, enuLineStyle)
      moPCD.LineWidth = CShort(moSettings.lLineWidth)

      nExtendedWidth = moPCD.XDevToUser((fOri_X + fWidth), mlScale)
      ' Fixed colors, independent of mouse state: green for the ratio line and red for the point-2
      ' line. The point-1 line uses the configured color.
      nMouseIn = RGB(0, 255, 0)
      nNotMouseIn = RGB(255, 0, 0)

      CalcRatioPoint(mfX2, mfY2, mfX1, mfY1, moSettings.fRatio, False, mfXR, mfYR)

      ' Right end shared by all three horizontal lines. When lines are extended it is the plot's
      ' right edge. Otherwise it is max(XR, X1, X2) plus the width, capped at that edge. Example:
      ' X1 = 50, X2 = 40, XR = 60 and width 10 give 70.
      fTargetX = CSng(IIf(moSettings.bExtendLines, _
                          nExtendedWidth, _
                          Math.Min(Math.Max(mfXR, Math.Max(mfX1, mfX2)) + moSettings.fWidth, nExtendedWidth)))
      ' Slanted line from point 2 through point 1 to the ratio point.
      DrawTrendLine( _
        enuGraphType.enuGraphTypeSegment, _
        moPCD, _
        fOri_X, _
        fOri_Y, _
        fWidth, _
        fHeight, _
        mfX2, _
        mfY2, _
        mfXR, _
        mfYR, _
        enuLineStyle.enuLineStyleSolid, _
        moSettings.lColor _
      )

      'draw target (X2,Y2) till width
      moPCD.Line(CInt(enuLineStyle.enuLineStyleSolid), mfX2, mfY2, fTargetX, mfY2, nNotMouseIn)
      If moSettings.bPriceLabels Then
        ' With scale type 12 the labels show percent moves relative to point 1's price. Example:
        ' Y1 = 100 and Y2 = 110 show 10%.
        If moSettings.nScaleType = 12 Then
          If Not mfY1 = 0 Then
            'percentage gain
            DrawLabel(FormatPrice(Math.Abs(mfY2 - mfY1) / mfY1 * 100) & "%", mfX2, mfY2)
          End If
        Else
          DrawLabel(FormatPrice(mfY2), mfX2, mfY2)
        End If
      End If

      ' Draw risk (X1,Y1) till width
      moPCD.Line(CInt(enuLineStyle.enuLineStyleSolid), mfX1, mfY1, fTargetX, mfY1, moSettings.lColor)
      If moSettings.bPriceLabels Then
        DrawLabel(FormatPrice(mfY1), mfX1, mfY1)
      End If

      'Draw ratio point (XR, YR) till width
      moPCD.Line(CInt(enuLineStyle.enuLineStyleSolid), mfXR, mfYR, fTargetX, mfYR, nMouseIn)
      If moSettings.bPriceLabels Then
        If moSettings.nScaleType = 12 Then
          'percentage risk
          DrawLabel(FormatPrice(Math.Abs(mfY1 - mfYR) / mfY1 * 100) & "%", mfXR, mfYR)
        Else
          DrawLabel(FormatPrice(mfYR), mfXR, mfYR)
        End If
      End If

      'draw text "1" before target level
      CalcRatioPoint(mfX2, mfY2, mfX1, mfY1, -0.5, False, fDirX, fDirY)
      ' A ratio of -0.5 puts the "1" at the midpoint between point 1 and point 2, the unit the
      ' ratio is measured in.
      DrawLabel("1", fDirX, fDirY)

      ' draw R/R text next to ratio point fRatio/2 units into reward/risk continuation
      CalcRatioPoint(mfX2, mfY2, mfX1, mfY1, moSettings.fRatio / 2, False, fRatioPointX, fRatioPointY)
      ' fRatio / 2 puts the ratio text midway between point 1 and the ratio point.
      DrawLabel(Format(moSettings.fRatio), fRatioPointX, fRatioPointY)

      'Restore the old drawmode
      moPCD.DrawScale = 0
      moPCD.DrawMode = nDMX

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Sub
  '
  'MouseDown is called for the graph object when the mouse button is
  'pressed on the picture control. If nButton, nShift, nX and fY indicate
  'that this is a valid action targeted at the graph object, this function must
  'return TRUE and accept the mouse. Otherwise it must return FALSE.
  '
  Public Overrides Function MouseDown( _
    ByVal nButton As enuMouseButtons, _
    ByVal nShift As enuKeyMasks, _
    ByVal fX As Single, _
    ByVal fY As Single, _
    ByVal fOri_X As Single, _
    ByVal fOri_Y As Single, _
    ByVal fWidth As Single, _
    ByVal fHeight As Single _
  ) As Boolean
    Dim sFunctionName As String = String.Empty

    Dim nSelect As enuSelect

    Try

      mfOri_X = fOri_X
      mfOri_Y = fOri_Y
      mfWidth = fWidth
      mfHeight = fHeight
      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      ' A drag left open is finished first, so its image is restored and any change is reported.
      If mbMouseIn Then
        MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
        mbMouseIn = False
      End If

      ' This runs before mbRealLine is set, so the first click on a new object selects point 2.
      ' The drag that follows stretches point 2 away from point 1.
      nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
      ' Only the left button starts a drag. The return value and Selected are set for any button.
      If (nButton And enuMouseButtons.enuLeftButton) = enuMouseButtons.enuLeftButton Then
        ' Snapshot compared in MouseUp to decide whether the client must be told to save.
        mfX1Orig = mfX1
        mfX2Orig = mfX2
        mfY1Orig = mfY1
        mfY2Orig = mfY2
        mfWidthOrig = moSettings.fWidth
        mnSelect = nSelect
        mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
        mfX = moPCD.XDevToUser(fX, mlScale)
        mfY = moPCD.YDevToUser(fY, mlScale)
        'If adding the line, set both ends and only change the 2nd end
        If Not mbRealLine Then
          mbRealLine = True
          mfX1 = mfX
          mfX2 = mfX
          mfY1 = mfY
          mfY2 = mfY
        End If
      End If

      ' Return the new status
      MouseDown = nSelect <> enuSelect.enuSelectNone

      Selected = nSelect <> enuSelect.enuSelectNone

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'MouseMove is called for the graph object when the mouse button is
  'moved over the picture control after MouseDown was called (without
  'the mouse button being raised).
  '
  Public Overrides Function MouseMove( _
    ByVal nButton As enuMouseButtons, _
    ByVal nShift As enuKeyMasks, _
    ByVal fX As Single, _
    ByVal fY As Single, _
    ByVal fOri_X As Single, _
    ByVal fOri_Y As Single, _
    ByVal fWidth As Single, _
    ByVal fHeight As Single _
  ) As Boolean
    Dim sFunctionName As String = String.Empty

    Dim mfXN, mfYN As Single
    Dim nWidth1, nWidth2, ratio As Single
    Dim nWidth As Single
    Dim bMagnet As Boolean

    Try

      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      If Not mbMouseIn Then Exit Function
      MouseMove = True
      ' Drawing again in XOR mode erases the image from the previous move before the points
      ' change. The Draw at the end paints the new image.
      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

      ' The price magnet applies only while dragging one of the two end points.
      bMagnet = _
        moPCD.PriceMagnet And _
        (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)
      moPCD.PointDevToUser(fX, fY, mfXN, mfYN, bMagnet, mlScale)
      moPCD.DrawScale = 0

      Select Case mnSelect
        Case enuSelect.enuSelectPoint1
          mfX1 = mfXN
          mfY1 = mfYN
        Case enuSelect.enuSelectPoint2
          mfX2 = mfXN
          mfY2 = mfYN
        Case enuSelect.enuSelectPointEnd

          ' Width is measured from the rightmost of the ratio point and the two points, as in
          ' Draw. Widths of 1 or less are ignored, so the lines keep some
          ' length.
          nWidth = mfXN - Math.Max(mfXR, Math.Max(mfX1, mfX2))
          If nWidth > 1 Then moSettings.fWidth = nWidth

        Case enuSelect.enuSelectRatioPoint
          If Not mfY2 - mfY1 = 0 Then
            ' Pointer prices within 1% of the band between the two prices leave the ratio
            ' unchanged. Example: prices 100 and 110 ignore pointer prices from 99 to 111.1.
            If mfYN < Math.Min(mfY1, mfY2) * 0.99 Or mfYN > Math.Max(mfY1, mfY2) * 1.01 Then
              ' This is the inverse of CalcRatioPoint in price units. The ratio point sits at Y1 +
              ' (Y1 - Y2) * ratio, so ratio = (YN - Y2) / (Y1 - Y2) - 1. Example: Y2 = 100, Y1 =
              ' 110 and a pointer at 140 give 3.
              moSettings.fRatio = Math.Abs(((mfYN - mfY2) / (mfY1 - mfY2)) - 1)
              'algorithm to most normal values when dragging to ratio point
              'first assign value to ratio, if within 0.5 then set for that value
              'otherwise step with value 0.05
              nWidth1 = CSng(Math.Round(moSettings.fRatio, 1))
              nWidth2 = CSng(Math.Round(moSettings.fRatio, 2))
              ' Snaps the ratio to a multiple of 0.05. Within 0.025 of the one-decimal value it
              ' takes that value, otherwise the halfway step toward the two-decimal value.
              ' Example: 2.32 becomes 2.3, 2.37 becomes 2.35 and 2.43 becomes 2.45.
              If Math.Abs(nWidth1 - nWidth2) < 0.025 Then
                moSettings.fRatio = nWidth1
              Else
                If nWidth1 < nWidth2 Then
                  moSettings.fRatio = CSng(nWidth1 + 0.05)
                Else
                  moSettings.fRatio = CSng(nWidth1 - 0.05)
                End If
              End If
            End If
          End If
        Case enuSelect.enuSelectAll
          ' Moves both points by the pointer change since the last event. mfX and mfY are updated
          ' below, so each step is applied once.
          mfX1 = mfX1 + (mfXN - mfX)
          mfY1 = mfY1 + (mfYN - mfY)
          mfX2 = mfX2 + (mfXN - mfX)
          mfY2 = mfY2 + (mfYN - mfY)
      End Select

      'Set the current position
      mfX = mfXN
      mfY = mfYN

      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'MouseUp is called for the graph object when the mouse button is
  'raised after MouseDown was called.
  '
  Public Overrides Function MouseUp( _
    ByVal nButton As enuMouseButtons, _
    ByVal nShift As enuKeyMasks, _
    ByVal fX As Single, _
    ByVal fY As Single, _
    ByVal fOri_X As Single, _
    ByVal fOri_Y As Single, _
    ByVal fWidth As Single, _
    ByVal fHeight As Single _
  ) As Boolean
    Dim sFunctionName As String = String.Empty

    Try

      If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
      If Not mbMouseIn Then Exit Function
      ' Mouse-in drawing is XOR, so this call erases the dragged image. mbMouseIn must be cleared
      ' between this call and the second Draw, which paints the final image in copy mode.
      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      mbMouseIn = False

      ' Be sure to round to the nearest integer value for the price and the width,
      ' since they only might _ be integer (not time)
      mfX1 = CSng(Math.Round(mfX1))
      mfX2 = CSng(Math.Round(mfX2))

      moSettings.fWidth = CSng(Math.Round(moSettings.fWidth))

      Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      mnSelect = enuSelect.enuSelectNone

      'Tell Client to save the changes
      If (mfX1Orig <> mfX1) Or (mfX2Orig <> mfX2) Or (mfY1Orig <> mfY1) Or (mfY2Orig <> mfY2) Or (mfWidthOrig <> moSettings.fWidth) Then
        moPCD.GraphChange(CType(Me, IOTGraph))
      End If

      MouseUp = True

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'ShowSettings pops up the settings dialog for this graphic object.
  'The function should return TRUE if changes were made to the
  'graphic object, FALSE if not.
  '
  Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
    Dim sFunctionName As String = String.Empty

    Try

      Dim frmT As frmTrendLineSet
      frmT = New frmTrendLineSet

      ' The dialog is shown modally, and the result is its SettingsChanged flag.
      frmT.Initialize(Me, moPCD)

      frmT.Text = TL("Reward Risk Settings")
      frmT.ShowDialog()
      DoSettings = frmT.SettingsChanged
      frmT.Dispose()
    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
  '
  'IsOutDated is called when the graph object already owns a full
  'CNSDP and display start and end are changed. The function should
  'return TRUE if the graph has to be redrawn, FALSE if not. Note that
  'it can certainly return FALSE if no new data is loaded.
  '
  Public Overrides Function IsOutdated( _
    ByVal oDP As COTDPBase, _
    ByVal dMinX As Date, _
    ByVal dMaxX As Date, _
    ByVal fXLeft As Single, _
    ByVal fYBottom As Single, _
    ByVal fXRight As Single, _
    ByVal fYTop As Single _
  ) As Boolean
    Dim sFunctionName As String = String.Empty
    Dim bP0InRect, bP1InRect As Boolean
    Dim tP0, tP1 As TypePoint
    Dim tPMin, tPMax As TypePoint
    Dim dXT As Date
    Dim nPrice1, nPrice2 As TypePoint
    Dim oSettings As CDrawSettingsRewardRisk
    Dim oSettings2 As CDrawSettingsRewardRisk


    Try
      'Check whether dMinX > dMaxX and switch (just to be sure).
      If dMinX > dMaxX Then
        dXT = dMinX
        dMinX = dMaxX
        dMaxX = dXT
      End If

      'Check whether minX and maxX in screen coordinates are direct,
      'otherwise switch.
      tPMin.dX = Math.Min(fXLeft, fXRight)
      tPMin.dY = Math.Min(fYTop, fYBottom)
      tPMax.dX = Math.Max(fXLeft, fXRight)
      tPMax.dY = Math.Max(fYTop, fYBottom)

      'Check whether one of the points is within the rectangle of the
      'displayed data or the selected data.
      oSettings = moSettings

      ' A stored date outside the loaded range needs new data.
      If oSettings.dX1 < dMinX Or oSettings.dX1 > dMaxX Or oSettings.dX2 < dMinX Or oSettings.dX2 > dMaxX Then
        IsOutdated = True
        Exit Function
      End If

      ' Timeframe has 0 compression
      If oSettings.nCompression <= 0 Then
        IsOutdated = True
        Exit Function
      End If

      ' Across timeframes, dates are converted with the data pack's own timeframe. Otherwise they
      ' use the timeframe the object was drawn on.
      If oSettings.bShowAcrossTimeframes Then
        tP0.dX = oDP.ConvertDateToTBO(oSettings.dX1, oDP.Periodicity, oDP.Compression)
        tP0.dY = oSettings.fY1
        tP1.dX = oDP.ConvertDateToTBO(oSettings.dX2, oDP.Periodicity, oDP.Compression)
        tP1.dY = oSettings.fY2
      Else
        tP0.dX = oDP.ConvertDateToTBO(oSettings.dX1, oSettings.nPeriod, oSettings.nCompression)
        tP0.dY = oSettings.fY1
        tP1.dX = oDP.ConvertDateToTBO(oSettings.dX2, oSettings.nPeriod, oSettings.nCompression)
        tP1.dY = oSettings.fY2
      End If

      'Verify whether the first point is in the rectangle
      bP0InRect = PointInRect(tP0, tPMin, tPMax, True)

      'Verify whether the second point is in the rectangle
      bP1InRect = PointInRect(tP1, tPMin, tPMax, True)

      ' A visible end point means the current data are enough.
      If bP0InRect Or bP1InRect Then
        IsOutdated = False
        Exit Function
      End If

      'Verify whether one of the lines is within the screen
      'coordinates and compare the settings with the settings of
      'the datapack to see whether a DP refresh is needed. This
      'is important if the user has disabled the requery-on-chart-scroll
      'and he resets to the original, current position.
      If (oSettings.fY1 < tPMin.dY Or oSettings.fY1 > tPMax.dY) And (oSettings.fY2 < tPMin.dY Or oSettings.fY2 > tPMax.dY) Then
        ' Both prices are off screen here. With a different timeframe no reload is requested, and
        ' with the same one the data is refreshed.
        If moSettings.nPeriod <> oDP.Periodicity OrElse _
           moSettings.nCompression <> oDP.Compression Then
          IsOutdated = False
          Exit Function
        Else
          IsOutdated = True
          Exit Function
        End If
      End If

      'Move the object to firstX, since we only want to be redrawn
      'when we can see something.
      oSettings = Nothing
      nPrice1.dX = fXLeft
      nPrice2.dX = fXLeft + (tP1.dX - tP0.dX)
      oSettings2 = moSettings
      If oSettings2.bShowAcrossTimeframes Then
        oSettings2.dX1 = oDP.ConvertTBOToDate(CInt(nPrice1.dX), oDP.Periodicity, oDP.Compression)
        oSettings2.dX2 = oDP.ConvertTBOToDate(CInt(nPrice2.dX), oDP.Periodicity, oDP.Compression)
      Else
        oSettings2.dX1 = oDP.ConvertTBOToDate(CInt(nPrice1.dX), oSettings2.nPeriod, oSettings2.nCompression)
        oSettings2.dX2 = oDP.ConvertTBOToDate(CInt(nPrice2.dX), oSettings2.nPeriod, oSettings2.nCompression)
      End If
      oSettings2.fY1 = CSng(nPrice1.dY)
      oSettings2.fY2 = CSng(nPrice2.dY)

      oSettings2 = Nothing
      ' Reaching this point always reports not outdated.
      IsOutdated = False

    Catch ex As Exception
      'Filter exception

      If FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sFunctionName) Then
        'Log exception data
        LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                   "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sFunctionName, False)
      End If

    End Try
  End Function
#End Region


#Region "Private functions"
  ' Converting settings to new general defaults
  Private Sub SetDefaultSettings(ByRef abySettings() As Byte)

    ' Only appearance, ratio, scale type and the across-timeframes flag come from the defaults.
    ' Points, timeframe and tag keep their values.
    Dim oDefault As New CDrawSettingsRewardRisk

    oDefault.LoadFromBinary(abySettings)

    With moSettings
      .bExtendLines = oDefault.bExtendLines
      .bPriceLabels = oDefault.bPriceLabels
      .fWidth = oDefault.fWidth
      .lColor = oDefault.lColor
      .lLineStyle = oDefault.lLineStyle
      .lLineWidth = oDefault.lLineWidth
      .fRatio = oDefault.fRatio
      .nScaleType = oDefault.nScaleType
      .bShowAcrossTimeframes = oDefault.bShowAcrossTimeframes
    End With

  End Sub
  '
  'Draw the selection highlights.
  '
  Private Sub DrawSelection()
    Dim fX1 As Single
    Dim fY1 As Single
    Dim fX2 As Single
    Dim fY2 As Single
    Dim fXN As Single
    Dim fYN As Single
    Dim fWidthR As Single
    Dim nMouseIn As Integer
    Dim nDrawMode As enuPCDDrawMode
    Dim nDMX As enuPCDDrawMode
    Dim nLineStyle As Short
    Dim nLineWidth As Short


    'Get device coordinates for cursor handle drawing
    fX1 = moPCD.XUserToDev(mfX1, mlScale)
    fY1 = moPCD.YUserToDev(mfY1, mlScale)
    fX2 = moPCD.XUserToDev(mfX2, mlScale)
    fY2 = moPCD.YUserToDev(mfY2, mlScale)

    'Save old drawmode, line style and set new one
    nDMX = moPCD.DrawMode
    nLineStyle = CShort(moPCD.LineStyle)
    nLineWidth = moPCD.LineWidth

    ' XOR while dragging, so the handles are erased by the next call.
    nDrawMode = CType(IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen), enuPCDDrawMode)

    moPCD.DrawMode = nDrawMode
    moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
    moPCD.LineWidth = CShort(1)
    moPCD.ForeColor = moSettings.lColor
    moPCD.DrawScale = 0 ' Device coordinates are used to draw the highlights
    ' Draw the rectangle highlights for the two endpoints, ratio point and width point
    CalcRatioPoint(mfX2, mfY2, mfX1, mfY1, moSettings.fRatio, True, fXN, fYN)

    If Not moSettings.bExtendLines Then
      ' Width handle X uses the same right end as Draw, converted to device pixels. It is not
      ' drawn when lines extend to the edge.
      fWidthR = moPCD.XUserToDev(Math.Max(moPCD.XDevToUser(fXN, mlScale), Math.Max(mfX1, mfX2)) + moSettings.fWidth, mlScale)
    End If

    nMouseIn = HighLightColor(moPCD.BackColor) ' make it visible against the turning-on-dots
    moPCD.Line(enuLineFlags.B, fXN - 3, fYN - 3, fXN + 3, fYN + 3, nMouseIn)
    moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, nMouseIn)
    moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, nMouseIn)
    If Not moSettings.bExtendLines Then
      moPCD.Line(enuLineFlags.B, fWidthR - 3, fY1 - 3, fWidthR + 3, fY1 + 3, nMouseIn)
    End If

    ' Restore the old drawmode
    moPCD.LineStyle = CType(nLineStyle, enuLineStyle)
    moPCD.LineWidth = nLineWidth
    moPCD.DrawMode = nDMX

  End Sub
  '
  'Determine what part of a trendline is selected when the user clicks
  'on the picture control. Return the option the user selected
  '
  Private Function DoSelection( _
    ByVal x As Single, _
    ByVal y As Single, _
    ByVal fOri_X As Single, _
    ByVal fOri_Y As Single, _
    ByVal fWidth As Single, _
    ByVal fHeight As Single, _
    Optional ByRef bBoxes As Boolean = True _
  ) As enuSelect
    Dim bIsHighFrom1to2 As Boolean
    Dim fX As Single
    Dim fY As Single
    Dim fY1 As Single
    Dim fX1 As Single
    Dim fY2 As Single
    Dim fX2 As Single
    Dim nSelect As enuSelect
    Dim fWidth1 As Single
    Dim fXRightSide As Single

    nSelect = enuSelect.enuSelectNone

    ' An object not yet placed claims every click as point 2.
    If Not mbRealLine Then
      Return enuSelect.enuSelectPoint2
    End If

    ' fWidth is reused as the plot's right edge in user units.
    fWidth = moPCD.XDevToUser(fOri_X + fWidth, mlScale)

    ' Handles are tested in this order: ratio point, point 1, width handle, point 2. Each is a box
    ' of 3 device pixels around its centre, matching DrawSelection, and the first match wins.
    fX1 = moPCD.XUserToDev(mfXR, mlScale)
    fY1 = moPCD.YUserToDev(mfYR, mlScale)

    'first check dot (ratio point) itself
    If bBoxes And Math.Abs(x - fX1) <= 3 And Math.Abs(y - fY1) <= 3 Then
      nSelect = enuSelect.enuSelectRatioPoint
      Return nSelect
    End If

    fX = moPCD.XUserToDev(mfX1, mlScale)
    fY = moPCD.YUserToDev(mfY1, mlScale)

    'Check whether we selected end point1
    If bBoxes And Math.Abs(x - fX) <= 3 And Math.Abs(y - fY) <= 3 Then
      nSelect = enuSelect.enuSelectPoint1
      Return nSelect
    End If

    If moSettings.bExtendLines Then
      fXRightSide = moPCD.XUserToDev(fWidth, mlScale) ' bottom line to x-axis
    Else
      fXRightSide = moPCD.XUserToDev(Math.Max(mfXR, Math.Max(mfX1, mfX2)) + moSettings.fWidth, mlScale)
    End If
    'Check whether we selected width point
    If bBoxes And Math.Abs(x - fXRightSide) <= 3 And Math.Abs(y - fY) <= 3 Then
      nSelect = enuSelect.enuSelectPointEnd
      Return nSelect
    End If

    fX2 = moPCD.XUserToDev(mfX2, mlScale)
    fY2 = moPCD.YUserToDev(mfY2, mlScale)

    'Check whether we selected end point2
    If bBoxes And Math.Abs(x - fX2) <= 3 And Math.Abs(y - fY2) <= 3 Then
      nSelect = enuSelect.enuSelectPoint2
      Return nSelect
    End If

    If Math.Abs(mfY2 - mfY1) = 0 Then
      ' ratio line is undefined
      Return nSelect
    End If

    ' Picks which end point closes the slanted hit segment from the ratio point.
    If mfYR > mfY1 Then
      bIsHighFrom1to2 = TIIf(mfY1 < mfY2, True, False)
    Else
      bIsHighFrom1to2 = TIIf(mfY1 > mfY2, True, False)
    End If

    ' Lines are hit within 4 device pixels. Any line selects the whole object for moving.
    If PointOnSegment(x, y, fX, fY, fXRightSide, fY, 4) Then
      ' risk
    ElseIf PointOnSegment(x, y, fX2, fY2, fXRightSide, fY2, 4) Then
      ' target
    ElseIf PointOnSegment(x, y, fX1, fY1, fXRightSide, fY1, 4) Then
      ' ratio
    ElseIf PointOnSegment(x, y, fX1, fY1, TIIf(bIsHighFrom1to2, fX, fX2), TIIf(bIsHighFrom1to2, fY, fY2), 4) Then
      ' any part of the line from the ratio point
    Else
      GoTo NOTOUCH
    End If

    Return enuSelect.enuSelectAll

' Reaching the end returns the enum default, enuSelectNone.
NOTOUCH:

  End Function
  '
  'Calculate the ratio point based on 2 input points and the ratio to use
  '
  Private Sub CalcRatioPoint(ByVal fXPoint1 As Single, _
                             ByVal fYPoint1 As Single, _
                             ByVal fXPoint2 As Single, _
                             ByVal fYPoint2 As Single, _
                             ByVal fRatio As Single, _
                             ByVal bDevScale As Boolean, _
                             ByRef fX As Single, _
                             ByRef fY As Single)
    ' Works in device pixels. The result lies on the line from point 1 through point 2, continued
    ' past point 2 by fRatio times the offset from point 1 to point 2. Example: point 1 at (100,
    ' 50), point 2 at (120, 90) and fRatio 2 give (160, 170). A negative fRatio walks back toward
    ' point 1, and -0.5 gives the midpoint. Callers pass the object's point 2 first, so the ratio
    ' point lies beyond the object's point 1.
    Dim X1, Y1, X2, Y2 As Single
    Dim DX, DY, DD, DN As Double

    'calculate dev. coordinates of points 1 and 2
    moPCD.PointUserToDev(fXPoint1, fYPoint1, X1, Y1, False, mlScale)
    moPCD.PointUserToDev(fXPoint2, fYPoint2, X2, Y2, False, mlScale)

    'using function variables for temporary storage
    DD = X2 - X1
    DN = Y2 - Y1

    ' Equal device Y leaves the ratio undefined. (0, 0) is returned in device terms even when
    ' bDevScale is False, because the exit skips the conversion.
    If DN = 0 Then
      'Undefined
      fX = 0
      fY = 0
      Exit Sub
    End If

    If X1 < X2 Then
      'Line from left->right
      fY = Y2 + (Y2 - Y1) * fRatio
      fX = CSng(X2 + (DD * (fY - Y2) / DN))
    Else
      'Line from right->left or just a dot
      fY = Y2 + (Y2 - Y1) * fRatio
      fX = CSng(X2 + (DD * (fY - Y2) / DN))
    End If

    If Not bDevScale Then
      fX = moPCD.XDevToUser(fX, mlScale)
      fY = moPCD.YDevToUser(fY, mlScale)
    End If

  End Sub
  '
  'Draw label at certain point
  '
  Private Sub DrawLabel(ByVal sLabel As String, ByVal fX As Single, ByVal fY As Single)
    Dim nTextHeight As Single
    Dim nTextWidth As Single
    Dim nDrawScale As Integer

    'Get user coordinates of the text height and width
    nTextWidth = Math.Abs(moPCD.XDevToUser(2, mlScale) - moPCD.XDevToUser(0, mlScale))
    nTextHeight = Math.Abs(moPCD.YDevToUser(2, mlScale) - moPCD.YDevToUser(0, mlScale))

    nTextHeight = Math.Abs(nTextHeight) * CSng(IIf(mfX1 < mfX2, -1, 1))

    ' Display the label
    ' Save the existing drawscale
    nDrawScale = moPCD.DrawScale
    ' Set to display coordinates for the label
    moPCD.DrawScale = 0

    ' Use the text size in user coordinates to determine the label location,
    ' then get its device coordinates
    fX = moPCD.XUserToDev(fX - nTextWidth, mlScale)
    fY = moPCD.YUserToDev(fY + nTextHeight, mlScale)

    'add the given label
    moPCD.Text(sLabel, fX, fY, 0, 0, Nothing, Nothing, enuTextFormat.enuTextFormatLeft Or enuTextFormat.enuTextFormatBottom)

    ' Restore the drawscale
    moPCD.DrawScale = nDrawScale
  End Sub
  '
  'Format a price for display
  '
  Private Function FormatPrice(ByVal fPrice As Single) As String
    Dim sPrice As String
    Dim fMinPrice As Single

    ' Decimals follow the lower of the two prices, not the value being formatted: four places
    ' below 3, three below 10, else two. Example: with prices 2.5 and 2.8, 1.23456 shows as
    ' 1.2346. Percent labels follow the same rule.
    fMinPrice = Math.Min(mfY1, mfY2)

    If fMinPrice < 3 Then
      sPrice = "0.0000"
    ElseIf fMinPrice < 10 Then
      sPrice = "0.000"
    Else
      sPrice = "0.00"
    End If

    Return Format(fPrice, sPrice)
  End Function
#End Region

End Class
