' Script kinds with explicit values, where enuStartEnum and enuEndEnum alias 1 and 21, bounding
' the 21 concrete kinds between enuInvalid at 0 and enuAny at 22.
Imports System.Runtime.InteropServices

<Guid("0EBAA1BA-C25F-49CF-B29E-41AC06B15D15")>
Public Enum enumVBAScriptType
    [enuInvalid] = 0
    [enuIndicator] = 1
    [enuStartEnum] = 1
    [enuSystem] = 2
    [enuStop] = 3
    [enuFloatFunc] = 4
    [enuBoolFunc] = 5
    [enuTechFormula] = 6
    [enuColorChartsFunc] = 7
    [enuNamedFormulas] = 8
    [enuOmniPilot] = 9
    [enuFilter] = 10
    [enuTradePlans] = 11
    [enuMeasurement] = 12
    [enuSetupFunc] = 13
    [enuOptionTarget] = 14
    [enuTradeScopeFloat] = 15
    [enuTradeScopeBool] = 16
    [enuDynamicTrendFunc] = 17
    [enuDSSSignalRankFunc] = 18
    [enuDSSMarketFilterFunc] = 19
    [enuAlertFunc] = 20
    [enuQuickIndicator] = 21
    ''' <summary>
    ''' A kind added after enuQuickIndicator needs enuEndEnum and enuAny moved up so that the
    ''' Start-to-End range includes it.
    ''' </summary>
    [enuEndEnum] = 21
    [enuAny] = 22
End Enum
