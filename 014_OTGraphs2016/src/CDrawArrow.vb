Imports System.Math
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' Chart arrow from point 1 to point 2, with the head at point 2. Points are stored as time
''' position and price, and are saved as dates so they survive timeframe changes.
''' </summary>
<ComClass(CDrawArrow.ClassId, CDrawArrow.InterfaceId)> _
Public Class CDrawArrow
    Inherits CGraphBase

#Region " COM GUIDs "
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "40764581-86EE-4E2B-A8C2-0AC69B94CBF0"
    Public Const InterfaceId As String = "B3D396CB-E46E-4D4D-8909-16E179FA4190"
#End Region

    'CONSTANTS
    Private Const ARROW_LEN As Integer = 25         'please always put in DLGs with "Pixels"
    ''' <summary>
    ''' Each barb is 20 degrees off the shaft, given in radians. ARROW_LEN is the barb length in
    ''' device pixels, so the head keeps the same size at any zoom.
    ''' </summary>
    Private Const ARROW_ANGLE As Single = 0.349065840244293 '20grad

    'PRIVATE ENUMES
    Private Enum enuSelect
        ''' <summary>
        ''' Point1 and Point2 drag one end. All moves both ends by the mouse delta.
        ''' </summary>
        enuSelectNone = 0
        enuSelectPoint1 = 1
        enuSelectPoint2 = 2
        enuSelectAll = 3
    End Enum

    'LOCALS
    Private moPCD As IOTPicture
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    ''' <summary>
    ''' False until the first click places the arrow. While False, the press sizes the end point.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True during a drag that started on the arrow. This switches drawing to the inverting mode.
    ''' </summary>
    Private mbMouseIn As Boolean
    Private moSettings As New CDrawSettingsArrow

    'Points from Settings (Time By Position)
    Private mfX1 As Single      'X1 Coordinate
    Private mfX2 As Single      'X2 Coordinate
    Private mfY1 As Single      'Y1 Coordinate
    Private mfY2 As Single      'Y2 Coordinate

    'temporary points
    Private mfX1Orig As Single      'X1 Coordinate for Temp Saving
    Private mfX2Orig As Single      'X2 Coordinate for Temp Saving
    Private mfY1Orig As Single      'Y1 Coordinate for Temp Saving
    Private mfY2Orig As Single      'Y2 Coordinate for Temp Saving

    Private mfX As Single
    Private mfY As Single

    'Last Used Picbox Coordinates
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single

    ''' <summary>
    ''' Arrowhead points in device pixels, set by CalculatePoints. T2 is the tip and T1 and T3 are
    ''' the barb ends. DoSelection hit-tests against the values left by the last Draw.
    ''' </summary>
    Private mfDevTX1 As Single
    Private mfDevTX2 As Single
    Private mfDevTX3 As Single
    Private mfDevTY1 As Single
    Private mfDevTY2 As Single
    Private mfDevTY3 As Single

#Region "PRIVATE"
    ''' <summary>
    ''' Paints the shaft and the three-point head. It also stores the picture rectangle, which
    ''' MouseMove and MouseUp reuse when they redraw.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sProc As String = String.Empty
        Try
            Dim fYEntry(2) As Single, fXEntry(2) As Single
            Dim lCount As Integer
            Dim nDrawModeBack As enuPCDDrawMode
            Dim nLineStyleBack As enuLineStyle

            'Check: DataSource available:
            'If Not assigned here, even manual objects where assigned before AND right after DP Set already
            'were drawn wrongly or not at all (initially and when zooming etc.)
            'Therefore assignment moved into CGraphManager DatasourceAdded
            If moPCD Is Nothing Or moDP Is Nothing OrElse moDP.NumRec = False Then Exit Sub

            'Last Used Picbox Coordinates
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            'Always draw selected line
            If mbSelected Then DrawSelection()
            ' A zero-length arrow has no direction for the head and is not drawn.
            If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

            'save picturebox settings
            nDrawModeBack = moPCD.DrawMode
            nLineStyleBack = moSettings.lLineStyle
            'set color
            moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
            'set picturebox to scale used in graph
            moPCD.DrawScale = mlScale
            moPCD.ForeColor = moSettings.lColor
            moPCD.LineStyle = nLineStyleBack
            moPCD.LineWidth = moSettings.lLineWidth

            'first calc new points
            CalculatePoints()

            'Arrowhead
            fXEntry(2) = mfDevTX3
            fXEntry(1) = mfDevTX2
            fXEntry(0) = mfDevTX1
            fYEntry(2) = mfDevTY3
            fYEntry(1) = mfDevTY2
            fYEntry(0) = mfDevTY1
            For lCount = 0 To 2
                ' The head is computed in pixels and then converted to user units, because the
                ' Line and PolyLine calls below draw with DrawScale = mlScale.
                fXEntry(lCount) = moPCD.XDevToUser(fXEntry(lCount), mlScale)
                fYEntry(lCount) = moPCD.YDevToUser(fYEntry(lCount), mlScale)
            Next lCount

            'draw line
            moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)
            'draw poly
            moPCD.PolyLine(fXEntry, fYEntry, 3, moSettings.lColor)

            'restore picturebox settings
            moPCD.DrawScale = 0
            moPCD.DrawMode = nDrawModeBack

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Sub
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sProc As String = String.Empty
        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle 'PRPSTYLE
                    GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth 'PRPWIDTH
                    GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor 'PRPCOLOR
                    GetProperties = moSettings.lColor
                Case enuTrendlineProp.enuLinePropDate1 'PRPX1
                    If Not moDP Is Nothing Then
                        GetProperties = modGraphMain.ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        ' With no data source, the current time is returned instead of a mapped
                        ' date.
                        GetProperties = Now()   'if DP not set, yet
                    End If
                Case enuTrendlineProp.enuLinePropDate2 'PRPX2
                    If Not moDP Is Nothing Then
                        GetProperties = modGraphMain.ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now()   'if DP not set, yet
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    ' Raw price values, unlike the X properties, which are converted to dates.
                    GetProperties = mfY1
                Case enuTrendlineProp.enuLinePropPrice2
                    GetProperties = mfY2
                Case enuTrendlineProp.enuLinePropTag
                    GetProperties = moSettings.lTag
                Case enuGraphProp.enuGraphType 'PRPGRAPHTYPE
                    GetProperties = moSettings.GraphType
                Case enuGraphProp.enuGraphPropChartZone 'PRPCZ
                    GetProperties = moSettings.nChartZone
                Case enuGraphProp.enuGraphPropDataPeriod 'PRPPERIOD
                    GetProperties = moSettings.nPeriod
                Case enuGraphProp.enuGraphPropDataCompression 'PRPCOMPRESSION
                    GetProperties = moSettings.nCompression
                Case enuGraphProp.enuGraphTPExchange 'PRPEXCHANGE
                    GetProperties = moSettings.sTPExchange
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes 'prpShowAllTF
                    GetProperties = moSettings.bShowAcrossTimeframes
                Case 108
                    ' Always False for an arrow.
                    GetProperties = False
                ' Unknown property IDs return 0.
                Case Else
                    GetProperties = 0
            End Select

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides Function GetSettings() As Byte()
        Dim sProc As String = String.Empty
        Try
            '>only called when binary contains SDO!  e.g. when creating them manually
            '   and when the user is about to save to HD
            'Don't call SetProperties here!

            If IsEmpty Then
                Return Nothing
            End If

            If Not moDP Is Nothing Then
                ' Dates are refreshed only in the timeframe the arrow was stored in. Y prices are
                ' always taken when a data source is set.
                If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = modGraphMain.ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = modGraphMain.ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    'otherwise no change:
                    'if time is lost in current timebase
                    'and changed back to original timebase
                    'the TO_POSITION will be non-neutral
                End If
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
            End If

            'if still not sizeable then retain it for the user, otherwise remove
            moSettings.nRealLine = CByte(mbRealLine)

            ' CByte(True) gives 255 and CByte(False) gives 0. SetSettings reads any nonzero value
            ' back as True.
            Return moSettings.WriteToBinary()
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides Function GetTag() As Object
        Dim sProc As String = String.Empty
        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim sProc As String = String.Empty
        Try
            moDP = oDP
            moPCD = oPicture

            ' Without a data source, only the picture is kept. Draw and the mouse handlers exit
            ' until one is set.
            If moDP Is Nothing Then Exit Sub

            ' Not yet placed: apply the stored defaults or the palette colour. Record the current
            ' timeframe, which all later date conversions of this arrow use.
            If mbRealLine = False Then 'Preset Zone Violation Settings
                Dim oSettings As Object = Nothing
                If moPCD.GetDefaultSettings(moSettings.GraphType, oSettings) Then
                    SetDefaultSettings(oSettings)
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If

                moSettings.nPeriod = moDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            Else
                'Pixel Version. Initialize to determine mfX1 and mfX2
                If moSettings.dX1 = Date.FromOADate(0) = False And moSettings.dX2 = Date.FromOADate(0) = False Then
                    mfX1 = modGraphMain.ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = modGraphMain.ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else 'not completely defined
                    ' With either date unset, the arrow goes back to the unplaced state. The next
                    ' click then places it again and the drag sizes it.
                    mbRealLine = False            'so it can/will be sized in again
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Sub
    ''' <summary>
    ''' Empty only when a data source is set and the arrow is not selected. It also needs an end at
    ''' or before position 0, or both ends at one point. Without a data source this is never True.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sProc As String = String.Empty
            Try
                IsEmpty = (Not moDP Is Nothing) And _
                         (Not mbSelected) And _
                         (mfX1 <= 0 Or _
                          mfX2 <= 0 Or _
                          (mfX1 = mfX2 And mfY1 = mfY2))

            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
                ' Error trapping. This module uses standard VBA 
                ' error trapping in VBA events, and OTError for
                ' error trapping in C++ events (passed to VBA).
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' An arrow is never reported as outdated.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fX1 As Single, ByVal fY1 As Single, ByVal fX2 As Single, ByVal fY2 As Single) As Boolean
        Dim sProc As String = String.Empty
        Try
            'can an ARROW be obsolete?
            IsOutdated = False

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProc As String = String.Empty
        Try
            Dim nSelect As enuSelect

            'Last Used Picbox Coordinates
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag that never received its MouseUp is finished first. This keeps the inverted
            ' image and mnSelect from leaking into the new press.
            If mbMouseIn Then 'last mouse move offscreen would otherwise cause flickering
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            'detect portion of arrow
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

            ' Only the left button starts a drag or places the arrow. Other buttons still report
            ' the hit and change the selection.
            If (nButton And enuMouseButtons.enuLeftButton) Then
                'Click: Start of Arrow (newly defined here!)
                'or select line with mousedown
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mnSelect = nSelect
                'if real line click (mouse down, drag, mouse release) 
                'proceed with synchronously
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
                ' Last mouse position in user units. MouseMove uses it as the reference for
                ' whole-arrow moves.
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' DoSelection ran before this flag is set, so an unplaced arrow returns Point2.
                ' The drag then moves the end point while point 1 stays at the click.
                If Not mbRealLine Then 'make clear real defined object
                    mbRealLine = True
                    'set both points in the same place initially for sizing in
                    ' - otherwise drawing is inefficient
                    '- otherwise relative move would move end point relative to start point
                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If
            ' The return value and the selection both mean that the press hit the arrow.
            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            Selected = (nSelect <> enuSelect.enuSelectNone)

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProc As String = String.Empty
        Try
            Dim dX As Single
            Dim dY As Single

            ' Only a drag that started on the arrow moves it.
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True
            'erase line
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            ' The price magnet applies only when one end is dragged. Moving the whole arrow keeps
            ' its shape.
            Dim bPM As Boolean = (moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2))
            moPCD.PointDevToUser(fX, fY, dX, dY, bPM, mlScale)
            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = dX : mfY1 = dY
                Case enuSelect.enuSelectPoint2
                    mfX2 = dX : mfY2 = dY
                Case enuSelect.enuSelectAll
                    ' Shift both ends by the change since the last event. For example, with mfX =
                    ' 10 and dX = 12, both X values move 2 to the right.
                    mfX1 = mfX1 + (dX - mfX)
                    mfY1 = mfY1 + (dY - mfY)
                    mfX2 = mfX2 + (dX - mfX)
                    mfY2 = mfY2 + (dY - mfY)
                Case Else
            End Select
            ' Update the reference so the next event applies only its own increment.
            mfX = dX : mfY = dY

            'redraw line
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProc As String = String.Empty
        Try
            If Not mbMouseIn Then Exit Function
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            'redraw line
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            ' This must be cleared between the two Draw calls. The first call erases the last
            ' inverted image, and the second one paints the final arrow in copy mode.
            mbMouseIn = False
            ' Snap both ends to whole time positions when the drag ends. Prices in Y are left
            ' unrounded.
            mfX1 = CSng(Math.Round(mfX1))
            mfX2 = CSng(Math.Round(mfX2))

            'draw at end for CMark correctly draws the flag symbol in bg color
            'over the window border
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone
            ' The check runs after rounding. A drag that rounds back to the original bars with
            ' unchanged prices is not reported.
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Then
                moPCD.GraphChange(Me)
            End If
            MouseUp = True

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sProc As String = String.Empty
            Try
                Dim s As String = "CDrawArrow: "
                If Not moDP Is Nothing Then
                    s = s & moDP.Symbol
                End If
                Name = s
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
                ' Error trapping. This module uses standard VBA 
                ' error trapping in VBA events, and OTError for
                ' error trapping in C++ events (passed to VBA).
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Get reads mbSelected. Set stores mbSelected, which Draw and
    ''' IsEmpty use, and redraws the markers only on a real change.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sProc As String = String.Empty
            Try
                Selected = mbSelected
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
                ' Error trapping. This module uses standard VBA 
                ' error trapping in VBA events, and OTError for
                ' error trapping in C++ events (passed to VBA).
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            Dim bChange As Boolean = (mbSelected <> Value)
            mbSelected = Value
            If bChange Then DrawSelection()
        End Set
    End Property

    Public Overrides Sub SetProperties(ByVal nPropId As Short, ByVal Value As Object)
        Dim sProc As String = String.Empty
        Dim bChange As Boolean
        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle 'PRPSTYLE
                    moSettings.lLineStyle = CInt(Value)
                Case enuTrendlineProp.enuLinePropWidth 'PRPWIDTH
                    moSettings.lLineWidth = CInt(Value)
                Case enuTrendlineProp.enuLinePropColor 'PRPCOLOR
                    moSettings.lColor = CInt(Value)
                Case enuTrendlineProp.enuLinePropDate1 'PRPX1
                    ' Without a data source, X dates cannot be mapped to positions and are
                    ' ignored.
                    If Not moDP Is Nothing Then
                        mfX1 = modGraphMain.ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2 'PRPX2
                    If Not moDP Is Nothing Then
                        mfX2 = modGraphMain.ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropPrice1 'PRPY1
                    mfY1 = CSng(Value)
                Case enuTrendlineProp.enuLinePropPrice2 'PRPY2
                    mfY2 = CSng(Value)
                Case enuTrendlineProp.enuLinePropTag 'PRPTAG
                    moSettings.lTag = CInt(Value)
                Case enuGraphProp.enuGraphType 'PRPGRAPHTYPE
                    moSettings.GraphType = CType(Value, enuGraphType)
                Case enuGraphProp.enuGraphPropChartZone 'PRPCZ
                    moSettings.nChartZone = CType(Value, enuPCDChartZone)
                Case enuGraphProp.enuGraphPropDataPeriod 'PRPPERIOD
                    moSettings.nPeriod = CType(CInt(Value), enuPeriodicity)
                Case enuGraphProp.enuGraphPropDataCompression 'PRPCOMPRESSION
                    moSettings.nCompression = CShort(Value)
                Case enuGraphProp.enuGraphTPExchange 'PRPEXCHANGE
                    moSettings.sTPExchange = CStr(Value)
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes 'prpShowAllTF
                    moSettings.bShowAcrossTimeframes = CBool(Value)
                    bChange = True
                Case Else
            End Select
            ' Only the across-timeframes flag triggers GraphChange here. The other properties
            ' change without notifying the picture.
            If (bChange And Not moPCD Is Nothing) Then
                moPCD.GraphChange(Me)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Sub
    Public Overrides Sub SetSettings(ByVal oValue As Byte())
        Dim sProc As String = String.Empty
        Try
            'Here: if loaded via DLG from pcd and object potentially redrawn
            moSettings.LoadFromBinary(oValue)
            ' Any nonzero byte becomes True.
            mbRealLine = moSettings.nRealLine

            ' Coordinates are restored only for a placed arrow, with a data source and both dates
            ' set. Otherwise the current positions are kept.
            If mbRealLine And Not moDP Is Nothing Then
                'Only if datapointed
                If moSettings.dX1 = Date.FromOADate(0) = False And moSettings.dX2 = Date.FromOADate(0) = False Then
                    mfX1 = modGraphMain.ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = modGraphMain.ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                End If
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Sub
    Public Overrides Sub SetTag(ByVal oValue As Object)
        Dim sProc As String = String.Empty
        Try
            moSettings.lTag = CInt(oValue)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Sub
    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sProc As String = String.Empty
            Try
                Type = enuGraphType.enuGraphTypeArrow
            Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
                ' Error trapping. This module uses standard VBA 
                ' error trapping in VBA events, and OTError for
                ' error trapping in C++ events (passed to VBA).
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
            End Try
        End Get
    End Property

    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sProc As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            Dim nSelect As enuSelect
            ' Only the shaft and head lines count for deletion, not the endpoint boxes.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False)
            Delete = (nSelect <> enuSelect.enuSelectNone)
        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function
    ''' <summary>
    ''' Reuses the trend line dialog with an arrow title. The result reports whether the dialog
    ''' changed any settings.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sProc As String = String.Empty
        Try
            Using dlgTrendLine As New frmTrendLineSet
                dlgTrendLine.Initialize(Me, moPCD)
                dlgTrendLine.Text = TL("Arrow Settings")
                dlgTrendLine.ShowDialog()
                DoSettings = dlgTrendLine.SettingsChanged()
            End Using

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sProc)
            ' Error trapping. This module uses standard VBA 
            ' error trapping in VBA events, and OTError for
            ' error trapping in C++ events (passed to VBA).
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProc, False)
        End Try
    End Function

    ''' <summary>
    ''' Markers reach 3 px each way from each end, in device pixels. They use the inverting mode
    ''' during a drag, as Draw does. DrawScale is left at 0, and Draw sets its own scale afterwards.
    ''' </summary>
    Private Sub DrawSelection()
        Dim fX1 As Single = moPCD.XUserToDev(mfX1, mlScale)
        Dim fY1 As Single = moPCD.YUserToDev(mfY1, mlScale)
        Dim fX2 As Single = moPCD.XUserToDev(mfX2, mlScale)
        Dim fY2 As Single = moPCD.YUserToDev(mfY2, mlScale)
        Dim nDrawModeBack As enuPCDDrawMode
        Dim nLineStyleBack As enuLineStyle
        Dim nLineWidthBack As Short

        'save picturebox settings
        nDrawModeBack = moPCD.DrawMode
        nLineStyleBack = moPCD.LineStyle
        nLineWidthBack = moPCD.LineWidth

        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = 0
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        moPCD.DrawScale = 0

        'DRAW VIA DEV COORDS
        moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, HighLightColor(moPCD.BackColor))

        'restore picturebox settings
        moPCD.LineStyle = nLineStyleBack
        moPCD.LineWidth = nLineWidthBack
        moPCD.DrawMode = nDrawModeBack
    End Sub
    ''' <summary>
    ''' Copies only the look and the across-timeframes flag. Coordinates, timeframe and tag are
    ''' kept.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings As Byte())
        Dim o As New CDrawSettingsArrow
        o.LoadFromBinary(abySettings)
        With moSettings
            .lColor = o.lColor
            .lLineStyle = o.lLineStyle
            .lLineWidth = o.lLineWidth
            .bShowAcrossTimeframes = o.bShowAcrossTimeframes
        End With
    End Sub
    ''' <summary>
    ''' Hit test in device pixels. It returns none outside the graph rectangle. When bBoxes is
    ''' False, the endpoint boxes are skipped and only the lines count.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        'No Pointer Controlled. Insta-Select while MouseDown (new selectnearest in MAnager)
        Dim fX1 As Single, fX2 As Single, fY1 As Single, fY2 As Single
        Dim fDevX1 As Single, fDevX2 As Single, fDevY1 As Single, fDevY2 As Single

        'Detect portion of object
        DoSelection = enuSelect.enuSelectNone

        ' Before the arrow is placed, any press selects point 2, wherever the cursor is.
        If Not mbRealLine Then
            'not yet defined: size in with the end point
            DoSelection = enuSelect.enuSelectPoint2
        Else
            ' The endpoint boxes (within 3 px, the same size as the DrawSelection markers) are
            ' tested before the lines. A press near an end therefore resizes instead of moving,
            ' and point 1 wins where the two boxes overlap. The shaft and both barbs count as a
            ' hit within 4 px.
            fX1 = moPCD.XUserToDev(mfX1, mlScale)
            fY1 = moPCD.YUserToDev(mfY1, mlScale)
            fX2 = moPCD.XUserToDev(mfX2, mlScale)
            fY2 = moPCD.YUserToDev(mfY2, mlScale)

            'Graph Borders
            fDevX1 = fOri_X
            fDevY1 = fOri_Y
            fDevX2 = fOri_X + fWidth
            fDevY2 = fOri_Y + fHeight

            'Tests for distance long object
            '1.: Check if mouse cursor is within Graph rectangle
            If Not (x >= Min(fDevX1, fDevX2) And
                    x <= Max(fDevX1, fDevX2) And
                    y >= Min(fDevY1, fDevY2) And
                    y <= Max(fDevY1, fDevY2)) Then Exit Function
            '2. Check for Points within box
            If bBoxes And Abs(x - fX1) <= 3 And Abs(y - fY1) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint1
            ElseIf bBoxes And Abs(x - fX2) <= 3 And Abs(y - fY2) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint2
            ElseIf PointOnSegment(x, y, fX1, fY1, fX2, fY2, 4) OrElse PointOnSegment(x, y, mfDevTX1, mfDevTY1, mfDevTX2, mfDevTY2, 4) OrElse PointOnSegment(x, y, mfDevTX3, mfDevTY3, mfDevTX2, mfDevTY2, 4) Then
                '3. Test for Object detection
                DoSelection = enuSelect.enuSelectAll
            End If
        End If
    End Function
    Private Sub CalculatePoints()
        'Calc points for drawings


        'device Coords
        Dim fDevX1 As Single = moPCD.XUserToDev(mfX1, mlScale)
        Dim fDevX2 As Single = moPCD.XUserToDev(mfX2, mlScale)
        Dim fDevY1 As Single = moPCD.YUserToDev(mfY1, mlScale)
        Dim fDevY2 As Single = moPCD.YUserToDev(mfY2, mlScale)
        Dim dAngleBB As Single  'Bellylength
        Dim dAngleBA As Single  'Arrowlength
        Dim dAngleB As Single

        ' Shaft angle from the horizontal in device pixels, folded into 0..PI/2. A vertical shaft
        ' divides by zero in Single arithmetic, which gives an infinity, so Atan returns PI/2
        ' instead of raising an error.
        dAngleB = CSng(Math.Abs(ATan((fDevY2 - fDevY1) / (fDevX2 - fDevX1))))

        ' Point 2 is the tip. Each branch places the two barb ends back along the shaft toward
        ' point 1. Device Y grows downward, so "upwards" means fDevY1 > fDevY2. A level shaft
        ' pointing left falls in the second branch. A vertical shaft pointing down, or a level one
        ' pointing right, falls in the last branch.
        mfDevTX2 = fDevX2
        mfDevTY2 = fDevY2

        'Determine situation
        'Rectangle
        If (fDevX1 <= fDevX2 AndAlso fDevY1 > fDevY2) Then
            'Arrow to the right upwards
            'BB (Belly Angle) stays in rectangle
            dAngleBB = CSng(PI * 0.5 - dAngleB - ARROW_ANGLE)
            dAngleBA = dAngleB - ARROW_ANGLE

            ' Example for a 45 degree shaft pointing right and up: dAngleB = 0.785, so dAngleBA
            ' and dAngleBB are both 0.436 (25 degrees). T1 = (X2 - 22.66, Y2 + 10.57) and T3 = (X2
            ' - 10.57, Y2 + 22.66), which mirror each other about the shaft.
            mfDevTX1 = fDevX2 - Cos(dAngleBA) * ARROW_LEN
            mfDevTY1 = fDevY2 + Sin(dAngleBA) * ARROW_LEN

            mfDevTX3 = fDevX2 - Sin(dAngleBB) * ARROW_LEN
            mfDevTY3 = fDevY2 + Cos(dAngleBB) * ARROW_LEN
        ElseIf (fDevX1 > fDevX2 AndAlso fDevY1 >= fDevY2) Then
            'Arrow to the left upwards
            'BB (Belly Angle) stays in rectangle
            dAngleBB = CSng(PI * 0.5 - dAngleB - ARROW_ANGLE)
            dAngleBA = dAngleB - ARROW_ANGLE

            mfDevTX1 = fDevX2 + Sin(dAngleBB) * ARROW_LEN
            mfDevTY1 = fDevY2 + Cos(dAngleBB) * ARROW_LEN

            mfDevTX3 = fDevX2 + Cos(dAngleBA) * ARROW_LEN
            mfDevTY3 = fDevY2 + Sin(dAngleBA) * ARROW_LEN
        ElseIf (fDevX1 > fDevX2 AndAlso fDevY1 < fDevY2) Then
            'Arrow to the left downwards

            'BB (Belly Angle) stays in rectangle
            dAngleBB = CSng(PI * 0.5 - dAngleB - ARROW_ANGLE)
            dAngleBA = dAngleB - ARROW_ANGLE

            mfDevTX1 = fDevX2 + Cos(dAngleBA) * ARROW_LEN
            mfDevTY1 = fDevY2 - Sin(dAngleBA) * ARROW_LEN

            mfDevTX3 = fDevX2 + Sin(dAngleBB) * ARROW_LEN
            mfDevTY3 = fDevY2 - Cos(dAngleBB) * ARROW_LEN
        Else
            'Arrow to the right downwards

            'BB (Belly Angle) stays in rectangle
            dAngleBB = CSng(PI * 0.5 - dAngleB - ARROW_ANGLE)
            ' Example for a level shaft pointing right: dAngleB = 0, dAngleBA = -20 degrees and
            ' dAngleBB = 70 degrees. T1 = (X2 - 23.49, Y2 - 8.55) and T3 = (X2 - 23.49, Y2 +
            ' 8.55).
            dAngleBA = dAngleB - ARROW_ANGLE

            mfDevTX1 = fDevX2 - Sin(dAngleBB) * ARROW_LEN
            mfDevTY1 = fDevY2 - Cos(dAngleBB) * ARROW_LEN

            mfDevTX3 = fDevX2 - Cos(dAngleBA) * ARROW_LEN
            mfDevTY3 = fDevY2 - Sin(dAngleBA) * ARROW_LEN
        End If
    End Sub

#End Region


End Class
