' Signal method choices in declaration order: OFF 0, ANY 1, ALL 2 and PERCENT 3.
Imports System.Runtime.InteropServices

<Guid("456F8A76-1DA3-42DC-B259-DB1B9F82ADCD")>
Public Enum enuSystemSignalsMethod
    enuSystemSignalsMethodOFF = 0
    enuSystemSignalsMethodANY
    enuSystemSignalsMethodALL
    enuSystemSignalsMethodPERCENT
End Enum
