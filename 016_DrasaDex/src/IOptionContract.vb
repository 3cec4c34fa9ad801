Imports System.Runtime.InteropServices
''' <summary> This interface is implemented by any option contract.</summary>
''' <remarks>Historical data is downloaded after each session. In case of look back,
''' some historical data have a special meaning.</remarks>
<Guid("17FEB846-C0F8-4761-9A26-EE4E370C9B73")> _
Public Interface IOptionContract

    ''' <summary>
    ''' Contract can be set while every market field below is read-only. Per the Chain remarks in
    ''' IOptionable, the same contract object can be reused across historical dates, so a held
    ''' reference may not stay fixed.
    ''' </summary>
    Property Contract As IOption

    ReadOnly Property Bid() As Single

    ReadOnly Property Ask() As Single

    ReadOnly Property Open() As Single

    ReadOnly Property High() As Single

    ReadOnly Property Low() As Single

    ReadOnly Property Last() As Single

    ReadOnly Property PrevClose() As Single

    ReadOnly Property Change() As Single

    ReadOnly Property ChangePct() As Single

    ReadOnly Property Volume() As Single

    ''' <summary>previous day's trading volume</summary>
    ReadOnly Property PrevVolume() As Single

    ReadOnly Property OpenInterest() As Single

    ReadOnly Property IV() As Single

    ReadOnly Property Delta() As Single

    ReadOnly Property Theta() As Single

    ReadOnly Property Vega() As Single

    ReadOnly Property Gamma() As Single

    ReadOnly Property [Date]() As Date

    ''' <summary>Theorical Last when oDP parameter is a Data Processor</summary>
    Default ReadOnly Property TheoreticalLast(ByVal oDp As CNSDPBase) As Single

    ''' <summary>
    ''' Each Hist property takes the data processor and a record index nRec, so every read is an
    ''' indexed lookup rather than a single stored value.
    ''' </summary>
    ReadOnly Property HistClose(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistOpen(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistHigh(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistLow(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistIV(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistInterest(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistDelta(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistGamma(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

    ReadOnly Property HistTheta(ByVal oDp As CNSDPBase, ByVal nRec As Integer) As Single

End Interface
