' Three track kinds numbered implicitly as Vote 0, System 1 and Filter 2.
Imports System.Runtime.InteropServices

<Guid("71F3414F-3348-4342-BDB4-3F00202A8214")>
Public Enum [enuTrackType]
    enuTrackTypeVote = 0
    enuTrackTypeSystem
    enuTrackTypeFilter
End Enum
