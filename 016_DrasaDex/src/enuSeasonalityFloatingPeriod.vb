' Five period lengths, set explicitly from yearly 0 down to daily 4.
Imports System.Runtime.InteropServices

<Guid("B1E6CE37-172F-4583-8356-222DF1603CD3")>
Public Enum enuSeasonalityFloatingPeriod
    enuYearly = 0
    enuQuarterly = 1
    enuMonthly = 2
    enuWeekly = 3
    enuDaily = 4
End Enum
