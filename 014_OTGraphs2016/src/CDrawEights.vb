' Draws and edits a chart study made of a diagonal line between two price/time anchors, with
' evenly spaced horizontal levels that divide the price range between them. Each level starts on
' the diagonal and runs right, either to a set width or to the edge of the plot. The anchors are
' held as chart X offsets and prices in mfX1/mfY1/mfX2/mfY2, while moSettings holds style, alert,
' timeframe and the dates that are saved through GetSettings/SetSettings. MouseDown hit-tests
' through DoSelection and records the drag start, MouseMove moves anchors or the width while
' redrawing in XOR mode, and MouseUp rounds the result and reports the change through GraphChange
' on the picture. Initialize must run with a data provider before drawing or mouse handling does
' anything, because those methods exit while moPCD or moDP is Nothing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016

<Microsoft.VisualBasic.ComClass("586E13C0-5AE6-424D-9A68-A74AE3233FEF", "0C4A91D6-F9F4-4A84-90DF-CBA3D90639E8")> Public Class CDrawEights
    Inherits CGraphBase
    ''' <summary>
    ''' Scale types for the level labels. The two values also serve as property IDs in
    ''' GetProperties/SetProperties, where either ID reads or writes the same nScaleType setting.
    ''' </summary>
    Public Enum enuScaleType
        enuScaleTypeAbsValue = 11
        enuScaleTypePercentage = 12
    End Enum

    ''' <summary>
    ''' Property IDs for the study's own settings, handled in the same Select Case as the shared
    ''' trendline and graph property IDs. With Select Case, the first matching Case wins if two IDs
    ''' ever have the same value.
    ''' </summary>
    Public Enum enuEightsProp
        enuEightsPropDivideBy = 50
        enuEightsPropExtendLines = 51
        enuEightsPropPriceLabels = 52
        enuEightsPropWidth = 53
        enuEightsPropAlertLine = 54
        enuEightsPropAlertAutoCalc = 55
        enuEightsPropAlertAbove = 56
        enuEightsPropSubtype = 57
    End Enum

    ''' <summary>
    ''' Which part of the study a hit test found or a drag is moving. The values are distinct codes
    ''' that are compared with =, not combined as flags.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = &H0
        enuSelectPoint1 = &H1
        enuSelectPoint2 = &H2
        enuSelectWidth1 = &H3
        enuSelectWidth2 = &H4
        enuSelectAll = &H5
    End Enum

    ''' <summary>
    ''' Drawing surface that is set in Initialize. It does the coordinate conversion, drawing,
    ''' palette lookups and change notification.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' Texture handle for the alert icon, which Draw passes to InitTexture before each use.
    ''' </summary>
    Private mlAlertTexture As Integer
    ''' <summary>
    ''' True once the study has anchors: after the first MouseDown seeds them, or after a loaded
    ''' study with both dates is restored. While it is False, DoSelection reports Point2 so that the
    ''' first drag places the second anchor.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True during a left-button drag that hit the study. It switches drawing to XOR so that each
    ''' image can be erased by drawing it again.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Part being dragged. MouseMove reads it, and MouseUp resets it to None.
    ''' </summary>
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    ''' <summary>
    ''' Anchor and width values saved at MouseDown. MouseUp compares against them to decide whether
    ''' to report a change.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    Private mfWidthOrig As Single
    ''' <summary>
    ''' Last mouse position in user coordinates. Width and whole-study drags move by the difference
    ''' from it.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ''' <summary>
    ''' Plot origin and size from the last Draw or MouseDown. MouseMove and MouseUp need them to
    ''' redraw, because they don't receive a Draw call.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single
    Private moSettings As New CDrawSettingsEights

    ''' <summary>
    ''' Returns the text "CDrawEights: " followed by the data provider's symbol when a provider is
    ''' set.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Dim sName As String = "CDrawEights: "
                If Not moDP Is Nothing Then sName += moDP.Symbol
                Name = sName
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Maps a property ID to its current value. Dates are converted from the stored X offset using
    ''' the study's own timeframe settings, and fall back to Now while no data provider exists.
    ''' Unknown IDs return Nothing.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object

        Dim sNativeInfo As String = String.Empty
        Try
            Select Case nPropId
                Case enuTrendlineProp.enuLinePropStyle : GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth : GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor : GetProperties = moSettings.lColor
                Case enuTrendlineProp.enuLinePropTag : GetProperties = moSettings.lTag
                Case enuTrendlineProp.enuLinePropDate1
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now
                    End If
                Case enuTrendlineProp.enuLinePropPrice1 : GetProperties = mfY1
                Case enuTrendlineProp.enuLinePropPrice2 : GetProperties = mfY2

                Case CDrawEights.enuEightsProp.enuEightsPropDivideBy : GetProperties = moSettings.nDivideBy
                Case CDrawEights.enuEightsProp.enuEightsPropExtendLines : GetProperties = moSettings.bExtendLines
                Case CDrawEights.enuEightsProp.enuEightsPropPriceLabels : GetProperties = moSettings.bPriceLabels
                Case CDrawEights.enuEightsProp.enuEightsPropWidth : GetProperties = moSettings.fWidth

                Case enuGraphProp.enuGraphPropChartZone : GetProperties = moSettings.nChartZone
                Case enuGraphProp.enuGraphPropDataPeriod : GetProperties = moSettings.nPeriod
                Case enuGraphProp.enuGraphPropDataCompression : GetProperties = moSettings.nCompression
                Case enuGraphProp.enuGraphTPExchange : GetProperties = moSettings.sTPExchange
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes : GetProperties = moSettings.bShowAcrossTimeframes
                Case enuTrendlineProp.enuLinePropAlert : GetProperties = moSettings.bAlert
                Case enuTrendlineProp.enuLinePropAlertEnabled : GetProperties = moSettings.bAlertEnabled
                Case CDrawEights.enuEightsProp.enuEightsPropAlertLine : GetProperties = moSettings.nAlertLine
                Case CDrawEights.enuEightsProp.enuEightsPropAlertAutoCalc : GetProperties = moSettings.bAutoCalcAlert
                Case CDrawEights.enuEightsProp.enuEightsPropAlertAbove : GetProperties = moSettings.bAlertAbove
                Case CDrawEights.enuEightsProp.enuEightsPropSubtype : GetProperties = moSettings.nSubType
                Case CDrawEights.enuScaleType.enuScaleTypeAbsValue, CDrawEights.enuScaleType.enuScaleTypePercentage : GetProperties = moSettings.nScaleType
                Case Else : GetProperties = Nothing
            End Select
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Stores a property by ID, with Value converted implicitly under Option Strict Off. Only a
    ''' change to the alert flag or any write of the show-across-timeframes flag triggers
    ''' GraphChange. Other writes are picked up at the next Draw.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
        Dim sNativeInfo As String = String.Empty
        Dim bReDraw As Boolean
        Try
            Select Case nPropID
                Case enuTrendlineProp.enuLinePropStyle : moSettings.lLineStyle = Value
                Case enuTrendlineProp.enuLinePropWidth : moSettings.lLineWidth = Value
                Case enuTrendlineProp.enuLinePropColor : moSettings.lColor = Value
                Case enuTrendlineProp.enuLinePropTag : moSettings.lTag = Value
                ' With no data provider, date writes are dropped because there is nothing to
                ' convert the date into an X offset.
                Case enuTrendlineProp.enuLinePropDate1 : If Not moDP Is Nothing Then mfX1 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case enuTrendlineProp.enuLinePropDate2 : If Not moDP Is Nothing Then mfX2 = ConvertDateToTBO(Value, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                Case enuTrendlineProp.enuLinePropPrice1 : mfY1 = Value
                Case enuTrendlineProp.enuLinePropPrice2 : mfY2 = Value
                Case CDrawEights.enuEightsProp.enuEightsPropDivideBy : moSettings.nDivideBy = Value
                Case CDrawEights.enuEightsProp.enuEightsPropExtendLines : moSettings.bExtendLines = Value
                Case CDrawEights.enuEightsProp.enuEightsPropPriceLabels : moSettings.bPriceLabels = Value
                Case CDrawEights.enuEightsProp.enuEightsPropWidth : moSettings.fWidth = Value
                Case enuGraphProp.enuGraphPropChartZone : moSettings.nChartZone = Value
                Case enuGraphProp.enuGraphPropDataPeriod : moSettings.nPeriod = Value
                Case enuGraphProp.enuGraphPropDataCompression : moSettings.nCompression = Value
                Case enuGraphProp.enuGraphTPExchange : moSettings.sTPExchange = Value
                ' The comparison runs before the store so that the redraw fires only when the
                ' alert flag actually flips.
                Case enuTrendlineProp.enuLinePropAlert : bReDraw = (moSettings.bAlert <> CBool(Value)) : moSettings.bAlert = Value
                Case enuTrendlineProp.enuLinePropAlertEnabled : moSettings.bAlertEnabled = Value
                Case CDrawEights.enuEightsProp.enuEightsPropAlertLine : moSettings.nAlertLine = Value
                Case CDrawEights.enuEightsProp.enuEightsPropAlertAutoCalc : moSettings.bAutoCalcAlert = Value
                Case CDrawEights.enuEightsProp.enuEightsPropAlertAbove : moSettings.bAlertAbove = Value
                ' Choosing the eights subtype forces eight divisions, overriding any earlier
                ' DivideBy value.
                Case CDrawEights.enuEightsProp.enuEightsPropSubtype : moSettings.nSubType = Value : If moSettings.nSubType = enuGraphType.enuGraphTypeEights Then moSettings.nDivideBy = 8
                Case CDrawEights.enuScaleType.enuScaleTypeAbsValue : moSettings.nScaleType = Value
                Case CDrawEights.enuScaleType.enuScaleTypePercentage : moSettings.nScaleType = Value
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes : moSettings.bShowAcrossTimeframes = Value : bReDraw = True
                Case Else
            End Select
            ' GraphChange is raised only when a picture is attached. Without one the new value is
            ' kept silently.
            If bReDraw And Not moPCD Is Nothing Then moPCD.GraphChange(Me)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub
    Public Overrides Function GetTag() As Object

        Dim sNativeInfo As String = String.Empty
        Try
            GetTag = moSettings.lTag
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Public Overrides Sub SetTag(ByVal Value As Object)

        Dim sNativeInfo As String = String.Empty
        Try
            moSettings.lTag = Value
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub
    ''' <summary>
    ''' Reports the subtype from the settings as the graph type, so one class serves every subtype
    ''' that SetProperties stores.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Type = moSettings.nSubType
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The getter reads mbSelected. The setter stores
    ''' mbSelected, which Draw and IsEmpty read, and redraws the marks only when that flag changes.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Selected = mbSelected
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal Value As Boolean)

            Dim bRedraw As Boolean
            bRedraw = (mbSelected <> Value)
            mbSelected = Value
            If bRedraw Then Call DrawSelection()
        End Set
    End Property

    ''' <summary>
    ''' Serializes the study. An empty study makes the function return Nothing. Anchor dates are
    ''' refreshed from the X offsets only while the provider's periodicity and compression equal the
    ''' stored ones; otherwise the previously stored dates are written unchanged. Prices are copied
    ''' whenever a provider exists.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()

        Dim sNativeInfo As String = String.Empty
        Try
            If IsEmpty Then Exit Function
            If Not moDP Is Nothing Then
                If moDP.Periodicity = moSettings.nPeriod And moDP.Compression = moSettings.nCompression Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
            End If
            moSettings.nRealLine = mbRealLine
            GetSettings = moSettings.WriteToBinary
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Loads a serialized study. Coordinates are restored only for a real line with a provider and
    ''' two dates that differ from the OLE zero date. Otherwise Initialize restores them later, or
    ''' the study waits for a first click.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal Value As Byte())

        Dim sNativeInfo As String = String.Empty
        Try
            moSettings.LoadFromBinary((Value))
            mbRealLine = moSettings.nRealLine
            If mbRealLine And Not moDP Is Nothing And moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub
    ''' <summary>
    ''' True when there are no divisions, or when an unselected study on a loaded provider has an
    ''' anchor at or left of X offset 0 or two anchors that coincide. A selected study is never
    ''' reported empty on the second condition, so it survives while it is being edited.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                IsEmpty = (moSettings.nDivideBy = 0) Or ((Not moDP Is Nothing) And Not mbSelected And (mfX1 <= 0 Or mfX2 <= 0 Or (mfX1 = mfX2 And mfY1 = mfY2)))
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Attaches the picture and data provider. Three cases follow: a study with no anchors takes
    ''' the saved defaults for its subtype (or the palette color with extended lines) and adopts the
    ''' provider's timeframe and exchange; a real line with stored dates converts them into X
    ''' offsets; a real line without dates is turned back into a line with no anchors, so the next
    ''' click places it again.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        Dim sNativeInfo As String = String.Empty
        Dim vDefSettings As Object
        Try
            moDP = oDP
            moPCD = oPicture
            Dim abyDefSettings() As Byte
            If moDP Is Nothing Then Exit Sub 'Not initiated yet
            If Not mbRealLine Then
                If moPCD.GetDefaultSettings(moSettings.nSubType, vDefSettings) Then
                    abyDefSettings = CType(vDefSettings, Byte())
                    SetDefaultSettings(abyDefSettings)
                    ' ByRef on SetDefaultSettings lets the call replace the array, so the possibly
                    ' updated bytes are put back into vDefSettings.
                    vDefSettings = abyDefSettings
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphEights)
                    moSettings.bExtendLines = True
                End If
                moSettings.nPeriod = oDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
            ElseIf moSettings.dX1 <> DateTime.FromOADate(0) And moSettings.dX2 <> DateTime.FromOADate(0) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
            Else
                mbRealLine = False
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the point touches the diagonal or a level. It passes bBoxes False, so the
    ''' anchor and width handles alone do not count as a hit.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            Delete = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Renders the diagonal and every level that IsValidLine accepts, plus price labels and the
    ''' alert icon. Lines use user coordinates through DrawScale = mlScale; the icon uses device
    ''' coordinates. During a drag XOR mode is used, so calling Draw twice with the same state
    ''' erases the image.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)

        Dim bDrawAlert As Boolean
        Dim fAlertAtX As Single
        Dim fAlertAtY As Single
        Dim sNativeInfo As String = String.Empty
        Try
            Dim oOrigDrawMode As enuPCDDrawMode
            Dim nLineColor As Integer
            Dim nNewDrawMode As enuPCDDrawMode
            Dim fDiffY As Single
            Dim fRecInMid As Single
            Dim fCurrentY As Single
            Dim fDiffX As Single
            Dim fXNew As Single
            Dim fXTo As Single
            Dim lLine As Integer
            Dim fXEx As Single
            Dim nLabel As Short
            Dim fX_Alert As Single
            Dim fY_Alert As Single
            Dim fMaxX As Single
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Sub
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight
            ' Handles are drawn before the early exit, so a selected flat or zero-division study
            ' still shows its boxes.
            If mbSelected Then Call DrawSelection()
            ' A flat study (equal prices) or zero divisions would divide by zero below, so nothing
            ' past the handles is drawn.
            If mfY1 = mfY2 Or moSettings.nDivideBy = 0 Then Exit Sub
            oOrigDrawMode = moPCD.DrawMode

            moPCD.DrawScale = mlScale
            nNewDrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)

            moPCD.ForeColor = moSettings.lColor
            moPCD.DrawMode = nNewDrawMode
            moPCD.LineStyle = moSettings.lLineStyle
            moPCD.LineWidth = moSettings.lLineWidth

            ' Right edge of the plot in user X. Extended levels run to it, and fixed-width levels
            ' are capped at it.
            fMaxX = moPCD.XDevToUser(fOri_X + fWidth, mlScale)

            nLineColor = moSettings.lColor And &HFFFFFF     'Line Color
            nLineColor = Not nLineColor And &HFFFFFF  'Color Inverse

            moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)

            ' The levels run from Y2 (lLine 0, label nDivideBy) down to Y1 (lLine nDivideBy, label
            ' 0). Each level's start X lies on the diagonal: X = X2 + (X2-X1)*(Y-Y2)/(Y2-Y1).
            ' Example: X1=10, Y1=100, X2=30, Y2=180, 8 divisions gives a step of 10; lLine 2 is at
            ' 160 and starts at 30 + 20*(-20)/80 = 25.
            If Math.Abs(mfY2 - mfY1) <> 0 Then
                fDiffY = (mfY2 - mfY1) / moSettings.nDivideBy
                fDiffX = mfX2 - mfX1
                fRecInMid = mfY2 - mfY1
                nLabel = moSettings.nDivideBy
                For lLine = 0 To moSettings.nDivideBy
                    fCurrentY = mfY2 - lLine * fDiffY
                    If IsValidLine(mfY2, mfY1, nLabel) Then
                        fXNew = fDiffX * (fCurrentY - mfY2) / fRecInMid
                        fXTo = mfX2 + fXNew

                        ' With extension off, the level ends fWidth past the right-most anchor,
                        ' but never beyond the plot edge.
                        fXEx = IIf(moSettings.bExtendLines, fMaxX, Math.Min(System.Math.Max(mfX1, mfX2) + moSettings.fWidth, fMaxX))

                        If moSettings.bPriceLabels Then
                            ' The level at Y1 (label 0) always shows its price. In percentage mode
                            ' the other levels show their distance from Y1 as a percent of Y1; for
                            ' example, Y1=100 and a level at 160 gives "60.00%".
                            If nLabel = 0 Then
                                DrawLabel(FormatPrice(fCurrentY), fXTo, fCurrentY)
                            ElseIf moSettings.nScaleType = enuScaleType.enuScaleTypePercentage Then
                                DrawLabel(FormatPrice(System.Math.Abs(mfY1 - fCurrentY) / mfY1 * 100) & "%", fXTo, fCurrentY)
                            Else
                                DrawLabel(FormatPrice(fCurrentY), fXTo, fCurrentY)
                            End If
                        End If

                        ' The alert level is drawn in cyan, and its start point is kept for the
                        ' icon drawn after the loop.
                        If moSettings.bAlert And nLabel = moSettings.nAlertLine Then
                            moPCD.Line(0, fXTo, fCurrentY, fXEx, fCurrentY, RGB(0, 255, 255))
                            bDrawAlert = True
                            fAlertAtX = fXTo
                            fAlertAtY = fCurrentY
                        Else
                            moPCD.Line(0, fXTo, fCurrentY, fXEx, fCurrentY, moSettings.lColor)
                        End If
                    End If
                    nLabel = nLabel - 1
                Next lLine
            End If

            ' The icon is skipped while dragging, because it is not drawn in XOR mode and could
            ' not be erased. It is placed 19 device units left of and 7 above the alert level's
            ' start, and is 16x16. Enabled and disabled alerts use different regions of the
            ' texture.
            If Not mbMouseIn And moSettings.bAlert And bDrawAlert Then
                fX_Alert = Fix(moPCD.XUserToDev(fAlertAtX, mlScale) - 3 - 16)
                fY_Alert = Fix(moPCD.YUserToDev(fAlertAtY, mlScale) - 7)
                moPCD.DrawScale = 0
                InitTexture(moPCD, mlAlertTexture)
                If moSettings.bAlertEnabled Then
                    moPCD.Texture(mlAlertTexture, -1, 1.0# / 64.0#, 1.0# / 64.0#, 33.0# / 64.0#, 33.0# / 64.0#, 0, 0, fX_Alert, fY_Alert, 16, 16)
                Else
                    moPCD.Texture(mlAlertTexture, -1, 33.0# / 64.0#, 1.0# / 64.0#, 1, 33.0# / 64.0#, 0, 0, fX_Alert, fY_Alert, 16, 16)
                End If
            End If

            ' The scale is reset to device units and the draw mode is restored. Line style, width
            ' and color are left as this method set them.
            moPCD.DrawScale = 0
            moPCD.DrawMode = oOrigDrawMode
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Starts a possible drag. An unfinished drag is closed through MouseUp first. On the left
    ''' button the current geometry is saved for change detection and the click becomes the drag
    ''' reference point. A study with no anchors gets both anchors at the click, and DoSelection has
    ''' already returned Point2, so dragging pulls out the second anchor. The return value and
    ''' Selected both reflect whether anything was hit.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight
            Dim nSelect As enuSelect
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            If mbMouseIn Then
                Call MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, True)
            If nButton And enuMouseButtons.enuLeftButton Then
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfWidthOrig = moSettings.fWidth
                mnSelect = nSelect
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                If Not mbRealLine Then
                    mbRealLine = True

                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If
            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            Selected = (nSelect <> enuSelect.enuSelectNone)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' While a drag is active, erases the old image by XOR-drawing it, applies the mouse movement,
    ''' and XOR-draws the new image. Anchor drags take the converted mouse point directly, snapped
    ''' by the price magnet when it is on. Width-handle drags move that end's price by the vertical
    ''' movement and grow the width by the horizontal movement, never below 1. Whole-study drags
    ''' shift both anchors.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim fX1 As Single
        Dim fY1 As Single
        Dim sNativeInfo As String = String.Empty
        Dim bPriceMagnet As Boolean
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            If Not mbMouseIn Then Exit Function
            MouseMove = True
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            bPriceMagnet = moPCD.PriceMagnet And (mnSelect = enuSelect.enuSelectPoint1 Or mnSelect = enuSelect.enuSelectPoint2)
            moPCD.PointDevToUser(fX, fY, fX1, fY1, bPriceMagnet, mlScale)
            moPCD.DrawScale = 0
            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = fX1
                    mfY1 = fY1
                Case enuSelect.enuSelectPoint2
                    mfX2 = fX1
                    mfY2 = fY1
                Case enuSelect.enuSelectWidth1
                    mfY1 = mfY1 + (fY1 - mfY)
                    moSettings.fWidth = moSettings.fWidth + (fX1 - mfX)
                    If moSettings.fWidth < 1 Then moSettings.fWidth = 1
                Case enuSelect.enuSelectWidth2
                    mfY2 = mfY2 + (fY1 - mfY)
                    moSettings.fWidth = moSettings.fWidth + (fX1 - mfX)
                    If moSettings.fWidth < 1 Then moSettings.fWidth = 1
                Case enuSelect.enuSelectAll
                    mfX1 = mfX1 + (fX1 - mfX)
                    mfY1 = mfY1 + (fY1 - mfY)
                    mfX2 = mfX2 + (fX1 - mfX)
                    mfY2 = mfY2 + (fY1 - mfY)
            End Select
            ' The reference point moves with every step, so each move applies only the movement
            ' since the previous event.
            mfX = fX1
            mfY = fY1
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Ends a drag. It erases the XOR image, leaves drag mode, rounds anchor X offsets and width to
    ''' whole numbers, and draws the final image in copy mode. If anything moved, the alert goes to
    ''' the level that passes through the left-hand anchor (label 0 when X1 &lt;= X2, otherwise
    ''' label nDivideBy) and GraphChange is raised.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try
            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function
            If Not mbMouseIn Then Exit Function
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mbMouseIn = False
            mfX1 = Math.Round(mfX1)
            mfX2 = Math.Round(mfX2)
            moSettings.fWidth = Math.Round(moSettings.fWidth)
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            mnSelect = enuSelect.enuSelectNone
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Or mfWidthOrig <> moSettings.fWidth Then
                moSettings.nAlertLine = IIf(mfX1 <= mfX2, 0, moSettings.nDivideBy)
                moPCD.GraphChange(Me)
            End If
            MouseUp = True
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Shows the trendline settings dialog modally, titled by subtype through TL, and returns
    ''' whether the dialog reports changed settings.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean

        Dim sNativeInfo As String = String.Empty
        Try
            Dim cSet As frmTrendLineSet
            cSet = New frmTrendLineSet
            cSet.Initialize(Me, moPCD)
            cSet.Text = TL(CStr(IIf(moSettings.nSubType = enuGraphType.enuGraphTypeEights, "Eights Study Settings", "Fibonacci Retracement Settings")))
            cSet.ShowDialog()
            DoSettings = cSet.SettingsChanged
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether a saved study no longer fits the given date range and shape rectangle, which
    ''' may be passed in either order. Stored dates outside the range, or a compression of zero or
    ''' less, mean it is outdated. If either anchor falls in the rectangle, or if both prices lie
    ''' outside its vertical range while the timeframe differs from the provider's, it is kept as it
    ''' is. If both prices lie outside and the timeframe matches, it is outdated. Otherwise the
    ''' stored dates are moved so that anchor 1 sits at fXLeft with the same X span; for example,
    ''' anchors at 100 and 120 with fXLeft 300 become 300 and 320.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As DrasaDex.COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fXLeft As Single, ByVal fYBottom As Single, ByVal fXRight As Single, ByVal fYTop As Single) As Boolean
        Dim uDraw1 As TypePoint
        Dim uDraw2 As TypePoint
        Dim sNativeInfo As String = String.Empty
        Try
            Dim bContains1 As Boolean
            Dim bContains2 As Boolean
            Dim uCorner1 As TypePoint
            Dim uCorner2 As TypePoint
            Dim dMinShape As TypePoint
            Dim dMaxShape As TypePoint
            If dMinX > dMaxX Then
                Dim dHold As Date
                dHold = dMinX
                dMinX = dMaxX
                dMaxX = dHold
            End If
            dMinShape.dX = Math.Min(fXLeft, fXRight)
            dMinShape.dY = Math.Min(fYTop, fYBottom)
            dMaxShape.dX = System.Math.Max(fXLeft, fXRight)
            dMaxShape.dY = System.Math.Max(fYTop, fYBottom)
            With moSettings
                If .dX1 < dMinX Or .dX1 > dMaxX Or .dX2 < dMinX Or .dX2 > dMaxX Then IsOutdated = True : Exit Function
                If .nCompression <= 0 Then IsOutdated = True : Exit Function ' detects possible datatypes which have a bug in history.spacing
                ' Studies shown across timeframes convert with the provider's own timeframe; other
                ' studies convert with the timeframe they were drawn in.
                If .bShowAcrossTimeframes Then
                    uCorner1.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    uCorner1.dY = .fY1
                    uCorner2.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    uCorner2.dY = .fY2
                Else
                    uCorner1.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    uCorner1.dY = .fY1
                    uCorner2.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    uCorner2.dY = .fY2
                End If

                bContains1 = OTUtility2016.modGraphUtils.PointInRect(uCorner1, dMinShape, dMaxShape, True)
                bContains2 = OTUtility2016.modGraphUtils.PointInRect(uCorner2, dMinShape, dMaxShape, True)

                If bContains1 Or bContains2 Then
                    IsOutdated = False
                    Exit Function
                End If

                If (.fY1 < dMinShape.dY Or .fY1 > dMaxShape.dY) And (.fY2 < dMinShape.dY Or .fY2 > dMaxShape.dY) Then
                    If moSettings.nPeriod <> oDP.Periodicity Or moSettings.nCompression <> oDP.Compression Then
                        IsOutdated = False
                    Else
                        IsOutdated = True
                    End If
                    Exit Function
                End If
            End With

            uDraw1.dX = fXLeft
            uDraw2.dX = fXLeft + (uCorner2.dX - uCorner1.dX)

            ' Only the stored dates change here. mfX1/mfX2 keep their values until the dates are
            ' converted again, for example by SetSettings or Initialize.
            With moSettings
                If .bShowAcrossTimeframes Then
                    .dX1 = oDP.ConvertTBOToDate(uDraw1.dX, oDP.Periodicity, oDP.Compression)
                    .dX2 = oDP.ConvertTBOToDate(uDraw2.dX, oDP.Periodicity, oDP.Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(uDraw1.dX, .nPeriod, .nCompression)
                    .dX2 = oDP.ConvertTBOToDate(uDraw2.dX, .nPeriod, .nCompression)
                End If
            End With

            IsOutdated = False
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Copies only the style, division, scale and timeframe-visibility fields from a defaults blob.
    ''' Anchors, alert settings, subtype and timeframe stay as they were.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oDS As CDrawSettingsEights

        oDS = New CDrawSettingsEights
        oDS.LoadFromBinary((abySettings))

        With moSettings

            .bExtendLines = oDS.bExtendLines
            .bPriceLabels = oDS.bPriceLabels
            .fWidth = oDS.fWidth
            .lColor = oDS.lColor
            .lLineStyle = oDS.lLineStyle
            .lLineWidth = oDS.lLineWidth
            .nDivideBy = oDS.nDivideBy

            .nScaleType = oDS.nScaleType
            .bShowAcrossTimeframes = oDS.bShowAcrossTimeframes
        End With
    End Sub

    ''' <summary>
    ''' Draws 6x6 device-unit boxes around both anchors, plus the two width handles at the fixed
    ''' level end when lines are not extended. The boxes use a highlight color derived from the
    ''' background. In XOR mode while dragging, so that Draw can erase them along with the lines. It
    ''' uses moPCD without a Nothing check, so callers such as the Selected setter need a picture
    ''' attached first.
    ''' </summary>
    Private Sub DrawSelection()

        Dim fX1 As Single
        Dim fY1 As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim fXWidth As Single
        Dim nColor As Integer
        Dim nOldDrawMode As enuPCDDrawMode
        Dim nOldLineStyle As Short
        Dim nOldLineWidth As Short
        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)
        ' The width handle X uses the same end point as a non-extended level in Draw: fWidth past
        ' the right-most anchor.
        If Not moSettings.bExtendLines Then fXWidth = moPCD.XUserToDev(System.Math.Max(mfX1, mfX2) + moSettings.fWidth, mlScale)
        nOldDrawMode = moPCD.DrawMode
        nOldLineStyle = moPCD.LineStyle
        nOldLineWidth = moPCD.LineWidth
        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        moPCD.DrawScale = 0
        nColor = modGraphUtils.HighLightColor(moPCD.BackColor)
        moPCD.Line(enuLineFlags.B, fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, nColor) 'Draw first
        moPCD.Line(enuLineFlags.B, fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, nColor) 'Draw Second
        If Not moSettings.bExtendLines Then
            moPCD.Line(enuLineFlags.B, fXWidth - 3, fY1 - 3, fXWidth + 3, fY1 + 3, nColor) 'Draw Second
            moPCD.Line(enuLineFlags.B, fXWidth - 3, fY2 - 3, fXWidth + 3, fY2 + 3, nColor) 'Draw Second
        End If


        moPCD.LineStyle = nOldLineStyle
        moPCD.LineWidth = nOldLineWidth
        moPCD.DrawMode = nOldDrawMode
    End Sub

    ''' <summary>
    ''' Hit-tests a device-coordinate point in priority order: anchor 1 box, anchor 2 box (both
    ''' within 3 units, only when bBoxes), the diagonal (within 4 units), then each valid level. For
    ''' the top and bottom levels, a non-extended width handle counts first. Any level segment,
    ''' started further left by the price-label width plus 3, counts as the whole study. The loop
    ''' repeats Draw's geometry in device coordinates. Any exception is logged with the step counter
    ''' and the intermediate values, then rethrown.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect

        Dim fX1 As Single
        Dim fY1 As Single
        Dim dDeltaX As Double
        Dim fDeltaY As Single
        Dim dDeltaY As Double
        Dim dDeltaAll As Double
        Dim fXExt As Single
        Dim fYNew As Single
        Dim fXNew As Single
        Dim fXWidth As Single
        Dim nLabel As Short
        Dim fY2 As Single
        Dim fMaxX As Single
        Dim fX2 As Single
        Dim fPriceWidth As Single
        Dim oEx As Exception
        Dim nDebugLabelCtr As Short
        Dim lLine As Integer
        Try

            DoSelection = enuSelect.enuSelectNone

            ' A study with no anchors reports Point2, so the first MouseDown treats the new anchor
            ' as the one being dragged.
            If Not mbRealLine Then
                DoSelection = enuSelect.enuSelectPoint2
                Exit Function
            End If
            nDebugLabelCtr = 1
            fX1 = moPCD.XUserToDev(mfX1, mlScale)
            fY1 = moPCD.YUserToDev(mfY1, mlScale)
            fX2 = moPCD.XUserToDev(mfX2, mlScale)
            fY2 = moPCD.YUserToDev(mfY2, mlScale)
            nDebugLabelCtr = 2
            ' Labels widen the clickable area of a level to the left. One width, measured from
            ' mfY1 with two decimals, is used for every level.
            If moSettings.bPriceLabels Then fPriceWidth = moPCD.TextWidth(Format(mfY1, "0.00")) 'Hi/Lo points should be more or less the same Width, so use Hi
            nDebugLabelCtr = 3
            fMaxX = fOri_X + fWidth
            ' Converts the width in X offsets into device units by taking the difference of two
            ' conversions, so the plot origin cancels out.
            fXWidth = moPCD.XUserToDev(moSettings.fWidth, mlScale) - moPCD.XUserToDev(0, mlScale) 'Converts Time Width to screen equivalent

            nDebugLabelCtr = 4
            If bBoxes And Math.Abs(x - fX1) <= 3 And Math.Abs(y - fY1) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint1
            ElseIf bBoxes And Math.Abs(x - fX2) <= 3 And Math.Abs(y - fY2) <= 3 Then
                DoSelection = enuSelect.enuSelectPoint2
            ElseIf Math.Abs(mfY2 - mfY1) <> 0 And Math.Abs(fY2 - fY1) <> 0 Then
                nDebugLabelCtr = 5
                If modGraphUtils.PointOnSegment(x, y, fX1, fY1, fX2, fY2, 4) Then
                    DoSelection = enuSelect.enuSelectAll
                Else
                    nDebugLabelCtr = 6
                    fDeltaY = (fY2 - fY1) / moSettings.nDivideBy
                    dDeltaX = CDbl(fX2 - fX1)
                    dDeltaAll = fY2 - fY1
                    nLabel = moSettings.nDivideBy
                    nDebugLabelCtr = 7
                    For lLine = 0 To moSettings.nDivideBy
                        ' The last level is set to fY1 exactly rather than computed, so the
                        ' equality tests for the width handles below can match it despite
                        ' rounding.
                        If lLine = moSettings.nDivideBy Then fYNew = fY1 Else fYNew = fY2 - lLine * fDeltaY
                        If IsValidLine(fY2, fY1, nLabel) Then
                            nDebugLabelCtr = 8
                            dDeltaY = dDeltaX * (fYNew - fY2) / dDeltaAll
                            nDebugLabelCtr = 81
                            fXNew = fX2 + dDeltaY
                            nDebugLabelCtr = 82
                            fXExt = IIf(moSettings.bExtendLines, fMaxX, Math.Min(System.Math.Max(fX1, fX2) + fXWidth, fMaxX))

                            nDebugLabelCtr = 9
                            ' Width handles exist only on the end levels at fY1 and fY2, and only
                            ' when levels stop at a fixed width.
                            If Not moSettings.bExtendLines And (fYNew = fY1 Or fYNew = fY2) Then
                                If Math.Abs(x - fXExt) <= 3 And Math.Abs(y - fYNew) <= 3 Then
                                    DoSelection = IIf(fYNew = fY1, enuSelect.enuSelectWidth1, enuSelect.enuSelectWidth2)
                                    Exit For
                                End If
                            End If
                            nDebugLabelCtr = 10
                            If moSettings.bPriceLabels Then
                                fXNew = fXNew - fPriceWidth - 3
                            End If

                            nDebugLabelCtr = 11
                            If modGraphUtils.PointOnSegment(x, y, fXNew, fYNew, fXExt, fYNew, 4) Then
                                DoSelection = enuSelect.enuSelectAll
                                Exit For
                            End If
                        End If
                        nLabel = nLabel - 1
                    Next lLine
                End If
            End If
        Catch oEx
            ' Writes the last reached step number and the geometry involved, to narrow down which
            ' calculation failed.
            Log("Label: " & nDebugLabelCtr & "    NumLines: " & moSettings.nDivideBy & "; " & mlScale & "; " & dDeltaAll & "; " & dDeltaX & "; " & dDeltaY & "; " & mfX1 & "; " & mfX2 & fX1 & "; " & fX2 & "; " & fYNew & "; " & mfY1 & "; " & mfY2 & "; " & fY1 & "; " & fY2 & "; " & fXNew & "; " & fXExt & "; " & fXWidth)
            Throw oEx
        End Try
    End Function

    ''' <summary>
    ''' Draw and DoSelection call this for every level, passing its label, which counts down from
    ''' nDivideBy at Y2 to 0 at Y1. It decides by subtype which levels are drawn and hit-tested. For
    ''' the eights subtype every level passes.
    ''' </summary>
    Private Function IsValidLine(ByVal fHigh As Single, ByVal fLow As Single, ByVal nLine As Short) As Boolean
        Select Case moSettings.nSubType
            Case enuGraphType.enuGraphTypeEights
                IsValidLine = True
            Case enuGraphType.enuGraphTypeEights
                IsValidLine = nLine = 0 Or nLine = 3 Or nLine = 4 Or nLine = 5 Or nLine = 8
        End Select
    End Function

    ''' <summary>
    ''' Writes a level label next to the point where the level starts. The label is shifted by the
    ''' user-unit equivalent of 2 device units: left in X, and in price by a negative offset when X1
    ''' &lt; X2 and a positive one otherwise. The position is converted to device units with
    ''' DrawScale 0 for the text call, and the caller's scale is restored afterwards.
    ''' </summary>
    Private Sub DrawLabel(ByVal sLabel As String, ByVal fX As Single, ByVal fY As Single)
        Dim fX1 As Single
        Dim fDeltaX As Single
        Dim fY1 As Single
        Dim fDeltaY As Single
        Dim lScale As Integer
        fDeltaX = Math.Abs((moPCD.XDevToUser(2, mlScale) - moPCD.XDevToUser(0, mlScale)))
        fDeltaY = Math.Abs((moPCD.YDevToUser(2, mlScale) - moPCD.YDevToUser(0, mlScale)))
        fDeltaY = Math.Abs(fDeltaY) * CSng(IIf(mfX1 < mfX2, -1, 1))
        lScale = moPCD.DrawScale
        moPCD.DrawScale = 0
        fX1 = moPCD.XUserToDev(fX - fDeltaX, mlScale)
        fY1 = moPCD.YUserToDev(fY + fDeltaY, mlScale)

        moPCD.Text(sLabel, fX1, fY1, 0, 0, moPCD.Palette(enuPCDPalette.enuPalGraphText), Nothing, enuTextFormat.enuTextFormatLeftTop)
        moPCD.DrawScale = lScale
    End Sub

    ''' <summary>
    ''' Chooses decimals from the lower of the two anchor prices: four below 3, three below 10,
    ''' otherwise two. For example, a lower price of 2.5 formats 1.23456 as "1.2346". Percentage
    ''' labels follow the same rule.
    ''' </summary>
    Private Function FormatPrice(ByVal fPrice As Single) As String
        Dim fMin As Single
        Dim sFormat As String

        fMin = System.Math.Min(mfY1, mfY2)
        If fMin < 3 Then
            sFormat = ("0.0000")
        ElseIf fMin < 10 Then
            sFormat = ("0.000")
        Else
            sFormat = ("0.00")
        End If
        FormatPrice = Format(fPrice, sFormat)
    End Function
End Class
