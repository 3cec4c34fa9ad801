' Declares a bar period defined by its periodicity and compression, together with the base
' periodicity and compression it is built from. Flags tell whether the period is intraday,
' time-based or calculated. The defining values are read-only, while the display descriptions and
' the number of bars to load can be set.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("B590CCFD-F03F-4FE7-ADE9-33725940E031")> _
Public Interface IPeriod

    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ''' <summary>
    ''' The base pair is separate from Periodicity and Compression, so a derived period can report
    ''' what it is built from.
    ''' </summary>
    ReadOnly Property BasePeriodicity() As enuPeriodicity
    ReadOnly Property BaseCompression() As Short
    ReadOnly Property Intraday() As Boolean
    ReadOnly Property TimeBased() As Boolean
    ReadOnly Property Calculated() As Boolean
    ReadOnly Property Parameters() As String
    ''' <summary>
    ''' Each description comes in a plain form and a form with a TL suffix, and there are three
    ''' lengths: full, short and extra short.
    ''' </summary>
    Property Description() As String
    Property DescriptionTL() As String
    Property ShortDescription() As String
    Property ShortDescriptionTL() As String
    Property XShortDescription() As String
    Property XShortDescriptionTL() As String
    Property NumBarsToLoad() As Integer

End Interface
