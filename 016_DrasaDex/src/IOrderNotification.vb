' Declares one order notification for an account and instrument at a given date, holding profit
' and loss stop levels and an acknowledged flag. It must be comparable, so lists of notifications
' can be sorted with the default comparer.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("8FB862B3-5F27-4370-888C-D49F8324AC98")> _
Public Interface IOrderNotification
    Inherits System.IComparable

    Property AccountName() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    Property Periodicity() As enuPeriodicity
    Property Compression() As Short
    ''' <summary>
    ''' The brackets let the keyword Date serve as a property name.
    ''' </summary>
    Property [Date]() As Date
    Property ProfitStopLevel() As Double
    Property LossStopLevel() As Double
    Property Acknowledged() As Boolean

End Interface
