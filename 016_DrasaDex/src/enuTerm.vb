' Term lengths with None at -1, followed by Short 0 through Long 2.
Imports System.Runtime.InteropServices

<Guid("4AA7D6AF-E2E4-4ECB-A425-9EEE2075E488")>
Public Enum [enuTerm]
    enuTermNone = -1
	enuTermShort = 0
	enuTermMedium
	enuTermLong
End Enum
