' Draws and edits a Fibonacci retracement object on a chart. The object has two anchor points in
' bar-offset and price units, plus up to ten horizontal level lines placed between or beyond them
' by per-level ratios. While the object is live the anchors sit in mfX1/mfY1/mfX2/mfY2. When it is
' saved they are kept as dates and prices in a CDrawSettingsFibonacciRetracements object, and
' Initialize and SetSettings turn those dates back into bar offsets. The host calls Draw to render
' and MouseDown, MouseMove and MouseUp to create or drag the object through the hit test in
' DoSelection; finished edits and some property changes are reported to the picture through
' GraphChange. IsOutdated checks a saved object against a date and price window and, in one case,
' rewrites its dates.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports System.Runtime.InteropServices

Imports OTUtility2016

''' <summary>
''' ComClass exposes the class to COM with fixed class and interface ids.
''' </summary>
<ComClass("80913E81-CBAE-4D99-A210-8BF6454FAAC6", "201732C7-20AF-45C6-BCA9-D36358951638")>
Public Class CDrawFibonacciRetracements
    Inherits CGraphBase

#Region "Variables"

    ''' <summary>
    ''' Picture surface given to Initialize. All drawing, coordinate conversion and GraphChange
    ''' notification go through it, and Draw, Delete and the mouse handlers return early while it or
    ''' the data provider is Nothing.
    ''' </summary>
    Dim moPCD As IOTPicture

    ''' <summary>
    ''' Texture id passed to InitTexture and then to Texture when Draw paints the alert icon.
    ''' </summary>
    Private mlAlertTexture As Integer

    ''' <summary>
    ''' True once the anchors exist, either from the first left click in MouseDown or restored from
    ''' settings. While False, DoSelection reports a hit on point 2 anywhere, so the first drag
    ''' pulls out the second anchor.
    ''' </summary>
    Dim mbRealLine As Boolean
    ''' <summary>
    ''' True while a left-button drag is under way. It gates MouseMove and MouseUp and picks the pen
    ''' mode in Draw and DrawSelection.
    ''' </summary>
    Dim mbMouseIn As Boolean

    ''' <summary>
    ''' Which handle the current drag holds, taken from DoSelection at MouseDown. MouseMove applies
    ''' the mouse delta according to it, and MouseUp resets it to none.
    ''' </summary>
    Private mnSelect As enuSelect
    ''' <summary>
    ''' Selection flag read by Selected, IsEmpty and Draw; only the Selected setter changes it.
    ''' </summary>
    Private mbSelected As Boolean

    'For undo.
    Dim mfX1 As Single

    ''' <summary>
    ''' Anchors in user units: x is the bar offset produced by ConvertDateToTBO and y is the price.
    ''' Point 1 is mfX1/mfY1 and point 2 is mfX2/mfY2.
    ''' </summary>
    Dim mfX2 As Single
    Dim mfY1 As Single
    Dim mfY2 As Single

    'Undo variables.
    Dim mfX1Orig As Single

    ''' <summary>
    ''' Snapshot of both anchors and the width, taken at a left MouseDown. MouseUp compares the
    ''' current values with it to decide whether to notify the picture.
    ''' </summary>
    Dim mfX2Orig As Single
    Dim mfY1Orig As Single
    Dim mfY2Orig As Single
    Dim mfWidthOrig As Single

    'Last X and Y coordinates.
    Dim mfX As Single
    ''' <summary>
    ''' Last mouse position in user units, set at MouseDown and after each MouseMove, so each move
    ''' applies only the delta since the previous event.
    ''' </summary>
    Dim mfY As Single

    'Last Ori_X and Ori_Y values.
    Dim mfOri_X As Single
    ''' <summary>
    ''' Viewport origin and size from the last Draw or MouseDown, reused by the mouse handlers when
    ''' they call Draw themselves.
    ''' </summary>
    Dim mfOri_Y As Single
    Dim mfWidth As Single
    Dim mfHeight As Single

    ''' <summary>
    ''' Persisted state: styling, the three level tables, alert options, timeframe, and the anchors
    ''' as dates and prices.
    ''' </summary>
    Dim moSettings As New CDrawSettingsFibonacciRetracements

#End Region

    ''' <summary>
    ''' Both values are accepted as property ids by GetProperties and SetProperties, and both read
    ''' or write the same nScaleType field.
    ''' </summary>
    Public Enum enuScaleType
        enuScaleTypeAbsValue = 11
        enuScaleTypePercentage = 12
    End Enum

    ''' <summary>
    ''' Property ids for this drawing. Each per-level block holds ten ids in line order, so an id
    ''' maps to an array index by subtracting the block start: enuValueLine3 = 68 gives 68 - 66 = 2,
    ''' which is afLevelValue(2).
    ''' </summary>
    Public Enum enuFibonacciRetracementsProp
        enuExtendLines = 50
        enuWidth = 51
        enuAlertLine = 52
        enuAlertAutoCalc = 53
        enuAlertAbove = 54
        enuSubtype = 55
        enuEnabledLine1 = 56
        enuEnabledLine2 = 57
        enuEnabledLine3 = 58
        enuEnabledLine4 = 59
        enuEnabledLine5 = 60
        enuEnabledLine6 = 61
        enuEnabledLine7 = 62
        enuEnabledLine8 = 63
        enuEnabledLine9 = 64
        enuEnabledLine10 = 65
        enuValueLine1 = 66
        enuValueLine2 = 67
        enuValueLine3 = 68
        enuValueLine4 = 69
        enuValueLine5 = 70
        enuValueLine6 = 71
        enuValueLine7 = 72
        enuValueLine8 = 73
        enuValueLine9 = 74
        enuValueLine10 = 75
        enuColorLine1 = 76
        enuColorLine2 = 77
        enuColorLine3 = 78
        enuColorLine4 = 79
        enuColorLine5 = 80
        enuColorLine6 = 81
        enuColorLine7 = 82
        enuColorLine8 = 83
        enuColorLine9 = 84
        enuColorLine10 = 85
        enuDrawBaseLine = 86
        enuPriceLabels = 87
    End Enum

    ''' <summary>
    ''' Hit-test results of DoSelection. Width1 and Width2 are the right-hand handles on the rows of
    ''' point 1 and point 2, and they exist only when lines are not extended.
    ''' </summary>
    Private Enum enuSelect
        enuSelectNone = 0
        enuSelectPoint1 = enuSelectNone + 1
        enuSelectPoint2
        enuSelectWidth1
        enuSelectWidth2
        enuSelectAll
    End Enum

#Region "IGraphBase Properties"

    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sNativeInfo As String = String.Empty

            ' The When filter runs FilterNativeException, which also fills sNativeInfo for the
            ' log. If it returns False, the exception is not caught here and propagates to the
            ' caller; every handler below follows the same pattern.
            Try
                Dim sName As String = "CDrawFibonacciRetracements: "
                ' The symbol is appended only when a data provider is attached, giving
                ' "CDrawFibonacciRetracements: " followed by the symbol; otherwise the prefix
                ' stands alone.
                If Not moDP Is Nothing Then sName = sName & moDP.Symbol
                Name = sName

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Maps a property id to its backing value and returns Nothing for any id it does not handle.
    ''' Select Case takes the first Case that matches, so the order of the cases decides the result
    ''' if two enum members share a value.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropId As Short) As Object
        Dim sNativeInfo As String = String.Empty

        Try
            'Functional properties.
            Select Case nPropId
                Case enuFibonacciRetracementsProp.enuExtendLines
                    GetProperties = moSettings.bExtendLines
                Case enuFibonacciRetracementsProp.enuWidth
                    GetProperties = moSettings.fWidth
                Case enuFibonacciRetracementsProp.enuEnabledLine1
                    ' Level flags, ratios and colors are zero-based arrays, so line N reads index
                    ' N - 1 in each of the three blocks.
                    GetProperties = moSettings.abDrawLevel(0)
                Case enuFibonacciRetracementsProp.enuEnabledLine2
                    GetProperties = moSettings.abDrawLevel(1)
                Case enuFibonacciRetracementsProp.enuEnabledLine3
                    GetProperties = moSettings.abDrawLevel(2)
                Case enuFibonacciRetracementsProp.enuEnabledLine4
                    GetProperties = moSettings.abDrawLevel(3)
                Case enuFibonacciRetracementsProp.enuEnabledLine5
                    GetProperties = moSettings.abDrawLevel(4)
                Case enuFibonacciRetracementsProp.enuEnabledLine6
                    GetProperties = moSettings.abDrawLevel(5)
                Case enuFibonacciRetracementsProp.enuEnabledLine7
                    GetProperties = moSettings.abDrawLevel(6)
                Case enuFibonacciRetracementsProp.enuEnabledLine8
                    GetProperties = moSettings.abDrawLevel(7)
                Case enuFibonacciRetracementsProp.enuEnabledLine9
                    GetProperties = moSettings.abDrawLevel(8)
                Case enuFibonacciRetracementsProp.enuEnabledLine10
                    GetProperties = moSettings.abDrawLevel(9)
                Case enuFibonacciRetracementsProp.enuValueLine1
                    GetProperties = moSettings.afLevelValue(0)
                Case enuFibonacciRetracementsProp.enuValueLine2
                    GetProperties = moSettings.afLevelValue(1)
                Case enuFibonacciRetracementsProp.enuValueLine3
                    GetProperties = moSettings.afLevelValue(2)
                Case enuFibonacciRetracementsProp.enuValueLine4
                    GetProperties = moSettings.afLevelValue(3)
                Case enuFibonacciRetracementsProp.enuValueLine5
                    GetProperties = moSettings.afLevelValue(4)
                Case enuFibonacciRetracementsProp.enuValueLine6
                    GetProperties = moSettings.afLevelValue(5)
                Case enuFibonacciRetracementsProp.enuValueLine7
                    GetProperties = moSettings.afLevelValue(6)
                Case enuFibonacciRetracementsProp.enuValueLine8
                    GetProperties = moSettings.afLevelValue(7)
                Case enuFibonacciRetracementsProp.enuValueLine9
                    GetProperties = moSettings.afLevelValue(8)
                Case enuFibonacciRetracementsProp.enuValueLine10
                    GetProperties = moSettings.afLevelValue(9)
                Case enuFibonacciRetracementsProp.enuColorLine1
                    GetProperties = moSettings.alLevelColor(0)
                Case enuFibonacciRetracementsProp.enuColorLine2
                    GetProperties = moSettings.alLevelColor(1)
                Case enuFibonacciRetracementsProp.enuColorLine3
                    GetProperties = moSettings.alLevelColor(2)
                Case enuFibonacciRetracementsProp.enuColorLine4
                    GetProperties = moSettings.alLevelColor(3)
                Case enuFibonacciRetracementsProp.enuColorLine5
                    GetProperties = moSettings.alLevelColor(4)
                Case enuFibonacciRetracementsProp.enuColorLine6
                    GetProperties = moSettings.alLevelColor(5)
                Case enuFibonacciRetracementsProp.enuColorLine7
                    GetProperties = moSettings.alLevelColor(6)
                Case enuFibonacciRetracementsProp.enuColorLine8
                    GetProperties = moSettings.alLevelColor(7)
                Case enuFibonacciRetracementsProp.enuColorLine9
                    GetProperties = moSettings.alLevelColor(8)
                Case enuFibonacciRetracementsProp.enuColorLine10
                    GetProperties = moSettings.alLevelColor(9)
                Case enuFibonacciRetracementsProp.enuAlertLine
                    GetProperties = moSettings.nAlertLine
                Case enuFibonacciRetracementsProp.enuAlertAutoCalc
                    GetProperties = moSettings.bAutoCalcAlert
                Case enuFibonacciRetracementsProp.enuAlertAbove
                    GetProperties = moSettings.bAlertAbove
                Case enuFibonacciRetracementsProp.enuSubtype

                    GetProperties = moSettings.nSubType
                ' The scale type is returned for either scale-type id, whichever one is asked for.
                Case enuScaleType.enuScaleTypeAbsValue, enuScaleType.enuScaleTypePercentage
                    GetProperties = moSettings.nScaleType
                Case enuFibonacciRetracementsProp.enuDrawBaseLine
                    GetProperties = moSettings.bDrawVerticalLine
                Case enuFibonacciRetracementsProp.enuPriceLabels
                    GetProperties = moSettings.bPriceLabels

                Case enuTrendlineProp.enuLinePropStyle
                    GetProperties = moSettings.lLineStyle
                Case enuTrendlineProp.enuLinePropWidth
                    GetProperties = moSettings.lLineWidth
                Case enuTrendlineProp.enuLinePropColor
                    GetProperties = moSettings.lColor
                Case enuTrendlineProp.enuLinePropTag
                    GetProperties = moSettings.lTag

                ' Dates are computed on demand from the live bar offsets using the stored
                ' timeframe and the across-timeframes flag. Without a data provider, the current
                ' time is returned instead.
                Case enuTrendlineProp.enuLinePropDate1
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now()
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        GetProperties = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    Else
                        GetProperties = Now()
                    End If
                ' Prices come straight from the live anchors, not from the copies stored in
                ' moSettings.
                Case enuTrendlineProp.enuLinePropPrice1
                    GetProperties = mfY1
                Case enuTrendlineProp.enuLinePropPrice2
                    GetProperties = mfY2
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

                Case enuTrendlineProp.enuLinePropAlert
                    GetProperties = moSettings.bAlert

                Case enuTrendlineProp.enuLinePropAlertEnabled
                    GetProperties = moSettings.bAlertEnabled

                Case Else
                    'Default: invalid.
                    GetProperties = Nothing

            End Select

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Writes a property from a loosely typed value; with Option Strict Off each assignment
    ''' converts Value to the field's type. Unknown ids fall into the empty Case Else and change
    ''' nothing. A change to the alert flag, or any write of the across-timeframes flag, is reported
    ''' to the picture after the Select.
    ''' </summary>
    Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
        Dim sNativeInfo As String = String.Empty

        Dim bNeedNotify As Boolean

        Try
            'Functional properties.
            Select Case nPropID
                Case enuTrendlineProp.enuLinePropStyle
                    moSettings.lLineStyle = Value
                Case enuTrendlineProp.enuLinePropWidth
                    moSettings.lLineWidth = Value
                Case enuTrendlineProp.enuLinePropColor
                    moSettings.lColor = Value
                Case enuTrendlineProp.enuLinePropTag
                    moSettings.lTag = Value

                ' Date writes are dropped while no data provider is attached, because the
                ' conversion to a bar offset needs one.
                Case enuTrendlineProp.enuLinePropDate1
                    If Not moDP Is Nothing Then
                        mfX1 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropDate2
                    If Not moDP Is Nothing Then
                        mfX2 = ConvertDateToTBO(CDate(Value), moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    End If
                Case enuTrendlineProp.enuLinePropPrice1
                    mfY1 = Value
                Case enuTrendlineProp.enuLinePropPrice2
                    mfY2 = Value

                Case enuFibonacciRetracementsProp.enuExtendLines
                    moSettings.bExtendLines = Value
                Case enuFibonacciRetracementsProp.enuWidth
                    moSettings.fWidth = Value
                Case enuGraphProp.enuGraphPropChartZone
                    moSettings.nChartZone = Value

                Case enuGraphProp.enuGraphPropDataPeriod
                    moSettings.nPeriod = Value

                Case enuGraphProp.enuGraphPropDataCompression
                    moSettings.nCompression = Value

                Case enuGraphProp.enuGraphTPExchange
                    moSettings.sTPExchange = Value
                Case enuTrendlineProp.enuLinePropAlert
                    ' Compared before the write, so notification happens only when the alert flag
                    ' actually flips; writing True over True does not notify.
                    bNeedNotify = (moSettings.bAlert <> CBool(Value))
                    moSettings.bAlert = Value

                Case enuTrendlineProp.enuLinePropAlertEnabled
                    moSettings.bAlertEnabled = Value
                Case enuFibonacciRetracementsProp.enuAlertLine
                    moSettings.nAlertLine = Value

                Case enuFibonacciRetracementsProp.enuAlertAutoCalc
                    moSettings.bAutoCalcAlert = Value
                Case enuFibonacciRetracementsProp.enuAlertAbove
                    moSettings.bAlertAbove = Value
                Case enuFibonacciRetracementsProp.enuSubtype
                    moSettings.nSubType = Value
                    ' The eighths subtype fixes the division count at 8. Other subtypes leave
                    ' nDivideBy as it was.
                    If moSettings.nSubType = enuGraphType.enuGraphTypeEights Then
                        moSettings.nDivideBy = 8
                    End If

                Case enuScaleType.enuScaleTypeAbsValue, enuScaleType.enuScaleTypePercentage
                    moSettings.nScaleType = Value

                Case enuGraphProp.enuGraphPropShowAcrossAllTimeframes
                    moSettings.bShowAcrossTimeframes = Value
                    ' Always notifies, even when the new value equals the old one.
                    bNeedNotify = True
                Case enuFibonacciRetracementsProp.enuEnabledLine1
                    moSettings.abDrawLevel(0) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine2
                    moSettings.abDrawLevel(1) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine3
                    moSettings.abDrawLevel(2) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine4
                    moSettings.abDrawLevel(3) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine5
                    moSettings.abDrawLevel(4) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine6
                    moSettings.abDrawLevel(5) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine7
                    moSettings.abDrawLevel(6) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine8
                    moSettings.abDrawLevel(7) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine9
                    moSettings.abDrawLevel(8) = Value

                Case enuFibonacciRetracementsProp.enuEnabledLine10
                    moSettings.abDrawLevel(9) = Value

                Case enuFibonacciRetracementsProp.enuValueLine1
                    moSettings.afLevelValue(0) = Value

                Case enuFibonacciRetracementsProp.enuValueLine2
                    moSettings.afLevelValue(1) = Value

                Case enuFibonacciRetracementsProp.enuValueLine3
                    moSettings.afLevelValue(2) = Value

                Case enuFibonacciRetracementsProp.enuValueLine4
                    moSettings.afLevelValue(3) = Value

                Case enuFibonacciRetracementsProp.enuValueLine5
                    moSettings.afLevelValue(4) = Value

                Case enuFibonacciRetracementsProp.enuValueLine6
                    moSettings.afLevelValue(5) = Value

                Case enuFibonacciRetracementsProp.enuValueLine7
                    moSettings.afLevelValue(6) = Value

                Case enuFibonacciRetracementsProp.enuValueLine8
                    moSettings.afLevelValue(7) = Value

                Case enuFibonacciRetracementsProp.enuValueLine9
                    moSettings.afLevelValue(8) = Value

                Case enuFibonacciRetracementsProp.enuValueLine10
                    moSettings.afLevelValue(9) = Value

                Case enuFibonacciRetracementsProp.enuColorLine1
                    moSettings.alLevelColor(0) = Value

                Case enuFibonacciRetracementsProp.enuColorLine2
                    moSettings.alLevelColor(1) = Value

                Case enuFibonacciRetracementsProp.enuColorLine3
                    moSettings.alLevelColor(2) = Value

                Case enuFibonacciRetracementsProp.enuColorLine4
                    moSettings.alLevelColor(3) = Value

                Case enuFibonacciRetracementsProp.enuColorLine5
                    moSettings.alLevelColor(4) = Value

                Case enuFibonacciRetracementsProp.enuColorLine6
                    moSettings.alLevelColor(5) = Value

                Case enuFibonacciRetracementsProp.enuColorLine7
                    moSettings.alLevelColor(6) = Value

                Case enuFibonacciRetracementsProp.enuColorLine8
                    moSettings.alLevelColor(7) = Value

                Case enuFibonacciRetracementsProp.enuColorLine9
                    moSettings.alLevelColor(8) = Value

                Case enuFibonacciRetracementsProp.enuColorLine10
                    moSettings.alLevelColor(9) = Value

                Case enuFibonacciRetracementsProp.enuDrawBaseLine
                    moSettings.bDrawVerticalLine = Value
                Case enuFibonacciRetracementsProp.enuPriceLabels
                    moSettings.bPriceLabels = Value
                Case Else

            End Select

            ' bNeedNotify stays False for every other id, so plain styling and level changes do
            ' not call GraphChange here.
            If bNeedNotify And Not moPCD Is Nothing Then
                moPCD.GraphChange(Me)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    Public Overrides Function GetTag() As Object
        Dim sNativeInfo As String = String.Empty

        Try
            GetTag = moSettings.lTag

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    Public Overrides Sub SetTag(ByVal Value As Object)
        Dim sNativeInfo As String = String.Empty

        Try
            moSettings.lTag = Value

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' The reported graph type is the stored subtype, so it follows enuSubtype writes.
    ''' </summary>
    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Type = moSettings.nSubType

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
    End Property

    Public Overrides Property Selected() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                ' Reads mbSelected, the same flag the setter writes and Draw uses for the
                ' selection boxes.
                Selected = mbSelected

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
        Set(ByVal Value As Boolean)
            ' Only a real change of state calls DrawSelection; setting the same value again draws
            ' nothing.
            Dim nVar As Boolean

            nVar = (mbSelected <> Value)

            mbSelected = Value
            If nVar Then
                DrawSelection()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Serializes the settings, returning Nothing when IsEmpty holds so an empty object produces no
    ''' data.
    ''' </summary>
    Public Overrides Function GetSettings() As Byte()
        Dim sNativeInfo As String = String.Empty

        Try
            If IsEmpty Then
                GetSettings = Nothing
                Exit Function
            End If

            If Not moDP Is Nothing Then
                ' Dates are refreshed only when the provider's periodicity and compression equal
                ' the ones stored with the drawing. Otherwise the dates already held in moSettings
                ' are written unchanged.
                If (moDP.Periodicity = moSettings.nPeriod) AndAlso (moDP.Compression = moSettings.nCompression) Then
                    moSettings.dX1 = ConvertTBOToDate(mfX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    moSettings.dX2 = ConvertTBOToDate(mfX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                End If

                ' Prices are copied whenever a provider is attached, independent of the timeframe
                ' check above.
                moSettings.fY1 = mfY1
                moSettings.fY2 = mfY2
            End If

            moSettings.nRealLine = mbRealLine

            GetSettings = moSettings.WriteToBinary()

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Loads a saved blob. When it describes a placed line, a provider is attached and both dates
    ''' are set, the bar offsets and prices are rebuilt from it; otherwise the live anchors keep
    ''' their previous values.
    ''' </summary>
    Public Overrides Sub SetSettings(ByVal Value As Byte())
        Dim sNativeInfo As String = String.Empty

        Try
            moSettings.LoadFromBinary(Value)

            mbRealLine = moSettings.nRealLine

            ' Date.FromOADate(0) is the OLE Automation zero date; either stored date equal to it
            ' counts as unset here and in Initialize.
            If (mbRealLine) And (Not moDP Is Nothing) And (Not moSettings.dX1 = Date.FromOADate(0)) And (Not moSettings.dX2 = Date.FromOADate(0)) Then
                mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)

                mfY1 = moSettings.fY1
                mfY2 = moSettings.fY2
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Empty when the division count is 0. It is also empty when a provider is attached, the object
    ''' is not selected, and either x is at or below 0 or both anchors coincide. Example: x1 = x2 =
    ''' 15 with y1 = y2 = 1.2 is empty; x1 = 15 and x2 = 20 with equal prices is not.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                IsEmpty = ((moSettings.nDivideBy = 0) Or ((Not moDP Is Nothing) And (Not mbSelected) And ((mfX1 <= 0) Or (mfX2 <= 0) Or ((mfX1 = mfX2) And (mfY1 = mfY2)))))

            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try

        End Get
    End Property

#End Region

#Region "IGraphBase Functions"

    ''' <summary>
    ''' Binds the picture and data provider. A new, unplaced object takes defaults for its subtype
    ''' from the picture and adopts the provider's timeframe and exchange. A placed object converts
    ''' its stored dates back to bar offsets. moPCD is stored even when the provider is Nothing and
    ''' the method returns early.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As DrasaDex.IOTPicture, ByVal oGraphManager As DrasaDex.IOTGraphManager, ByVal oDP As DrasaDex.COTDPBase)
        Dim sNativeInfo As String = String.Empty

        Dim abySettings As Object

        Try
            moDP = oDP

            moPCD = oPicture

            If moDP Is Nothing Then
                Exit Sub
            End If

            If Not mbRealLine Then

                ' Without a default blob from the picture, only the line color and extended lines
                ' are set here; every other field keeps the value
                ' CDrawSettingsFibonacciRetracements starts with.
                If moPCD.GetDefaultSettings(moSettings.nSubType, abySettings) Then
                    SetDefaultSettings(abySettings)
                Else
                    moSettings.lColor = moPCD.Palette(enuPCDPalette.enuPalGraphLine)
                    moSettings.bExtendLines = True
                End If

                ' Runs after the defaults, so periodicity, compression and exchange always come
                ' from the provider for a new object.
                moSettings.nPeriod = oDP.Periodicity
                moSettings.nCompression = moDP.Compression
                moSettings.sTPExchange = moDP.TradePeriodPC.Exchange

            Else
                ' A placed object lacking either date cannot be positioned, so it drops back to
                ' the unplaced state and the next left click starts it again.
                If (moSettings.dX1 <> Date.FromOADate(0)) And (moSettings.dX2 <> Date.FromOADate(0)) Then
                    mfX1 = ConvertDateToTBO(moSettings.dX1, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)
                    mfX2 = ConvertDateToTBO(moSettings.dX2, moDP, moSettings.bShowAcrossTimeframes, moSettings.nPeriod, moSettings.nCompression)

                    mfY1 = moSettings.fY1
                    mfY2 = moSettings.fY2
                Else
                    mbRealLine = False
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the hit test with bBoxes False, so the anchor-box rule is skipped and only the diagonal
    ''' and level rows count. Returns True on a hit, and False when nothing is attached.
    ''' </summary>
    Public Overrides Function Delete(ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If (moPCD Is Nothing) Or (moDP Is Nothing) Then Exit Function

            Delete = (DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight, False) <> enuSelect.enuSelectNone)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Renders the object in the given viewport. Each level's price comes from its ratio applied to
    ''' the span from point 2 to point 1, and each level line starts where that price crosses the
    ''' diagonal between the anchors. The pen mode and line settings are changed on the picture and
    ''' the draw mode is restored at the end.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim sNativeInfo As String = String.Empty

        Dim fHigh As Single
        Dim fLow As Single
        Dim fRight As Single

        Dim fX As Single
        Dim fY As Single

        Dim fHighX As Single
        Dim fLowX As Single
        Dim l As Integer
        Dim lMode As enuPCDDrawMode

        Dim fSegment As Single
        Dim nLevel As Integer
        Dim fDeltaY As Single
        Dim fDeltaX As Single
        Dim fDiffY As Single

        Dim fLevelY As Single
        Dim fLevelX As Single
        Dim fLevelX2 As Single

        Dim fAlertLineX As Single
        Dim fAlertLineY As Single
        Dim bThereIsAnAlert As Boolean

        Try
            If (moPCD Is Nothing) Or (moDP Is Nothing) Then
                Exit Sub
            End If

            ' Kept so MouseMove and MouseUp can redraw in the same viewport without the host
            ' passing it again.
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            ' Selection boxes are drawn before the early exit below, so a selected object with
            ' equal prices still shows its handles.
            If mbSelected Then
                DrawSelection()
            End If

            ' With equal prices the level spacing is zero, and with no divisions there is nothing
            ' to draw. The draw mode has not been touched yet, so returning here needs no restore.
            If mfY1 = mfY2 Or (moSettings.nDivideBy = 0) Then
                Exit Sub
            End If

            lMode = moPCD.DrawMode
            moPCD.DrawScale = mlScale
            Dim lStyle As enuPCDDrawMode
            ' Copy pen while dragging, not-copy pen otherwise; DrawSelection uses the same rule.
            lStyle = CInt(IIf(mbMouseIn, enuPCDDrawMode.enuDrawCopyPen, enuPCDDrawMode.enuDrawNotCopyPen))
            moPCD.ForeColor = moSettings.lColor
            moPCD.DrawMode = lStyle
            moPCD.LineStyle = moSettings.lLineStyle
            moPCD.LineWidth = moSettings.lLineWidth
            ' Right edge of the viewport in bar units, where extended level lines end.
            fRight = moPCD.XDevToUser(fOri_X + fWidth, mlScale)

            l = moSettings.lColor And &HFFFFFF
            l = Not (l) And &HFFFFFF

            If moSettings.bDrawVerticalLine Then
                moPCD.Line(0, mfX1, mfY1, mfX2, mfY2, moSettings.lColor)
            End If

            ' fHigh and fLow start at the anchor prices and are widened by any level beyond them,
            ' so the base line drawn later spans every enabled level.
            If mfY1 > mfY2 Then
                fHigh = mfY1
                fLow = mfY2
                fHighX = mfX1
                fLowX = mfX2
            Else
                fHigh = mfY2
                fLow = mfY1
                fHighX = mfX2
                fLowX = mfX1
            End If

            If Not (System.Math.Abs(mfY2 - mfY1) = 0) Then
                fDeltaY = mfY2 - mfY1
                fDeltaX = mfX2 - mfX1

                fDiffY = mfY2 - mfY1
                For nLevel = 0 To 9
                    If moSettings.abDrawLevel(nLevel) = True Then
                        ' Ratio 0 lands on mfY2 and ratio 1 on mfY1. Example with mfX1 = 10, mfY1
                        ' = 100, mfX2 = 20, mfY2 = 200 and ratio 0.382: fLevelY = 200 - 0.382 *
                        ' 100 = 161.8, then fSegment = 10 * (161.8 - 200) / 100 = -3.82, so the
                        ' level starts at x = 16.18 on the diagonal.
                        fLevelY = mfY2 - moSettings.afLevelValue(nLevel) * fDeltaY
                        fSegment = fDeltaX * (fLevelY - mfY2) / fDiffY
                        fLevelX = mfX2 + fSegment
                        ' Extended lines run to the viewport edge. Otherwise they stop fWidth bars
                        ' past the rightmost anchor, clipped to the edge; anchors at 10 and 20
                        ' with fWidth 5 end at min(25, fRight).
                        fLevelX2 = IIf(moSettings.bExtendLines, fRight, Math.Min((Math.Max(mfX1, mfX2) + moSettings.fWidth), fRight))
                        ' Ratios below 0 or above 1, such as 1.618, reach beyond the anchors and
                        ' so can become the new high or low.
                        If (fLevelY > fHigh) Then
                            fHigh = fLevelY
                            fHighX = fLevelX
                        End If

                        If (fLevelY < fLow) Then
                            fLow = fLevelY
                            fLowX = fLevelX
                        End If

                        If moSettings.bPriceLabels Then
                            ' The label reads ratio, then price, for example "0.382 (161.80)",
                            ' with the decimals chosen by FormatPrice.
                            DrawLabel(moSettings.afLevelValue(nLevel).ToString() & " (" & FormatPrice(fLevelY) & ")", fLevelX, fLevelY)
                        End If

                        ' With alerts on, every enabled level is drawn in the same alert color,
                        ' and the last enabled level reached in the loop is remembered as the icon
                        ' position.
                        If moSettings.bAlert Then
                            moPCD.Line(0, fLevelX, fLevelY, fLevelX2, fLevelY, RGB(0, 255, 255))
                            bThereIsAnAlert = True
                            fAlertLineX = fLevelX
                            fAlertLineY = fLevelY
                        Else
                            moPCD.Line(0, fLevelX, fLevelY, fLevelX2, fLevelY, moSettings.alLevelColor(nLevel))
                        End If
                    End If
                Next
            End If


            ' The base line is drawn with line style 1, whatever lLineStyle holds.
            moPCD.LineStyle = 1
            If moSettings.bDrawVerticalLine Then
                moPCD.Line(0, fLowX, fLow, fHighX, fHigh, moSettings.lColor)
            End If

            ' The icon is drawn only when no drag is active, alerts are on, and at least one level
            ' was drawn.
            If Not (mbMouseIn) And moSettings.bAlert And bThereIsAnAlert Then
                ' The device position is moved 3 + 16 pixels left of the alert level's start and 7
                ' pixels on y, so the 16 by 16 icon sits just before the line, roughly centred on
                ' it.
                fX = Fix(moPCD.XUserToDev(fAlertLineX, mlScale) - 3 - 16)
                fY = Fix(moPCD.YUserToDev(fAlertLineY, mlScale) - 7)
                ' DrawScale 0 makes the texture destination coordinates plain device pixels.
                moPCD.DrawScale = 0

                InitTexture(moPCD, mlAlertTexture)
                ' Enabled and disabled alerts take different source regions of the same texture.
                If moSettings.bAlertEnabled Then

                    moPCD.Texture(mlAlertTexture, -1, 0.015625, 0.015625, 0.515625, 0.515625, 0, 0, fX, fY, 16, 16)
                Else

                    moPCD.Texture(mlAlertTexture, -1, 0.515625, 0.015625, 1, 0.515625, 0, 0, fX, fY, 16, 16)
                End If
            End If

            ' Restores the saved draw mode; DrawScale ends at 0 rather than at its earlier value.
            moPCD.DrawScale = 0
            moPCD.DrawMode = lMode

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Starts an interaction. A left click snapshots the state for change detection and picks the
    ''' handle to drag; on the very first click it also creates the object with both anchors at the
    ''' click point. Any button updates Selected from the hit test, and the return value tells the
    ''' host whether the object was hit.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            mfOri_X = fOri_X
            mfOri_Y = fOri_Y
            mfWidth = fWidth
            mfHeight = fHeight

            If (moPCD Is Nothing Or moDP Is Nothing) Then Exit Function

            'Mouse in: do mouse up.
            If mbMouseIn Then
                ' A drag still marked active is closed through MouseUp first, so its changes are
                ' rounded and reported before a new one starts.
                MouseUp(nButton, nShift, fX, fY, fOri_X, fOri_Y, fWidth, fHeight)
                mbMouseIn = False
            End If

            Dim nSel As enuSelect = DoSelection(fX, fY, fOri_X, fOri_Y, fWidth, fHeight)

            If (nButton And enuMouseButtons.enuLeftButton) Then
                mfX1Orig = mfX1
                mfX2Orig = mfX2
                mfY1Orig = mfY1
                mfY2Orig = mfY2
                mfWidthOrig = moSettings.fWidth

                mnSelect = nSel
                mbMouseIn = (mnSelect <> enuSelect.enuSelectNone)

                mfX = moPCD.XDevToUser(fX, mlScale)
                mfY = moPCD.YDevToUser(fY, mlScale)

                ' On the first click both anchors start at the click. DoSelection has already
                ' returned Point2 because mbRealLine was False, so the following drag pulls point
                ' 2 away from point 1.
                If Not mbRealLine Then
                    mbRealLine = True

                    mfX1 = mfX
                    mfX2 = mfX
                    mfY1 = mfY
                    mfY2 = mfY
                End If
            End If

            MouseDown = (nSel <> enuSelect.enuSelectNone)
            '64bit TBase Removal setting the selected value of the tline (was cast as array in tbase) to nsel.
            Selected = nSel <> enuSelect.enuSelectNone

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Works only during a drag. It calls Draw at the old position, applies the mouse delta to the
    ''' held handle, then calls Draw again at the new position; returning True tells the host the
    ''' move was consumed.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim fUx As Single
        Dim fUy As Single
        Dim sNativeInfo As String = String.Empty
        Dim bMagnet As Boolean

        Try
            If (moPCD Is Nothing Or moDP Is Nothing) Then Exit Function

            If Not mbMouseIn Then Exit Function

            MouseMove = True

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            ' Price snapping applies only when dragging an endpoint, never for width handles or a
            ' whole-object move.
            bMagnet = moPCD.PriceMagnet And ((mnSelect = enuSelect.enuSelectPoint1) Or (mnSelect = enuSelect.enuSelectPoint2))
            moPCD.PointDevToUser(fX, fY, fUx, fUy, bMagnet, mlScale)

            moPCD.DrawScale = 0

            Select Case mnSelect
                Case enuSelect.enuSelectPoint1
                    mfX1 = fUx
                    mfY1 = fUy
                Case enuSelect.enuSelectPoint2
                    mfX2 = fUx
                    mfY2 = fUy
                Case enuSelect.enuSelectWidth1
                    ' A width drag moves that anchor's price by the vertical delta and the width
                    ' by the horizontal delta, never below 1 bar. Example: with fWidth 5 and mfX
                    ' 100, fUx 97 gives 2, while fUx 95 gives 0, which is raised to 1.
                    mfY1 = mfY1 + (fUy - mfY)
                    moSettings.fWidth = moSettings.fWidth + (fUx - mfX)
                    If moSettings.fWidth < 1 Then
                        moSettings.fWidth = 1
                    End If
                Case enuSelect.enuSelectWidth2
                    mfY2 = mfY2 + (fUy - mfY)
                    moSettings.fWidth = moSettings.fWidth + (fUx - mfX)
                    If moSettings.fWidth < 1 Then
                        moSettings.fWidth = 1
                    End If

                Case enuSelect.enuSelectAll
                    ' A whole-object move shifts both anchors by the same delta, so the
                    ' retracement keeps its shape.
                    mfX1 = mfX1 + (fUx - mfX)
                    mfY1 = mfY1 + (fUy - mfY)
                    mfX2 = mfX2 + (fUx - mfX)
                    mfY2 = mfY2 + (fUy - mfY)
            End Select

            ' Stored after the update so the next move measures from here.
            mfX = fUx
            mfY = fUy

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Ends a drag. Both x anchors and the width are snapped to whole bars with Math.Round, which
    ''' rounds halves to even (12.5 becomes 12), and prices are left unrounded. The picture is
    ''' notified only when something differs from the MouseDown snapshot.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal nButton As DrasaDex.enuMouseButtons, ByVal nShift As DrasaDex.enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            If (moPCD Is Nothing Or moDP Is Nothing) Then Exit Function

            If Not mbMouseIn Then Exit Function

            ' Draw is called once before and once after rounding, the same pairing MouseMove uses.
            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mbMouseIn = False

            mfX1 = System.Math.Round(mfX1)
            mfX2 = System.Math.Round(mfX2)
            moSettings.fWidth = System.Math.Round(moSettings.fWidth)

            Draw(mfOri_X, mfOri_Y, mfWidth, mfHeight, 0, 0)

            mnSelect = enuSelect.enuSelectNone

            If (mfX1Orig <> mfX1) Or (mfX2Orig <> mfX2) Or (mfY1Orig <> mfY1) Or (mfY2Orig <> mfY2) Or (mfWidthOrig <> moSettings.fWidth) Then
                ' The alert line index becomes 0 when point 1 is at or left of point 2, and
                ' nDivideBy otherwise; for the eighths subtype with point 1 on the right that is
                ' 8.
                moSettings.nAlertLine = IIf((mfX1 <= mfX2), 0, moSettings.nDivideBy)
                moPCD.GraphChange(Me)
            End If

            MouseUp = True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Shows the settings dialog modally for this object and picture and returns the dialog's
    ''' SettingsChanged flag; the caption passes through TL.
    ''' </summary>
    Public Overrides Function DoSettings(ByVal oParent As Object) As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            With New frmFibonacciSet
                .Initialize(Me, moPCD)
                .Text = TL("Fibonacci Retracement Settings")
                .ShowDialog()
                DoSettings = .SettingsChanged
            End With

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Checks the stored dates and prices against a date range and a rectangle in bar and price
    ''' units. Dates outside the range, or a compression of 0 or less, give True. Either anchor
    ''' inside the rectangle gives False. If both prices fall outside the rectangle's price band,
    ''' the result is False in another timeframe and True in the same one. Otherwise the stored
    ''' dates are rewritten so point 1 sits at fXLeft with the same bar span, and False is returned.
    ''' </summary>
    Public Overrides Function IsOutdated(ByVal oDP As DrasaDex.COTDPBase, ByVal dMinX As Date, ByVal dMaxX As Date, ByVal fXLeft As Single, ByVal fYBottom As Single, ByVal fXRight As Single, ByVal fYTop As Single) As Boolean
        Dim sNativeInfo As String = String.Empty

        Dim bP1InRect As Boolean
        Dim bP2InRect As Boolean
        Dim dTemp As Date

        Dim sPoint1 As TypePoint
        Dim sPoint2 As TypePoint
        Dim sLinePoint1 As TypePoint
        Dim sLinePoint2 As TypePoint

        Dim sPnt1 As TypePoint
        Dim sPnt2 As TypePoint

        Try
            ' Swapped so callers may pass the range in either order.
            If dMinX > dMaxX Then
                dTemp = dMinX
                dMinX = dMaxX
                dMaxX = dTemp
            End If

            ' sPoint1 and sPoint2 become the low and high corners whatever order the edges were
            ' passed in.
            sPoint1.dX = Math.Min(fXLeft, fXRight)
            sPoint1.dY = Math.Min(fYTop, fYBottom)

            sPoint2.dX = Math.Max(fXLeft, fXRight)
            sPoint2.dY = Math.Max(fYTop, fYBottom)


            With moSettings

                'Something really wrong here.
                If (.dX1 < dMinX) Or (.dX1 > dMaxX) Or (.dX2 < dMinX) Or (.dX2 > dMaxX) Then
                    IsOutdated = True
                    Exit Function
                End If

                'Only one: don't bother.
                If .nCompression <= 0 Then
                    IsOutdated = True
                    Exit Function
                End If


                ' Objects shown across timeframes are placed in the provider's own timeframe; the
                ' rest use the timeframe they were drawn in.
                If (.bShowAcrossTimeframes) Then
                    sLinePoint1.dX = oDP.ConvertDateToTBO(.dX1, oDP.Periodicity, oDP.Compression)
                    sLinePoint1.dY = .fY1
                    sLinePoint2.dX = oDP.ConvertDateToTBO(.dX2, oDP.Periodicity, oDP.Compression)
                    sLinePoint2.dY = .fY2

                Else
                    sLinePoint1.dX = oDP.ConvertDateToTBO(.dX1, .nPeriod, .nCompression)
                    sLinePoint1.dY = .fY1
                    sLinePoint2.dX = oDP.ConvertDateToTBO(.dX2, .nPeriod, .nCompression)
                    sLinePoint2.dY = .fY2
                End If
                bP1InRect = PointInRect(sLinePoint1, sPoint1, sPoint2, True)
                bP2InRect = PointInRect(sLinePoint2, sPoint1, sPoint2, True)


                If bP1InRect Or bP2InRect Then
                    IsOutdated = False
                    Exit Function
                End If


                ' Both prices outside the band means the object cannot reach the rectangle
                ' vertically.
                If (.fY1 < sPoint1.dY Or .fY1 > sPoint2.dY) And (.fY2 < sPoint1.dY Or .fY2 > sPoint2.dY) Then
                    If Not (moSettings.nPeriod = oDP.Periodicity AndAlso moSettings.nCompression = oDP.Compression) Then
                        IsOutdated = False
                        Exit Function
                    Else
                        IsOutdated = True
                        Exit Function
                    End If

                End If

            End With

            ' Example: anchors at bar offsets 40 and 55 with fXLeft = 100 become 100 and 115. CInt
            ' rounds fractional offsets before they are converted back to dates.
            sPnt1.dX = fXLeft
            sPnt2.dX = fXLeft + (sLinePoint2.dX - sLinePoint1.dX)
            With moSettings
                If .bShowAcrossTimeframes Then
                    .dX1 = oDP.ConvertTBOToDate(CInt(sPnt1.dX), oDP.Periodicity, oDP.Compression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(sPnt2.dX), oDP.Periodicity, oDP.Compression)
                Else
                    .dX1 = oDP.ConvertTBOToDate(CInt(sPnt1.dX), .nPeriod, .nCompression)
                    .dX2 = oDP.ConvertTBOToDate(CInt(sPnt2.dX), .nPeriod, .nCompression)
                End If
            End With

            IsOutdated = False

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function
#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Copies only the styling fields, division count, scale type, timeframe flag and the three
    ''' level tables from a default blob. The anchors, timeframe, tag, subtype and alert fields of
    ''' moSettings are left as they are.
    ''' </summary>
    Private Sub SetDefaultSettings(ByRef abySettings() As Byte)
        Dim oSettings As New CDrawSettingsFibonacciRetracements

        oSettings.LoadFromBinary(abySettings)

        With moSettings
            .bExtendLines = oSettings.bExtendLines
            .bPriceLabels = oSettings.bPriceLabels
            .bDrawVerticalLine = oSettings.bDrawVerticalLine
            .fWidth = oSettings.fWidth


            .lColor = oSettings.lColor
            .lLineStyle = oSettings.lLineStyle
            .lLineWidth = oSettings.lLineWidth

            .nDivideBy = oSettings.nDivideBy
            .nScaleType = oSettings.nScaleType
            .bShowAcrossTimeframes = oSettings.bShowAcrossTimeframes


            .abDrawLevel = oSettings.abDrawLevel
            .afLevelValue = oSettings.afLevelValue
            .alLevelColor = oSettings.alLevelColor
        End With

    End Sub

    ''' <summary>
    ''' Draws 6 by 6 pixel boxes, 3 pixels each side, at both anchors. When lines are not extended
    ''' it adds two more at the width-handle x on each anchor row. The positions and the 3-pixel
    ''' size match the box tests in DoSelection. Line style, width and draw mode are saved and
    ''' restored; DrawScale is left at 0.
    ''' </summary>
    Private Sub DrawSelection()
        Dim fX1 As Single
        Dim fY1 As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim fX4 As Single

        Dim lColor As Integer
        Dim lMode As enuPCDDrawMode
        Dim nLinStyle As Short
        Dim nLinWidth As Short

        fX1 = moPCD.XUserToDev(mfX1, mlScale)
        fY1 = moPCD.YUserToDev(mfY1, mlScale)
        fX2 = moPCD.XUserToDev(mfX2, mlScale)
        fY2 = moPCD.YUserToDev(mfY2, mlScale)

        ' fX4 is computed, and used, only when lines are not extended.
        If Not moSettings.bExtendLines Then
            fX4 = moPCD.XUserToDev(Math.Max(mfX1, mfX2) + moSettings.fWidth, mlScale)
        End If
        lMode = moPCD.DrawMode
        Dim lStyle As enuPCDDrawMode
        lStyle = CInt(IIf(mbMouseIn, enuPCDDrawMode.enuDrawCopyPen, enuPCDDrawMode.enuDrawNotCopyPen))
        nLinStyle = moPCD.LineStyle
        nLinWidth = moPCD.LineWidth

        moPCD.DrawMode = lStyle
        moPCD.LineStyle = enuLineStyle.enuLineStyleTransparent
        moPCD.LineWidth = 1
        moPCD.ForeColor = moSettings.lColor
        moPCD.DrawScale = 0

        ' The box color is derived from the background through HighLightColor.
        lColor = HighLightColor(moPCD.BackColor)

        moPCD.Line(enuLineFlags.B, (fX1 - 3), (fY1 - 3), (fX1 + 3), (fY1 + 3), lColor)
        moPCD.Line(enuLineFlags.B, (fX2 - 3), (fY2 - 3), (fX2 + 3), (fY2 + 3), lColor)
        If Not moSettings.bExtendLines Then
            moPCD.Line(enuLineFlags.B, (fX4 - 3), (fY1 - 3), (fX4 + 3), (fY1 + 3), lColor)
            moPCD.Line(enuLineFlags.B, (fX4 - 3), (fY2 - 3), (fX4 + 3), (fY2 + 3), lColor)

        End If
        moPCD.LineStyle = nLinStyle
        moPCD.LineWidth = nLinWidth
        moPCD.DrawMode = lMode

    End Sub

    ''' <summary>
    ''' Hit test in device pixels. It tries the box around point 1, then the box around point 2
    ''' (both skipped when bBoxes is False). Then, if the anchors differ in price both in user units
    ''' and on screen, it tries the diagonal and each level row with a 4-pixel tolerance. The first
    ''' match is returned, or none.
    ''' </summary>
    Private Function DoSelection(ByVal x As Single, ByVal y As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, Optional ByRef bBoxes As Boolean = True) As enuSelect
        Dim fX1 As Single
        Dim fY1 As Single
        Dim fX2 As Single
        Dim fY2 As Single
        Dim fX3 As Single
        Dim fX4 As Single
        Dim fLen As Single
        Dim nLen As Short
        Dim fSLen As Single
        Dim fTLen As Single
        Dim d As Double
        Dim dx As Double
        Dim dh As Double
        Dim fY As Single
        Dim fTW As Single
        Dim nLine As Short

        Dim sDebugInfo As String

        Try
            DoSelection = enuSelect.enuSelectNone

            ' Before the object is placed, any position counts as point 2, which MouseDown uses to
            ' start a new drawing.
            If Not mbRealLine Then
                DoSelection = enuSelect.enuSelectPoint2
                Exit Function
            End If

            ' nLine only marks progress for the log written by the catch block below.
            nLine = 1

            fX1 = moPCD.XUserToDev(mfX1, mlScale)
            fY1 = moPCD.YUserToDev(mfY1, mlScale)
            fX2 = moPCD.XUserToDev(mfX2, mlScale)
            fY2 = moPCD.YUserToDev(mfY2, mlScale)
            nLine = 2

            ' One label width, measured from mfY1 formatted with two decimals, is used for every
            ' row.
            If moSettings.bPriceLabels Then fTW = moPCD.TextWidth(Format(mfY1, "0.00"))

            nLine = 3
            fX4 = fOri_X + fWidth
            ' The width is converted to pixels as the difference of two converted x values, so the
            ' result does not depend on the x origin.
            fLen = moPCD.XUserToDev(moSettings.fWidth, mlScale) - moPCD.XUserToDev(0, mlScale)
            nLine = 4

            ' Point 1 is tested before point 2, so where the two boxes overlap, point 1 wins.
            If bBoxes And (Math.Abs(x - fX1) <= 3) And (Math.Abs(y - fY1) <= 3) Then
                DoSelection = enuSelect.enuSelectPoint1
            ElseIf bBoxes And (Math.Abs(x - fX2) <= 3) And (Math.Abs(y - fY2) <= 3) Then
                DoSelection = enuSelect.enuSelectPoint2
            ElseIf (Not (Math.Abs(mfY2 - mfY1) = 0)) And (Not (Math.Abs(fY2 - fY1) = 0)) Then
                nLine = 5
                ' A click within 4 pixels of the diagonal between the anchors grabs the whole
                ' object.
                If PointOnSegment(x, y, fX1, fY1, fX2, fY2, 4) Then
                    DoSelection = enuSelect.enuSelectAll
                Else
                    nLine = 6
                    ' fSLen is the on-screen row spacing. The loop runs from fY2 toward fY1
                    ' whichever is larger, because the Step has the opposite sign to fSLen, and
                    ' nLen counts down from nDivideBy to 0 row by row. Example: fY2 = 100, fY1 =
                    ' 180 and nDivideBy = 8 give fSLen = 10 and rows at 100, 110 up to 180, with
                    ' nLen going from 8 down to 0.
                    fSLen = (fY2 - fY1) / moSettings.nDivideBy
                    dx = CDbl(fX2 - fX1)
                    dh = CDbl(fY2 - fY1)
                    nLen = moSettings.nDivideBy

                    nLine = 7

                    For fY = fY2 To fY1 Step -fSLen
                        ' Only rows that IsValidLine accepts are tested; in the example above
                        ' those are 100, 130, 140, 150 and 180.
                        If IsValidLine(fY2, fY1, nLen) Then

                            nLine = 8
                            ' Horizontal offset of the diagonal at row fY, so the row segment
                            ' starts where the level meets the diagonal, as in Draw.
                            d = (dx * (fY - fY2) / dh)
                            nLine = 81

                            fX3 = CSng(fX2 + d)
                            nLine = 82
                            ' Right end of the row: the viewport edge, or the width handle clipped
                            ' to the edge.
                            fTLen = IIf(moSettings.bExtendLines, fX4, Math.Min((Math.Max(fX1, fX2) + fLen), fX4))
                            nLine = 9
                            ' Width handles exist only on the two end rows and only with
                            ' unextended lines. A hit on fY1's row returns Width1, and on fY2's
                            ' row Width2.
                            If (Not moSettings.bExtendLines) And ((fY = fY1) Or (fY = fY2)) Then
                                If (Math.Abs(x - fTLen) <= 3) And (Math.Abs(y - fY) <= 3) Then
                                    DoSelection = IIf((fY = fY1), enuSelect.enuSelectWidth1, enuSelect.enuSelectWidth2)
                                    Exit Function
                                End If
                            End If

                            nLine = 10
                            If (moSettings.bPriceLabels) Then
                                ' With price labels on, the row reaches left past its start by the
                                ' label width plus 3 pixels, so a click on the label also counts.
                                fX3 = fX3 - fTW - 3
                            End If

                            nLine = 11
                            If PointOnSegment(x, y, fX3, fY, fTLen, fY, 4) Then
                                DoSelection = enuSelect.enuSelectAll
                                Exit Function

                            End If
                        End If
                        nLen = nLen - 1


                    Next fY
                End If
            End If

        Catch ex As Exception
            ' Logs the progress marker and the locals, then rethrows, so the caller's own handler
            ' still receives the exception.
            sDebugInfo = "Label: " & nLine & "    NumLines: " & moSettings.nDivideBy & "; " & mlScale & "; " & dh & "; " & dx & "; " & d & "; " & mfX1 & "; " & mfX2 & fX1 & "; " & fX2 & "; " & fY & "; " & mfY1 & "; " & mfY2 & "; " & fY1 & "; " & fY2 & "; " & fX3 & "; " & fTLen & "; " & fLen
            DrasaDex.modOTError.Log(sDebugInfo)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Decides whether row nLine, counted down from nDivideBy, is hit-tested. For the eighths
    ''' subtype rows 0, 3, 4, 5 and 8 are accepted; for any other subtype the result is False. The
    ''' result depends only on the subtype and nLine.
    ''' </summary>
    Private Function IsValidLine(ByVal fHigh As Single, ByVal fLow As Single, ByVal nLine As Short) As Boolean
        Dim nSubType As Int16 = moSettings.nSubType

        Select Case nSubType
            Case enuGraphType.enuGraphTypeEights
                'We need the lines here.
                IsValidLine = ((nLine = 0) Or (nLine = 3) Or (nLine = 4) Or (nLine = 5) Or (nLine = 8))

            Case Else

        End Select

    End Function

    ''' <summary>
    ''' Draws text near a level start, offset by two device pixels converted to user units: left of
    ''' fX, and up or down depending on whether mfX1 &lt; mfX2. DrawScale is set to 0 for the text
    ''' call and restored afterwards.
    ''' </summary>
    Private Sub DrawLabel(ByVal sLabel As String, ByVal fX As Single, ByVal fY As Single)
        Dim fTWidth As Single
        Dim fTHeight As Single
        Dim fTX As Single
        Dim fTY As Single
        Dim lScale As Integer

        fTWidth = System.Math.Abs(moPCD.XDevToUser(2, mlScale) - moPCD.XDevToUser(0, mlScale))
        fTHeight = System.Math.Abs(moPCD.YDevToUser(2, mlScale) - moPCD.YDevToUser(0, mlScale))


        fTHeight = System.Math.Abs(fTHeight) * IIf(mfX1 < mfX2, -1, 1)


        lScale = moPCD.DrawScale
        moPCD.DrawScale = 0

        fTX = moPCD.XUserToDev((fX - fTWidth), mlScale)
        fTY = moPCD.YUserToDev((fY + fTHeight), mlScale)


        moPCD.Text(sLabel, fTX, fTY, 0, 0, moPCD.Palette(enuPCDPalette.enuPalGraphText), Nothing, enuTextFormat.enuTextFormatLeft)
        moPCD.DrawScale = lScale

    End Sub

    ''' <summary>
    ''' The number of decimals follows the lower anchor price: under 3 gives four, under 10 gives
    ''' three, otherwise two. Example: anchors 1.25 and 1.40 format 1.3427 as "1.3427", while
    ''' anchors 50 and 60 format 55.123 as "55.12". Negative lows also get four.
    ''' </summary>
    Private Function FormatPrice(ByVal fPrice As Single) As String
        Dim fMin As Single

        fMin = Math.Min(mfY1, mfY2)

        Dim sFormat As String

        If fMin < 3 Then
            sFormat = "0.0000"

        ElseIf fMin < 10 Then
            sFormat = "0.000"

        Else
            sFormat = "0.00"

        End If

        FormatPrice = Format(fPrice, sFormat)

    End Function

#End Region
End Class
