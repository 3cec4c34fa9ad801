' Five release kinds with fixed values, ALPHARELEASE 0 through OFFICIALRELEASE 4.
Imports System.Runtime.InteropServices

<Guid("A1561A76-3C7B-436E-B280-4E696BE4414B")>
Public Enum enuReleaseType
    ALPHARELEASE = 0
    BETARELEASE = 1
    AUTOBUILD = 2
    PRERELEASE = 3
    OFFICIALRELEASE = 4
End Enum
