' Service bit flags, where enuServiceAll sets all 16 low bits and so covers every listed flag.
Imports System.Runtime.InteropServices

<Guid("5C9738D7-51A4-405A-9F70-F720DF0B82B7")>
Public Enum enuService
    enuServiceQuotes = 1
    enuServiceIntraday = 2
    enuServiceHistorical = 4
    enuServiceAll = 65535
End Enum
