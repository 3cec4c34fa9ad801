' Implements a chart drawing for a fulcrum line. The line has two price points and a movable
' middle handle, and can carry an inner fulcrum cushion pair and an outer trading cushion pair
' whose distance from the line is set in ATR multiples, percent, points or pips. Initialize
' attaches the picture surface and the data provider. GetSettings and SetSettings persist the line
' as dates and prices, Draw renders it, and MouseDown, MouseMove and MouseUp place and drag it,
' with DoSelection as the shared hit test behind the mouse handlers and Delete. In memory,
' endpoints are kept as TBO positions plus prices. Cushion prices are recomputed on every draw,
' hit test and drag by GetPriceFromOffset at the activation record, and CalculateOffset turns a
' dragged price back into a cushion size.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTUtility2016.CGDIPlus
Imports OTUtility2016.modGraphUtils
Imports OTUtility2016.modUtilityMain

''' <summary>
''' The ComClass attribute exposes this class to COM under fixed class and interface GUIDs, so
''' changing either GUID breaks COM clients registered against the current ones.
''' </summary>
<ComClass("93C5E054-ADEF-4610-810E-6143A44C7896", "80A83E20-42C5-415B-904B-80A3D229A125")> _
Public Class CDrawFulcrum
    Inherits CGraphBase
    ''' <summary>
    ''' Used in two ways: as the minimum TBO gap that property 228 keeps between the mid handle and
    ''' each endpoint, and as the tolerance handed to PointOnLine when DoSelection hit-tests line
    ''' bodies in device coordinates.
    ''' </summary>
    Private Const MID_BUFFER As Integer = 2
    ''' <summary>
    ''' Period count that GetPriceFromOffset substitutes when the stored ATR period count is zero or
    ''' negative.
    ''' </summary>
    Private Const DEFAULT_ATR As Short = 14

    ''' <summary>
    ''' Drawing surface stored by Initialize. All drawing, coordinate conversion and GraphChange
    ''' notification go through it, and the drawing and mouse members return early while it is
    ''' Nothing.
    ''' </summary>
    Private moPCD As IOTPicture
    ''' <summary>
    ''' False until the line has been placed. While False, DoSelection reports a mid-point hit for
    ''' any click and a left MouseDown builds the line from the click. It is persisted through
    ''' moSettings.nRealLine.
    ''' </summary>
    Private mbRealLine As Boolean
    ''' <summary>
    ''' True from a left MouseDown that hit part of the drawing until the matching MouseUp. It gates
    ''' MouseMove and MouseUp and switches Draw and DrawSelection to XOR mode, so redrawing the same
    ''' image erases it.
    ''' </summary>
    Private mbMouseIn As Boolean
    ''' <summary>
    ''' Part of the drawing captured at MouseDown. MouseMove's Select Case uses it to decide which
    ''' coordinates or which cushion a drag changes, and MouseUp resets it to enuSelectNone.
    ''' </summary>
    Private mnSelect As enuSelect
    Private mbSelected As Boolean
    ''' <summary>
    ''' Cushion sizes captured at left MouseDown. MouseUp compares them with the current values to
    ''' decide whether the picture must be told of a change.
    ''' </summary>
    Private mfTradingCushionOrig As Single
    Private mfFulcrumCushionOrig As Single
    ''' <summary>
    ''' Endpoints of the fulcrum line. X values are in the data provider's TBO units and are
    ''' converted to and from dates by ConvertDateToTBO and ConvertTBOToDate; Y values are prices.
    ''' Drags keep point 1 left of the mid handle and point 2 right of it.
    ''' </summary>
    Private mfX1 As Single
    Private mfX2 As Single
    Private mfY1 As Single
    Private mfY2 As Single
    ''' <summary>
    ''' Middle handle on the line between the endpoints. Dragging it pivots the line around point 1
    ''' by recomputing mfY2.
    ''' </summary>
    Private mfXMid As Single
    Private mfYMid As Single
    ''' <summary>
    ''' Endpoint and mid-point snapshot taken at left MouseDown. MouseUp compares only the endpoint
    ''' values, not the mid point, to decide whether GraphChange is raised.
    ''' </summary>
    Private mfX1Orig As Single
    Private mfX2Orig As Single
    Private mfY1Orig As Single
    Private mfY2Orig As Single
    Private mfXMidOrig As Single
    Private mfYMidOrig As Single
    ''' <summary>
    ''' Last mouse position in user coordinates. A whole-line drag moves the drawing by the
    ''' difference between the new position and this one, then stores the new position here.
    ''' </summary>
    Private mfX As Single
    Private mfY As Single
    ''' <summary>
    ''' View rectangle in device units, cached by Draw and MouseDown so that MouseMove and MouseUp
    ''' can redraw with the same bounds.
    ''' </summary>
    Private mfOri_X As Single
    Private mfOri_Y As Single
    Private mfWidth As Single
    Private mfHeight As Single
    ''' <summary>
    ''' While True, Draw shows the selection handles even when the line is not selected,
    ''' DrawFulcrumLine keeps normal colors on an expired line, and DoSettings does not open its
    ''' dialog.
    ''' </summary>
    Private mbEditingTradeParams As Boolean
    ''' <summary>
    ''' Stored inverted from the enuGraphActive property. Draw and all three mouse handlers return
    ''' at once while it is True.
    ''' </summary>
    Private mbGraphDisabled As Boolean
    ''' <summary>
    ''' Persisted state. Styles, colors, tag, period, compression and exchange live only here.
    ''' Endpoint dates and prices are copied between it and the mf fields by GetSettings,
    ''' SetSettings and Initialize.
    ''' </summary>
    Private moSettings As New CDrawSettingsFulcrum

    ''' <summary>
    ''' Cushion distances from the fulcrum line, measured in the unit held in the matching mn...Unit
    ''' field. A cushion is drawn and hit-tested only when its Active flag is True.
    ''' </summary>
    Private mfTradingCushion As Single
    Private mfFulcrumCushion As Single
    Private mnTradingCushionUnit As IOrder.enuOffsetUnit
    Private mnFulcrumCushionUnit As IOrder.enuOffsetUnit
    Private mbTradingCushionActive As Boolean
    Private mbFulcrumCushionActive As Boolean
    ''' <summary>
    ''' Period count passed to ATREx for ATR-unit cushions. Zero or less falls back to DEFAULT_ATR.
    ''' </summary>
    Private mnATRPeriods As Integer
    ''' <summary>
    ''' Date whose record supplies the ATR and close used to size the cushions. When
    ''' FindRecordByDate finds no record for it, the last bar from GetLastBarInfo is used.
    ''' </summary>
    Private mdDateActivated As Date
    Private mdDateExpired As Date
    ''' <summary>
    ''' When True, lines are drawn gray unless trade parameters are being edited, and a whole-line
    ''' drag moves point 2 along with point 1.
    ''' </summary>
    Private mbExpired As Boolean
    Private mnTradeCondition As IFulcrum.enuFulcrumTradeCondition

    ''' <summary>
    ''' Part of the drawing under a point, as returned by DoSelection. The Above values are returned
    ''' for cushion lines built with enuBelowPriorFill (line price plus cushion) and the Below
    ''' values for those built with enuAbovePriorFill (line price minus cushion).
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectTradingAbove
        enuSelectTradingBelow
        enuSelectFulcrumAbove
        enuSelectFulcrumBelow
        enuSelectPoint1
        enuSelectPoint2
        enuSelectPointMid
        enuSelectAll
    End Enum

    ''' <summary>
    ''' Returns "CDrawFulcrum: " followed by the data provider's symbol, or the bare prefix when no
    ''' data provider is attached. If an exception is logged, whatever was built so far is returned.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                Name = "CDrawFulcrum: "
                If Not moDP Is Nothing Then
                    Name = Name & CType(moDP, CNSDPBase).Symbol
                End If


            Catch ex As Exception When FilterNativeException( _
                    Marshal.GetExceptionPointers, sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & _
                    vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                    vbNewLine & sNativeExceptionInfo, )
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Property IDs 200 to 228 map to this class's own state, and the remaining cases use the
    ''' shared enuGraphProp IDs. Any other ID returns 0. After a logged exception, the function
    ''' returns Nothing unless a value was already assigned.
    ''' </summary>
    Public Overrides Function GetProperties(nPropId As Short) As Object
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Select Case nPropId

                Case 200 'tradecushion width
                    GetProperties = moSettings.nTradingCushionWidth
                Case 201
                    GetProperties = moSettings.nTradingCushionColor
                Case 202
                    GetProperties = moSettings.nTradingCushionStyle

                Case 203 'fulcrum cushion width
                    GetProperties = moSettings.nFulcrumCushionWidth
                Case 204
                    GetProperties = moSettings.nFulcrumCushionColor
                Case 205
                    GetProperties = moSettings.nFulcrumCushionStyle

                Case 206    'fulcrum line width
                    GetProperties = moSettings.nFulcrumWidth
                Case 207
                    GetProperties = moSettings.nFulcrumColor
                Case 208
                    GetProperties = moSettings.nFulcrumStyle

                ' Point IDs 209 to 211 return dates converted from the stored TBO positions.
                ' Without a data provider no conversion is possible, so the current time is
                ' returned instead.
                Case 209        'point 1
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1)
                    Else
                        GetProperties = Now
                    End If

                Case 210    'point 2
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2)
                    Else
                        GetProperties = Now
                    End If

                Case 211    'point mid
                    If moDP IsNot Nothing Then
                        GetProperties = ConvertTBOToDate(mfXMid)
                    Else
                        GetProperties = Now
                    End If

                ' Prices for point 1, point 2 and the mid point are returned as stored, with no
                ' conversion.
                Case 212
                    GetProperties = mfY1
                Case 213
                    GetProperties = mfY2
                Case 214
                    GetProperties = mfYMid

                Case 215
                    GetProperties = moSettings.lTag

                Case 220
                    GetProperties = mbTradingCushionActive
                Case 221
                    GetProperties = mbFulcrumCushionActive
                Case 216
                    GetProperties = mfTradingCushion
                Case 217
                    GetProperties = mfFulcrumCushion

                Case 218
                    GetProperties = mnTradingCushionUnit
                Case 219
                    GetProperties = mnFulcrumCushionUnit

                Case 222
                    GetProperties = mnATRPeriods

                Case 224
                    GetProperties = mdDateActivated

                Case 225
                    GetProperties = mdDateExpired

                Case 226
                    GetProperties = mbExpired

                Case 227
                    GetProperties = mbEditingTradeParams

                Case 223
                    GetProperties = mnTradeCondition

                ' ID 228 returns the raw TBO position of point 2 rather than a date. It pairs with
                ' SetProperties 228, which takes a TBO position as well.
                Case 228
                    GetProperties = mfX2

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
                ' The drawing always reports that it is not shown across all timeframes.
                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    GetProperties = False
                Case enuGraphProp.enuGraphActive
                    GetProperties = Not mbGraphDisabled

                Case Else
                    'not handled by this dll
                    GetProperties = 0
            End Select

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Value is an Object that is assigned with implicit conversion. A value that cannot convert
    ''' raises an exception, which is logged, and the targeted field keeps its old value.
    ''' </summary>
    Public Overrides Sub SetProperties(nPropID As Short, Value As Object)
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim bChange As Boolean
            Dim fPrice As Single
            Dim oGraph As IOTGraph

            Select Case nPropID

                Case 200 'tradecushion width
                    moSettings.nTradingCushionWidth = Value
                Case 201
                    moSettings.nTradingCushionColor = Value
                Case 202
                    moSettings.nTradingCushionStyle = Value

                Case 203    'fulcrum cushion width
                    moSettings.nFulcrumCushionWidth = Value
                Case 204
                    moSettings.nFulcrumCushionColor = Value
                Case 205
                    moSettings.nFulcrumCushionStyle = Value

                Case 206    'fulcrum line width
                    moSettings.nFulcrumWidth = Value
                Case 207
                    moSettings.nFulcrumColor = Value
                Case 208
                    moSettings.nFulcrumStyle = Value

                ' Dates for IDs 209 to 211 are ignored when no data provider is attached, because
                ' no TBO conversion is available. Initialize must have supplied the data provider
                ' for these settings to take effect.
                Case 209    'point 1
                    If moDP IsNot Nothing Then
                        mfX1 = ConvertDateToTBO(Value)
                    End If

                Case 210    'point 2
                    If moDP IsNot Nothing Then
                        mfX2 = ConvertDateToTBO(Value)
                    End If

                Case 211  'point mid
                    If moDP IsNot Nothing Then
                        mfXMid = ConvertDateToTBO(Value)
                    End If

                Case 212
                    mfY1 = Value
                Case 213
                    mfY2 = Value
                Case 214
                    mfYMid = Value

                Case 215
                    moSettings.lTag = Value

                Case 220
                    mbTradingCushionActive = Value
                Case 221
                    mbFulcrumCushionActive = Value
                Case 216
                    mfTradingCushion = Value
                Case 217
                    mfFulcrumCushion = Value

                Case 218
                    mnTradingCushionUnit = Value
                Case 219
                    mnFulcrumCushionUnit = Value

                Case 222
                    mnATRPeriods = Value

                Case 224
                    mdDateActivated = Value

                Case 225
                    mdDateExpired = Value

                Case 226
                    mbExpired = Value

                Case 227
                    mbEditingTradeParams = Value

                Case 223
                    mnTradeCondition = Value

                ' Value is taken as the new TBO position of point 2, and Y2 is moved along the
                ' existing line to that position. Example: X1=10, Y1=100, X2=20, Y2=120, mid X=18,
                ' Value=15. Y2 becomes 110 and X2 becomes 15. Since 15-2=13 is less than 18, the
                ' mid point moves to X=13 with Y=CalculateY(10,15,13,100,110)=106.
                Case 228
                    fPrice = Value
                    mfY2 = CalculateY(mfX1, mfX2, fPrice, mfY1, mfY2)
                    mfX2 = fPrice
                    ' Keeps the mid handle at least MID_BUFFER inside each end. The Else branch
                    ' only applies when the mid point is already clear of the new right end.
                    If mfX2 - MID_BUFFER < mfXMid Then
                        mfXMid = mfX2 - MID_BUFFER
                        mfYMid = CalculateY(mfX1, mfX2, mfXMid, mfY1, mfY2)
                    ElseIf mfX1 + MID_BUFFER > mfXMid Then
                        mfXMid = mfX1 + MID_BUFFER
                        mfYMid = CalculateY(mfX1, mfX2, mfXMid, mfY1, mfY2)
                    End If

                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = Value
                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriod = Value
                Case enuGraphProp.enuGraphPropDataCompression
                    moSettings.nCompression = Value
                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = Value
                ' The public property is "active", so the value is stored inverted into the
                ' disabled flag.
                Case enuGraphProp.enuGraphActive
                    mbGraphDisabled = Not Value
                Case Else
                    'not handled by this dll
            End Select

            If bChange And Not moPCD Is Nothing Then
                oGraph = Me
                moPCD.GraphChange(oGraph)
            End If

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try
    End Sub

    ''' <summary>
    ''' Shares its storage with property ID 215 and SetTag.
    ''' </summary>
    Public Overrides Function GetTag() As Object
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            GetTag = moSettings.lTag

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    Public Overrides Sub SetTag(Value As Object)
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            moSettings.lTag = Value

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                Return moSettings.GraphType

            Catch ex As Exception When FilterNativeException( _
                    Marshal.GetExceptionPointers, sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & _
                    vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                    vbNewLine & sNativeExceptionInfo, )
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The setter redraws the handles only when the value actually changes. DrawSelection uses XOR
    ''' while a drag is active and the copy pen otherwise.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                Selected = mbSelected

            Catch ex As Exception When FilterNativeException( _
                    Marshal.GetExceptionPointers, sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & _
                    vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                    vbNewLine & sNativeExceptionInfo, )
            End Try
        End Get
        Set(ByVal Value As Boolean)
            ' The comparison must happen before the assignment, or the change could not be
            ' detected.
            Dim bVal As Boolean = Value <> mbSelected
            mbSelected = Value

            If bVal Then
                DrawSelection()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for an empty drawing, so empty lines are not saved. Otherwise the TBO
    ''' positions are converted to dates first, so the saved form does not depend on the record
    ''' layout of the current data.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            ' Without a data provider, the dates and prices already in moSettings are written
            ' unchanged.
            If Not moDP Is Nothing Then
                moSettings.dX1 = ConvertTBOToDate(mfX1)
                moSettings.dX2 = ConvertTBOToDate(mfX2)
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
                moSettings.dDateMid = ConvertTBOToDate(mfXMid)
                moSettings.fPriceMid = mfYMid
            End If

            ' Persisting the placed flag lets a reloaded drawing that was never placed stay
            ' unplaced.
            moSettings.nRealLine = CByte(mbRealLine)


            GetSettings = moSettings.WriteToBinary

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Positions are restored only for a placed line with a data provider and both endpoint dates
    ''' set. The OA zero date serves as the not-set marker. Otherwise the mf fields keep their
    ''' current values, and Initialize repeats the same conversion later, so either call order
    ''' restores the line.
    ''' </summary>
    Public Overrides Sub SetSettings(Value() As Byte)
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            moSettings.LoadFromBinary(Value)
            mbRealLine = CBool(moSettings.nRealLine)

            If mbRealLine And (Not moDP Is Nothing) _
                    And (moSettings.dX1 <> System.DateTime.FromOADate(0)) _
                    And (moSettings.dX2 <> System.DateTime.FromOADate(0)) Then
                'normal
                mfX1 = ConvertDateToTBO(moSettings.dX1)
                mfX2 = ConvertDateToTBO(moSettings.dX2)
                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
                mfXMid = ConvertDateToTBO(moSettings.dDateMid)
                mfYMid = moSettings.fPriceMid
            End If

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Sub

    ''' <summary>
    ''' True only when a data provider is attached, the drawing is not selected, and either endpoint
    ''' X is zero or negative or both endpoints coincide. With no data provider attached it is
    ''' always False.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty

            Try

                IsEmpty = (Not moDP Is Nothing) And _
                    (Not mbSelected) And _
                    ((mfX1 <= 0!) Or (mfX2 <= 0!) Or _
                    ((mfX1 = mfX2) And (mfY1 = mfY2)))

            Catch ex As Exception When FilterNativeException( _
                    Marshal.GetExceptionPointers, sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & _
                    vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                    vbNewLine & sNativeExceptionInfo, )
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Stores the picture and data provider, then either sets up a new unplaced drawing with
    ''' defaults or converts a restored placed line's saved dates into TBO positions.
    ''' </summary>
    Public Overrides Sub Initialize(oPicture As IOTPicture, oGraphManager As IOTGraphManager, oDP As COTDPBase)
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim abyKey() As Byte = Nothing

            moDP = oDP
            moPCD = oPicture

            ' Nothing beyond the two references can be set up without a data provider, because
            ' every other step reads from it.
            If moDP Is Nothing Then Exit Sub

            ' New drawing: the picture's saved defaults for this graph type supply the styles.
            ' Failing that, only the line color is taken from the palette. The current
            ' periodicity, compression and exchange are recorded so later date conversions use the
            ' chart this drawing was made on.
            If Not mbRealLine Then
                If moPCD.GetDefaultSettings(moSettings.GraphType, abyKey) Then
                    SetDefaultSettings(abyKey)
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                End If
                moSettings.nPeriod = CType(moDP, CNSDPBase).Periodicity
                moSettings.nCompression = CType(moDP, CNSDPBase).Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange
                moSettings.bEnabled = True
            Else
                ' Restored drawing: both endpoint dates must be set before their positions can be
                ' rebuilt.
                If (moSettings.dX1 <> System.DateTime.FromOADate(0)) And _
                        (moSettings.dX2 <> System.DateTime.FromOADate(0)) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1)
                    mfX2 = ConvertDateToTBO(moSettings.dX2)
                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                    mfXMid = ConvertDateToTBO(moSettings.dDateMid)
                    mfYMid = moSettings.fPriceMid
                Else
                    ' Marking the line unplaced means the next left MouseDown rebuilds it from the
                    ' click.
                    mbRealLine = False
                End If

            End If

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Sub

    ''' <summary>
    ''' Hit-tests with bBoxes False, so only the line and cushion line bodies count, not the square
    ''' handles. Returns False when the picture or data provider is missing.
    ''' </summary>
    Public Overrides Function Delete(fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Function

            Delete = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Renders the selection handles, the fulcrum line and any active cushion lines. The draw mode,
    ''' scale, style and width are set on the picture first, and the draw mode is restored
    ''' afterward.
    ''' </summary>
    Public Overrides Sub Draw(fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single, nStartRec As Integer, nEndRec As Integer)
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim nRedBlueMode As enuPCDDrawMode
            Dim fY_LoSupFirst As Single
            Dim fY_LoAfterSupFirst As Single
            Dim fY_LoSupSecond As Single
            Dim fY_LoAfterSupSecond As Single
            Dim fY_HiSupFirst As Single
            Dim fY_HiAfterSupFirst As Single
            Dim fY_HiSupSecond As Single
            Dim fY_HiAfterSupSecond As Single
            Dim dateLastBarDate As Date
            Dim dLastClose As Double
            Dim nLastRec As Integer
            Dim nCalcRec As Integer

            If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Sub
            If mbGraphDisabled Then Exit Sub

            ' The view rectangle is cached so that the mouse handlers, which only get device
            ' coordinates, can call Draw again with the same bounds.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Handles are drawn before the degenerate-line check, so a selected zero-length line
            ' still shows its handles.
            If mbSelected Or mbEditingTradeParams Then
                DrawSelection()
            End If

            ' A line whose endpoints coincide has no direction and is not drawn.
            If mfX1 = mfX2 And mfY1 = mfY2 Then Exit Sub

            ' nLastRec is used as the fallback record when the activation date has no matching
            ' record.
            Call GetLastBarInfo(moDP, nLastRec, dateLastBarDate, dLastClose)

            ' The picture's draw mode is saved here and put back at the end, so Draw leaves it as
            ' it found it.
            nRedBlueMode = moPCD.DrawMode

            ' The draw mode follows mbMouseIn. XOR is used during a drag, so a second Draw erases
            ' the first, and the copy pen at other times.
            moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
            ' Lines are drawn in user coordinates at the chart's scale, unlike DrawSelection,
            ' which works in device coordinates with DrawScale 0.
            moPCD.DrawScale = mlScale
            moPCD.LineStyle = moSettings.lLineStyle
            moPCD.LineWidth = moSettings.lLineWidth

            ' Cushions are sized from the record at the activation date, so an ATR- or
            ' percent-based cushion keeps a fixed price width once activated.
            nCalcRec = CType(moDP, CNSDPBase).FindRecordByDate(mdDateActivated)
            If nCalcRec < 0 Then nCalcRec = nLastRec

            ' Eight prices are computed: two cushion kinds, each above and below, at both
            ' endpoints. enuBelowPriorFill adds the offset and enuAbovePriorFill subtracts it.
            ' Example with the line at 100 and a 2-point fulcrum cushion: the Lo price is 102 and
            ' the Hi price is 98.
            fY_LoSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnFulcrumCushionUnit, mfY1, False) 'below support first
            fY_LoSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnFulcrumCushionUnit, mfY2, False) 'below support second

            fY_HiSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnFulcrumCushionUnit, mfY1, False) 'above support first
            fY_HiSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnFulcrumCushionUnit, mfY2, False) 'above support second

            fY_LoAfterSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnTradingCushionUnit, mfY1, False) 'below resistance first
            fY_LoAfterSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnTradingCushionUnit, mfY2, False) 'below resistance second

            fY_HiAfterSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnTradingCushionUnit, mfY1, False) 'above resistance first
            fY_HiAfterSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnTradingCushionUnit, mfY2, False) 'above resistance second

            'draw support line
            Call DrawFulcrumLine(mfX1, mfY1, mfX2, mfY2, mfX2, _
                    moSettings.nFulcrumStyle, moSettings.nFulcrumColor, moSettings.nFulcrumWidth)

            ' Each cushion offset comes from a single record, so both ends of a cushion line shift
            ' by the same price amount and the cushion lines run parallel to the fulcrum line.
            If mbFulcrumCushionActive Then
                Call DrawFulcrumLine(mfX1, fY_LoSupFirst, mfX2, fY_LoSupSecond, mfX2, moSettings.nFulcrumCushionStyle, _
                        moSettings.nFulcrumCushionColor, moSettings.nFulcrumCushionWidth)
                Call DrawFulcrumLine(mfX1, fY_HiSupFirst, mfX2, fY_HiSupSecond, mfX2, moSettings.nFulcrumCushionStyle, _
                        moSettings.nFulcrumCushionColor, moSettings.nFulcrumCushionWidth)
            End If

            If mbTradingCushionActive Then
                Call DrawFulcrumLine(mfX1, fY_LoAfterSupFirst, mfX2, fY_LoAfterSupSecond, mfX2, moSettings.nTradingCushionStyle, _
                            moSettings.nTradingCushionColor, moSettings.nTradingCushionWidth)
                Call DrawFulcrumLine(mfX1, fY_HiAfterSupFirst, mfX2, fY_HiAfterSupSecond, mfX2, moSettings.nTradingCushionStyle, _
                            moSettings.nTradingCushionColor, moSettings.nTradingCushionWidth)
            End If

            ' Restores the mode saved before drawing, so a caller in copy mode is not left in XOR
            ' mode after a drag frame.
            moPCD.DrawMode = nRedBlueMode

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Sub

    ''' <summary>
    ''' Hit-tests the click, snapshots the current geometry for MouseUp's change check, and starts a
    ''' drag on a left-button hit. On the first left click of an unplaced line, it builds the line
    ''' from the click to the last bar. The return value and Selected both report whether anything
    ''' was hit.
    ''' </summary>
    Public Overrides Function MouseDown(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim nSelect As enuSelect
            Dim dateLastBarDate As Date
            Dim dLastClose As Double
            Dim nLastRec As Integer

            If mbGraphDisabled Then Exit Function

            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' A drag still in progress is finished through MouseUp first. This erases its XOR
            ' image and reports any change before the new hit test.
            If mbMouseIn Then
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            ' The hit test runs for every button, so a right click can select or deselect. Only
            ' the left button starts a drag.
            nSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)


            ' The snapshot is taken before any change, so MouseUp can tell whether the drag moved
            ' anything.
            If (nButton And enuMouseButtons.enuLeftButton) Then
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfXMidOrig = mfXMid
                mfYMidOrig = mfYMid
                mfTradingCushionOrig = Me.mfTradingCushion
                mfFulcrumCushionOrig = Me.mfFulcrumCushion

                mnSelect = nSelect
                ' A drag is active only when the click hit part of the drawing. When mbRealLine is
                ' False, DoSelection always returns the mid point, so the first click always
                ' starts one.
                mbMouseIn = mnSelect <> enuSelect.enuSelectNone
                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' First placement example: a click at user X=50, price 100, with the last bar at
                ' TBO 80, makes a flat line from (50,100) to (80,100) with the mid handle at the
                ' click. The pending mid-point drag then lets the user tilt it at once.
                If Not mbRealLine Then
                    Call GetLastBarInfo(moDP, nLastRec, dateLastBarDate, dLastClose)
                    mbRealLine = True
                    mfX1 = mfX
                    mfX2 = moDP.TBO(nLastRec)
                    mfY1 = mfY
                    mfY2 = mfY
                    mfXMid = mfX
                    mfYMid = mfY
                End If
            End If

            MouseDown = (nSelect <> enuSelect.enuSelectNone)
            Selected = (nSelect <> enuSelect.enuSelectNone)

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Runs only during a drag. It erases the previous image with an XOR Draw, updates the dragged
    ''' part from the mouse position, then draws the new image, so each call leaves exactly one
    ''' image on screen.
    ''' </summary>
    Public Overrides Function MouseMove(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, _
        fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim fUserX As Single
            Dim fUserY As Single, fY_LoSup As Single, fY_HiSup As Single, _
                            fY_LoAfterSup As Single, fY_HiAfterSup As Single
            Dim fLineY As Single
            Dim nCalcRec As Integer
            Dim bBlueMode As Boolean
            Dim fX_Dummy As Single
            Dim fX1 As Single, fX2 As Single, fY1 As Single, fY2 As Single
            Dim dateLastBarDate As Date
            Dim dLastClose As Double
            Dim nLastRec As Integer

            If mbGraphDisabled Then Exit Function
            If (Not mbMouseIn) Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            MouseMove = True

            ' The first XOR Draw erases the image left by the previous call, including the
            ' selection handles, which Draw redraws in XOR too.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)
            Call GetLastBarInfo(moDP, nLastRec, dateLastBarDate, dLastClose)

            moPCD.PointDevToUser(fX, fY, fUserX, fUserY, False, mlScale)

            ' The endpoints are moved into device space so the line can be evaluated at the
            ' mouse's device X, which is fX.
            moPCD.PointUserToDev(mfX1, mfY1, fX1, fY1, bBlueMode, mlScale)
            moPCD.PointUserToDev(mfX2, mfY2, fX2, fY2, bBlueMode, mlScale)

            ' fYInterpolation is the device Y of the fulcrum line directly under the cursor. The
            ' next conversion turns it into the price fLineY. Example: device ends (100,300) and
            ' (200,200) with the mouse at x=150 give device y=250.
            Dim fYInterpolation As Single = CalculateY(fX1, fX2, fX, fY1, fY2)

            nCalcRec = CType(moDP, CNSDPBase).FindRecordByDate(mdDateActivated)
            If nCalcRec < 0 Then nCalcRec = nLastRec

            moPCD.PointDevToUser(fX_Dummy, fYInterpolation, fX_Dummy, fLineY, bBlueMode, mlScale)

            Select Case mnSelect
                Case enuSelect.enuSelectTradingAbove
                    fY_LoSup = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfFulcrumCushion, _
                                IOrder.enuOffsetDirection.enuBelowPriorFill, _
                                mnFulcrumCushionUnit, fLineY, False)

                    If (fUserY - fY_LoSup > 0!) _
                                Or (Not mbFulcrumCushionActive And (fUserY - fLineY > 0!)) Then
                        mfTradingCushion = Math.Abs( _
                                    CalculateOffset(moDP, nCalcRec, _
                                    IOrder.enuOffsetDirection.enuBelowPriorFill, _
                                    mnTradingCushionUnit, mnATRPeriods, fLineY, fUserY, CType(moDP, CNSDPBase).TickSize, False))
                    End If

                ' Mirror of the case above for the opposite side: the line price minus the fulcrum
                ' cushion must lie above the cursor.
                Case enuSelect.enuSelectTradingBelow
                    fY_HiSup = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfFulcrumCushion, _
                                            IOrder.enuOffsetDirection.enuAbovePriorFill, _
                                            mnFulcrumCushionUnit, fLineY, False)

                    If (fY_HiSup - fUserY > 0!) _
                                Or (Not mbFulcrumCushionActive And (fLineY - fUserY > 0!)) Then

                        mfTradingCushion = Math.Abs( _
                                    CalculateOffset(moDP, nCalcRec, _
                                    IOrder.enuOffsetDirection.enuAbovePriorFill, _
                                    mnTradingCushionUnit, mnATRPeriods, fLineY, fUserY, CType(moDP, CNSDPBase).TickSize, False))
                    End If

                Case enuSelect.enuSelectFulcrumAbove
                    fY_LoAfterSup = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfTradingCushion, _
                                                IOrder.enuOffsetDirection.enuBelowPriorFill, _
                                                mnTradingCushionUnit, fLineY, False) 'below resistance fY_LoAfterSup

                    If (fUserY - fLineY > 0!) _
                                And ((fY_LoAfterSup - fUserY > 0!) _
                                Or (Not mbTradingCushionActive And (fUserY - fLineY > 0!))) Then

                        mfFulcrumCushion = Math.Abs( _
                                    CalculateOffset(moDP, nCalcRec, _
                                    IOrder.enuOffsetDirection.enuBelowPriorFill, _
                                    mnFulcrumCushionUnit, mnATRPeriods, fLineY, fUserY, CType(moDP, CNSDPBase).TickSize, False))
                    End If

                ' Mirror of the case above for the other side, bounded by the line price minus the
                ' trading cushion.
                Case enuSelect.enuSelectFulcrumBelow
                    fY_HiAfterSup = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, mfTradingCushion, _
                                                IOrder.enuOffsetDirection.enuAbovePriorFill, _
                                                mnTradingCushionUnit, fLineY, False) 'above resistance fY_HiAfterSup

                    If (fLineY - fUserY > 0!) _
                                And ((fUserY - fY_HiAfterSup > 0!) _
                                Or (Not mbTradingCushionActive And (fLineY - fUserY > 0!))) Then

                        mfFulcrumCushion = Math.Abs( _
                                    CalculateOffset(moDP, nCalcRec, _
                                        IOrder.enuOffsetDirection.enuAbovePriorFill, _
                                        mnFulcrumCushionUnit, mnATRPeriods, fLineY, fUserY, CType(moDP, CNSDPBase).TickSize, False))
                    End If

                ' Point 1 may not cross the mid handle. The mid Y is recomputed so the handle
                ' stays on the moved line.
                Case Is = enuSelect.enuSelectPoint1
                    If fUserX < mfXMid Then
                        mfX1 = fUserX
                        mfY1 = fUserY
                        mfYMid = CalculateY(mfX1, mfX2, mfXMid, mfY1, mfY2)
                    End If
                ' Point 2 must stay right of the mid handle and at least one TBO past the
                ' activation record.
                Case Is = enuSelect.enuSelectPoint2
                    If (fUserX > mfXMid) And (fUserX >= moDP.TBO(nCalcRec) + 1) Then 'added last MoDate condition on 01/27/06
                        mfX2 = fUserX
                        mfY2 = fUserY
                        mfYMid = CalculateY(mfX1, mfX2, mfXMid, mfY1, mfY2)
                    End If

                ' Moving the mid handle pivots the line around point 1 and extends it to the
                ' existing X2. Example: X1=10, Y1=100, mid moved to (15,105), X2=20 gives
                ' Y2=CalculateY(10,15,20,100,105)=110.
                Case Is = enuSelect.enuSelectPointMid
                    If (fUserX > mfX1) And (fUserX < mfX2) Then
                        mfXMid = fUserX
                        mfYMid = fUserY
                        mfY2 = CalculateY(mfX1, mfXMid, mfX2, mfY1, mfYMid)
                    End If
                ' Moves the whole line by the mouse delta, provided the new X1 stays more than one
                ' TBO before the last bar. Point 2 moves horizontally only when the line is
                ' expired, so otherwise the right end stays fixed and only shifts in price. The
                ' mid handle follows only while it stays left of X2.
                Case Is = enuSelect.enuSelectAll
                    If (mfX1 + (fUserX - mfX)) < (moDP.TBO(nLastRec) - 1) Then 'added backing requirement on 01/27/06
                        mfX1 = mfX1 + (fUserX - mfX)
                        mfY1 = mfY1 + (fUserY - mfY)
                        mfY2 = mfY2 + (fUserY - mfY)
                        If mbExpired Then
                            mfX2 = mfX2 + (fUserX - mfX)
                        End If
                        If (mfXMid + (fUserX - mfX)) < mfX2 Then
                            mfXMid = mfXMid + (fUserX - mfX)
                            mfYMid = CalculateY(mfX1, mfX2, mfXMid, mfY1, mfY2)
                        End If
                    End If
                Case Else
            End Select

            ' The stored position is updated after processing, so the next move measures its delta
            ' from this one.
            mfX = fUserX
            mfY = fUserY

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Ends a drag. It erases the XOR image, clears the drag flag, snaps the endpoints to whole TBO
    ''' positions, draws the final image in copy mode, and raises GraphChange if the endpoints or
    ''' cushions differ from the MouseDown snapshot.
    ''' </summary>
    Public Overrides Function MouseUp(nButton As enuMouseButtons, nShift As enuKeyMasks, fX As Single, fY As Single, fOri_X As Single, fOri_Y As Single, fWidth As Single, fHeight As Single) As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            If mbGraphDisabled Then Exit Function
            If (Not mbMouseIn) Or moPCD Is Nothing Or moDP Is Nothing Then Exit Function

            ' This erase must happen while mbMouseIn is still True, so Draw uses XOR and removes
            ' the last drag image.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mbMouseIn = False

            ' Math.Round uses round-half-to-even, so 12.5 becomes 12 and 13.5 becomes 14. The mid
            ' handle is not snapped.
            mfX1 = Math.Round(mfX1)
            mfX2 = Math.Round(mfX2)

            ' With mbMouseIn now False, this Draw paints the final image with the copy pen.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone

            ' The mid point and the drag kind are not part of this check, so moving only the mid
            ' handle without changing Y2 raises no notification.
            If mfX1Orig <> mfX1 Or mfX2Orig <> mfX2 Or _
                        mfY1Orig <> mfY1 Or mfY2Orig <> mfY2 Or _
                        Me.mfFulcrumCushionOrig <> mfFulcrumCushion Or _
                        Me.mfTradingCushionOrig <> Me.mfTradingCushion Then
                moPCD.GraphChange(Me)
            End If

            ' Returns True whenever a drag was in progress, whether or not anything changed.
            Return True

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Opens the settings dialog modally and returns its SettingsChanged flag. The dialog is
    ''' disposed only after the flag has been read. Nothing happens while trade parameters are being
    ''' edited.
    ''' </summary>
    Public Overrides Function DoSettings(oParent As Object) As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try
            If mbEditingTradeParams Then
                Exit Function
            End If

            Dim frmDialog As New frmFulcrumLineSet
            frmDialog.Initialize(Me, moPCD)

            frmDialog.ShowDialog()
            DoSettings = frmDialog.SettingsChanged
            frmDialog.Dispose()

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Decides whether the stored line falls outside a date range and a TBO/price rectangle. A line
    ''' that only crosses the rectangle is clipped to it by rewriting the stored endpoints, and it
    ''' is then not outdated.
    ''' </summary>
    Public Overrides Function IsOutdated(oDP As COTDPBase, dMinX As Date, dMaxX As Date, fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single) As Boolean
        Dim sNativeExceptionInfo As String = String.Empty

        Try

            Dim bX1 As Boolean
            Dim bX2 As Boolean
            Dim dateTemp As Date
            Dim ptX1 As TypePoint
            Dim ptX2 As TypePoint
            Dim ptLowerLeft As TypePoint
            Dim ptUpperRight As TypePoint
            Dim ptInterX1 As TypePoint
            Dim ptInterX2 As TypePoint

            ' The date bounds are swapped if given in reverse, so callers may pass them in either
            ' order.
            If dMinX > dMaxX Then
                dateTemp = dMinX
                dMinX = dMaxX
                dMaxX = dateTemp
            End If

            ' The rectangle is built from fX1..fY2 in TBO and price units, so it works whichever
            ' corner the caller passes first.
            ptLowerLeft.dX = Math.Min(fX1, fX2)
            ptLowerLeft.dY = Math.Min(fY1, fY2)

            ptUpperRight.dX = Math.Max(fX1, fX2)
            ptUpperRight.dY = Math.Max(fY1, fY2)

            With moSettings
                ' Either stored endpoint date falling outside the range makes the line outdated,
                ' without any geometry test.
                If (.dX1 < dMinX) Or (.dX1 > dMaxX) Or (.dX2 < dMinX) Or (.dX2 > dMaxX) Then
                    IsOutdated = True
                    Exit Function
                End If

                ' A compression of zero or less cannot be used for conversion, so such a line is
                ' treated as outdated.
                If .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                End If

                ptX1.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                ptX1.dY = .fY1
                ptX2.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                ptX2.dY = .fY2

                ' The inclusive flag means an endpoint lying exactly on the rectangle edge counts
                ' as inside.
                bX1 = PointInRect(ptX1, ptLowerLeft, ptUpperRight, True)
                bX2 = PointInRect(ptX2, ptLowerLeft, ptUpperRight, True)

                ' If either endpoint is inside the rectangle, the line is kept as it is, with no
                ' clipping.
                If bX1 Or bX2 Then
                    IsOutdated = False
                    Exit Function
                End If

                ' For graph type 3, a line with neither endpoint inside is outdated, with no
                ' intersection test.
                If moSettings.GraphType = 3 Then
                    If Not (bX1 Or bX2) Then
                        IsOutdated = True
                        Exit Function
                    End If
                End If

            End With

            ' IntersectLineRect gives the two points where the segment meets the rectangle. When
            ' there are none, the line is outdated.
            If Not IntersectLineRect(ptX1, ptX2, ptLowerLeft, ptUpperRight, ptInterX1, ptInterX2) Then
                IsOutdated = True
                Exit Function
            End If

            ' Only the two endpoints in moSettings are rewritten. The mid point keeps its stored
            ' date and price, and the mf fields are not updated here.
            With moSettings
                .dX1 = oDP.ConvertTBOToDate(ptInterX1.dX, .nPeriod, .nCompression)
                .fY1 = ptInterX1.dY
                .dX2 = oDP.ConvertTBOToDate(ptInterX2.dX, .nPeriod, .nCompression)
                .fY2 = ptInterX2.dY
            End With

            IsOutdated = False

        Catch ex As Exception When FilterNativeException( _
                Marshal.GetExceptionPointers, sNativeExceptionInfo)
            LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & _
                vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & _
                vbNewLine & sNativeExceptionInfo, )
        End Try

    End Function

    ''' <summary>
    ''' Copies only the nine width, style and color fields from the default blob. Tag, positions,
    ''' cushion sizes and period settings in moSettings are left untouched.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oSet As New CDrawSettingsFulcrum

        oSet.LoadFromBinary(abySettings)


        With moSettings
            .nTradingCushionWidth = oSet.nTradingCushionWidth
            .nTradingCushionStyle = oSet.nTradingCushionStyle
            .nTradingCushionColor = oSet.nTradingCushionColor

            .nFulcrumCushionWidth = oSet.nFulcrumCushionWidth
            .nFulcrumCushionStyle = oSet.nFulcrumCushionStyle
            .nFulcrumCushionColor = oSet.nFulcrumCushionColor

            .nFulcrumWidth = oSet.nFulcrumWidth
            .nFulcrumStyle = oSet.nFulcrumStyle
            .nFulcrumColor = oSet.nFulcrumColor
        End With

    End Sub

    ''' <summary>
    ''' Draws 6x6 device-unit squares at point 1, the mid point and point 2, and at both ends of
    ''' each active cushion line. These match the plus-or-minus 3 tolerance DoSelection uses, so the
    ''' two must change together. The picture's draw mode, style and width are saved and restored.
    ''' </summary>
    Private Sub DrawSelection()
        Dim nRecord As Integer
        Dim fX1 As Single
        Dim fY1 As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim fXMid As Single
        Dim fYMid As Single
        Dim fY_LoSupFirst As Single
        Dim fY_LoAfterSupFirst As Single
        Dim fY_LoSupSecond As Single
        Dim fY_LoAfterSupSecond As Single
        Dim fY_HiSupFirst As Single
        Dim fY_HiAfterSupFirst As Single
        Dim fY_HiSupSecond As Single
        Dim fY_HiAfterSupSecond As Single
        Dim dateLastBarDate As Date
        Dim dLastClose As Double
        Dim nLastRec As Integer
        Dim fMidSupFirst As Single
        Dim fMidSupSecond As Single
        Dim fMidAfterSupFirst As Single
        Dim fMidAfterSupSecond As Single
        Dim nOldMode As enuPCDDrawMode
        Dim lOldStyle As enuLineStyle
        Dim nOldWidth As Short

        ' Cushion prices are computed from the same record as in Draw, so the handles sit exactly
        ' on the drawn cushion lines.
        Call GetLastBarInfo(moDP, nLastRec, dateLastBarDate, dLastClose)
        nRecord = CType(moDP, CNSDPBase).FindRecordByDate(mdDateActivated)
        If nRecord < 0 Then nRecord = nLastRec

        fY_LoSupFirst = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfFulcrumCushion, _
                    IOrder.enuOffsetDirection.enuBelowPriorFill, mnFulcrumCushionUnit, mfY1, False) 'below support first
        fY_HiSupFirst = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfFulcrumCushion, _
                    IOrder.enuOffsetDirection.enuAbovePriorFill, mnFulcrumCushionUnit, mfY1, False) 'above support first

        fY_LoAfterSupFirst = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfTradingCushion, _
                    IOrder.enuOffsetDirection.enuBelowPriorFill, mnTradingCushionUnit, mfY1, False) 'below resistance first
        fY_HiAfterSupFirst = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfTradingCushion, _
                    IOrder.enuOffsetDirection.enuAbovePriorFill, mnTradingCushionUnit, mfY1, False) 'above resistance first

        fY_LoSupSecond = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfFulcrumCushion, _
                    IOrder.enuOffsetDirection.enuBelowPriorFill, mnFulcrumCushionUnit, mfY2, False) 'below support second
        fY_HiSupSecond = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfFulcrumCushion, _
                    IOrder.enuOffsetDirection.enuAbovePriorFill, mnFulcrumCushionUnit, mfY2, False) 'above support second

        fY_LoAfterSupSecond = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfTradingCushion, _
                    IOrder.enuOffsetDirection.enuBelowPriorFill, mnTradingCushionUnit, mfY2, False) 'below resistance second
        fY_HiAfterSupSecond = GetPriceFromOffset(moDP, nRecord, mnATRPeriods, mfTradingCushion, _
                    IOrder.enuOffsetDirection.enuAbovePriorFill, mnTradingCushionUnit, mfY2, False) 'above resistance second

        'convert to screen values
        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fY_LoSupFirst = moPCD.YUserToDev(fY_LoSupFirst, mlScale)
        fY_HiSupFirst = moPCD.YUserToDev(fY_HiSupFirst, mlScale)
        fY_LoAfterSupFirst = moPCD.YUserToDev(fY_LoAfterSupFirst, mlScale)
        fY_HiAfterSupFirst = moPCD.YUserToDev(fY_HiAfterSupFirst, mlScale)

        fXMid = moPCD.XUserToDev(mfXMid, mlScale)
        fYMid = moPCD.YUserToDev(mfYMid, mlScale)

        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)
        fY_LoSupSecond = moPCD.YUserToDev(fY_LoSupSecond, mlScale)
        fY_HiSupSecond = moPCD.YUserToDev(fY_HiSupSecond, mlScale)
        fY_LoAfterSupSecond = moPCD.YUserToDev(fY_LoAfterSupSecond, mlScale)
        fY_HiAfterSupSecond = moPCD.YUserToDev(fY_HiAfterSupSecond, mlScale)

        ' The picture's current state is saved because the handle pen overrides the style and
        ' width set by Draw.
        nOldMode = moPCD.DrawMode
        lOldStyle = moPCD.LineStyle
        nOldWidth = moPCD.LineWidth
        moPCD.DrawMode = IIf(mbMouseIn, enuPCDDrawMode.enuDrawXorPen, enuPCDDrawMode.enuDrawCopyPen)
        moPCD.LineStyle = enuLineStyle.enuLineStyleSolid
        moPCD.LineWidth = 1
        ' DrawScale 0 is used because every coordinate here has already been converted to device
        ' units.
        moPCD.DrawScale = 0

        If mbFulcrumCushionActive Then
            'draw expanded actual cushion range
            moPCD.Line(enuLineFlags.B, _
                                    fX1 - 3, fY_LoSupFirst - 3, fX1 + 3, fY_LoSupFirst + 3, _
                                    HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, _
                                    fX1 - 3, fY_HiSupFirst - 3, fX1 + 3, fY_HiSupFirst + 3, _
                                    HighLightColor(moPCD.BackColor))
            'draw expanded cushion pivots
            fMidSupFirst = CalculateY(fX1, fX2, fX2, fY_LoSupFirst, fY_LoSupSecond)
            fMidSupSecond = CalculateY(fX1, fX2, fX2, fY_HiSupFirst, fY_HiSupSecond)

            moPCD.Line(enuLineFlags.B, _
                                    fX2 - 3, fMidSupFirst - 3, fX2 + 3, fMidSupFirst + 3, _
                                    HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, _
                                    fX2 - 3, fMidSupSecond - 3, fX2 + 3, fMidSupSecond + 3, _
                                    HighLightColor(moPCD.BackColor))
        End If

        If mbTradingCushionActive Then
            'draw expanded actual cushion range
            moPCD.Line(enuLineFlags.B, _
                                    fX1 - 3, fY_LoAfterSupFirst - 3, fX1 + 3, fY_LoAfterSupFirst + 3, _
                                    HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, _
                                    fX1 - 3, fY_HiAfterSupFirst - 3, fX1 + 3, fY_HiAfterSupFirst + 3, _
                                    HighLightColor(moPCD.BackColor))
            'draw expanded cushion pivots
            fMidAfterSupFirst = CalculateY(fX1, fX2, fX2, fY_LoAfterSupFirst, fY_LoAfterSupSecond)
            fMidAfterSupSecond = CalculateY(fX1, fX2, fX2, fY_HiAfterSupFirst, fY_HiAfterSupSecond)

            moPCD.Line(enuLineFlags.B, _
                                    fX2 - 3, fMidAfterSupFirst - 3, fX2 + 3, fMidAfterSupFirst + 3, _
                                    HighLightColor(moPCD.BackColor))
            moPCD.Line(enuLineFlags.B, _
                                    fX2 - 3, fMidAfterSupSecond - 3, fX2 + 3, fMidAfterSupSecond + 3, _
                                    HighLightColor(moPCD.BackColor))
        End If

        ' The endpoint and mid handles are drawn after the cushion handles.
        moPCD.Line(enuLineFlags.B, _
                                fX1 - 3, fY1 - 3, fX1 + 3, fY1 + 3, _
                                OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, _
                                fXMid - 3, fYMid - 3, fXMid + 3, fYMid + 3, _
                                OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))
        moPCD.Line(enuLineFlags.B, _
                                fX2 - 3, fY2 - 3, fX2 + 3, fY2 + 3, _
                                OTUtility2016.modGraphUtils.HighLightColor(moPCD.BackColor))

        moPCD.LineStyle = lOldStyle
        moPCD.LineWidth = nOldWidth
        moPCD.DrawMode = nOldMode

    End Sub

    ''' <summary>
    ''' Returns the part of the drawing at device point (x, y). Handles are tested first, then line
    ''' bodies. When bBoxes is False, handles are skipped. The result stays enuSelectNone unless a
    ''' test succeeds, and every GoTo lblReturn just leaves with the value assigned so far.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        Dim fX_LoSupFirst As Single
        Dim fX_LoSupSecond As Single
        Dim fY_LimitFirst As Single
        Dim fY_LimitSecond As Single
        Dim fX1 As Single
        Dim fY1 As Single
        Dim fY_LoSupFirst As Single
        Dim fY_LoAfterSupFirst As Single
        Dim fY_LoSupSecond As Single
        Dim fY_LoAfterSupSecond As Single
        Dim fY_HiSupFirst As Single
        Dim fY_HiAfterSupFirst As Single
        Dim fY_HiSupSecond As Single
        Dim fY_HiAfterSupSecond As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim fXMid As Single
        Dim fYMid As Single
        Dim dateLastBarDate As Date
        Dim dLastClose As Double
        Dim nLastRec As Integer
        Dim nCalcRec As Integer

        DoSelection = enuSelect.enuSelectNone

        ' An unplaced line reports a mid-point hit anywhere, which lets MouseDown start placement
        ' from any click.
        If Not mbRealLine Then
            DoSelection = enuSelect.enuSelectPointMid
        Else
            ' Cushion prices and device positions are computed the same way as in Draw and
            ' DrawSelection, so the hit areas match what is on screen.
            Call GetLastBarInfo(moDP, nLastRec, dateLastBarDate, dLastClose)

            nCalcRec = CType(moDP, CNSDPBase).FindRecordByDate(Me.mdDateActivated)
            If nCalcRec < 0 Then nCalcRec = nLastRec

            fY_LoSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnFulcrumCushionUnit, mfY1, False) 'below support first
            fY_HiSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnFulcrumCushionUnit, mfY1, False) 'above support first

            fY_LoAfterSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnTradingCushionUnit, mfY1, False) 'below resistance first
            fY_HiAfterSupFirst = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnTradingCushionUnit, mfY1, False) 'above resistance first

            fY_LoSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnFulcrumCushionUnit, mfY2, False) 'below support second
            fY_HiSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfFulcrumCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnFulcrumCushionUnit, mfY2, False) 'above support second

            fY_LoAfterSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuBelowPriorFill, mnTradingCushionUnit, mfY2, False) 'below resistance second
            fY_HiAfterSupSecond = GetPriceFromOffset(moDP, nCalcRec, mnATRPeriods, Me.mfTradingCushion, _
                        IOrder.enuOffsetDirection.enuAbovePriorFill, mnTradingCushionUnit, mfY2, False) 'above resistance second

            fX1 = moPCD.XUserToDev(mfX1, mlScale)
            fY1 = moPCD.YUserToDev(mfY1, mlScale)
            fY_LoSupFirst = moPCD.YUserToDev(fY_LoSupFirst, mlScale)
            fY_HiSupFirst = moPCD.YUserToDev(fY_HiSupFirst, mlScale)
            fY_LoAfterSupFirst = moPCD.YUserToDev(fY_LoAfterSupFirst, mlScale)
            fY_HiAfterSupFirst = moPCD.YUserToDev(fY_HiAfterSupFirst, mlScale)

            fXMid = moPCD.XUserToDev(mfXMid, mlScale)
            fYMid = moPCD.YUserToDev(mfYMid, mlScale)

            fX2 = moPCD.XUserToDev(mfX2, mlScale)
            fY2 = moPCD.YUserToDev(mfY2, mlScale)
            fY_LoSupSecond = moPCD.YUserToDev(fY_LoSupSecond, mlScale)
            fY_HiSupSecond = moPCD.YUserToDev(fY_HiSupSecond, mlScale)
            fY_LoAfterSupSecond = moPCD.YUserToDev(fY_LoAfterSupSecond, mlScale)
            fY_HiAfterSupSecond = moPCD.YUserToDev(fY_HiAfterSupSecond, mlScale)

            'set limits
            fX_LoSupFirst = IIf(fX2 > fX1, fX1 - 3, fOri_X)
            fX_LoSupSecond = IIf(fX2 > fX1, fOri_X + fWidth, fX1 + 3)

            fY_LimitFirst = IIf(fY2 > fY1, fY_LoAfterSupFirst - 3, fOri_Y)
            fY_LimitSecond = IIf(fY2 > fY1, fOri_Y + fHeight, fY_HiAfterSupFirst + 3)

            ' Coarse rejection box: from 3 units left of point 1 to the right edge of the view
            ' when point 2 is right of point 1, otherwise from the left edge to 3 units right of
            ' point 1. Vertically, when Y2 is below Y1 in device space, the box runs from 3 units
            ' before the first trading cushion line to the bottom edge; otherwise it runs from the
            ' top edge to 3 units past the other trading cushion line.
            If (x < Math.Min(fX_LoSupFirst, fX_LoSupSecond)) Or (x > Math.Max(fX_LoSupFirst, fX_LoSupSecond)) Or _
                    (y < Math.Min(fY_LimitFirst, fY_LimitSecond)) Or (y > Math.Max(fY_LimitFirst, fY_LimitSecond)) Then
                GoTo lblReturn
            End If

            ' Handles are tested in a fixed priority: mid, point 1, point 2, fulcrum cushion ends,
            ' then trading cushion ends. Overlapping handles resolve to the earliest match.
            If bBoxes Then
                If Math.Abs(x - fXMid) <= 3 And Math.Abs(y - fYMid) <= 3 Then
                    DoSelection = enuSelect.enuSelectPointMid
                    GoTo lblReturn
                End If
                If Math.Abs(x - fX1) <= 3 And Math.Abs(y - fY1) <= 3 Then
                    DoSelection = enuSelect.enuSelectPoint1
                    GoTo lblReturn
                End If
                If Math.Abs(x - fX2) <= 3 And Math.Abs(y - fY2) <= 3 Then
                    DoSelection = enuSelect.enuSelectPoint2
                    GoTo lblReturn
                End If

                ' A cushion handle hit needs X within 3 of either endpoint and Y within 3 of
                ' either end of that cushion line, tested independently.
                If mbFulcrumCushionActive Then
                    If ((Math.Abs(x - fX1) <= 3 Or Math.Abs(x - fX2) <= 3) And _
                            (Math.Abs(y - fY_LoSupFirst) <= 3 Or Math.Abs(y - fY_LoSupSecond) <= 3)) Then
                        DoSelection = enuSelect.enuSelectFulcrumAbove
                        GoTo lblReturn
                    End If

                    If ((Math.Abs(x - fX1) <= 3 Or Math.Abs(x - fX2) <= 3) And _
                            (Math.Abs(y - fY_HiSupFirst) <= 3 Or Math.Abs(y - fY_HiSupSecond) <= 3)) Then
                        DoSelection = enuSelect.enuSelectFulcrumBelow
                        GoTo lblReturn
                    End If

                End If

                If mbTradingCushionActive Then
                    If ((Math.Abs(x - fX1) <= 3 Or Math.Abs(x - fX2) <= 3) And _
                            (Math.Abs(y - fY_LoAfterSupFirst) <= 3 Or Math.Abs(y - fY_LoAfterSupSecond) <= 3)) Then
                        DoSelection = enuSelect.enuSelectTradingAbove
                        GoTo lblReturn
                    End If

                    If ((Math.Abs(x - fX1) <= 3 Or Math.Abs(x - fX2) <= 3) And _
                            (Math.Abs(y - fY_HiAfterSupFirst) <= 3 Or Math.Abs(y - fY_HiAfterSupSecond) <= 3)) Then
                        DoSelection = enuSelect.enuSelectTradingBelow
                        GoTo lblReturn
                    End If
                End If
            End If

            ' Line bodies are tested with MID_BUFFER as tolerance: the fulcrum line first, which
            ' selects the whole drawing, then the fulcrum cushion lines, then the trading cushion
            ' lines.
            If PointOnLine(x, y, fX1, fY1, fX2, fY2, MID_BUFFER) Then
                DoSelection = enuSelect.enuSelectAll
                GoTo lblReturn
            Else
                If mbFulcrumCushionActive Then
                    If PointOnLine(x, y, fX1, fY_LoSupFirst, fX2, fY_LoSupSecond, MID_BUFFER) Then
                        DoSelection = enuSelect.enuSelectFulcrumAbove
                        GoTo lblReturn
                    End If


                    If PointOnLine(x, y, fX1, fY_HiSupFirst, fX2, fY_HiSupSecond, MID_BUFFER) Then
                        DoSelection = enuSelect.enuSelectFulcrumBelow
                        GoTo lblReturn
                    End If

                End If

                If mbTradingCushionActive Then
                    If PointOnLine(x, y, fX1, fY_LoAfterSupFirst, fX2, fY_LoAfterSupSecond, MID_BUFFER) Then
                        DoSelection = enuSelect.enuSelectTradingAbove
                    Else
                        If PointOnLine(x, y, fX1, fY_HiAfterSupFirst, fX2, fY_HiAfterSupSecond, MID_BUFFER) Then
                            DoSelection = enuSelect.enuSelectTradingBelow
                        Else
                            GoTo lblReturn
                        End If
                    End If
                Else
                    GoTo lblReturn
                End If
            End If
        End If

' Jump target for every early exit. DoSelection already holds the result to return.
lblReturn:

    End Function

    ''' <summary>
    ''' Draws one line from (fX1, fY1) to the X given by fExpiredTBO with the requested style and
    ''' width, then restores the picture's style and width. Expired lines are drawn gray unless
    ''' trade parameters are being edited.
    ''' </summary>
    Private Sub DrawFulcrumLine(fX1 As Single, fY1 As Single, fX2 As Single, fY2 As Single, _
            ByVal fExpiredTBO As Single, nStyle As enuLineStyle, nColor As Integer, nWidth As Short)
        If mbExpired And Not mbEditingTradeParams Then
            nColor = ReverseColor(System.Drawing.Color.Gray.ToArgb)
        End If

        Dim fX1_Dev As Single
        Dim fX2_Dev As Single
        Dim fY1_Dev As Single
        Dim fY2_Dev As Single
        ' Both ends are converted to device coordinates so the Y at fExpiredTBO can be
        ' interpolated in screen space.
        moPCD.PointUserToDev(fX1, fY1, fX1_Dev, fY1_Dev, False, mlScale)
        moPCD.PointUserToDev(fX2, fY2, fX2_Dev, fY2_Dev, False, mlScale)

        Dim fYInterpolation As Single
        Dim fExpired_Y As Single
        ' Only the X output of this conversion is used, as the device X of fExpiredTBO.
        ' fYInterpolation receives a value that is then discarded.
        moPCD.PointUserToDev(fExpiredTBO, 0.0F, fExpired_Y, fYInterpolation, False, mlScale)
        fExpired_Y = CalculateY(fX1_Dev, fX2_Dev, fExpired_Y, fY1_Dev, fY2_Dev)

        'convert back to userxy
        moPCD.PointDevToUser(0.0F, fExpired_Y, 0.0F, fY2, False, mlScale)

        Dim nOldStyle As enuLineStyle
        Dim nOldWidth As Short

        ' The caller's style and width are saved so each cushion line can use its own pen without
        ' affecting later drawing.
        nOldStyle = moPCD.LineStyle
        nOldWidth = moPCD.LineWidth

        moPCD.LineStyle = nStyle
        moPCD.LineWidth = nWidth
        moPCD.Line(enuLineFlags.B, fX1, fY1, fExpiredTBO, fY2, nColor)

        moPCD.LineStyle = nOldStyle
        moPCD.LineWidth = nOldWidth

    End Sub

    ''' <summary>
    ''' Uses the compression stored with the drawing, falling back to the data provider's current
    ''' compression when the stored value is 0. This keeps conversions tied to the timeframe the
    ''' line was drawn on.
    ''' </summary>
    Private Function ConvertDateToTBO(ByVal dDate As Date) As Single
        Dim nThisCompression As Short
        nThisCompression = IIf(moSettings.nCompression <> 0, _
            moSettings.nCompression, CType(moDP, CNSDPBase).Compression)

        ConvertDateToTBO = moDP.ConvertDateToTBO(dDate, moSettings.nPeriod, nThisCompression)

    End Function

    ''' <summary>
    ''' CInt rounds the TBO to the nearest whole value, with halves going to even, before
    ''' conversion. For example, 12.5 gives record 12 and 13.5 gives 14.
    ''' </summary>
    Private Function ConvertTBOToDate(ByVal fTBO As Single) As Date
        Dim nThisCompression As Short
        nThisCompression = IIf(moSettings.nCompression <> 0, _
            moSettings.nCompression, CType(moDP, CNSDPBase).Compression)

        ConvertTBOToDate = moDP.ConvertTBOToDate(CInt(fTBO), moSettings.nPeriod, nThisCompression)
    End Function

    ''' <summary>
    ''' Returns the last record index, date and close visible in the current global mode. The
    ''' outputs are left unchanged when the data provider is missing, has no records, or the mode is
    ''' not listed.
    ''' </summary>
    Private Sub GetLastBarInfo(ByVal oDP As CNSDPBase, ByRef nEndRec As Integer, ByRef dEndDate As Date, ByRef dLastClose As Double)
        If oDP Is Nothing Then Exit Sub
        If oDP.NumRec <= 0 Then Exit Sub

        Dim dLabMarketDate As Date

        Select Case goGlobals.Mode
            ' In live-style modes, the newest record is the last bar.
            Case enuMode.REAL_MODE, enuMode.AUDIT_MODE, enuMode.REVIEW_MODE
                nEndRec = oDP.NumRec - 1
                dEndDate = oDP.Date(nEndRec)
                dLastClose = oDP.Close(nEndRec)

            ' In lab and game modes, the simulated market date picks the last bar. nEndRec
            ' receives FindRecordByDate's result even when it is negative, but the date and close
            ' are only set when a record was found.
            Case enuMode.LAB_MODE
                dLabMarketDate = goGlobals.LabMarketDate
                nEndRec = oDP.FindRecordByDate(dLabMarketDate)
                If nEndRec >= 0 Then
                    dEndDate = oDP.Date(nEndRec)
                    dLastClose = oDP.Close(nEndRec)
                End If

            Case enuMode.GAME_MODE
                dLabMarketDate = goGlobals.GameMarketDate
                nEndRec = oDP.FindRecordByDate(dLabMarketDate)
                If nEndRec >= 0 Then
                    dEndDate = oDP.Date(nEndRec)
                    dLastClose = oDP.Close(nEndRec)
                End If

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Example: points (10,100) and (20,120) with fX3=15 give a slope of 2, an intercept of 80, and
    ''' a result of 110.
    ''' </summary>
    Private Function CalculateY(ByVal fX1 As Single, ByVal fX2 As Single, ByVal fX3 As Single, _
                            ByVal fY1 As Single, ByVal fY2 As Single) As Single
        'INPUT: 2 coordinates (fX1, fY1) and (fX2, fY2) on a straight line
        '       a third coordinate fX3
        'OUTPUT: fY3, the y coordinate corresponding to fX3 on the above line
        Dim Slope As Single
        Dim YIntercept As Single

        'calculates slope if not a vertical line
        If fX2 - fX1 <> 0 Then
            Slope = (fY2 - fY1) / (fX2 - fX1)
        End If

        ' When fX1 equals fX2, the slope stays 0, so the result is simply fY1 for any fX3.
        YIntercept = fY1 - Slope * fX1

        CalculateY = Slope * fX3 + YIntercept

    End Function

    ''' <summary>
    ''' Converts a cushion size into a price. The unit determines the price distance, and the
    ''' direction applies it to a base price. Pip and None skip the direction step and return the
    ''' offset itself.
    ''' </summary>
    Private Function GetPriceFromOffset(oDP As CNSDPBase, nCalcRec As Integer, nATRPeriods As Integer, _
            dOffset As Double, nDirection As IOrder.enuOffsetDirection, _
            nUnit As IOrder.enuOffsetUnit, dEntry As Double, _
            bRound As Boolean) As Double
        Dim dOffsetValue As Double
        Dim fATR As Single

        ' nATRPeriods is a by-value copy, so substituting the default here does not change the
        ' caller's field.
        If nATRPeriods <= 0 Then nATRPeriods = DEFAULT_ATR

        ' ATR and percent units read record nCalcRec-1, the bar before the calculation record. A
        ' 2% offset with that close at 50 gives a distance of 1. The distance is held in a Single,
        ' so Double precision is reduced.
        Select Case nUnit
            Case IOrder.enuOffsetUnit.enuOffsetUnitATR
                fATR = dOffset * oDP.ATREx(nCalcRec - 1, nATRPeriods)
            Case IOrder.enuOffsetUnit.enuOffsetUnitPercent
                fATR = (dOffset / 100) * oDP.Close(nCalcRec - 1)
            Case IOrder.enuOffsetUnit.enuOffsetUnitPoints
                fATR = dOffset
            ' For Pip and None, the raw offset is the result, so the cushion would be drawn at
            ' that absolute price rather than relative to the line.
            Case IOrder.enuOffsetUnit.enuOffsetUnitPip, IOrder.enuOffsetUnit.enuOffsetUnitNone
                dOffsetValue = dOffset
        End Select


        If nUnit <> IOrder.enuOffsetUnit.enuOffsetUnitPip And nUnit <> IOrder.enuOffsetUnit.enuOffsetUnitNone Then
            Select Case nDirection
                Case IOrder.enuOffsetDirection.enuAboveClose
                    dOffsetValue = oDP.Close(nCalcRec) + fATR
                Case IOrder.enuOffsetDirection.enuAboveHigh
                    dOffsetValue = oDP.High(nCalcRec) + fATR
                Case IOrder.enuOffsetDirection.enuBelowClose
                    dOffsetValue = oDP.Close(nCalcRec) - fATR
                Case IOrder.enuOffsetDirection.enuBelowLow
                    dOffsetValue = oDP.Low(nCalcRec) - fATR
                ' The prior-fill directions offset from dEntry, the line price passed in. Example
                ' in points: entry 100 with offset 3 gives 103 for enuBelowPriorFill and 97 for
                ' enuAbovePriorFill.
                Case IOrder.enuOffsetDirection.enuBelowPriorFill
                    dOffsetValue = dEntry + fATR
                Case IOrder.enuOffsetDirection.enuAbovePriorFill
                    dOffsetValue = dEntry - fATR
                Case IOrder.enuOffsetDirection.enuAboveClosePrior
                    dOffsetValue = oDP.Close(nCalcRec - 1) + fATR
                Case IOrder.enuOffsetDirection.enuAboveHighPrior
                    dOffsetValue = oDP.High(nCalcRec - 1) + fATR
                Case IOrder.enuOffsetDirection.enuBelowClosePrior
                    dOffsetValue = oDP.Close(nCalcRec - 1) - fATR
                Case IOrder.enuOffsetDirection.enuBelowLowPrior
                    dOffsetValue = oDP.Low(nCalcRec - 1) - fATR
                Case IOrder.enuOffsetDirection.enuAboveOpen
                    dOffsetValue = oDP.Open(nCalcRec) + fATR
                Case IOrder.enuOffsetDirection.enuBelowOpen
                    dOffsetValue = oDP.Open(nCalcRec) - fATR
            End Select

        End If

        ' All callers in this class pass False, so unrounded prices are used for drawing and hit
        ' testing.
        If bRound Then
            GetPriceFromOffset = RoundPrice(dOffsetValue, oDP.TickSize)
        Else
            GetPriceFromOffset = dOffsetValue
        End If

    End Function

    ''' <summary>
    ''' The inverse of GetPriceFromOffset. It finds the base price for the direction, then expresses
    ''' the distance from that base to dLevel in the given unit. For example, with enuBelowPriorFill
    ''' in points, entry 100 and level 103 give 3, which GetPriceFromOffset turns back into 103.
    ''' </summary>
    Private Function CalculateOffset(oDP As CNSDPBase, nRec As Integer, nDirection As IOrder.enuOffsetDirection, _
            nUnit As IOrder.enuOffsetUnit, nATRPeriods As Integer, dEntry As Double, dLevel As Double, _
            dTickSize As Double, bRoundToTick As Boolean) As Double
        Dim dBasis As Double

        Select Case nDirection
            Case IOrder.enuOffsetDirection.enuAboveClose
                dBasis = oDP.Close(nRec)
            Case IOrder.enuOffsetDirection.enuAboveHigh
                dBasis = oDP.High(nRec)
            Case IOrder.enuOffsetDirection.enuBelowClose
                dBasis = oDP.Close(nRec)
            Case IOrder.enuOffsetDirection.enuBelowLow
                dBasis = oDP.Low(nRec)
            Case IOrder.enuOffsetDirection.enuBelowPriorFill
                dBasis = dEntry
            Case IOrder.enuOffsetDirection.enuAbovePriorFill
                dBasis = dEntry
            Case IOrder.enuOffsetDirection.enuAboveClosePrior
                dBasis = oDP.Close(nRec - 1)
            Case IOrder.enuOffsetDirection.enuBelowClosePrior
                dBasis = oDP.Close(nRec - 1)
            Case IOrder.enuOffsetDirection.enuAboveHighPrior
                dBasis = oDP.High(nRec - 1)
            Case IOrder.enuOffsetDirection.enuBelowLowPrior
                dBasis = oDP.Low(nRec - 1)
            Case IOrder.enuOffsetDirection.enuBelowOpen
                dBasis = oDP.Open(nRec)
            Case IOrder.enuOffsetDirection.enuAboveOpen
                dBasis = oDP.Open(nRec)
        End Select

        ' Rounding to the tick is applied to both prices before measuring, so the distance is a
        ' whole number of ticks' difference.
        If bRoundToTick Then
            dBasis = RoundPrice(dBasis, dTickSize)
            dLevel = RoundPrice(dLevel, dTickSize)
        End If

        ' ATR uses the bar before nRec, like GetPriceFromOffset, so the two conversions agree. Pip
        ' and None return the level itself.
        Select Case nUnit
            Case IOrder.enuOffsetUnit.enuOffsetUnitATR
                CalculateOffset = CalculateATROffset(nDirection, oDP.ATREx(nRec - 1, nATRPeriods), dLevel, dBasis)
            Case IOrder.enuOffsetUnit.enuOffsetUnitPercent
                CalculateOffset = CalculatePercentOffset(nDirection, dLevel, dBasis)
            Case IOrder.enuOffsetUnit.enuOffsetUnitPoints
                CalculateOffset = CalculatePointsOffset(nDirection, dLevel, dBasis)
            Case IOrder.enuOffsetUnit.enuOffsetUnitPip, IOrder.enuOffsetUnit.enuOffsetUnitNone
                CalculateOffset = dLevel
        End Select

    End Function

    ''' <summary>
    ''' Divides the signed distance by the ATR. An ATR of 0 gives infinity or NaN rather than an
    ''' exception, because this is floating-point division. Example: basis 100, level 103, ATR 1.5
    ''' with enuBelowPriorFill gives 2.
    ''' </summary>
    Private Function CalculateATROffset(ByVal nDirection As IOrder.enuOffsetDirection, _
                ByVal dATR As Single, ByVal dLevel As Double, ByVal dBasis As Double) As Double

        Select Case nDirection
            Case IOrder.enuOffsetDirection.enuAboveClose
                CalculateATROffset = (dLevel - dBasis) / dATR
            Case IOrder.enuOffsetDirection.enuAboveClosePrior
                CalculateATROffset = (dLevel - dBasis) / dATR
            Case IOrder.enuOffsetDirection.enuAboveHigh
                CalculateATROffset = (dLevel - dBasis) / dATR
            Case IOrder.enuOffsetDirection.enuAboveHighPrior
                CalculateATROffset = (dLevel - dBasis) / dATR
            Case IOrder.enuOffsetDirection.enuBelowClose
                CalculateATROffset = (dBasis - dLevel) / dATR
            Case IOrder.enuOffsetDirection.enuBelowClosePrior
                CalculateATROffset = (dBasis - dLevel) / dATR
            Case IOrder.enuOffsetDirection.enuBelowLow
                CalculateATROffset = (dBasis - dLevel) / dATR
            Case IOrder.enuOffsetDirection.enuBelowLowPrior
                CalculateATROffset = (dBasis - dLevel) / dATR
            Case IOrder.enuOffsetDirection.enuBelowPriorFill
                CalculateATROffset = (dLevel - dBasis) / dATR
            Case IOrder.enuOffsetDirection.enuAbovePriorFill
                CalculateATROffset = (dBasis - dLevel) / dATR
            Case IOrder.enuOffsetDirection.enuBelowOpen
                CalculateATROffset = (dBasis - dLevel) / dATR
            Case IOrder.enuOffsetDirection.enuAboveOpen
                CalculateATROffset = (dLevel - dBasis) / dATR
        End Select

    End Function

    ''' <summary>
    ''' Distance as a percentage of the basis. Example: basis 100 and level 103 with enuAboveClose
    ''' give 3. A zero basis gives infinity or NaN.
    ''' </summary>
    Private Function CalculatePercentOffset(nDirection As IOrder.enuOffsetDirection, _
            dLevel As Double, dBasis As Double) As Double

        Select Case nDirection
            Case IOrder.enuOffsetDirection.enuAboveClose
                CalculatePercentOffset = (dLevel - dBasis) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuAboveClosePrior
                CalculatePercentOffset = (dLevel - dBasis) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuAboveHigh
                CalculatePercentOffset = (dLevel - dBasis) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuAboveHighPrior
                CalculatePercentOffset = (dLevel - dBasis) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuBelowClose
                CalculatePercentOffset = (dBasis - dLevel) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuBelowClosePrior
                CalculatePercentOffset = (dBasis - dLevel) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuBelowLow
                CalculatePercentOffset = (dBasis - dLevel) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuBelowLowPrior
                CalculatePercentOffset = (dBasis - dLevel) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuBelowPriorFill
                CalculatePercentOffset = (dLevel - dBasis) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuAbovePriorFill
                CalculatePercentOffset = (dBasis - dLevel) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuBelowOpen
                CalculatePercentOffset = (dBasis - dLevel) / dBasis * 100
            Case IOrder.enuOffsetDirection.enuAboveOpen
                CalculatePercentOffset = (dLevel - dBasis) / dBasis * 100
        End Select

    End Function

    ''' <summary>
    ''' Signed price difference. The sign convention per direction matches the ATR and percent
    ''' versions, so callers that take Math.Abs get the same size whichever side is dragged.
    ''' </summary>
    Private Function CalculatePointsOffset(ByVal nDirection As IOrder.enuOffsetDirection, ByVal dLevel As Double, ByVal dBasis As Double) As Double

        Select Case nDirection
            Case IOrder.enuOffsetDirection.enuAboveClose
                CalculatePointsOffset = dLevel - dBasis
            Case IOrder.enuOffsetDirection.enuAboveClosePrior
                CalculatePointsOffset = dLevel - dBasis
            Case IOrder.enuOffsetDirection.enuAboveHigh
                CalculatePointsOffset = dLevel - dBasis
            Case IOrder.enuOffsetDirection.enuAboveHighPrior
                CalculatePointsOffset = dLevel - dBasis
            Case IOrder.enuOffsetDirection.enuBelowClose
                CalculatePointsOffset = dBasis - dLevel
            Case IOrder.enuOffsetDirection.enuBelowClosePrior
                CalculatePointsOffset = dBasis - dLevel
            Case IOrder.enuOffsetDirection.enuBelowLow
                CalculatePointsOffset = dBasis - dLevel
            Case IOrder.enuOffsetDirection.enuBelowLowPrior
                CalculatePointsOffset = dBasis - dLevel
            Case IOrder.enuOffsetDirection.enuBelowPriorFill
                CalculatePointsOffset = dLevel - dBasis
            Case IOrder.enuOffsetDirection.enuAbovePriorFill
                CalculatePointsOffset = dBasis - dLevel
            Case IOrder.enuOffsetDirection.enuBelowOpen
                CalculatePointsOffset = dBasis - dLevel
            Case IOrder.enuOffsetDirection.enuAboveOpen
                CalculatePointsOffset = dLevel - dBasis
        End Select

    End Function

    ''' <summary>
    ''' Snaps a price to the nearest multiple of the tick size. A zero price or a tick size of zero
    ''' or less is returned unchanged.
    ''' </summary>
    Private Function RoundPrice(ByVal dLevel As Double, ByVal dTickSize As Double) As Double
        Dim nDecimals As Integer

        If dLevel = 0 Then
            RoundPrice = dLevel
            Exit Function
        ElseIf dTickSize <= 0 Then
            RoundPrice = dLevel
            Exit Function
        End If


        ' The decimal count is the length of the tick's text after the point. Example: tick 0.25
        ' gives 2 decimals, and 101.37/0.25=405.48 converts to 405, giving 101.25. For a tick with
        ' no point, such as 1, IndexOf returns -1, so the whole text's length is used.
        nDecimals = dTickSize.ToString.Substring(dTickSize.ToString.IndexOf(".") + 1).Length
        RoundPrice = Math.Round(CLng(dLevel / dTickSize) * dTickSize, nDecimals)

    End Function
End Class
