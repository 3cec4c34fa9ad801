' Describes one OmniScans list by its name, string ID, script, an always-analyzed flag and a list
' type.
Imports System.Runtime.InteropServices

<Guid("428500DF-2141-4A73-B739-5010821550CF")> _
Public Interface IOmniScansList
    ''' <summary>
    ''' Values are explicit, 0 through 6, so a new list type needs its own unused number.
    ''' </summary>
    <Guid("6F1B86FF-086F-4CF7-8340-E9D1A6CF1145")> _
    Enum enuListType
        enuSystemList = 0
        enuCustomList = 1
        enuIndustryGroupList = 2
        enuStaticSymbolList = 3
        enuCustomGroup = 4
        enuPairTrader = 5
        enuOmniVest = 6
    End Enum

    Property Name As String
    Property Id As String
    Property Script As String
    Property IsAlwaysAnalyzed As Boolean
    Property ListType As enuListType
End Interface
