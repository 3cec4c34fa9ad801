' Declares the callback that receives which chart menu area was right-clicked and the X and Y of
' the click as Single values.
Option Explicit On
<System.Runtime.InteropServices.Guid("D5EA913A-2B09-4B04-A53E-8531B7496FDA")>
Public Interface INSChartMenuEvents

    'UICOMPLETED
    <System.Runtime.InteropServices.Guid("2CD9ADD9-EF60-46E6-9750-2DB1B375A8D8")>
    Enum enuChartRightClick
        ''' <summary>
        ''' Only this member has an explicit value, so each following one counts up by one:
        ''' Templates is 1, Stops is 8, Zone1 is 9 and Legend is 14, and inserting a member shifts
        ''' every later value.
        ''' </summary>
        enuChartRightClickMain = 0
        enuChartRightClickTemplates
        enuChartRightClickTimeFrame
        enuChartRightClickLockLeftDate
        enuChartRightClickSymbol
        enuChartRightClickSynchronization
        enuChartRightClickAutoScale
        enuChevronRightClick
        enuStopsRightClick
        ' The chart's zones 1-4, status line and legend (041 frmHotStrategyFinder).
        enuChartRightClickZone1
        enuChartRightClickZone2
        enuChartRightClickZone3
        enuChartRightClickZone4
        enuChartRightClickStatusline
        enuChartRightClickLegend
    End Enum

    'UICOMPLETED
    Sub RightClick(ByVal nMenu As enuChartRightClick, ByVal fX As Single, ByVal fY As Single)

End Interface
