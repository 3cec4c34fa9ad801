' Symbol class flags in which enuInvalid 0 sets no bit; for example, Group Or ETF is 6.
Imports System.Runtime.InteropServices

<Guid("5AC2B479-CB86-4076-80DB-9EC08D1FCD6A")>
Public Enum enuSymbolClass
    enuInvalid = 0
    enuDefault = 1
    enuGroup = 2
    enuETF = 4
    enuOptionable = 8
    enuUserGroup = 16
End Enum
