Imports System.Runtime.InteropServices

''' <summary>
''' Short-typed codes naming trendline properties; unassigned members count up by one from 100, so
''' enuLinePropWidth is 101 and enuInRange is 111.
''' </summary>
<Guid("2599D1EC-F887-4B12-B4FA-318392ADFD51")>
Public Enum enuTrendlineProp As Short
	enuLinePropStyle = 100
	enuLinePropWidth
	enuLinePropColor
	enuLinePropDate1
	enuLinePropDate2
	enuLinePropPrice1
	enuLinePropPrice2
	enuLinePropTag
	enuLinePropAlert
	enuLinePropAlertEnabled
    enuGraphPoints
    enuInRange

End Enum
