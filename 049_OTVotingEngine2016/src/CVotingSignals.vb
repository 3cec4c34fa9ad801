Option Explicit On

Imports DrasaDex

' The voting engine's signals of a strategy set on one symbol (015's analysis and DSS read them).
Public Class CVotingSignals
    Inherits CVotingSignalsBase
End Class
