' Alert direction filter in which Both is 0, not SigLong Or SigShort, which would be 3.
Imports System.Runtime.InteropServices

<Guid("7681AE9F-216F-4B49-B8E4-EA87E1C207F1")>
Public Enum enuSignalAlertDirections
    Both = 0
    SigLong = 1
    SigShort = 2
End Enum
