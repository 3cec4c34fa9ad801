' The voted signal line of a strategy, handed to the indicators that plot along it.
Public Class CVoteLineBase
    Implements INSVoteLine
End Class
