' Bit flags for conditions a command requires or permits, combined with Or and tested with And.
Imports System.Runtime.InteropServices

<Guid("BA346D44-3EFC-4CDD-9183-FF3EF78591D2")>
Public Enum enuProcessRequire
    None = 0
    NotInDataEvent = 1
    NotInAnalysisEvent = 2
    SameProfile = 4
    SameMode = 8
    ''' <summary>
    ''' ALL equals 15 and spans only the first four flags, not 16 or above.
    ''' </summary>
    ALL = NotInDataEvent Or NotInAnalysisEvent Or SameProfile Or SameMode
    AllowDuringExiting = 16
    AllowOnlyOnce = 32
    EmptyCallstack = 64
    NoUserInteraction = 128
    AlwaysRunThroughTheQueue = 256
    ' 041 mdiMain: the command works on the focus list only
    FocusListOnly = 512
End Enum
