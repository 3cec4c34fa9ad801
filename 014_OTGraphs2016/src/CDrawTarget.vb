Option Explicit On
Imports System.Runtime.InteropServices
Imports System.Math

Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Target marker tool: a circle with a cross, drawn at one point (mfX1 as a bar position, mfY1 as a
''' price). The COM class and interface GUIDs identify this class to COM clients and must not
''' change.
''' </summary>
<ComClass("027FED4F-23BF-4F82-9DCA-463C7CA969F5", _
          "698EA3F6-A1D6-4469-9911-6D27738E294B")> _
Public Class CDrawTarget
   Inherits CGraphBase
   '*----------------------------------------------------------------------------------------------------*
   '* This is all internal stuff
   '*----------------------------------------------------------------------------------------------------*
   Private moPCD As IOTPicture
   ''' <summary>
   ''' enuselectpoint2 is produced only by DoSelection before the target has been placed.
   ''' </summary>
   Private Enum enuSelect
      enuSelectNone = 0
      enuSelectPoint1 = 1
      enuselectpoint2 = 2
      enuSelectAll = 3
   End Enum
   Private mnSelect As enuSelect
   Private mbSelected As Boolean
   Private mbRealLine As Boolean
   Private mbMouseIn As Boolean
   '*
   '* Graph settings
   '*
   Private moSettings As New CDrawSettingsTarget
   '*
   Private mfX1 As Single           'end point coordinates
   Private mfY1 As Single
   ''' <summary>
   ''' Position at mouse-down, compared with the current position on mouse-up.
   ''' </summary>
   Private mfX1Orig As Single           'end point coordinates original values (used for backtracking)
   Private mfY1Orig As Single
   ''' <summary>
   ''' Last drag position in user coordinates. Whole-target drags move by the change from this
   ''' value.
   ''' </summary>
   Private mfX As Single           'cursor coordinates (used by SetCursor()
   Private mfY As Single
   Private mfOri_X As Single
   Private mfOri_Y As Single
   Private mfWidth As Single
   Private mfHeight As Single
   ''' <summary>
   ''' Circle radius and cross half-length, in device pixels for both drawing and hit testing.
   ''' </summary>
   Private mfRadius As Single       'target circle
   Private mfLen As Single          'target cross len
   '*============================================================================
   ' draw the graph
   ' PARAMETERS
   '     fOri_X -  [in] x coordinate of the origin of the clipping rect.
   '                    The user can alter the clipping rect. of the DC
   '                    but should always restore the original clipping rect.ngle
   '     fOri_Y -  [in] y coordinate of the origin of the clipping rect.
   '     fWidth  - [in] width  of the clipping rect.ngle
   '     fHeight - [in] height of the clipping rect.ngle
   '     nStartRec - [in] the first record to be drawn
   '                      used only with xvalues=false
   '                      used only for debug (visual feedback on screen while historical
   '                      or post drawing is running
   '                      set it to zero to disable
   '     nEndRec -   [in] the last record to be drawn
   '                      used only with xvalues=false
   '                      used only for debug (visual feedback on screen while historical
   '                      or post drawing is running
   '                      set it to zero to disable
   '*----------------------------------------------------------------------------*
   Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, _
                  ByVal fWidth As Single, ByVal fHeight As Single, _
                  ByVal nStartRec As Integer, ByVal nEndRec As Integer)
      Dim sNativeErrInfo As String = String.Empty
      Try
         If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
         ' With no records there are no bars to place the target against, so nothing is drawn.
         If moDP.NumRec = 0 Then Exit Sub
         '*
         '* Save the origin and the sizes for next calls to SetPoint
         '* and backup some settings
         '*
         Dim lDrawMode As enuPCDDrawMode
         Dim lStyle As enuLineStyle
         Dim fRadX As Single
         Dim fRadY As Single
         Dim fLenX As Single
         Dim fLenY As Single
         Dim i As Integer
         ' The clip rectangle is stored so that MouseMove and MouseUp can call Draw again with the
         ' same area.
         mfOri_X = fOri_X
         mfOri_Y = fOri_Y
         mfWidth = fWidth
         mfHeight = fHeight
         '*
         '* Draw the selection overlay
         '*
         If mbSelected Then DrawSelection()
         '*
         '* set graph defaults
         '*
         lDrawMode = moPCD.DrawMode
         lStyle = moSettings.lLineStyle
         ' XOR pen while dragging: drawing the same shape twice restores the pixels underneath.
         ' MouseMove relies on this by calling Draw once to erase and once to redraw. With copy
         ' pen the first call would paint a second marker instead of erasing.
         moPCD.DrawMode = IIf(mbMouseIn, enuLineFlags.B, _
                                     enuPCDDrawMode.enuDrawCopyPen)
         moPCD.DrawScale = mlScale
         moPCD.ForeColor = moSettings.lColor
         moPCD.LineStyle = lStyle
         moPCD.LineWidth = moSettings.lLineWidth
         '*
         '* calculate target circle and cross dimensions
         '*
         fRadX = moPCD.XDevToUser(mfRadius, mlScale) - moPCD.XDevToUser(0, mlScale)
         fRadY = moPCD.YDevToUser(mfRadius, mlScale) - moPCD.YDevToUser(0, mlScale)
         fLenX = moPCD.XDevToUser(mfLen, mlScale) - moPCD.XDevToUser(0, mlScale)
         fLenY = moPCD.YDevToUser(mfLen, mlScale) - moPCD.YDevToUser(0, mlScale)
         '*
         '* now draw stuff
         '*
         Call moPCD.Arc(mfX1 - fRadX, mfY1 - fRadY, mfX1 + fRadX, mfY1 + fRadY, 0, 0, moSettings.lColor, 0, 0, i)
         Call moPCD.LineIntoMargin(0, mfX1 - fLenX, mfY1, mfX1 + fLenX, mfY1, moSettings.lColor)
         Call moPCD.LineIntoMargin(0, mfX1, mfY1 - fLenY, mfX1, mfY1 + fLenY, moSettings.lColor)
         '*
         '* restore previous temporary defaults
         '*
         moPCD.DrawScale = 0
         moPCD.DrawMode = lDrawMode
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Sub

   '*============================================================================
   ' return a graph property
   ' PARAMETERS
   '     nPropId - [in]  property ID
   ' RETURN VALUE
   '     a variant containing a property
   '*----------------------------------------------------------------------------*
   Public Overrides Function GetProperties(ByVal nPropID As Short) As Object
      Dim sNativeErrInfo As String = String.Empty
      Try
         Select Case nPropID
            Case 100           'line style
               GetProperties = moSettings.lLineStyle
            Case 101           'line width
               GetProperties = moSettings.lLineWidth
            Case 102           'color
               GetProperties = moSettings.lColor
            Case 103           'first point X value (int)
               If Not moDP Is Nothing Then
                  ' Converts the bar position back to a date. Without a data provider the current
                  ' time is returned.
                  GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, _
                                                   moSettings.nPeriod, moSettings.nCompression)
               Else
                  GetProperties = Now()
               End If
            Case 104           'not used anymore (was: first point Y bar)
               GetProperties = 0
            Case 105           'first point Y value
               GetProperties = mfY1
            Case 106           'second point X value (date)
               GetProperties = 0
            Case 107           'tag
               GetProperties = moSettings.lTag
            Case enuGraphProp.enuGraphType
               GetProperties = moSettings.GraphType
            Case enuGraphProp.enuGraphPropChartZone
               GetProperties = moSettings.nChartZone
            Case enuGraphProp.enuGraphPropDataPeriod
               GetProperties = moSettings.nPeriod
            Case enuGraphProp.enuGraphPropDataCompression
               GetProperties = moSettings.nCompression
            Case enuGraphProp.enuGraphTPExchange
               GetProperties = moSettings.sTPExchange
            Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
               GetProperties = moSettings.bShowAcrossTimeframes
            Case enuGraphProp.enuGraphPoints
               GetProperties = GraphPoints()
            Case enuGraphProp.enuGraphPropSelected
               GetProperties = False
            Case Else
               GetProperties = 0
         End Select
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' Return a variant array containing graph settings
   ' to be saved for future use
   '*----------------------------------------------------------------------------*
   Public Overrides Function GetSettings() As Byte()
      Dim sNativeErrInfo As String = String.Empty
      Try
         ' An empty target returns Nothing instead of a settings buffer.
         If IsEmpty Then
            GetSettings = Nothing
         Else
            '*
            '* Save X and Y values
            '*
            If Not moDP Is Nothing Then
               ' While a different timeframe is shown, mfX1 is a bar position in that timeframe.
               ' Converting it would overwrite the saved date with the wrong bar, so dX1 is kept
               ' and only fY1 is updated.
               If moDP.Periodicity <> moSettings.nPeriod Or moDP.Compression <> moSettings.nCompression Then
                  '*
                  '* We must not change first point X value if we are
                  '* currently showing a different timeframe
                  '*
               Else
                  moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, _
                                                    moSettings.nPeriod, moSettings.nCompression)
               End If
               moSettings.fY1 = mfY1
            End If
            ' nRealLine records whether the marker was ever placed. Initialize and SetSettings use
            ' it to decide whether to restore the position or start a new marker.
            moSettings.nRealLine = IIf(mbRealLine, True, False)
            '*
            '* Pass settings back to caller
            '*
            GetSettings = moSettings.WriteToBinary
         End If
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' return the Tag property
   ' RETURN VALUE
   '     Tag property
   '*----------------------------------------------------------------------------*
   Public Overrides Function GetTag() As Object
      Dim sNativeErrInfo As String = String.Empty
      Try
         GetTag = moSettings.lTag
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' initialize a newly created graph
   ' PARAMETERS
   '     oPicture -  [in] The picture (chart) which has created this graph
   '     oGraphManager -  [in] The picture's graph manager
   '     oDP  - [in] The DP that will be used to draw the Graph
   '*----------------------------------------------------------------------------*
   Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, _
                          ByVal oGraphManager As IOTGraphManager, _
                          ByVal oDP As COTDPBase)
      Dim sNativeErrInfo As String = String.Empty
      Dim v As Object
      Try
         '*
         '* note: this graph does not save a reference
         '* to the oGraphManager object because it behaves like
         '* a sort of litle drawing toolkit
         '*
         moDP = oDP
         moPCD = oPicture
         If moDP Is Nothing Then Exit Sub
         ' A new marker takes the stored default look and records the timeframe and exchange it is
         ' created in. A marker loaded from settings keeps its own timeframe.
         If Not mbRealLine Then
            '*
            '* retrieve stored default settings
            '*
            If moPCD.GetDefaultSettings(moSettings.GraphType, v) Then
               SetDefaultSettings(CType(v, Byte()))
            Else
               ' If no stored defaults exist, the colour comes from the palette's drawing
               ' suggestion and the other settings keep their current values.
               moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
               v = Nothing
            End If
            '*
            '* Save current periodicity and compression
            '*
            moSettings.nPeriod = moDP.Periodicity
            moSettings.nCompression = moDP.Compression
            moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
         Else
            '*
            '* load from settings
            '*
            If moSettings.dX1 <> Date.FromOADate(0) Then
               mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, _
                                       moSettings.nPeriod, moSettings.nCompression)
               mfY1 = moSettings.fY1
            Else
               mbRealLine = False
            End If
         End If
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Sub

   '*============================================================================
   ' Return TRUE if the graph is empty, false otherwise
   '*----------------------------------------------------------------------------*
   Public Overrides ReadOnly Property IsEmpty() As Boolean
      Get
         Dim sNativeErrInfo As String = String.Empty
         Try
            ' Empty only when a data provider exists, the target is not selected and X is not
            ' positive. Without a data provider it never counts as empty.
            IsEmpty = Not moDP Is Nothing And (Not mbSelected And mfX1 <= 0)
         Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
         End Try
      End Get
   End Property

   '*============================================================================
   ' Return TRUE if the graph is outdated, false otherwise
   ' PARAMETERS
   '     oDP      - [in] the DP to be scanned
   '     dMaxX   - [in] date time of MaxX
   '     dMinX   - [in] date time of MinX
   '     fX1 - [in] upper (y1) value of the range to be checked
   '     fY1 - [in] lower (y1) value of the range to be checked
   '     fX2 - [in] upper (x2) value of the range to be checked
   '     fY2 - [in] lower (x2) value of the range to be checked
   '*----------------------------------------------------------------------------*
   Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As DateTime, ByVal dMaxX As DateTime, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
      Dim sNativeErrInfo As String = String.Empty
      Try
         '*
         '* this object is always empty
         '* until mouse is down and drag
         '*
         IsOutdated = False
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' Process the MouseDown event
   ' PARAMETERS
   '     nButton -  [in] Mouse button pressed
   '     nShift  -  [in] Shift key pressed if any and status of other mouse buttons
   '     fX,Y    -  [in] Mouse pointer position (the current point according to snap to tic mode)
   '     fOri_X -   [in] x coordinate of the origin of the clipping rect.
   '                     The user can alter the clipping rect. of the DC
   '                     but should always restore the original clipping rect.ngle
   '     fOri_Y -   [in] y coordinate of the origin of the clipping rect.
   '     fWidth  -  [in] width  of the clipping rect.ngle
   '     fHeight -  [in] height of the clipping rect.ngle
   ' RETURN VALUE
   '     True if the line has been selected
   '*----------------------------------------------------------------------------*
   Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, _
                                       ByVal nShift As enuKeyMasks, _
                                       ByVal fX As Single, _
                                       ByVal fY As Single, _
                                       ByVal fOri_X As Single, _
                                       ByVal fOri_Y As Single, _
                                       ByVal fWidth As Single, _
                                       ByVal fHeight As Single) _
                    As Boolean
      Dim sNativeErrInfo As String = String.Empty
      Try
         Dim nSelect As enuSelect
         mfOri_X = fOri_X
         mfOri_Y = fOri_Y
         mfWidth = fWidth
         mfHeight = fHeight
         If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
         '*
         '* workaround for Windows glitch
         '* if buttons have been pressed on the clock
         '* while script tinkering is occurring
         '* then we are, after clicking on OK (synchronous modal)
         '* about to receive a mouse-up message without having
         '* received the related mouse-down :((
         '*
         If mbMouseIn Then
            Call MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
            mbMouseIn = False
         End If
         nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)
         If (nButton And enuMouseButtons.enuLeftButton) Then
            ' Snapshot for MouseUp, which only reports a change if the position differs from this.
            mfX1Orig = mfX1
            mfY1Orig = mfY1
            mnSelect = nSelect
            ' Moves and releases are processed only while this is True, which means only after a
            ' left-button hit.
            mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
            mfX = moPCD.XDevToUser(fX, mlScale)
            mfY = moPCD.YDevToUser(fY, mlScale)
            ' On the first click the target is placed at the clicked point, in user coordinates.
            If Not mbRealLine Then
               '*
               '* draw a new line starting from where the user
               '* clicked
               '*
               mbRealLine = True
               mfX1 = mfX
               mfY1 = mfY
            End If
         End If
         MouseDown = (nSelect <> enuSelect.enuSelectNone)
         ' Setting Selected redraws the handle box only when the state actually changes.
         Selected = (nSelect <> enuSelect.enuSelectNone)
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' Process the MouseMove event
   ' PARAMETERS
   '     nButton -  [in] Mouse button pressed
   '     nShift  -  [in] Shift key pressed if any and status of other mouse buttons
   '     fX,Y    -  [in] Mouse pointer position (the current point according to snap to tic mode)
   '     fOri_X -   [in] x coordinate of the origin of the clipping rect.
   '                     The user can alter the clipping rect. of the DC
   '                     but should always restore the original clipping rect.ngle
   '     fOri_Y -   [in] y coordinate of the origin of the clipping rect.
   '     fWidth  -  [in] width  of the clipping rect.ngle
   '     fHeight -  [in] height of the clipping rect.ngle
   ' RETURN VALUE
   '     True if the line has been modified
   '*----------------------------------------------------------------------------*
   Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, _
                                       ByVal nShift As enuKeyMasks, _
                                       ByVal fX As Single, ByVal fY As Single, _
                                       ByVal fOri_X As Single, _
                                       ByVal fOri_Y As Single, _
                                       ByVal fWidth As Single, _
                                       ByVal fHeight As Single) _
                    As Boolean
      Dim sNativeErrInfo As String = String.Empty
      Dim fX1Dev As Single
      Dim fY1Dev As Single
      Dim bMagnetActive As Boolean
      Try
         If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function
         MouseMove = True
         '*
         '* erase
         '*
         Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
         '*
         '* convert the current mouse device coordinates
         '* to user coordinates
         '*
         bMagnetActive = moPCD.PriceMagnet And ((mnSelect = enuSelect.enuSelectPoint1) Or (mnSelect = enuSelect.enuselectpoint2))
         Call moPCD.PointDevToUser(fX, fY, fX1Dev, fY1Dev, bMagnetActive, mlScale)
         '*
         '* now calculate the second vertex
         '* depending on what we have to modify
         '*
         Select Case mnSelect
            ' Single-point moves jump to the cursor, while enuSelectAll moves by the delta.
            Case enuSelect.enuSelectPoint1
               '*
               '* move the first point
               '*
               mfX1 = fX1Dev
               mfY1 = fY1Dev
            Case enuSelect.enuSelectAll
               '*
               '* Drag the two points
               '*
               mfX1 = mfX1 + (fX1Dev - mfX)
               mfY1 = mfY1 + (fY1Dev - mfY)
         End Select
         ' The drag origin moves on every mouse move, so enuSelectAll adds only the change since
         ' the previous move. For example, with mfX = 10 and fX1Dev = 12, mfX1 shifts by 2 and mfX
         ' becomes 12.
         mfX = fX1Dev                'update the dragging origin
         mfY = fY1Dev                'update the dragging origin
         '*
         '* redraw
         '*
         Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' Process the MouseUp event
   ' PARAMETERS
   '     nButton -  [in] Mouse button pressed
   '     nShift  -  [in] Shift key pressed if any and status of other mouse buttons
   '     fX,Y    -  [in] Mouse pointer position (the current point according to snap to tic mode)
   '     fOri_X -   [in] x coordinate of the origin of the clipping rect.
   '                     The user can alter the clipping rect. of the DC
   '                     but should always restore the original clipping rect.ngle
   '     fOri_Y -   [in] y coordinate of the origin of the clipping rect.
   '     fWidth  -  [in] width  of the clipping rect.ngle
   '     fHeight -  [in] height of the clipping rect.ngle
   ' RETURN VALUE
   '     True if the line has been modified
   '*----------------------------------------------------------------------------*
   Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, _
                                     ByVal nShift As enuKeyMasks, _
                                     ByVal fX As Single, _
                                     ByVal fY As Single, _
                                     ByVal fOri_X As Single, _
                                     ByVal fOri_Y As Single, _
                                     ByVal fWidth As Single, _
                                     ByVal fHeight As Single) _
                    As Boolean
      Dim sNativeErrInfo As String = String.Empty
      Try
         If Not mbMouseIn Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function
         ' A right-button release leaves the drag active, so later moves still move the target.
         If (nButton And enuMouseButtons.enuRightButton) Then
            Exit Function
         End If
         '*
         '* erase previous line
         '*
         Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
         ' This must be cleared after the XOR erase and before the redraw, so that the final Draw
         ' uses copy pen and the marker stays on the chart. The X position is then rounded to a
         ' whole bar with CInt, which rounds halves to even (12.6 becomes 13, 12.5 becomes 12).
         mbMouseIn = False
         '*
         '* bug-fixing 26/3/2007
         '* the T.L. x coordinate must be always integral
         '*
         mfX1 = CInt(mfX1)
         '*
         '* draw the new line
         '*
         Call Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
         mnSelect = enuSelect.enuSelectNone       'de-select
         ' The position is compared with the snapshot taken in MouseDown, so a click without
         ' movement does not report a change to the chart.
         If (mfX1Orig <> mfX1) Or (mfY1Orig <> mfY1) Then moPCD.GraphChange(Me)
         MouseUp = True
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' returns the name of this object
   '*----------------------------------------------------------------------------*
   Public Overrides ReadOnly Property Name() As String
      Get
         Dim sNativeErrInfo As String = String.Empty
         Try
            Dim sText As String = "CDrawTarget: "
            If Not moDP Is Nothing Then sText = sText & moDP.Symbol
            Name = sText
         Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
         End Try
      End Get
   End Property

   '*============================================================================
   ' set/get selected state
   '*----------------------------------------------------------------------------*
   Public Overrides Property Selected() As Boolean
      Get
         Dim sNativeErrInfo As String = String.Empty
         Try
            Selected = mbSelected
         Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
         End Try
      End Get
      '*----------------------------------------------------------------------------*
      Set(ByVal Value As Boolean)
         Dim bRedraw As Boolean
         ' DrawSelection is called only on a real change. An unchanged value therefore causes no
         ' repaint.
         bRedraw = (mbSelected <> Value)
         mbSelected = Value
         If bRedraw Then DrawSelection()
      End Set
   End Property

   '*============================================================================
   ' modifies a graph property
   ' PARAMETERS
   '     nPropId - [in]  property ID
   ' RETURN VALUE
   '     a variant containing a property
   '*----------------------------------------------------------------------------*
   Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
      Dim sNativeErrInfo As String = String.Empty
      Dim bOK As Boolean
      Try
         Select Case nPropID
            Case 100           'line style
               moSettings.lLineStyle = CInt(Value)
            Case 101           'line width
               moSettings.lLineWidth = CInt(Value)
            Case 102           'color
               moSettings.lColor = CInt(Value)  'OLE_COLOR -> long
            Case 103           'first point X value (int)
               If Not moDP Is Nothing Then        'changed 19.06.2004: remember to convert X value to ABS(BarNumber) as usual
                  ' The date is stored as a bar position for the current data, so the value is
                  ' ignored when moDP is Nothing.
                  mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, _
                                          moSettings.nPeriod, moSettings.nCompression)
               End If
            Case 104           'first point Y bar
               '*
               '* this case is never encountered
               '*
            Case 105           'first point Y value
               mfY1 = CSng(Value)
            Case 106           'second point X value (date)
               '*
               '* this case is never encountered
               '*
            Case 107           'tag
               moSettings.lTag = CInt(Value)
            Case enuGraphProp.enuGraphType
               moSettings.GraphType = Value
            Case enuGraphProp.enuGraphPropChartZone
               moSettings.nChartZone = Value
            Case enuGraphProp.enuGraphPropDataPeriod
               moSettings.nPeriod = Value
            Case enuGraphProp.enuGraphPropDataCompression
               moSettings.nCompression = Value
            Case enuGraphProp.enuGraphTPExchange
               moSettings.sTPExchange = Value
            Case enuGraphProp.enuGraphPropRealLine
               mbRealLine = CBool(Value)
            Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
               moSettings.bShowAcrossTimeframes = Value
               bOK = True
            Case Else
               ' nop
         End Select
         ' Of all the properties, only the show-across-timeframes change notifies the chart.
         If bOK And (Not moPCD Is Nothing) Then moPCD.GraphChange(Me)
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Sub

   '*============================================================================
   ' load graph settings previously saved with GetSettings()
   ' PARAMETERS
   '     oValue - [in] settings that were previously saved with GetSettings()
   '*----------------------------------------------------------------------------*
   Public Overrides Sub SetSettings(ByVal oValue() As Byte)
      Dim sNativeErrInfo As String = String.Empty
      Try
         moSettings.LoadFromBinary(oValue)
         '*
         '* process common settings
         '*
         mbRealLine = CBool(moSettings.nRealLine)
         ' The position is restored only when both dX1 and dX2 hold non-zero dates and a data
         ' provider is present. Otherwise mfX1 and mfY1 keep their current values.
         If mbRealLine And Not moDP Is Nothing And moSettings.dX1 <> Date.FromOADate(0) And moSettings.dX2 <> Date.FromOADate(0) Then
            mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, _
                                          moSettings.nPeriod, moSettings.nCompression)
            mfY1 = moSettings.fY1
         End If
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Sub

   '*============================================================================
   ' modifies the Tag property
   ' PARAMETERS
   '     oValue - [in] Tag propertie's value
   '*----------------------------------------------------------------------------*
   Public Overrides Sub SetTag(ByVal oValue As Object)
      Dim sNativeErrInfo As String = String.Empty
      Try
         moSettings.lTag = CInt(oValue)
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Sub

   '*============================================================================
   ' returns the type of this object
   '*----------------------------------------------------------------------------*
   Public Overrides ReadOnly Property Type() As enuGraphType
      Get
         Dim sNativeErrInfo As String = String.Empty
         Try
            Type = enuGraphType.enuGraphTypeTarget
         Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
         End Try
      End Get
   End Property

   '*============================================================================
   ' Process the Delete event
   ' PARAMETERS
   '     fX,Y    -  [in] Mouse pointer position
   '     fOri_X -   [in] x coordinate of the origin of the clipping rect.
   '                     The user can alter the clipping rect. of the DC
   '                     but should always restore the original clipping rect.ngle
   '     fOri_Y -   [in] y coordinate of the origin of the clipping rect.
   '     fWidth  -  [in] width  of the clipping rect.ngle
   '     fHeight -  [in] height of the clipping rect.ngle
   ' RETURN VALUE
   '     True if the graph has been deleted
   '*----------------------------------------------------------------------------*
   Public Overrides Function Delete(ByVal fX As Single, _
                                    ByVal fY As Single, _
                                    ByVal fOri_X As Single, _
                                    ByVal fOri_Y As Single, _
                                    ByVal fWidth As Single, _
                                    ByVal fHeight As Single) _
                    As Boolean
      Dim sNativeErrInfo As String = String.Empty
      Try
         Dim nSelect As enuSelect
         If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
         '*
         '* Check if this graph can be selected at the given point
         '* Selection will occurr only if clicked on a selection box
         '*
         nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
         ' Passing False skips the handle box, so delete reacts only to a hit on the cross or the
         ' circle.
         Delete = (nSelect <> enuSelect.enuSelectNone)
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '*============================================================================
   ' Process the settings event
   ' PARAMETERS
   '     oParent - [in]  parent window
   ' RETURN VALUE
   '     True if the graph settings have been changed
   '*----------------------------------------------------------------------------*
   Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
      Dim sNativeErrInfo As String = String.Empty
      Try
         ' The trend line settings dialog is reused here, with its title changed for the target.
         Using oSet As New frmTrendLineSet
            Call oSet.Initialize(Me, moPCD)
            oSet.Text = TL("Target Line Settings")
            Call oSet.ShowDialog()
            DoSettings = oSet.SettingsChanged
         End Using
      Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeErrInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeErrInfo, False)
      End Try
   End Function

   '------------------------------------------------------------------------------------------------------------
   ' Draw the drag handles
   '------------------------------------------------------------------------------------------------------------
   Private Sub DrawSelection()
      Dim lX As Single
      Dim lY As Single
      Dim lDrawMode As enuPCDDrawMode
      Dim lStyle As enuLineStyle
      Dim nWidth As Short
      '*
      '* Draw the selection overlay
      '*
      lX = moPCD.XUserToDev(mfX1, mlScale)
      lY = moPCD.YUserToDev(mfY1, mlScale)
      lDrawMode = moPCD.DrawMode
      lStyle = moPCD.LineStyle
      nWidth = moPCD.LineWidth
      '*
      moPCD.DrawMode = IIf(mbMouseIn, enuLineFlags.B, _
                                enuPCDDrawMode.enuDrawCopyPen)
      moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
      moPCD.LineWidth = 1
      moPCD.ForeColor = moSettings.lColor
      ' Scale 0 is used because the handle corners are already in device coordinates.
      moPCD.DrawScale = 0
      Call moPCD.LineIntoMargin(enuLineFlags.B, lX - 3, lY - 3, lX + 3, lY + 3, _
                                HighLightColor(moPCD.BackColor))
      moPCD.LineStyle = lStyle
      moPCD.LineWidth = nWidth
      moPCD.DrawMode = lDrawMode
   End Sub

   '--------------------------------------------------------------------------------------------------
   ' subroutine SetDefaultSettings
   '
   ' Purpose : alters the default graphic settings for this instance of the graph
   '--------------------------------------------------------------------------------------------------
   Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
      Dim oDefaultSettings As New CDrawSettingsTarget
      ' Only the look and the across-timeframes flag are copied from the defaults. Position,
      ' timeframe and tag stay with this instance.
      oDefaultSettings.LoadFromBinary(abySettings)
      With moSettings
         .lColor = oDefaultSettings.lColor
         .lLineStyle = oDefaultSettings.lLineStyle
         .lLineWidth = oDefaultSettings.lLineWidth
         .bShowAcrossTimeframes = oDefaultSettings.bShowAcrossTimeframes
      End With
   End Sub

   '--------------------------------------------------------------------------------------------------
   ' Determine the item below the mouse pointer
   ' RETURN VALUE
   '     true if there is a graph below the mouse pointer
   '--------------------------------------------------------------------------------------------------
   Private Function DoSelection(ByVal x As Single, ByVal y As Single, _
   ByVal fOri_X As Single, ByVal fOri_Y As Single, _
   ByVal fWidth As Single, ByVal fHeight As Single, _
   Optional ByRef bBoxes As Boolean = True) As enuSelect
      Dim lX As Single        '-- device coordinates
      Dim lY As Single        '-- device coordinates
      Dim lX1 As Single       '-- right edge
      Dim lY1 As Single       '-- top edge
      Dim lX2 As Single       '-- left edge
      Dim lY2 As Single       '-- bottom edge
      '*
      '* Check if we have2 modify a line that doean't exist yet
      '*
      If Not (mbRealLine) Then
         ' Before a marker exists, any click counts as a hit, even outside the clip rectangle.
         ' MouseMove has no branch for enuselectpoint2, so moves while this is selected leave the
         ' new point where it was clicked.
         DoSelection = enuSelect.enuselectpoint2
         Exit Function
      End If
      '*
      '* Check if this graph can be selected at the given point
      '*
      lX = moPCD.XUserToDev(mfX1, mlScale)     '-- XT1 and YT1 are in user coordinates
      lY = moPCD.YUserToDev(mfY1, mlScale)
      lX1 = fOri_X                         '-- fOri_X is the device coordinate of the left edge of the client area
      lY1 = fOri_Y                         '-- fOri_Y is the device coordinate of the top edge of the client area
      lX2 = fOri_X + fWidth
      lY2 = fOri_Y + fHeight             '-- fWidth is the device width and fHeight is the device height of the client area
      '*
      If x < Min(lX1, lX2) Or x > Max(lX1, lX2) Or _
         y < Min(lY1, lY2) Or y > Max(lY1, lY2) Then
         ' Outside the clip rectangle the function returns its default value, enuSelectNone.
         Exit Function
      End If
      '*
      '* Selection boxes are displayed only when the mouse button is down
      '*
      If bBoxes Then
         ' The 3-pixel tolerance matches the size of the handle box that DrawSelection draws (X
         ' and Y plus or minus 3). It is checked only when bBoxes is True.
         If Abs(x - lX) <= 3 And Abs(y - lY) <= 3 Then
            DoSelection = enuSelect.enuSelectAll
            Exit Function
         End If
      End If
      '*
      '* Check if the mouse is over the target itself
      '*
      If (PointOnSegment(x, y, lX - mfLen, lY, lX + mfLen, lY, 4) Or _
      PointOnSegment(x, y, lX, lY - mfLen, lX, lY + mfLen, 4) Or _
      PointOnArc(x, y, lX - mfRadius, lY - mfRadius, lX + mfRadius, lY + mfRadius, 4)) Then
         ' lX, lY, mfLen and mfRadius are all in device pixels here, and the tolerance is 4
         ' pixels. The whole target is selected whether the hit is on the cross or on the circle.
         DoSelection = enuSelect.enuSelectAll
      End If

   End Function
   ' The anchor points in user units (bar offset, price), for the chart's enuGraphPoints query.
   Private Function GraphPoints() As TypePoint()
      Return New TypePoint() {New TypePoint With {.dX = mfX1, .dY = mfY1}}
   End Function

End Class
