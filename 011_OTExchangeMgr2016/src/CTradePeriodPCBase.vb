' Holds the shared state of a trade period: periodicity and compression, their base values, an
' offset with its own periodicity, and a holiday flag. Subclasses supply the setup, teardown and
' refresh logic and the country, exchange and time zone. AddReference and FreeReference keep a
' list of notifiers and a usage count.
Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

Public MustInherit Class CTradePeriodPCBase

    Protected mnPeriodicity As DrasaDex.enuPeriodicity = CType(-100, DrasaDex.enuPeriodicity)
    Protected mnCompression As Short = 0
    Protected mnBasePeriodicity As DrasaDex.enuPeriodicity = CType(-100, DrasaDex.enuPeriodicity)
    Protected mnBaseCompression As Short = 0
    Protected mnOffset As Integer = 0
    Protected mnOffsetPeriodicity As DrasaDex.enuPeriodicity = CType(-100, DrasaDex.enuPeriodicity)
    Protected mbIgnoreHolidays As Boolean
    ''' <summary>
    ''' Filled by AddReference. A Collection indexes from 1, which the loop in FreeReference relies
    ''' on.
    ''' </summary>
    Protected mcolNotify As New Collection

    ' Reference count
    Protected mlRefCount As Integer = 0

    Friend MustOverride Sub Initialize(ByVal oTradePeriod As CTradePeriod,
            ByVal nPeriodicity As enuPeriodicity,
            ByVal nCompression As Short,
            ByVal nBasePeriodicity As enuPeriodicity,
            ByVal nBaseCompression As Short)

    Friend MustOverride Sub Terminate()
    Friend MustOverride Sub Destroy()

    Friend MustOverride Sub Reset()
    Friend MustOverride Sub Refresh(ByVal oTradePeriod As CTradePeriod)

    Friend Property Offset() As Integer
        Get
            Return mnOffset
        End Get
        Set(Value As Integer)
            mnOffset = Value
        End Set
    End Property

    Friend Property OffsetPeriodicity() As enuPeriodicity
        Get
            Return mnOffsetPeriodicity
        End Get
        Set(Value As enuPeriodicity)
            mnOffsetPeriodicity = Value
        End Set
    End Property

    Friend Property IgnoreHolidays() As Boolean
        Get
            Return mbIgnoreHolidays
        End Get
        Set(Value As Boolean)
            mbIgnoreHolidays = Value
        End Set
    End Property

    ''' <summary>
    ''' Each call raises the count even when oNotify is Nothing. For example, two calls where one
    ''' passes Nothing give a count of 2 but store one notifier.
    ''' </summary>
    Friend Sub AddReference(ByVal oNotify As ITradePeriodNotify)

        If Not oNotify Is Nothing Then
            mcolNotify.Add(oNotify)
        End If
        mlRefCount = mlRefCount + 1
    End Sub

    ''' <summary>
    ''' Removes only the first entry that is the same object, then lowers the count whether or not a
    ''' match was found.
    ''' </summary>
    Friend Sub FreeReference(ByVal oNotify As ITradePeriodNotify)
        Dim nIndex As Integer

        If Not oNotify Is Nothing Then
            For nIndex = 1 To mcolNotify.Count
                If mcolNotify.Item(nIndex) Is oNotify Then
                    mcolNotify.Remove(nIndex)
                    ' The loop bound is fixed at entry, so going on after Remove would read past
                    ' the shrunken collection.
                    Exit For
                End If
            Next
        End If

        mlRefCount = mlRefCount - 1
    End Sub

    Friend ReadOnly Property ReferenceCount() As Integer
        Get
            ReferenceCount = mlRefCount
        End Get
    End Property

    Friend MustOverride ReadOnly Property Country() As String

    Friend MustOverride ReadOnly Property Exchange() As String

    Friend MustOverride ReadOnly Property CalculatedTimeZone() As enuNSTimeZone

End Class
