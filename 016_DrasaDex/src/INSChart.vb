Option Explicit On

''' <summary>
''' Changing this Guid breaks COM callers bound to it. The default DPEx property lets callers
''' write oChart(nPeriodicity, nCompression) to get an IOTDP. Template is typed Object, so
''' callers must cast it.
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

End Interface
