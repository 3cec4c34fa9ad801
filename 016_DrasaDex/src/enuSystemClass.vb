' Five system categories numbered 0 to 4 by declaration order, with Oscillator first.
Imports System.Runtime.InteropServices

<Guid("3F40FC6E-B064-4008-BB15-8D1535F3528B")>
Public Enum enuSystemClass
    enuSystemClassOscillator = 0
    enuSystemClassMovingAverage
    enuSystemClassTrend
    enuSystemClassPattern
    enuSystemClassDivergence
End Enum
