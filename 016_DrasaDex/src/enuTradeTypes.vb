' Trade side choices in which enuBoth is 3, equal to enuShorts Or enuLongs.
Imports System.Runtime.InteropServices

<Guid("BB2E6C87-42B7-400F-A850-1F46D04CE1AD")>
Public Enum enuTradeTypes
    enuShorts = 1
    enuLongs = 2
    enuBoth = 3
End Enum
