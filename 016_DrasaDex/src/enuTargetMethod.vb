' Four target methods numbered implicitly 0 to 3, so enuTargeFibExtensions is 2.
Imports System.Runtime.InteropServices

<Guid("60EA64B7-B61D-497B-B968-E39983CBA541")>
Public Enum enuTargetMethod
    enuTargetFibonacci = 0
    enuTargetTirone
    enuTargeFibExtensions
    enuTargetCustom
End Enum
