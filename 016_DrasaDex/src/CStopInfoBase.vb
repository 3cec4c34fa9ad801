' Abstract base that exposes stop data through INSStopInfo, leaving the count, per-stop settings,
' parameters, adding and disposal to subclasses.
Option Strict On
Option Explicit On
Public MustInherit Class CStopInfoBase
    Implements INSStopInfo

    ''' <summary>
    ''' An argument that is not a CStopBase makes CType raise InvalidCastException.
    ''' </summary>
    Private Function AddStop(oStop As INSPlottable) As Integer Implements INSStopInfo.AddStop
        ' The CStopBase-typed argument makes overload resolution call the MustOverride Sub below,
        ' not this function, so there is no recursion.
        AddStop(CType(oStop, CStopBase))
    End Function

    Public MustOverride ReadOnly Property NumStops() As Integer Implements INSStopInfo.NumStops
    Public MustOverride ReadOnly Property Unit(ByVal nStop As Integer) As enuPriceUnit Implements INSStopInfo.Unit
    Public MustOverride ReadOnly Property UsesClose(ByVal nStop As Integer) As Boolean Implements INSStopInfo.UsesClose
    Public MustOverride ReadOnly Property EntryCalcOption(ByVal nStop As Integer) As INSStops.enuEntryCalcOptions Implements INSStopInfo.EntryCalcOption
    Public MustOverride ReadOnly Property NumParams(ByVal nStop As Integer) As Integer Implements INSStopInfo.NumParams
    Public MustOverride ReadOnly Property ParamValue(ByVal nStop As Integer, ByVal nParam As Integer) As Single Implements INSStopInfo.ParamValue
    Public MustOverride Sub AddStop(oStop As CStopBase)
    Public MustOverride Sub Dispose() Implements INSStopInfo.Dispose
End Class
