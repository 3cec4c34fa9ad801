' Eight seasonality groupings numbered implicitly from 0, so enuSeasonalityDayOfWeek is 5 and
' enuSeasonalityHourOfDay is 7.
Imports System.Runtime.InteropServices

<Guid("DEF038E2-A347-4C80-846C-2ACCB63C3A64")>
Public Enum enuSeasonalityPeriodicity
    enuSeasonalityQuarterly = 0
    enuSeasonalityMonthly
    enuSeasonalityWeekOfYear
    enuSeasonalityWeekOfQuarter
    enuSeasonalityDayOfMonth
    enuSeasonalityDayOfWeek
    enuSeasonalityHourOfWeek
    enuSeasonalityHourOfDay
End Enum
