' Declares a chart with its record count, right-hand date and BT start and end dates, its data
' object for the current timeframe or for any periodicity and compression, and its display and
' lock settings. PeriodicityCompression takes a new periodicity and compression pair, SetDirty
' takes a reason string, and SetMenuEvent takes the INSChartMenuEvents object that receives
' right-click menus.
Option Explicit On

''' <summary>
''' Because DPEx is Default, callers can write oChart(nPeriodicity, nCompression) to get the data
''' object of another timeframe.
''' </summary>
<System.Runtime.InteropServices.Guid("21F1065F-8D67-4A4E-A4AE-BFC7B8164F6D")>
    Public Interface INSChart

    'UICOMPLETED
    Property NumRec() As Integer

    'UICOMPLETED
    Property RightDate() As Date

    'UICOMPLETED
    Property BTStartDate() As Date

    'UICOMPLETED
    Property BTEndDate() As Date


    'UICOMPLETED
    ReadOnly Property DP() As IOTDP

    'UICOMPLETED
    Default ReadOnly Property DPEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP

    'UICOMPLETED
    Sub SetDirty(ByVal sReason As String)

    'UICOMPLETED
    Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    'UICOMPLETED
    Sub SetMenuEvent(ByVal oEvent As INSChartMenuEvents)

    'UICOMPLETED
    Property AutoScale() As Boolean

    'UICOMPLETED
    Property AutoScaleLockVisible() As Boolean

    'UICOMPLETED
    Property Template() As Object

    'UICOMPLETED
    ReadOnly Property ChartHandle() As Integer

    'UICOMPLETED
    Property ExpandedTop() As Boolean

    'UICOMPLETED
    Property ExpandedSide() As Boolean

    'UICOMPLETED
    Property SelectedTab() As Integer


    ' Implemented by 041 CChart.
    Property ColorDataValuesText() As Integer
    ''' <summary>
    ''' Colours here are Integer values, like ColorDataValuesText, while Font is a
    ''' System.Drawing.Font object.
    ''' </summary>
    Property ColorBTMarks() As Integer
    Property ColorCrossHairs() As Integer
    Property ShowBidAsk() As Boolean
    Property Font() As System.Drawing.Font
    Property ScaleAtLeft() As Boolean
    Property SignalsVisible() As Boolean
    Property TitlebarVisible() As Boolean
    Property ShowReinforcedSignals() As Boolean
    Property TemplateDropdownVisible() As Boolean
    Property VolumeVisible() As Boolean
    Property MarkEarnings() As Boolean
    Property LockZoomVisible() As Boolean
    Property LockTradeVisible() As Boolean
    Property LockTrade() As Boolean
    Property LockZoom() As Boolean
    Property LockSymbolVisible() As Boolean
    Property LockTimeframeVisible() As Boolean
    Property LockSynchronizationVisible() As Boolean
    Property GroupLockVisible() As Boolean
    Property LockSymbol() As Boolean
    ''' <summary>
    ''' LockType holds an enuLockType value alongside the separate Boolean lock switches.
    ''' </summary>
    Property LockType() As enuLockType
End Interface
